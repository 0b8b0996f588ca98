' Keeps the application's settings and command text on disk and keeps forms on screen. Save_INI
' writes padded name=value lines from the forms' controls and module fields to a temporary file,
' then copies it over the settings file in the startup folder. Load_INI reads that file line by
' line, splits each line with ExtractParamName, dispatches on the name, and finally pulls Form1
' back onto the screens. The editor text in Form1.RTB is written by SaveCommandsFile and
' TextSaveAs and read by LoadFile, which first resolves CommandsFileName by searching the Files
' folder under the startup path. Module fields such as CommandsFileName, FilesPath,
' ConnectionEnabled and ScreenBounds are shared state, so the values saved are the ones last
' loaded or set elsewhere.
Option Explicit On
Option Strict On

Imports System.IO

Module Module_SaveLoad
    Friend EventsAreEnabled As Boolean
#Region "App properties to save and load"
    ''' <summary>
    ''' Load_INI fills these three fields instead of moving Form_Options. Save_INI writes the form's
    ''' live visibility and location, not these fields.
    ''' </summary>
    Friend FormOptions_VisibleAtStart As Boolean
    Friend FormOptions_PositionX As Integer
    Friend FormOptions_PositionY As Integer
    ''' <summary>
    ''' Stored as the raw text after "=", so ExtractParamName trims any leading or trailing spaces
    ''' on load.
    ''' </summary>
    Friend FirmwareFilePathAndName As String = ""
    ''' <summary>
    ''' Saved through Boolean.ToString and restored only on an exact "True" match, so any other text
    ''' reads as False.
    ''' </summary>
    Friend ConnectionEnabled As Boolean
#End Region
    ''' <summary>
    ''' This culture formats values in the Double overload of TabString. Loading ignores it, because
    ''' Val reads only "." as the decimal separator.
    ''' </summary>
    Friend GCI As Globalization.CultureInfo

    Friend Function AppTitleAndVersion(Optional ByVal Title As String = "") As String
        If Title = "" Then
            Title = Replace(My.Application.Info.AssemblyName, "_", " ")
        End If
        Dim s As String() = Split(My.Application.Info.Version.ToString, ".")
        Dim t As String = Title & " - V" & s(0) & "." & s(1)
        If s(2) <> "0" Then
            t += "." & s(2)
        End If
        If s(3) <> "0" Then
            t += "." & s(3)
        End If
        Return t
    End Function
    Friend Function ReplaceMultipleSpacesAndTabAndTrim(ByVal s As String) As String

        ' Tabs become spaces first so that the loop collapses mixed runs too. For example, "a" +
        ' tab + two spaces + "b" becomes "a   b", then "a b".
        s = s.Replace(vbTab, " ")
        Do While s.Contains("  ")
            s = s.Replace("  ", " ")
        Loop
        Return s.Trim
    End Function
    ' ========================================================================================
    '   FOLDERS AND FILES MANAGE
    ' ========================================================================================
#Region "Files etc..."
    ' Get extension from file name (ME.Extension does not show extension)
    Public Function GetExtension(ByVal str As String) As String
        ' If anything here throws, execution resumes and the function returns Nothing instead of
        ' an extension.
        On Error Resume Next
        ' The result keeps the dot and is lowercased, so "Data.TXT" gives ".txt".
        GetExtension = LCase(System.IO.Path.GetExtension(str))
    End Function
    ' Remove extension from file name
    Public Function RemoveExtension(ByVal str As String) As String
        On Error Resume Next
        ' The path is rebuilt from its directory and base name with a backslash, then passed
        ' through PlatformAdjustedFileName with an empty second argument. For example,
        ' "C:\a\b.txt" is rebuilt as "C:\a\b" before adjustment.
        RemoveExtension = Pribevel.PlatformAdjustedFileName(System.IO.Path.GetDirectoryName(str) & "\" &
                                                   System.IO.Path.GetFileNameWithoutExtension(str), "")
    End Function
    ' See if a File Exists 
    Public Function FileExists(ByVal fileName As String) As Boolean
        FileExists = My.Computer.FileSystem.FileExists(fileName)
    End Function
    ' See if a folder Exists
    Public Function FolderExists(ByVal FolderName As String) As Boolean
        ' Names shorter than two characters, including "", are reported missing without any disk
        ' check.
        If FolderName.Length < 2 Then Return False
        ' On other systems the name is checked as given, with no lowercasing and no drive
        ' shortcut.
        If Not Pribevel.OperatingSystemIsWindows Then Return My.Computer.FileSystem.DirectoryExists(FolderName)
        FolderName = LCase(FolderName)
        Select Case FolderName
            ' Drive roots a:\ through k:\ are reported present without touching the disk.
            ' Lowercasing above lets "C:\" match here.
            Case "a:\", "b:\", "c:\", "d:\", "e:\", "f:\", "g:\", "h:\", "i:\", "j:\", "k:\" : Return True
        End Select

        Return My.Computer.FileSystem.DirectoryExists(FolderName)
    End Function
