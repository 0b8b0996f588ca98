''' <summary>
''' Shows a prompt and reports the user's choice in SelectedInput: "Select", "OpenFolder", or empty
''' on Escape. Closing only hides the form, except at Windows shutdown, so the instance can be
''' reused and its last position is kept in FormInputLocation.
''' </summary>
Public Class Form_Input

    Friend SelectedInput As String = ""
    Friend Prompt As String
    Friend FormInputLocation As Point

    Private Sub Form_Input_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Form_Input_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Me.TopMost = True

        ' A blank or whitespace-only prompt falls back to "Input?", and double quotes are removed
        ' before display.
        Prompt = Prompt.Trim
        If Prompt = "" Then Prompt = "Input?"
        lbl_Prompt.Text = Prompt.Replace(Chr(34), "")
        SendKeys.Send("{TAB}")
        SendKeys.Send("{TAB}")

    End Sub

    Private Sub Form_Input_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.Hide()
        ' Only a Windows shutdown really closes the form; every other close is cancelled after
        ' hiding.
        If e.CloseReason <> CloseReason.WindowsShutDown Then
            e.Cancel = True
        End If
        FormInputLocation = Me.Location
    End Sub

    Private Sub Form_Input_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
        ' Position clamping is skipped while EventsAreEnabled is false.
        If Not EventsAreEnabled Then Exit Sub
        LimitFormPosition(Me)
    End Sub

    Private Sub chk_Select_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Select.Click
        SelectedInput = "Select"
        Me.Close()
    End Sub
    Private Sub chk_OpenDocsFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_OpenDocsFolder.Click
        SelectedInput = "OpenFolder"
        Me.Close()
    End Sub

    Private Sub Form_Input_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.Enter Then
            ' Enter takes the focused choice, and any focus other than chk_Select counts as
            ' "OpenFolder".
            If chk_Select.Focused Then
                SelectedInput = "Select"
            Else
                SelectedInput = "OpenFolder"
            End If

            Me.Close()
        End If
        If e.KeyCode = Keys.Escape Then
            SelectedInput = ""
            Me.Close()
        End If
    End Sub

End Class
