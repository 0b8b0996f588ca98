' Options window that stacks five collapsible group boxes and handles device settings over RS485:
' the device identifier, a timed multi-ID sequence, voice selection, serial numbers, and firmware
' upload from a HEX file, either on demand or automatically. Most setting changes are written
' straight away with Save_INI, but only while the global EventsAreEnabled flag is set. Timer1
' drives two pollers. One re-uploads the firmware when the file's timestamp moves forward past the
' stored baseline. The other watches for the end of the ID sequence. Closing the window only hides
' it, so the same instance and its state are reused.
Imports System.IO
Public Class Form_Options


    ''' <summary>
    ''' Full expanded height of each group box, filled by InitPanels; only indexes 1 to 5 are used,
    ''' keyed by the last digit of the box name.
    ''' </summary>
    Private PanelHeight(6) As Integer
    ''' <summary>
    ''' Lowest and highest non-zero values reported by SetProgressBarMinMax during one upload;
    ''' WriteFirmware resets them to the opposite extremes first.
    ''' </summary>
    Private ProgressBarMin As Integer
    Private ProgressBarMax As Integer
    ''' <summary>
    ''' Last seen write time of the firmware file; uploads happen only when the file becomes newer
    ''' than this baseline.
    ''' </summary>
    Private FirmwareFileDate_OLD As Date
    Private FirmwareFileDate_NEW As Date

    Private Sub Form_Options_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.Text = AppTitleAndVersion("") & " - Options"
        UpdateAllPanels()
        Opacity = 1
        ' Ticks cannot run until Load returns on the UI thread, so the timestamp baseline set on
        ' the next line is in place before the first automatic-upload check.
        Timer1.Start()
        InitializeTheFirmwareFileDateOLD()

    End Sub

    Private Sub Form_Options_Shown(sender As System.Object, e As System.EventArgs) Handles MyBase.Shown
        Me.BringToFront()
    End Sub

    ''' <summary>
    ''' Hiding and cancelling keeps the instance alive so it can be shown again with its settings;
    ''' only a Windows shutdown lets it really close.
    ''' </summary>
    Private Sub Form_Options_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Me.Hide()
        If e.CloseReason <> CloseReason.WindowsShutDown Then
            e.Cancel = True ' Do not close the form (leave it open but hidden)
        End If
    End Sub

    Private Sub Form_Options_LocationChanged(sender As System.Object, e As System.EventArgs) Handles Me.LocationChanged
        ' While EventsAreEnabled is off, moves made by the program itself are not stored or saved.
        If Not EventsAreEnabled Then Exit Sub
        FormOptions_PositionX = Location.X
        FormOptions_PositionY = Location.Y
        LimitFormPosition(Me)
        Save_INI()
    End Sub

