''' <summary>
''' The commands editor. It reads its lines the way TransferFunctions parses them, colors each
''' line by what the parser will do with it, and keeps its own history of the text for Ctrl+Z.
''' A comment starts with ' and goes to the end of the line.
''' </summary>
Public Class MyRichTextBox
    Inherits RichTextBox

    Friend CommentColor As Color = Color.ForestGreen
    Friend SettingsColor As Color = Color.DarkViolet
    Friend TransferColor As Color = Color.MediumBlue
    Friend InvalidColor As Color = Color.Red

    Private History As New List(Of String)
    Private OldText As String = ""
    Private Coloring As Boolean
    Private Undoing As Boolean
    Private m_PaintEventEnabled As Boolean = True

    ''' <summary>
    ''' While False the editor does not paint, so a load does not show each step.
    ''' </summary>
    Friend Property PaintEventEnabled As Boolean
        Get
            Return m_PaintEventEnabled
        End Get
        Set(value As Boolean)
            m_PaintEventEnabled = value
            If value Then Invalidate()
        End Set
    End Property

    Protected Overrides Sub WndProc(ByRef m As Message)
        Const WM_PAINT As Integer = &HF
        If m.Msg = WM_PAINT And Not m_PaintEventEnabled Then
            m.Result = IntPtr.Zero
            Exit Sub
        End If
        MyBase.WndProc(m)
    End Sub