#End Region

    ' ========================================================================================
    '   LIMIT / ENSURE FORM VISIBLE ON SCREEN
    ' ========================================================================================
#Region "Ensure form visible and limit window size"
    ' ===================================================
    ' Ensure forms visible on the screen
    ' ===================================================
    Friend Sub LimitFormPosition(ByVal f As Form)
        ' Minimized and maximized forms are left as they are; only a Normal window is moved or
        ' resized.
        If f.WindowState <> FormWindowState.Normal Then Exit Sub
        ' The screen union is refreshed before each clamp, because both Ensure methods read
        ' ScreenBounds.
        GetMaxScreenBounds()
        EnsureFormVisible(f)
    End Sub
    Friend Sub LimitFormPosition_CompletelyVisible(ByVal f As Form)
        If f.WindowState <> FormWindowState.Normal Then Exit Sub
        GetMaxScreenBounds()
        EnsureFormCompletelyVisible(f)
    End Sub
    ''' <summary>
    ''' Bounding rectangle of all screens' working areas, shared by the Ensure methods.
    ''' EnsureFormCompletelyVisible is Friend, so calling it directly uses whatever union was last
    ''' computed.
    ''' </summary>
    Dim ScreenBounds As Rectangle
    Private Sub GetMaxScreenBounds()
        For Each scr As Screen In Screen.AllScreens
            ' Each working area is merged into the running rectangle, so gaps between monitors
            ' count as inside the bounds.
            ScreenBounds = Rectangle.Union(ScreenBounds, scr.WorkingArea)
        Next
    End Sub
    ''' <summary>
    ''' Size is clamped before position, so the right and bottom limits can always be met. For
    ''' example, with bounds 0 to 1920, an 800-wide form at Left 1500 moves to Left 1120, and the
    ''' Max step keeps it there.
    ''' </summary>
    Friend Sub EnsureFormCompletelyVisible(ByVal frm As Form)
        With frm
            .Width = Math.Min(.Width, ScreenBounds.Width)
            .Height = Math.Min(.Height, ScreenBounds.Height)
            .Width = Math.Max(.Width, 32)
            .Height = Math.Max(.Height, 24)
            .Left = Math.Min(.Left, ScreenBounds.Right - .Width)
            .Top = Math.Min(.Top, ScreenBounds.Bottom - .Height)
            .Left = Math.Max(.Left, ScreenBounds.Left)
            .Top = Math.Max(.Top, ScreenBounds.Top)
        End With
    End Sub
    ''' <summary>
    ''' Only part of the form is kept on screen: at least 200 pixels across and a strip at the top.
    ''' With bounds 0 to 1920 and width 800, Left 1900 becomes 1720, and Left -900 becomes -600,
    ''' since 0 + 200 - 800 = -600. Either way, 200 pixels stay visible.
    ''' </summary>
    Private Sub EnsureFormVisible(ByVal frm As Form)
        With frm
            .Width = Math.Min(.Width, ScreenBounds.Width)
            .Height = Math.Min(.Height, ScreenBounds.Height)
            .Width = Math.Max(.Width, 32)
            .Height = Math.Max(.Height, 24)
            .Left = Math.Min(.Left, ScreenBounds.Right - 200)
            .Top = Math.Min(.Top, ScreenBounds.Bottom - 150)
            .Left = Math.Max(.Left, ScreenBounds.Left + 200 - .Width)
            ' Top is never above the screens, so the title bar stays reachable, and the bottom
            ' limit keeps at least 150 pixels showing.
            .Top = Math.Max(.Top, ScreenBounds.Top)
        End With
    End Sub
    ''' <summary>
    ''' For a minimized or maximized form, RestoreBounds gives the Normal-state rectangle. Saving
    ''' that keeps the window's restored size instead of the full-screen size.
    ''' </summary>
    Friend Function GetFormRectangle(ByVal frm As Form) As Rectangle
        If frm.WindowState = FormWindowState.Normal Then
            Return frm.Bounds
        Else
            Return frm.RestoreBounds
        End If
    End Function
#End Region
    ' ========================================================================================
    '   STRING CODE and DECODE
    ' ========================================================================================
#Region "Load / Save properties file"
    ''' <summary>
    ''' The name is padded so values line up after 22 columns. "Zoom" gets "=" plus 18 spaces, and
    ''' names of 22 or more characters get none. NaN returns the bare name, with no "=", for heading
    ''' lines. Integer arguments widen to this overload.
    ''' </summary>
    Private Function TabString(ByVal Name As String, Optional ByVal Value As Double = Double.NaN, Optional ByVal fmt As String = "") As String
        Dim n As Integer = Math.Max(0, 22 - Name.Length)
        If Double.IsNaN(Value) Then Return Name
        TabString = Name & "=" & StrDup(n, " ") & Value.ToString(fmt, GCI)
    End Function
    ''' <summary>
    ''' Boolean.ToString yields "True" or "False", which Load_INI compares exactly.
    ''' </summary>
    Private Function TabString(ByVal Name As String, ByVal Value As Boolean) As String
        Dim n As Integer = Math.Max(0, 22 - Name.Length)
        TabString = Name & "=" & StrDup(n, " ") & Value.ToString
    End Function
    Private Function TabString(ByVal Name As String, ByVal Value As String) As String
        Dim n As Integer = Math.Max(0, 22 - Name.Length)
        TabString = Name & "=" & StrDup(n, " ") & Value
    End Function
    Private Function Val_Single(ByVal l As String) As Single
        ' Commas become dots because Val stops at the first character it cannot read, so "3,5"
        ' gives 3.5 rather than 3.
        Val_Single = CSng(Val(l.Replace(",", ".")))
    End Function
    Private Function Val_Double(ByVal l As String) As Double
        Val_Double = Val(l.Replace(",", "."))
    End Function
    Private Function Val_Int(ByVal l As String) As Integer
        ' Val reads the leading number, giving 0 for text that is not numeric. CInt then rounds
        ' half to even, so "12.5" gives 12.
        Val_Int = CInt(Val(l))
    End Function
    ''' <summary>
    ''' Splits at the first "=", so values may contain further "=" characters. The trimmed name is
    ''' returned and the trimmed value is left in s. A line without "=" returns itself as the name
    ''' and empties s. For example, " Properties" yields "Properties", and a rule of "=" yields an
    ''' empty name.
    ''' </summary>
    Friend Function ExtractParamName(ByRef s As String) As String
        Dim n As Integer = InStr(s, "=")
        If n > 0 Then
            ExtractParamName = Trim(Left(s, n - 1))
            s = Trim(Mid(s, n + 1))
        Else
            ExtractParamName = Trim(s)
            s = ""
        End If
    End Function
#End Region
    Friend Function AssemblyName() As String
        AssemblyName = System.Reflection.Assembly.GetExecutingAssembly.GetName.Name
    End Function
    Friend Sub Save_INI()
        ' Both files sit in the startup folder. All lines go to the temporary file first, so a
        ' failure partway through leaves the existing settings file as it was.
        Dim FileName As String = Pribevel.PlatformAdjustedFileName(Application.StartupPath & "\" & AssemblyName() & "_INI.txt", "")
        Dim FileTemp As String = Pribevel.PlatformAdjustedFileName(Application.StartupPath & "\" & AssemblyName() & "_IniTemp.txt", "")

        Dim R As Rectangle
        Dim SW As IO.StreamWriter = Nothing
        Try
            SW = File.CreateText(FileTemp)
            SW.WriteLine("")
            SW.WriteLine("==============================================")
            SW.WriteLine(" Properties")
            SW.WriteLine("==============================================")

            ' GetFormRectangle makes a maximized Form1 save its restored bounds; the window state
            ' is written separately as a number.
            R = GetFormRectangle(Form1)
            SW.WriteLine(TabString("Form1_Top", R.Top))
            SW.WriteLine(TabString("Form1_Left", R.Left))
            SW.WriteLine(TabString("Form1_Width", R.Width))
            SW.WriteLine(TabString("Form1_Height", R.Height))
            SW.WriteLine(TabString("Form1_WindowState", CDbl(Form1.WindowState)))

            ' Counts as visible only when shown and not minimized.
            SW.WriteLine(TabString("FormOptions_VisibleAtStart", Form_Options.Visible And (Form_Options.WindowState <> FormWindowState.Minimized)))
            SW.WriteLine(TabString("FormOptions_PositionX", Form_Options.Location.X))
            SW.WriteLine(TabString("FormOptions_PositionY", Form_Options.Location.Y))

            R = GetFormRectangle(Form_Input)
            ' The saved position comes from the FormInputLocation property, while Load_INI sets
            ' Top and Left directly.
            SW.WriteLine(TabString("Form_Input_Top", Form_Input.FormInputLocation.Y))
            SW.WriteLine(TabString("Form_Input_Left", Form_Input.FormInputLocation.X))

            SW.WriteLine("")
            SW.WriteLine("==============================================")
            SW.WriteLine(" Options")
            SW.WriteLine("==============================================")
            SW.WriteLine(TabString("Zoom", Form1.tkbar_Zoom.Value))
            SW.WriteLine(TabString("Transparency", Form1.tkbar_Transparency.Value))
            ' NumericUpDown values are Decimal and go through Double here. Loading reads them back
            ' with Val_Int, so fractions are rounded.
            SW.WriteLine(TabString("ID_Enable", CDbl(Form_Options.NumericUpDown_Enable.Value)))
            SW.WriteLine(TabString("ID_Address", CDbl(Form_Options.NumericUpDown_Address.Value)))
            SW.WriteLine(TabString("ID_Value", CDbl(Form_Options.NumericUpDown_Identifier.Value)))

            SW.WriteLine("")
            SW.WriteLine("==============================================")
            SW.WriteLine(" Communication options")
            SW.WriteLine("==============================================")
            ' Strings are written unchanged; any surrounding spaces are lost on load because
            ' ExtractParamName trims.
            SW.WriteLine(TabString("ComPort", Form1.cmb_ComPort.Text))
            SW.WriteLine(TabString("ComSpeed", Form1.cmb_ComSpeed.Text))
            SW.WriteLine(TabString("Reconnect", Form1.chk_Reconnect.Checked))
            SW.WriteLine(TabString("ScanPorts", Form1.chk_ScanPorts.Checked))
            SW.WriteLine(TabString("ConnectionEnabled", ConnectionEnabled))

            SW.WriteLine("")
            SW.WriteLine("==============================================")
            SW.WriteLine(" Commands file")
            SW.WriteLine("==============================================")
            SW.WriteLine(TabString("CommandsFile", CommandsFileName))

            SW.WriteLine("")
            SW.WriteLine("==============================================")
            SW.WriteLine(" Tool window")
            SW.WriteLine("==============================================")
            SW.WriteLine(TabString("GroupBox1_Height", Form_Options.GroupBox1.Height))
            SW.WriteLine(TabString("GroupBox2_Height", Form_Options.GroupBox2.Height))
            SW.WriteLine(TabString("GroupBox3_Height", Form_Options.GroupBox3.Height))
            SW.WriteLine(TabString("GroupBox4_Height", Form_Options.GroupBox4.Height))
            SW.WriteLine(TabString("GroupBox5_Height", Form_Options.GroupBox5.Height))

            SW.WriteLine(TabString("FirstID", CDbl(Form_Options.NumericUpDown_FirstID.Value)))
            SW.WriteLine(TabString("LastID", CDbl(Form_Options.NumericUpDown_LastID.Value)))
            SW.WriteLine(TabString("IDsettingTolerance", Form_Options.TrackBar_MagneticFieldVariations.Value))

            SW.WriteLine(TabString("AutomaticUpdate", Form_Options.chk_AutomaticUpdate.Checked))
            SW.WriteLine(TabString("FirmwareFilePathAndName", FirmwareFilePathAndName))
            SW.WriteLine(TabString("FirmwareSpeed", Form_Options.TrackBar_Speed.Value))
            SW.WriteLine(TabString("SerialNumber", CDbl(Form_Options.NumericUpDown_SerialNumber.Value)))
            SW.WriteLine(TabString("SerialNumberPassword", Form_Options.txt_SerialNumberPassword.Text))

            ' NaN selects the bare-name branch, so these two calls produce a blank line and a
            ' heading without "=".
            SW.WriteLine(TabString("", Single.NaN))
            SW.WriteLine(TabString(" TTS Params", Single.NaN))
            SW.WriteLine("===========================================")
            SW.WriteLine(TabString("TTS_VoiceIndex", Form_Options.GetVoiceIndex))
            SW.WriteLine(TabString("TTS_Speed", Form_Options.tbar_Speed.Value))
            SW.WriteLine(TabString("TTS_Volume", Form_Options.tbar_Volume.Value))
            SW.Close()

            ' Overwriting is allowed, so the finished temporary file replaces the previous
            ' settings; it is deleted afterwards.
            My.Computer.FileSystem.CopyFile(FileTemp, FileName, True)
            My.Computer.FileSystem.DeleteFile(FileTemp)

        Catch
            ' A failed write still releases the temporary file.
            Try : SW?.Dispose() : Catch : End Try
        End Try
    End Sub

    Friend Sub Load_INI()
        ' A failing statement, such as a trackbar value outside its Minimum and Maximum, is
        ' skipped, and the loop goes on with the next line.
        On Error Resume Next
        ' Form_Options is placed at 10,10 here; its saved position only reaches the
        ' FormOptions_PositionX and FormOptions_PositionY fields.
        Form_Options.Top = 10
        Form_Options.Left = 10

        Dim FileName As String = Pribevel.PlatformAdjustedFileName(Application.StartupPath & "\" & AssemblyName() & "_INI.txt", "")
        If My.Computer.FileSystem.FileExists(FileName) Then
            Dim l As String
            Dim SR As IO.StreamReader = File.OpenText(FileName)
            Do Until SR.EndOfStream
                l = SR.ReadLine

                ' Values are applied in file order. Unknown names, blank lines and heading lines
                ' match no case and are ignored.
                Select Case ExtractParamName(l)
                    Case "Form1_Top" : Form1.Top = Val_Int(l)
                    Case "Form1_Left" : Form1.Left = Val_Int(l)
                    Case "Form1_Width" : Form1.Width = Val_Int(l)
                    Case "Form1_Height" : Form1.Height = Val_Int(l)
                    ' The state is read after the size keys in a file written by Save_INI, so the
                    ' restored bounds are set before maximizing.
                    Case "Form1_WindowState" : Form1.WindowState = CType(Val(l), FormWindowState) : Form1.Refresh()

                    ' Only the exact text "True" turns the flag on.
                    Case "FormOptions_VisibleAtStart" : FormOptions_VisibleAtStart = (l = "True")
                    Case "FormOptions_PositionX" : FormOptions_PositionX = Val_Int(l)
                    Case "FormOptions_PositionY" : FormOptions_PositionY = Val_Int(l)

                    Case "Form_Input_Top" : Form_Input.Top = Val_Int(l)
                    Case "Form_Input_Left" : Form_Input.Left = Val_Int(l)

                    Case "Zoom" : Form1.tkbar_Zoom.Value = Val_Int(l)
                    Case "Transparency" : Form1.tkbar_Transparency.Value = Val_Int(l)

                    Case "ID_Enable" : Form_Options.NumericUpDown_Enable.Value = Val_Int(l)
                    Case "ID_Address" : Form_Options.NumericUpDown_Address.Value = Val_Int(l)
                    Case "ID_Value" : Form_Options.NumericUpDown_Identifier.Value = Val_Int(l)

                    Case "ComPort" : Form1.cmb_ComPort.Text = l
                    Case "ComSpeed" : Form1.cmb_ComSpeed.Text = l
                    Case "Reconnect" : Form1.chk_Reconnect.Checked = (l = "True")
                    Case "ScanPorts" : Form1.chk_ScanPorts.Checked = (l = "True")
                    Case "ConnectionEnabled" : ConnectionEnabled = (l = "True")

                    Case "CommandsFile" : CommandsFileName = l

                    Case "GroupBox1_Height" : Form_Options.GroupBox1.Height = Val_Int(l)
                    Case "GroupBox2_Height" : Form_Options.GroupBox2.Height = Val_Int(l)
                    Case "GroupBox3_Height" : Form_Options.GroupBox3.Height = Val_Int(l)
                    Case "GroupBox4_Height" : Form_Options.GroupBox4.Height = Val_Int(l)
                    Case "GroupBox5_Height" : Form_Options.GroupBox5.Height = Val_Int(l)

                    Case "FirstID" : Form_Options.NumericUpDown_FirstID.Value = Val_Int(l)
                    Case "LastID" : Form_Options.NumericUpDown_LastID.Value = Val_Int(l)
                    Case "IDsettingTolerance" : Form_Options.TrackBar_MagneticFieldVariations.Value = Val_Int(l)

                    Case "AutomaticUpdate" : Form_Options.chk_AutomaticUpdate.Checked = (l = "True")
                    Case "FirmwareFilePathAndName" : FirmwareFilePathAndName = l
                    Case "FirmwareSpeed" : Form_Options.TrackBar_Speed.Value = Val_Int(l)

                    Case "SerialNumber" : Form_Options.NumericUpDown_SerialNumber.Value = Val_Int(l)
                    Case "SerialNumberPassword" : Form_Options.txt_SerialNumberPassword.Text = l

                    ' The voice goes through SetVoiceIndex rather than a control property.
                    Case "TTS_VoiceIndex" : Form_Options.SetVoiceIndex(Val_Int(l))
                    Case "TTS_Speed" : Form_Options.tbar_Speed.Value = Val_Int(l)
                    Case "TTS_Volume" : Form_Options.tbar_Volume.Value = Val_Int(l)

                End Select
            Loop
            SR.Close()
            SR = Nothing
        End If
        ' Runs even when no settings file exists, pulling a Normal Form1 inside the screens after
        ' all values are applied.
        LimitFormPosition(Form1)
    End Sub
    ' ========================================================================================
    '   COMMAND FILE SAVE AND LOAD
    ' ========================================================================================
#Region "Command file save and load"
    ''' <summary>
    ''' SaveCommandsFile joins this folder with CommandsFileName, and LoadFileDialog accepts only
    ''' files directly inside it.
    ''' </summary>
    Friend FilesPath As String
    ''' <summary>
    ''' Holds a bare name or a full path depending on the last writer: LoadFileDialog and
    ''' SaveCommandsFile may store a bare name, while TextSaveAs and FindFileInFolderAndSubfolders
    ''' store full paths.
    ''' </summary>
    Friend CommandsFileName As String

    ''' <summary>
    ''' Regex alternation of one code point range and seven single code points; LoadFile deletes
    ''' every match from each line.
    ''' </summary>
    Private Const InvalidUnicodes As String =
        "[\u0590-\u097F]|" &
        "\u200E|\u200F|\u202A|\u202B|\u202C|\u202D|\u202E"

    ''' <summary>
    ''' Returns the directory with a trailing backslash, or the input unchanged when the path cannot
    ''' be parsed.
    ''' </summary>
    Private Function GetPath(ByVal str As String) As String
        Try
            GetPath = System.IO.Path.GetDirectoryName(str) & "\"
        Catch
            GetPath = str
        End Try
    End Function
    Friend Sub SaveCommandsFile()
        Dim FilePathAndName As String = FilesPath & "\" & CommandsFileName
        ' When the joined path is missing, the folder is created and the name is reduced to its
        ' bare file name. An empty name becomes "TestFile1.txt", so the file lands directly in
        ' FilesPath.
        If Not IO.File.Exists(FilePathAndName) Then
            Directory.CreateDirectory(FilesPath)
            CommandsFileName = System.IO.Path.GetFileName(CommandsFileName)
            If CommandsFileName = "" Then CommandsFileName = "TestFile1.txt"
            FilePathAndName = FilesPath & "\" & CommandsFileName
            ' The caption changes only when the file name was reset above.
            Form1.GroupBox1.Text = System.IO.Path.GetFileNameWithoutExtension(CommandsFileName)
        End If
        RTB_Lines = Form1.RTB.Lines
        ' The shared RTB_Lines is refreshed so it matches what is written. The file is UTF-16 with
        ' a byte order mark, which lets ReadAllLines in LoadFile detect it.
        IO.File.WriteAllLines(FilePathAndName, RTB_Lines, System.Text.Encoding.Unicode)
    End Sub
    Friend Sub TextSaveAs()
        Dim d As New SaveFileDialog
        d.InitialDirectory = FilesPath
        d.DefaultExt = ".txt"
        d.AddExtension = True
        d.FileName = System.IO.Path.GetFileName(CommandsFileName)
        d.Filter = "Text file (*.txt)|*.txt"
        ' Creating the folder before the dialog opens lets InitialDirectory point at an existing
        ' path; the call does nothing when the folder exists.
        Directory.CreateDirectory(d.InitialDirectory)
        If d.ShowDialog = Windows.Forms.DialogResult.OK Then
            RTB_Lines = Form1.RTB.Lines
            ' The text goes to the old file too, when there is one.
            If FileExists(CommandsFileName) Then IO.File.WriteAllLines(CommandsFileName, RTB_Lines, System.Text.Encoding.Unicode)
            ' From here on, CommandsFileName holds the full path chosen in the dialog.
            CommandsFileName = d.FileName
            IO.File.WriteAllLines(CommandsFileName, RTB_Lines, System.Text.Encoding.Unicode)
            Form1.GroupBox1.BackColor = Color.LemonChiffon
            Form1.ShowHideTextAndTools()
        End If
    End Sub

    ''' <summary>
    ''' The text for SendKeys to type: the characters that it reads as keys go in braces. Mono's
    ''' SendKeys takes no parentheses, brackets or braces in braces.
    ''' </summary>
    Friend Function SendKeysText(ByVal s As String) As String
        ' Each special character is wrapped by "{$0}". On Windows, "a+b(1)" becomes
        ' "a{+}b{(}1{)}"; elsewhere only + ^ % and ~ are wrapped.
        Return System.Text.RegularExpressions.Regex.Replace(s, If(Pribevel.OperatingSystemIsWindows, "[+^%~(){}[\]]", "[+^%~]"), "{$0}")
    End Function

    Friend Sub LoadFileDialog()
        ' Resolves the stored name to the first match under the Files folder, or to "" when none
        ' is found.
        CommandsFileName = FindFileInFolderAndSubfolders(CommandsFileName, Application.StartupPath & "\Files")
        Dim d As New OpenFileDialog
        d.InitialDirectory = FilesPath
        d.FileName = System.IO.Path.GetFileName(CommandsFileName)
        d.AutoUpgradeEnabled = True
        d.Title = "Load file"
        d.ValidateNames = False
        d.Multiselect = True
        d.Filter = "All files (*.*)|*.*"
        d.DefaultExt = ".txt"
        ' These keystrokes are queued before ShowDialog opens the dialog. The name passes through
        ' SendKeysText so characters such as + are typed literally.
        SendKeys.Send("+{TAB}+{TAB}" & SendKeysText(d.FileName) & "{TAB}{TAB}")
        SendKeys.Send("{HOME}{END}")
        Directory.CreateDirectory(d.InitialDirectory)
        If d.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim fp As String = IO.Path.GetDirectoryName(d.FileName)
            ' The chosen file's folder must equal FilesPath exactly as a string, so files in
            ' subfolders are refused. With Multiselect, FileName is the first selected file.
            If fp = FilesPath Then
                ' Only the bare name is kept; SaveCommandsFile later joins it back onto FilesPath.
                CommandsFileName = System.IO.Path.GetFileName(d.FileName)
            Else
                MessageBox.Show("The selected file is not in the ""Files"" folder." & vbNewLine &
                                 vbNewLine &
                                 "Please select a file in the ""Files"" folder.")
            End If
        End If
    End Sub
    ' ===================================================
    '   Load text file
    ' ===================================================
    Friend Sub LoadFile()
        ' The file is located by name anywhere under Files. When the search returns "", FileExists
        ' fails and the editor is left untouched.
        CommandsFileName = FindFileInFolderAndSubfolders(CommandsFileName, Application.StartupPath & "\Files")
        If FileExists(CommandsFileName) Then
            Form1.RTB.InitProps()
            ' ReadAllLines picks the encoding from the byte order mark written by the save
            ' routines.
            Dim l As String() = IO.File.ReadAllLines(CommandsFileName)
            For n As Integer = 0 To l.Length - 1
                'remove empty spaces at end of line
                l(n) = l(n).TrimEnd
                ' erase invalid unicodes
                l(n) = System.Text.RegularExpressions.Regex.Replace(l(n), InvalidUnicodes, "")
            Next
            ' Input and painting are switched off while the lines are replaced and recolored, and
            ' restored at the end.
            Form1.RTB.Enabled = False
            Form1.RTB.PaintEventEnabled = False
            Form1.RTB.Lines = l
            ' RTB_Lines is read back from the control rather than from the cleaned array.
            RTB_Lines = Form1.RTB.Lines

            Form1.RTB.InitProps()
            Form1.RTB.ColorAllLines()
            ' Undo and history are cleared so the loaded text becomes the starting state.
            Form1.RTB.Undo_Clear()
            Form1.RTB.History_Clear()
            Form1.RTB.ShowLinesCount()
            Form1.ShowHideTextAndTools()
            Form1.GroupBox1.Text = System.IO.Path.GetFileNameWithoutExtension(CommandsFileName)

            Form1.RTB.PaintEventEnabled = True
            Form1.RTB.Enabled = True
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Only the file name part is used, and it serves as the search pattern, so wildcards in it act
    ''' as wildcards. Subfolders are searched too, and the first file returned wins. Any exception,
    ''' such as a missing folder, returns "".
    ''' </summary>
    Friend Function FindFileInFolderAndSubfolders(ByVal FilePathAndName As String, ByVal StartingFolder As String) As String
        Dim FileName As String = System.IO.Path.GetFileName(FilePathAndName)
        Dim FoundFiles As Collections.ObjectModel.ReadOnlyCollection(Of String)
        Dim SearchPattern() As String = {FileName}
        ' A trailing backslash is appended so the starting folder is always passed as a directory
        ' path.
        If Not StartingFolder.EndsWith("\") Then StartingFolder &= "\"
        Try
            FoundFiles = My.Computer.FileSystem.GetFiles(StartingFolder, FileIO.SearchOption.SearchAllSubDirectories, SearchPattern)
            If FoundFiles.Count >= 1 Then
                Return FoundFiles(0)
            Else
                Return ""
            End If
        Catch
            Return ""
        End Try
    End Function
End Module