#Region " Show / Hide - Options panels "

    ''' <summary>
    ''' Must run before the first UpdateAllPanels that expands a box, otherwise the stored height is
    ''' 0 and the box collapses to nothing.
    ''' </summary>
    Friend Sub InitPanels()
        PanelHeight(1) = GroupBox1.Height
        PanelHeight(2) = GroupBox2.Height
        PanelHeight(3) = GroupBox3.Height
        PanelHeight(4) = GroupBox4.Height
        PanelHeight(5) = GroupBox5.Height


    End Sub

    Private Sub GroupBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox1.Click, GroupBox2.Click, GroupBox3.Click, GroupBox4.Click, GroupBox5.Click
        Dim gbox As GroupBox = DirectCast(sender, GroupBox)
        ' Only clicks within the top 20 pixels, the caption strip, toggle the box, so clicks on
        ' its contents do nothing here.
        If gbox.PointToClient(MousePosition).Y > 20 Then Exit Sub
        ToggleGboxHeight(gbox)
        UpdateAllPanels()
    End Sub

    Private Sub ToggleGboxHeight(ByVal gbox As GroupBox)
        ' The index is the last character of the control name, e.g. "GroupBox3" gives 3, so names
        ' must end in a single digit from 1 to 5.
        Dim index As Integer = Val(gbox.Name.Substring(gbox.Name.Length - 1))
        ' A height of 26 is the collapsed state showing only the caption; anything taller counts
        ' as expanded. Visibility of children is left to SetGboxHeight, which UpdateAllPanels
        ' calls next.
        If gbox.Height > 26 Then
            gbox.Height = 26
        Else
            gbox.Height = PanelHeight(index)
        End If
    End Sub

    Private Sub SetGboxHeight(ByVal gbox As GroupBox)
        Dim index As Integer = Val(gbox.Name.Substring(gbox.Name.Length - 1))
        ' Normalises a box to exactly collapsed (26, children hidden) or exactly expanded (stored
        ' height, children shown).
        If gbox.Height <= 26 Then
            gbox.Height = 26
            SetChildControlsVisibility(gbox, False)
        Else
            gbox.Height = PanelHeight(index)
            SetChildControlsVisibility(gbox, True)
        End If
    End Sub

    Private Sub UpdateAllPanels()
        GroupBox3.Left = GroupBox1.Left
        GroupBox4.Left = GroupBox1.Left
        GroupBox5.Left = GroupBox1.Left

        SetGboxHeight(GroupBox1)
        SetGboxHeight(GroupBox2)
        SetGboxHeight(GroupBox3)
        SetGboxHeight(GroupBox4)
        SetGboxHeight(GroupBox5)

        ' Each box sits 6 pixels below the previous one, so collapsing one moves all boxes below
        ' it up.
        GroupBox2.Top = GroupBox1.Bottom + 6
        GroupBox3.Top = GroupBox2.Bottom + 6
        GroupBox4.Top = GroupBox3.Bottom + 6
        GroupBox5.Top = GroupBox4.Bottom + 6

        Dim yBorders As Integer = (Me.Size.Height - Me.ClientSize.Height)
        ' The form height is set from the client bottom of the last box plus the title and border
        ' size plus an 8-pixel margin, so the window shrinks and grows with the panels.
        Dim right_height As Integer = GroupBox5.Bottom + yBorders + 8
        Me.Width = GroupBox1.Width + 30
        Me.Height = right_height
    End Sub


    Private Sub SetChildControlsVisibility(ByVal ctrl As Control, ByVal visible As Boolean)
        Dim c As Control
        For Each c In ctrl.Controls
            c.Visible = visible
        Next
    End Sub

#End Region

#Region " Set ID, Clear, Standard Firmware "


    Private Sub NumericUpDown_Enable_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDown_Enable.ValueChanged, NumericUpDown_Address.ValueChanged, NumericUpDown_Identifier.ValueChanged
        If Not EventsAreEnabled Then Exit Sub
        Save_INI()
    End Sub

    Private Sub chk_SetID_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_SetID.Click
        TakeTypedNumbers(NumericUpDown_Enable, NumericUpDown_Address, NumericUpDown_Identifier)
        ' The three values are sent as they stand after TakeTypedNumbers, then the transfer lists
        ' are rebuilt from the main form's text lines.
        RS485_SetDeviceIdentifier(NumericUpDown_Enable.Value, NumericUpDown_Address.Value, NumericUpDown_Identifier.Value)
        RTB_Lines = Form1.RTB.Lines
        ReinitTransferLists(RTB_Lines)
        ' The check box acts as a push button, so it is cleared once the action is done.
        chk_SetID.Checked = False
    End Sub

    ''' <summary>
    ''' Under Mono a number typed into a box reaches its Value only when the box loses the focus,
    ''' so the numbers shown are taken into the values before these are read.
    ''' </summary>
    Private Sub TakeTypedNumbers(ByVal ParamArray boxes() As NumericUpDown)
        If Pribevel.OperatingSystemIsWindows Then Exit Sub
        Dim v As Decimal
        For Each b As NumericUpDown In boxes
            ' Typed values are clamped to the box range, e.g. 300 in a box with maximum 255
            ' becomes 255; text that does not parse leaves Value unchanged.
            If Decimal.TryParse(b.Text, v) Then b.Value = Math.Max(b.Minimum, Math.Min(b.Maximum, v))
        Next
    End Sub

