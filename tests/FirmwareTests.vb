Imports System.Reflection
Imports System.Threading.Tasks

Public Class FirmwareTests

    ''' <summary>
    ''' One Intel HEX record with its checksum, e.g. Rec(0, &H100, 1, 2) gives ":020100000102FA".
    ''' </summary>
    Private Shared Function Rec(ByVal Type As Integer, ByVal Address As Integer, ParamArray Data() As Byte) As String
        Dim r As New List(Of Byte) From {CByte(Data.Length), CByte(Address >> 8), CByte(Address And &HFF), CByte(Type)}
        r.AddRange(Data)
        r.Add(CByte((256 - r.Sum(Function(b) CInt(b)) Mod 256) Mod 256))
        Return ":" & String.Concat(r.Select(Function(b) b.ToString("X2")))
    End Function

    Private Shared Function ReadHex(ByRef Why As String, ParamArray Lines() As String) As SortedDictionary(Of Long, Byte())
        Dim f As String = Path.GetTempFileName
        File.WriteAllLines(f, Lines)
        ReadHex = FirmwareUploader.ReadHexPages(f, Why)
        File.Delete(f)
    End Function

    <Fact>
    Public Sub WriteFirmwareSendsEveryPageToTheFarEndOfThePort()
        Dim dir As String = Path.Combine(Path.GetTempPath, Path.GetRandomFileName)
        Directory.CreateDirectory(dir)
        Dim A As String = Path.Combine(dir, "A"), B As String = Path.Combine(dir, "B")
        Dim socat As Diagnostics.Process = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("socat", "pty,raw,echo=0,link=" & A & " pty,raw,echo=0,link=" & B) With {.UseShellExecute = False})
        Try
            ' 16 bytes at 0x10000 and 3 bytes at 0x10085: two pages, the second one mostly FF.
            Dim d1() As Byte = Enumerable.Range(1, 16).Select(Function(k) CByte(k)).ToArray
            FirmwareFilePathAndName = Path.Combine(dir, "Tmot_test.hex")
            File.WriteAllLines(FirmwareFilePathAndName, {Rec(4, 0, 0, 1), Rec(0, 0, d1), Rec(0, &H85, 7, 8, 9), Rec(1, 0)})
            Dim t0 As Date = Now
            Do Until File.Exists(A) And File.Exists(B)
                Assert.True(Now < t0.AddSeconds(5), "socat did not make the pty pair")
                Threading.Thread.Sleep(50)
            Loop
            ' The far end is read until the end frame (size 0) arrives.
            Dim received As New List(Of Byte)
            Dim EndFrame() As Byte = {&HAA, &H55, 0, 0, 0, 0, 0, 0, &HFF}
            Dim reader As Task = Task.Run(Sub()
                                              Using fs As New FileStream(B, FileMode.Open, FileAccess.Read)
                                                  Dim buf(4095) As Byte
                                                  Do Until received.Count >= 9 AndAlso received.Skip(received.Count - 9).SequenceEqual(EndFrame)
                                                      Dim n As Integer = fs.Read(buf, 0, buf.Length)
                                                      If n <= 0 Then Exit Do
                                                      received.AddRange(buf.Take(n))
                                                  Loop
                                              End Using
                                          End Sub)
            Threading.Thread.Sleep(200)

            Dim fo As Form_Options = TelreMex.My.MyProject.Forms.Form_Options
            TelreMex.My.MyProject.Forms.Form1.cmb_ComPort.Text = A
            Dim bar As New List(Of Integer)
            AddHandler fo.TextBox1.TextChanged, Sub() bar.Add(fo.ProgressBar1.Value)
            GetType(Form_Options).GetMethod("chk_WriteFirmware_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(fo, {Nothing, EventArgs.Empty})
            Assert.True(reader.Wait(5000), "the end frame did not arrive")

            ' Frames: AA 55, address (4), size (2), data, NOT(sum) AND FF.
            Dim pages As New List(Of Tuple(Of Long, Byte()))
            Dim i As Integer = received.IndexOf(&HAA)
            Do While i < received.Count
                Assert.Equal(&H55, CInt(received(i + 1)))
                Dim size As Integer = BitConverter.ToUInt16(received.ToArray, i + 6)
                Dim body() As Byte = received.Skip(i + 2).Take(6 + size).ToArray
                Assert.Equal(CInt((Not body.Sum(Function(x) CInt(x))) And &HFF), CInt(received(i + 8 + size)))
                pages.Add(Tuple.Create(CLng(BitConverter.ToUInt32(body, 0)), body.Skip(6).ToArray))
                i += 9 + size
            Loop
            Assert.Equal({&H10000L, &H10080L, 0L}, pages.Select(Function(p) p.Item1).ToArray)
            Assert.Equal(d1.Concat(Enumerable.Repeat(CByte(&HFF), 112)).ToArray, pages(0).Item2)
            Assert.Equal(Enumerable.Repeat(CByte(&HFF), 5).Concat(New Byte() {7, 8, 9}).Concat(Enumerable.Repeat(CByte(&HFF), 120)).ToArray, pages(1).Item2)
            Assert.Empty(pages(2).Item2)
            Assert.Equal(100, bar.Last)
            Assert.Contains("Done: 2 pages sent", fo.TextBox1.Text)
        Finally
            socat.Kill()
            Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub HexRecordsFollowTheIntelHexRules()
        Dim why As String = ""
        ' Extended segment address 02: base 0x1000 * 16; extended linear address 04: base 0x20000 << 16.
        Dim p = ReadHex(why, Rec(2, 0, &H10, 0), Rec(0, &H10, 5, 6), Rec(4, 0, &H2, 0), Rec(0, &H80, 9), Rec(1, 0), Rec(0, 0, 1))
        Assert.Equal("3", why)
        Assert.Equal({&H10000L, &H2000080L}, p.Keys.ToArray)
        Assert.Equal(New Byte() {&HFF, 5, 6, &HFF}, p(&H10000L).Skip(&HF).Take(4).ToArray)
        Assert.Equal(9, CInt(p(&H2000080L)(0)))
        ' A bad checksum, a bad record or a missing end of file record gives nothing.
        Assert.Null(ReadHex(why, Rec(0, 0, 1, 2), ":0100000001FF", Rec(1, 0)))
        Assert.Equal("line 2: bad checksum", why)
        ' The upload stops on it before any page, and its log says so.
        FirmwareFilePathAndName = Path.GetTempFileName
        File.WriteAllLines(FirmwareFilePathAndName, {Rec(0, 0, 1, 2), ":0100000001FF", Rec(1, 0)})
        FirmwareUploader.FirmwareUpload()
        Assert.Contains("Stopped, no page sent: line 2: bad checksum", TelreMex.My.MyProject.Forms.Form_Options.TextBox1.Text)
        File.Delete(FirmwareFilePathAndName)
        Assert.Null(ReadHex(why, Rec(0, 0, 1, 2), ":02000000010", Rec(1, 0)))
        Assert.Equal("line 2: bad record", why)
        Assert.Null(ReadHex(why, Rec(7, 0, 1), Rec(1, 0)))
        Assert.Equal("line 1: bad record", why)
        Assert.Null(ReadHex(why, Rec(0, 0, 1, 2)))
        Assert.Equal("no end of file record", why)
    End Sub

End Class
