Imports System.Drawing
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