#End Region

#Region " Set Multiple ID ( TMOT ) "


    Private Sub NumericUpDown_FirstID_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDown_FirstID.ValueChanged
        IDsettingFirstID = NumericUpDown_FirstID.Value
        If Not EventsAreEnabled Then Exit Sub
        Save_INI()
    End Sub
    Private Sub NumericUpDown_LastID_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDown_LastID.ValueChanged
        IDsettingLastID = NumericUpDown_LastID.Value
        If Not EventsAreEnabled Then Exit Sub
        Save_INI()
    End Sub

    Private Sub TrackBar_MagneticFieldVariations_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar_MagneticFieldVariations.ValueChanged
        IDsettingTolerance = TrackBar_MagneticFieldVariations.Value
        If Not EventsAreEnabled Then Exit Sub
        Save_INI()
    End Sub
    Private Sub CheckBox_IDsettingSequence_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_IDsettingSequence.Click
        ' The Checked state is set here by hand, so the check box toggles between starting and
        ' ending the sequence.
        If CheckBox_IDsettingSequence.Checked = False Then
            TakeTypedNumbers(NumericUpDown_FirstID, NumericUpDown_LastID)
            StartMultipleID_Sequence()
            CheckBox_IDsettingSequence.Checked = True
        Else
            EndMultipleID_Sequence()
            CheckBox_IDsettingSequence.Checked = False
        End If
    End Sub
    Private Sub Polling_ForEndMultipleIDSequence()
        ' Static counter that alternates the checked colour every 5 ticks (Orange at 5, OrangeRed
        ' at 10, then it restarts) while the sequence runs.
        Static count As Integer = 0
        If CheckBox_IDsettingSequence.Checked Then
            count = count + 1
            If count = 5 Then
                CheckBox_IDsettingSequence.FlatAppearance.CheckedBackColor = Color.Orange
            End If
            If count = 10 Then
                CheckBox_IDsettingSequence.FlatAppearance.CheckedBackColor = Color.OrangeRed
                count = 0
            End If
            ' If ID setting sequence is finished and CheckBox_IDsettingSequence is NOT stopped, then stop it
            If Waiting_MotorID_Status = Waiting_MotorID_States.EndOfSequence Then
                EndMultipleID_Sequence()
            End If
        End If
    End Sub

    Friend Sub FillVoiceList()
        TTS_InstalledVoiceNames_ToCombo(cmb_AudioLanguage)
    End Sub

    Private Sub cmb_AudioLanguage_DropDown(sender As Object, e As System.EventArgs) Handles cmb_AudioLanguage.DropDown
        ' The selected position is kept before the list is refilled and restored afterwards; a
        ' value of -1 leaves no selection.
        Dim i As Integer = GetVoiceIndex()
        FillVoiceList()
        cmb_AudioLanguage.SelectedIndex = i
    End Sub

    Private Sub cmb_AudioLanguage_DropDownClosed(sender As Object, e As System.EventArgs) Handles cmb_AudioLanguage.DropDownClosed
        SetVoice()
    End Sub

    Private Sub cmb_AudioLanguage_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmb_AudioLanguage.SelectedIndexChanged
        If Not EventsAreEnabled Then Exit Sub
        SetVoice()
    End Sub

    Friend Sub SetVoice()
        ' The voice is applied even while events are disabled; only the save is skipped.
        TTS_SetVoiceByIndex(GetVoiceIndex)
        If Not EventsAreEnabled Then Exit Sub
        Save_INI()
    End Sub

    Friend Sub SetVoiceIndex(ByVal index As Integer)
        Dim cnt As Integer = cmb_AudioLanguage.Items.Count
        If cnt = 0 Then Exit Sub
        ' Clamps to the list, e.g. with 5 voices an index of 9 selects 4 and -2 selects 0; an
        ' empty list leaves the selection untouched.
        If index < 0 Then index = 0
        If index > cnt - 1 Then index = cnt - 1
        cmb_AudioLanguage.SelectedIndex = index
    End Sub

    Friend Function GetVoiceIndex() As Integer
        Return cmb_AudioLanguage.SelectedIndex
    End Function


    Friend Sub SetSpeedAndVolume()
        ' Unlike SetVoice, nothing is applied to the speech engine while events are disabled.
        If Not EventsAreEnabled Then Exit Sub
        TTS_SetSpeedAndVolume(tbar_Speed.Value, tbar_Volume.Value)
        Save_INI()
    End Sub
    Private Sub tbar_Speed_ValueChanged(sender As Object, e As System.EventArgs) Handles tbar_Speed.ValueChanged
        SetSpeedAndVolume()
    End Sub
    Private Sub tbar_Volume_ValueChanged(sender As Object, e As System.EventArgs) Handles tbar_Volume.ValueChanged
        SetSpeedAndVolume()
    End Sub

    Private Sub chk_Browse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Browse.Click
        ' If the stored file has gone, a replacement is searched for first, so the dialog can open
        ' on the rediscovered file or folder.
        FindFirmwareFileIfChanged()
        BrowseFirmwareFileDialog()
        chk_Browse.Checked = False
        Save_INI()
    End Sub

    Private Sub FindFirmwareFileIfChanged()
        If Not File.Exists(FirmwareFilePathAndName) Then
            Dim Path As String = FindMaximumValidPath(FirmwareFilePathAndName)
            FirmwareFilePathAndName = FindFileHEX(Path)
            InitializeTheFirmwareFileDateOLD()
        End If
    End Sub

    ''' <summary>
    ''' Walks up the path one backslash at a time until an existing folder is found, e.g.
    ''' "C:\fw\old\x.hex" with only "C:\fw" existing returns "C:\fw\"; it returns "" when no
    ''' separator remains past the first character.
    ''' </summary>
    Private Function FindMaximumValidPath(ByVal Path As String) As String
        Do
            If Directory.Exists(Path) Then Return Path & "\"
            Dim N As Integer = Path.LastIndexOf("\")
            If N <= 0 Then Return ""
            Path = Path.Substring(0, N)
        Loop
    End Function

    Private Function FindFileHEX(ByVal Path As String) As String
        Dim fileNames As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
        Dim patterns() As String = {"Tmot*.hex"}
        Try
            ' Every subfolder is searched, and a result is returned only when exactly one file
            ' matches; no match, several matches or any exception gives "".
            fileNames = My.Computer.FileSystem.GetFiles(Path, FileIO.SearchOption.SearchAllSubDirectories, patterns)
            If fileNames.Count = 1 Then Return fileNames(0)
        Catch
        End Try
        Return ""
    End Function

    Private Sub BrowseFirmwareFileDialog()
        Dim DialogOpenFile As New OpenFileDialog
        ' GetDirectoryName can throw on a malformed stored path, in which case the dialog keeps
        ' its default folder.
        Try : DialogOpenFile.InitialDirectory = Path.GetDirectoryName(FirmwareFilePathAndName) : Catch : End Try
        DialogOpenFile.FileName = Path.GetFileName(FirmwareFilePathAndName)

        DialogOpenFile.AutoUpgradeEnabled = True
        DialogOpenFile.Title = "Load file"
        DialogOpenFile.ValidateNames = False
        DialogOpenFile.Multiselect = True
        DialogOpenFile.Filter = "All files (*.*)|*.*"
        DialogOpenFile.DefaultExt = ""

        ' SendKeys only queues the keys, so they are handled after ShowDialog opens the dialog.
        ' They move the focus back twice, type the current file name, tab forward twice, then
        ' press Home and End.
        System.Windows.Forms.SendKeys.Send("+{TAB}+{TAB}" & SendKeysText(DialogOpenFile.FileName) & "{TAB}{TAB}")
        System.Windows.Forms.SendKeys.Send("{HOME}{END}")

        ' Se premuto OK salva il Path e il file scelti 
        If DialogOpenFile.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' With Multiselect on, FileName holds the first selected file only.
            FirmwareFilePathAndName = DialogOpenFile.FileName
            InitializeTheFirmwareFileDateOLD()
        End If
    End Sub

    Private Sub chk_WriteFirmware_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_WriteFirmware.Click
        If Not System.IO.File.Exists(FirmwareFilePathAndName) Then
            MessageBox.Show("The firmware HEX file was not found." & vbCrLf & vbCrLf & FirmwareFilePathAndName, "Message from TelreMex", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            WriteFirmware()
            ' The timestamp baseline is reset after a manual write, so the automatic poller does
            ' not upload the same file again.
            InitializeTheFirmwareFileDateOLD()
        End If
        chk_WriteFirmware.Checked = False
    End Sub

    Private Sub WriteFirmware()
        ' The page time comes from the speed track bar, from 16 ms at position 1 down to 1 ms at
        ' position 5.
        FirmwareUploader.PageWritingTimeMS = MillisecFromTrackBarSpeedValue()
        Dim OldGroupBoxColor As Color = GroupBox3.BackColor
        Dim OldCheckBoxColor As Color = chk_WriteFirmware.BackColor
        Dim Connected As Boolean
        Dim Label_CheckBoxContent As String = chk_WriteFirmware.Text
        chk_WriteFirmware.Text = "WRITING FIRMWARE"
        GroupBox3.BackColor = Color.Orange
        chk_WriteFirmware.BackColor = Color.Red
        chk_WriteFirmware.ForeColor = Color.White
        ' Update forces a repaint now, because the upload below runs on the UI thread and no
        ' painting happens until it finishes.
        chk_WriteFirmware.Update()

        ' Opposite extremes, so the first value passed to SetProgressBarMinMax becomes both the
        ' minimum and the maximum.
        ProgressBarMin = Integer.MaxValue
        ProgressBarMax = Integer.MinValue

        ' Write protection is lifted and the reset is sent before the port is reopened at the
        ' uploader's baud rate.
        RS485_WriteProtectOFF()
        RS485_ResetMicro()
        ' The connection flag is turned off for the upload and then restored to what it was, and
        ' Form1 is refreshed each time.
        Connected = ConnectionEnabled
        ConnectionEnabled = False
        Form1.UpdateConnectionState()
        COM_Open(Form1.cmb_ComPort.Text, FirmwareUploader.UploadBaudRate)
        FirmwareUploader.FirmwareUpload()
        COM_Close()
        ConnectionEnabled = Connected
        Form1.UpdateConnectionState()

        ProgressBar1.Value = 0
        chk_WriteFirmware.Text = Label_CheckBoxContent
        chk_WriteFirmware.ForeColor = Color.Black
        chk_WriteFirmware.BackColor = OldCheckBoxColor
        GroupBox3.BackColor = OldGroupBoxColor
        chk_WriteFirmware.Checked = False
        My.Computer.Audio.Play(My.Resources.success, AudioPlayMode.Background)
    End Sub

    Private Sub chk_SendResetCommand_Click(sender As System.Object, e As System.EventArgs) Handles chk_SendResetCommand.Click
        Dim OldColor As Color = chk_SendResetCommand.BackColor
        chk_SendResetCommand.BackColor = Color.Orange
        RS485_WriteProtectOFF()
        RS485_ResetMicro()
        ' Write protection is lifted only for the reset command and restored straight after.
        RS485_WriteProtectON()
        chk_SendResetCommand.Checked = False
        chk_SendResetCommand.BackColor = OldColor
    End Sub

    Friend Sub WriteLineToTextBox(ByVal line As String)
        TextBox1.Text &= line & vbCrLf
        ' Putting the caret two characters from the end places it before the trailing CrLf, so
        ' ScrollToCaret shows the last written line.
        TextBox1.SelectionStart = TextBox1.Text.Length - 2
        TextBox1.ScrollToCaret()
    End Sub

    Private Function MillisecFromTrackBarSpeedValue() As Integer
        ' Each step halves the time: 1 gives 16, 2 gives 8, 3 gives 4, 4 gives 2, 5 gives 1.
        Select Case TrackBar_Speed.Value
            Case 1 : Return 16
            Case 2 : Return 8
            Case 3 : Return 4
            Case 4 : Return 2
            Case 5 : Return 1
        End Select
    End Function

    Private Sub TrackBar_Speed_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar_Speed.ValueChanged
        TrackBar_Speed.Text = MillisecFromTrackBarSpeedValue.ToString & " mS"
        If Not EventsAreEnabled Then Exit Sub
        Save_INI()
    End Sub

    Friend Sub SetProgressBarMinMax(ByVal n As Integer)
        ' Zero values are ignored and do not widen the range.
        If n = 0 Then Exit Sub
        If n > ProgressBarMax Then ProgressBarMax = n
        If n < ProgressBarMin Then ProgressBarMin = n
    End Sub

    Friend Sub SetProgressBar(ByVal i As Integer)
        ' Percentage of the range width, with the result clamped to 0 to 100. E.g. min 100, max
        ' 300 and i = 150 gives 150*100\200 = 75.
        Dim n As Integer = i * 100 \ (ProgressBarMax - ProgressBarMin)
        If n > 100 Then n = 100
        If n < 0 Then n = 0
        ProgressBar1.Value = n
    End Sub

#End Region

#Region " Timer 1 Tick "

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Polling_ForAutomaticFirmwareUpload()
        Polling_ForEndMultipleIDSequence()
    End Sub

#End Region

#Region " Automatic Firmware Upload "

    Private Sub Polling_ForAutomaticFirmwareUpload()
        ' The poller runs only with automatic update checked, the form visible and GroupBox3
        ' expanded (collapsed height is 26).
        If chk_AutomaticUpdate.Checked AndAlso Me.Visible And GroupBox3.Height > 50 Then
            If FirmwareFileDateIsChanged() Then
                WriteFirmware()
            End If
        End If
    End Sub

    Private Function FirmwareFileDateIsChanged() As Boolean
        ' A missing file returns False and leaves the baseline untouched, so the check resumes
        ' once the file reappears.
        If Not File.Exists(FirmwareFilePathAndName) Then Return False
        FirmwareFileDate_NEW = FileDateTime(FirmwareFilePathAndName)
        ' Only a newer timestamp counts as a change. Because the baseline is then overwritten,
        ' each new save triggers one upload, and an older file does not trigger one.
        If FirmwareFileDate_NEW > FirmwareFileDate_OLD Then
            FirmwareFileDateIsChanged = True
        Else
            FirmwareFileDateIsChanged = False
        End If
        FirmwareFileDate_OLD = FirmwareFileDate_NEW
    End Function

    ''' <summary>
    ''' Takes the current file time as the baseline without uploading, so an existing file is not
    ''' written just because it was loaded or chosen.
    ''' </summary>
    Private Sub InitializeTheFirmwareFileDateOLD()
        If Not File.Exists(FirmwareFilePathAndName) Then Exit Sub
        FirmwareFileDate_NEW = FileDateTime(FirmwareFilePathAndName)
        FirmwareFileDate_OLD = FirmwareFileDate_NEW
    End Sub

#End Region

#Region " Serial Number ( TMOT ) "


    Private Sub chk_WriteSerialNumber_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_WriteSerialNumber.Click
        Dim OldColor As Color = chk_WriteSerialNumber.BackColor

        chk_WriteSerialNumber.BackColor = Color.Orange
        RS485_WriteProtectOFF()
        RS485_WriteSerialNumber(NumericUpDown_SerialNumber.Value, txt_SerialNumberPassword.Text)
        RS485_WriteProtectON()
        ' The number is advanced after each write, so the next device receives the next serial
        ' number.
        NumericUpDown_SerialNumber.Value += 1
        Threading.Thread.Sleep(300)

        My.Computer.Audio.Play(My.Resources.success, AudioPlayMode.Background)

        chk_WriteSerialNumber.Checked = False
        chk_WriteSerialNumber.BackColor = OldColor

    End Sub

#End Region
End Class
