Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms
Imports TelreMex.My

Public Class EditorTests

    Private Shared Function WriteCommandsFile(ByVal name As String, ByVal ParamArray lines() As String) As String
        Dim folder As String = Path.Combine(Application.StartupPath, "Files")
        Directory.CreateDirectory(folder)
        FilesPath = folder
        File.WriteAllLines(Path.Combine(folder, name), lines, System.Text.Encoding.Unicode)
        CommandsFileName = name
        Return Path.Combine(folder, name)
    End Function

    Private Shared Function ColorAt(ByVal rtb As RichTextBox, ByVal line As Integer, ByVal column As Integer) As Color
        rtb.Select(rtb.GetFirstCharIndexFromLine(line) + column, 1)
        Return rtb.SelectionColor
    End Function

    <Fact>
    Public Sub LoadColorsLinesAsTheParserReadsThem()
        WriteCommandsFile("ColorTest.txt", "slot 5 to dxp1 1 30-2 u ' speed", "' only a comment", "slot 5 to dxp1", "stepsperunit 30 10")
        LoadFile()
        Dim rtb = MyProject.Forms.Form1.RTB
        Assert.Equal(rtb.TransferColor, ColorAt(rtb, 0, 0))
        Assert.Equal(rtb.CommentColor, ColorAt(rtb, 0, 26))
        Assert.Equal(rtb.CommentColor, ColorAt(rtb, 1, 2))
        Assert.Equal(rtb.InvalidColor, ColorAt(rtb, 2, 0))
        Assert.Equal(rtb.SettingsColor, ColorAt(rtb, 3, 0))
        Assert.Equal("ColorTest", MyProject.Forms.Form1.GroupBox1.Text)
        Assert.Equal("4 lines", MyProject.Forms.Form1.lbl_LinesCount.Text)
    End Sub

    <Fact>
    Public Sub AnEditRecolorsAndRebuildsTheTransferList()
        WriteCommandsFile("EditTest.txt", "stepsperunit 30 10")
        LoadFile()
        Dim rtb = MyProject.Forms.Form1.RTB
        rtb.Text = "stepsperunit 30 20" & vbLf & "slot 5 to dxp1"
        Assert.Equal(20.0F, StepsPerUnits_Send(30))
        Assert.Equal(rtb.InvalidColor, ColorAt(rtb, 1, 0))
        Assert.Equal("2 lines", MyProject.Forms.Form1.lbl_LinesCount.Text)
    End Sub

    <Fact>
    Public Sub SaveThenLoadGivesTheSameLines()
        Dim full As String = WriteCommandsFile("SaveTest.txt", "x")
        LoadFile()
        Dim lines() As String = {"slot 5 to dxp1 1 30-2", "' è comment", "end"}
        MyProject.Forms.Form1.RTB.Lines = lines
        SaveCommandsFile()
        MyProject.Forms.Form1.RTB.Lines = {""}
        CommandsFileName = "SaveTest.txt"
        LoadFile()
        Assert.Equal(lines, MyProject.Forms.Form1.RTB.Lines)
        Assert.Equal(lines, File.ReadAllLines(full, System.Text.Encoding.Unicode))
    End Sub

    <Fact>
    Public Sub CtrlZTakesEffectBeforeTheSpeedListFollowsTheText()
        WriteCommandsFile("UndoTest.txt", "baudrates ""1m 500k""")
        LoadFile()
        Dim f1 = MyProject.Forms.Form1
        EventsAreEnabled = True
        Try
            f1.RTB.Text = "baudrates ""1m 500"""
            Assert.Equal(8, f1.cmb_ComSpeed.Items.Count)
            GetType(MyRichTextBox).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f1.RTB, {New KeyEventArgs(Keys.Control Or Keys.Z)})
            Assert.Equal("baudrates ""1m 500k""", f1.RTB.Text)
            Assert.Equal({"1000000", "500000"}, f1.cmb_ComSpeed.Items.Cast(Of String))
        Finally
            EventsAreEnabled = False
        End Try
    End Sub

    <Fact>
    Public Sub ZoomScalesTheTextAndKeepsItsColors()
        WriteCommandsFile("ZoomTest.txt", "slot 5 to dxp1")
        LoadFile()
        Dim f1 = MyProject.Forms.Form1
        f1.tkbar_Zoom.Value = 100
        Dim size As Single = f1.RTB.Font.Size
        f1.tkbar_Zoom.Value = 200
        Assert.Equal(size * 2, f1.RTB.Font.Size)
        Assert.Equal(f1.RTB.InvalidColor, ColorAt(f1.RTB, 0, 0))
        f1.tkbar_Zoom.Value = 100
        Assert.Equal(size, f1.RTB.Font.Size)
    End Sub

    ''' <summary>
    ''' Closing saves a text that has no file yet as TestFile1.txt, which the settings then keep.
    ''' </summary>
    <Fact>
    Public Sub ClosingKeepsTheNameOfANewCommandsFile()
        File.Delete(WriteCommandsFile("TestFile1.txt", "x"))
        Load_INI()
        CommandsFileName = ""
        MyProject.Forms.Form1.RTB.Lines = {"end"}
        GetType(Form1).GetMethod("Form1_FormClosing", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(MyProject.Forms.Form1, {Nothing, New FormClosingEventArgs(CloseReason.UserClosing, False)})
        Assert.Equal({"end"}, File.ReadAllLines(Path.Combine(FilesPath, "TestFile1.txt")))
        Assert.Contains(File.ReadAllLines(Path.Combine(Application.StartupPath, "TelreMex_INI.txt")), Function(l) l.StartsWith("CommandsFile=") And l.EndsWith("TestFile1.txt"))
    End Sub

    ''' <summary>
    ''' SAVE AS with no commands file loaded writes the text under the name given in the dialog.
    ''' </summary>
    <Fact>
    Public Sub SaveAsWithNoCommandsFileWritesTheNewFile()
        Dim full As String = WriteCommandsFile("SaveAsTest.txt", "x")
        File.Delete(full)
        CommandsFileName = ""
        MyProject.Forms.Form1.RTB.Lines = {"end"}
        Dim t As New Timer With {.Interval = 300}
        AddHandler t.Tick, Sub()
                               t.Stop()
                               Dim dialog As Form = Application.OpenForms.Cast(Of Form).First(Function(f) f.Text = "Save As")
                               dialog.Controls.OfType(Of ComboBox).First(Function(c) c.Text = "").Text = "SaveAsTest"
                               dialog.Controls.OfType(Of Button).First(Function(b) b.Text = "Save").PerformClick()
                           End Sub
        t.Start()
        TextSaveAs()
        Assert.Equal({"end"}, File.ReadAllLines(full))
        Assert.Equal(full, CommandsFileName)
    End Sub

    <Fact>
    Public Sub AnOutOfRangeSlotOnFpsOrEnableLinesDoesNothing()
        Dim rtb = MyProject.Forms.Form1.RTB
        ReinitTransferLists({"fps to slot 9010", "slot 1200 to enable"})
        Assert.Equal(-1, SlotForFPS)
        Assert.Equal(-1, SlotToEnable)
        Assert.Equal(rtb.InvalidColor, rtb.LineColor("fps to slot 9010"))
        Assert.Equal(rtb.InvalidColor, rtb.LineColor("slot 1200 to enable"))
        ReinitTransferLists({"fps to slot 900", "slot 12 to enable"})
        Assert.Equal(900, SlotForFPS)
        Assert.Equal(12, SlotToEnable)
    End Sub

    <Fact>
    Public Sub AMissingCommandsFileAsksForOne()
        CommandsFileName = "NoSuchFile.txt"
        LoadFile()
        Assert.Equal("", CommandsFileName)
        Dim fi = MyProject.Forms.Form_Input
        Dim t As New Timer With {.Interval = 300}
        AddHandler t.Tick, Sub()
                               t.Stop()
                               fi.Close()
                           End Sub
        t.Start()
        MyProject.Forms.Form1.AskForCommandsFile()
        Assert.Contains("No commands file", fi.lbl_Prompt.Text)
        Assert.False(fi.Visible)
    End Sub

End Class
