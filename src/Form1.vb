Imports System.IO
Imports System.IO.Ports

''' <summary>
''' The main window: the commands text, the connection to the motor bus and the tools.
''' </summary>
Public Class Form1

    Private ReadOnly UsualBaudRates() As Integer = {9600, 19200, 38400, 57600, 115200, 250000, 500000, 1000000}

    Private Sub Form1_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.Text = AppTitleAndVersion("")
        FilesPath = Pribevel.PlatformAdjustedFileName(Application.StartupPath & "\Files", "")
        Form_Options.InitPanels()
        Form_Options.FillVoiceList()
        ' "No voice" until the settings file says otherwise.
        Form_Options.SetVoiceIndex(0)
        Load_INI()
        ' Form_Input keeps its loaded position until it is shown and moved.
        Form_Input.FormInputLocation = Form_Input.Location
        LoadFile()
        RTB_Lines = RTB.Lines
        ReinitTransferLists(RTB_Lines)
        FillComSpeeds()
        EventsAreEnabled = True
        Form_Options.SetVoice()
        Form_Options.SetSpeedAndVolume()
        If FormOptions_VisibleAtStart Then ShowOptions()
        UpdateConnectionState()
        FastTimer_Start()
        Timer1.Start()
    End Sub

    Private Sub Form1_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        If Not FileExists(CommandsFileName) Then AskForCommandsFile()
    End Sub

    Private Sub Form1_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Timer1.Stop()
        ' The commands file first: it gives a new text its name, which the settings then keep.
        SaveCommandsFile()
        Save_INI()
        FastTimer_Stop()
        COM_Close()
        CloseAllSpeechObjects()
    End Sub

    ''' <summary>
    ''' Shown when no commands file is found: SELECT loads one, OPEN DOCS FOLDER shows the Docs
    ''' folder beside the program, Escape does nothing.
    ''' </summary>
    Friend Sub AskForCommandsFile()
        Form_Input.Prompt = "No commands file was found."
        Form_Input.ShowDialog(Me)
        ' Under Mono a dialog that hides instead of closing leaves the other windows disabled.
        For Each f As Form In Application.OpenForms : f.Enabled = True : Next
        Select Case Form_Input.SelectedInput
            Case "Select" : LoadCommandsFile()
            Case "OpenFolder"
                Dim docs As String = Pribevel.PlatformAdjustedFileName(Application.StartupPath & "\Docs", "")
                If Pribevel.OperatingSystemIsWindows Then Process.Start(docs) Else Process.Start("xdg-open", docs)
        End Select
    End Sub

    Private Sub LoadCommandsFile()
        LoadFileDialog()
        LoadFile()
        RTB_Lines = RTB.Lines
        ReinitTransferLists(RTB_Lines)
        FillComSpeeds()
    End Sub

    Friend Sub ShowHideTextAndTools()
        GroupBox1.Text = Path.GetFileNameWithoutExtension(CommandsFileName)
        Me.Text = AppTitleAndVersion("") & " - " & GroupBox1.Text
        RTB.ShowLinesCount()
    End Sub

    Private Sub chk_Load_Click(sender As Object, e As System.EventArgs) Handles chk_Load.Click
        ' The text being left is saved before another file is loaded.
        If FileExists(CommandsFileName) Then SaveCommandsFile()
        LoadCommandsFile()
    End Sub

    Private Sub chk_SaveAs_Click(sender As Object, e As System.EventArgs) Handles chk_SaveAs.Click
        TextSaveAs()
    End Sub

    Private Sub chk_Options_Click(sender As Object, e As System.EventArgs) Handles chk_Options.Click
        ShowOptions()
    End Sub

    Private Sub ShowOptions()
        If FormOptions_PositionX <> 0 Or FormOptions_PositionY <> 0 Then Form_Options.Location = New Point(FormOptions_PositionX, FormOptions_PositionY)
        Form_Options.Show()
        Form_Options.BringToFront()
    End Sub

    Private Sub tkbar_Zoom_ValueChanged(sender As Object, e As System.EventArgs) Handles tkbar_Zoom.ValueChanged
        ' Mono's RichTextBox only stores ZoomFactor: there the font size follows it, and the text
        ' gets its colors again, which the new font drops.
        If Not Pribevel.OperatingSystemIsWindows Then
            RTB.Font = New Font(RTB.Font.FontFamily, RTB.Font.Size * tkbar_Zoom.Value / 100.0F / RTB.ZoomFactor, RTB.Font.Style)
            RTB.ColorAllLines()
        End If
        RTB.ZoomFactor = tkbar_Zoom.Value / 100.0F
        If EventsAreEnabled Then Save_INI()
    End Sub

    Private Sub tkbar_Transparency_ValueChanged(sender As Object, e As System.EventArgs) Handles tkbar_Transparency.ValueChanged
        Me.Opacity = 1 - tkbar_Transparency.Value / 100
        If EventsAreEnabled Then Save_INI()
    End Sub

#Region " Connection "

    Private Sub chk_Connect_Click(sender As Object, e As System.EventArgs) Handles chk_Connect.Click
        ConnectionEnabled = Not ConnectionEnabled
        UpdateConnectionState()
        Save_INI()
    End Sub

    ''' <summary>
    ''' Connected: the port is opened at the chosen speed and the fast thread exchanges the
    ''' transfer list. Not connected: the thread is stopped and the port closed, so that others
    ''' (the firmware upload) have it to themselves. OpenPort False only shows a lost port.
    ''' </summary>
    Friend Sub UpdateConnectionState(Optional ByVal OpenPort As Boolean = True)
        If ConnectionEnabled Then
            If OpenPort And Not COM_IsOpened() Then COM_Open(cmb_ComPort.Text, StringToInt32(cmb_ComSpeed.Text))
            FastTimer_Start()
        Else
            FastTimer_Stop()
            COM_Close()
        End If
        chk_Connect.Checked = ConnectionEnabled And COM_IsOpened()
        chk_Connect.Text = If(chk_Connect.Checked, "CONNECTED", If(ConnectionEnabled, "NO PORT", "CONNECT"))
    End Sub

    ''' <summary>
    ''' The speeds of a "baudrates" line when the text has one, else the usual ones.
    ''' </summary>
    Private Sub FillComSpeeds()
        Dim s As String = cmb_ComSpeed.Text
        Dim rates() As Integer = If(BaudRates.Length > 0, BaudRates, UsualBaudRates)
        cmb_ComSpeed.Items.Clear()
        For Each r As Integer In rates
            cmb_ComSpeed.Items.Add(r.ToString)
        Next
        cmb_ComSpeed.Text = s
    End Sub

    Private Sub RTB_TextChanged(sender As Object, e As System.EventArgs) Handles RTB.TextChanged
        If EventsAreEnabled Then FillComSpeeds()
    End Sub

    ''' <summary>
    ''' While connected, a new speed is first written to the "baudrateregister" register of every
    ''' motor, as its position in the "baudrates" list, then the port is reopened at that speed.
    ''' </summary>
    Private Sub cmb_ComSpeed_SelectionChangeCommitted(sender As Object, e As System.EventArgs) Handles cmb_ComSpeed.SelectionChangeCommitted
        Dim speed As String = cmb_ComSpeed.SelectedItem.ToString
        If ConnectionEnabled Then
            Dim index As Integer = Array.IndexOf(BaudRates, StringToInt32(speed))
            If index >= 0 And BaudRateRegisterIndex >= 0 And COM_IsOpened() Then
                RS485_BroadcastSingleByte(BaudRateRegisterIndex, index)
                Threading.Thread.Sleep(50)
            End If
            FastTimer_Stop()
            COM_Close()
            cmb_ComSpeed.Text = speed
            UpdateConnectionState()
        End If
        Save_INI()
    End Sub

    Private Sub cmb_ComPort_SelectionChangeCommitted(sender As Object, e As System.EventArgs) Handles cmb_ComPort.SelectionChangeCommitted
        cmb_ComPort.Text = cmb_ComPort.SelectedItem.ToString
        If ConnectionEnabled Then
            FastTimer_Stop()
            COM_Close()
            UpdateConnectionState()
        End If
        Save_INI()
    End Sub

    Private Sub chk_Reconnect_CheckedChanged(sender As Object, e As System.EventArgs) Handles chk_Reconnect.CheckedChanged, chk_ScanPorts.CheckedChanged
        If EventsAreEnabled Then Save_INI()
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As System.EventArgs) Handles Timer1.Tick
        Statistics_Update()
        lbl_Statistics.Text = "FPS " & Stat_FPS.ToString("0") & "   Working " & New String("|"c, CInt(Stat_Working))
        UpdateSectionSelector()
        If SlotForFPS > 0 Then Slots.WriteSlot(SlotForFPS, CSng(Stat_FPS))
        ' A "slot N to enable" line lets another program turn the exchange on (not 0) and off (0).
        If SlotToEnable > 0 AndAlso (Slots.ReadSlot_NoNan(SlotToEnable) <> 0) <> ConnectionEnabled Then
            ConnectionEnabled = Not ConnectionEnabled
            UpdateConnectionState()
        End If
        If chk_ScanPorts.Checked Then
            Dim ports() As String = SerialPort.GetPortNames()
            If Not ports.SequenceEqual(cmb_ComPort.Items.Cast(Of String)) Then
                Dim s As String = cmb_ComPort.Text
                cmb_ComPort.Items.Clear()
                cmb_ComPort.Items.AddRange(ports)
                cmb_ComPort.Text = s
            End If
        End If
        ' A lost port is opened again with Reconnect, else the button shows that it is lost.
        If ConnectionEnabled And Not COM_IsOpened() And (chk_Reconnect.Checked Or chk_Connect.Checked) Then UpdateConnectionState(chk_Reconnect.Checked)
    End Sub

#End Region

End Class