#Region " Reading the lines "

    Friend Sub RemoveComments(ByRef s As String)
        Dim n As Integer = s.IndexOf("'"c)
        If n >= 0 Then s = s.Substring(0, n)
        s = s.TrimEnd
    End Sub

    ''' <summary>
    ''' Comment removed, lower case, blanks folded, split on blanks except inside double quotes,
    ''' so baudrates "1m 500k" gives two tokens. A line with nothing left gives no token.
    ''' </summary>
    Friend Function Tokenize(ByVal line As String) As String()
        RemoveComments(line)
        line = ReplaceMultipleSpacesAndTabAndTrim(line).ToLower
        If line = "" Then Return New String() {}
        Dim tokens As New List(Of String)
        Dim token As String = ""
        Dim quoted As Boolean = False
        For Each c As Char In line
            If c = """"c Then
                quoted = Not quoted
            ElseIf c = " "c And Not quoted Then
                tokens.Add(token)
                token = ""
            Else
                token &= c
            End If
        Next
        tokens.Add(token)
        Return tokens.ToArray
    End Function

    ''' <summary>
    ''' The color of a line, by the same rules that ReinitTransferLists applies to it.
    ''' </summary>
    Friend Function LineColor(ByVal line As String) As Color
        Dim lx() As String = Tokenize(line)
        Dim valid As Boolean = False
        Dim settings As Boolean = True
        Select Case lx.Length
            Case 0 : Return CommentColor
            Case 1
                valid = (lx(0) = "disablereturnpackets" Or lx(0) = "end")
            Case 2
                Select Case lx(0)
                    Case "baudrates" : valid = ValidLine_BaudRates(lx)
                    Case "baudrateregister" : valid = ValidLine_BaudRateRegister(lx)
                    Case "looptimemillisec" : valid = IsNumeric(lx(1)) AndAlso ValidLoopTimeMillisec(lx(1))
                    Case "sectionselectorslot" : valid = ValidLine_SectionSelectionSlot(lx)
                    Case "section" : valid = IsNumeric(lx(1))
                End Select
            Case 3
                Select Case lx(0)
                    Case "stepsperunit", "stepsperdegree", "stepspermm", "mirror"
                        valid = IsNumeric(lx(1)) AndAlso IsNumeric(lx(2)) AndAlso Val(lx(1)) >= 0 AndAlso Val(lx(1)) <= 255
                    Case "action" : valid = ValidLine_Action(lx) : settings = False
                    Case "sync"
                        valid = ValidLine_Sync(lx) : settings = False
                        If valid Then SyncLineEncountered()
                End Select
            Case 4
                Select Case lx(0)
                    Case "stepsperunit", "stepsperdegree", "stepspermm"
                        valid = IsNumeric(lx(1)) AndAlso IsNumeric(lx(2)) AndAlso IsNumeric(lx(3)) AndAlso Val(lx(1)) >= 0 AndAlso Val(lx(1)) <= 255
                    Case "fps" : valid = lx(1) = "to" And lx(2) = "slot" And IsNumeric(lx(3)) AndAlso ValidSlotNumbers(lx(3))
                    Case "slot" : valid = IsNumeric(lx(1)) And lx(2) = "to" And lx(3) = "enable" AndAlso ValidSlotNumbers(lx(1))
                End Select
            Case 5, 6, 7
                settings = False
                Select Case lx(0)
                    Case "dxp1" : valid = If(lx.Length = 5, ValidLine_SerialToBuffer(lx), ValidLine_SerialToSlot(lx))
                    Case "buffer" : valid = lx.Length < 7 AndAlso ValidLine_BufferToSlot(lx)
                    Case "slot" : valid = lx.Length > 5 AndAlso ValidLine_SlotToSerial(lx)
                    Case Else : valid = lx.Length < 7 AndAlso ValidLine_ImmediateToSerial(lx)
                End Select
        End Select
        If Not valid Then Return InvalidColor
        Return If(settings, SettingsColor, TransferColor)
    End Function

#End Region

#Region " Coloring, history and count "

    Friend Sub InitProps()
        DetectUrls = False
        WordWrap = False
        AcceptsTab = True
        Coloring = True
        SelectAll()
        SelectionColor = ForeColor
        SelectionFont = Font
        Me.Select(0, 0)
        Coloring = False
        OldText = Text
    End Sub

    ''' <summary>
    ''' Each line gets the color of its kind; its comment part is always CommentColor. The caret
    ''' and selection are kept.
    ''' </summary>
    Friend Sub ColorAllLines()
        Dim selStart As Integer = SelectionStart
        Dim selLength As Integer = SelectionLength
        Dim start As Integer = 0
        Coloring = True
        For Each l As String In Lines
            Me.Select(start, l.Length)
            SelectionColor = LineColor(l)
            Dim n As Integer = l.IndexOf("'"c)
            If n >= 0 Then
                Me.Select(start + n, l.Length - n)
                SelectionColor = CommentColor
            End If
            start += l.Length + 1
        Next
        Me.Select(selStart, selLength)
        Coloring = False
    End Sub

    Friend Sub Undo_Clear()
        ClearUndo()
    End Sub

    Friend Sub History_Clear()
        History.Clear()
        OldText = Text
    End Sub

    Friend Sub ShowLinesCount()
        Form1.lbl_LinesCount.Text = Lines.Length.ToString & " lines"
    End Sub

    ''' <summary>
    ''' An edit by the user recolors the text, updates the count and takes effect at once: the
    ''' transfer list is rebuilt from the new lines.
    ''' </summary>
    Protected Overrides Sub OnTextChanged(e As EventArgs)
        If Not (Coloring Or Not PaintEventEnabled Or Text = OldText) Then
            If Not Undoing Then History.Add(OldText)
            TextTakesEffect()
        End If
        ' Raised after the new lines are parsed, so the event sees their settings.
        MyBase.OnTextChanged(e)
    End Sub

    ''' <summary>
    ''' Ctrl+Z goes back one step in the history of the text.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        If e.Control And e.KeyCode = Keys.Z Then
            e.Handled = True
            e.SuppressKeyPress = True
            If History.Count = 0 Then Exit Sub
            Dim t As String = History(History.Count - 1)
            History.RemoveAt(History.Count - 1)
            ' OnTextChanged makes the text take effect before the event, without a new step.
            Undoing = True
            Text = t
            Undoing = False
            Exit Sub
        End If
        MyBase.OnKeyDown(e)
    End Sub

    Private Sub TextTakesEffect()
        OldText = Text
        ColorAllLines()
        ShowLinesCount()
        RTB_Lines = Lines
        ReinitTransferLists(RTB_Lines)
    End Sub

#End Region

End Class
