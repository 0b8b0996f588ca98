''' <summary>
''' Writes a TMOT firmware HEX file to the boot loaders of all the connected motors.
''' </summary>
''' <remarks>
''' Every page goes out as one frame: AA 55, page address (4 bytes), page size (2 bytes), the
''' data, checksum. Address and size are little-endian, as on the dxp1 bus, and the checksum is
''' NOT(sum of address, size and data bytes) AND FF, as in a dxp1 packet. Pages are PageSize
''' bytes at multiples of PageSize; bytes the HEX file does not give are FF. A last frame of size 0
''' (address 0, no data) ends the upload and the boot loaders start the new firmware.
''' </remarks>
Module FirmwareUploader

    Friend PageWritingTimeMS As Integer
    Friend Const PageSize As Integer = 128
    ' WriteFirmware opens the port at this speed, the one of the boot loaders.
    Friend Const UploadBaudRate As Integer = 115200

    Friend Sub FirmwareUpload()
        Form_Options.WriteLineToTextBox("Firmware file: " & FirmwareFilePathAndName)
        Dim Why As String = ""
        Dim Pages As SortedDictionary(Of Long, Byte()) = ReadHexPages(FirmwareFilePathAndName, Why)
        If Pages Is Nothing Then
            Form_Options.WriteLineToTextBox("Stopped, no page sent: " & Why)
            Exit Sub
        End If
        If Not COM_IsOpened() Then
            Form_Options.WriteLineToTextBox("Stopped, no page sent: the serial port is not open")
            Exit Sub
        End If
        Form_Options.WriteLineToTextBox(Why & " bytes in " & Pages.Count.ToString & " pages of " &
                                        PageSize.ToString & " bytes from address 0x" & Pages.Keys.First.ToString("X8"))
        ' The bar runs from 0 (no page sent) to 100 (all the pages sent).
        Form_Options.SetProgressBarMinMax(1)
        Form_Options.SetProgressBarMinMax(Pages.Count + 1)
        Form_Options.SetProgressBar(0)
        Dim n As Integer = 0
        For Each p As KeyValuePair(Of Long, Byte()) In Pages
            SendFrame(p.Key, p.Value)
            n += 1
            Form_Options.SetProgressBar(n)
        Next
        SendFrame(0, New Byte() {})
        Form_Options.WriteLineToTextBox("Done: " & n.ToString & " pages sent")
    End Sub

    ''' <summary>
    ''' No boot loader answers on a shared bus, so after each frame this waits the time the frame
    ''' takes on the line (10 bits a byte) plus PageWritingTimeMS.
    ''' </summary>
    Private Sub SendFrame(ByVal Address As Long, ByVal Data() As Byte)
        Dim f As New List(Of Byte) From {&HAA, &H55}
        f.AddRange(BitConverter.GetBytes(CUInt(Address)))
        f.AddRange(BitConverter.GetBytes(CUShort(Data.Length)))
        f.AddRange(Data)
        Dim sum As Integer = 0
        For i As Integer = 2 To f.Count - 1
            sum += f(i)
        Next
        f.Add(CByte((Not sum) And &HFF))
        COM_Write(f.ToArray)
        Threading.Thread.Sleep(f.Count * 10000 \ UploadBaudRate + 1 + PageWritingTimeMS)
    End Sub

    ''' <summary>
    ''' Reads an Intel HEX file (records 00 data, 01 end of file, 02 extended segment address,
    ''' 04 extended linear address; 03 and 05, start addresses, are not needed and skipped) into
    ''' pages by page address. On a bad record, a bad checksum or a missing end of file record it
    ''' returns Nothing and Why says why; else Why is the number of data bytes.
    ''' </summary>
    Friend Function ReadHexPages(ByVal FileName As String, ByRef Why As String) As SortedDictionary(Of Long, Byte())
        Dim Pages As New SortedDictionary(Of Long, Byte())
        Dim Lines() As String
        Try
            Lines = IO.File.ReadAllLines(FileName)
        Catch ex As Exception
            Why = ex.Message
            Return Nothing
        End Try
        Dim Base As Long = 0
        Dim Count As Integer = 0
        For i As Integer = 0 To Lines.Length - 1
            Dim s As String = Lines(i).Trim
            If s = "" Then Continue For
            Why = "line " & (i + 1).ToString & ": "
            Dim r() As Byte
            Try
                If Not s.StartsWith(":") Or s.Length Mod 2 = 0 Or s.Length < 11 Then Throw New FormatException
                r = Enumerable.Range(0, s.Length \ 2).Select(Function(k) Convert.ToByte(s.Substring(1 + k * 2, 2), 16)).ToArray
                If r.Length <> r(0) + 5 Then Throw New FormatException
            Catch
                Why &= "bad record"
                Return Nothing
            End Try
            If (r.Sum(Function(b) CInt(b)) And &HFF) <> 0 Then Why &= "bad checksum" : Return Nothing
            Select Case r(3)
                Case 0
                    For k As Integer = 0 To r(0) - 1
                        Dim a As Long = Base + r(1) * 256 + r(2) + k
                        Dim p As Long = a - a Mod PageSize
                        If Not Pages.ContainsKey(p) Then Pages(p) = Enumerable.Repeat(CByte(&HFF), PageSize).ToArray
                        Pages(p)(CInt(a - p)) = r(4 + k)
                    Next
                    Count += r(0)
                Case 1
                    Why = If(Count > 0, Count.ToString, "no data")
                    Return If(Count > 0, Pages, Nothing)
                Case 2, 4
                    If r(0) <> 2 Then Why &= "bad record" : Return Nothing
                    Base = CLng(r(4) * 256 + r(5)) << If(r(3) = 2, 4, 16)
                Case 3, 5
                Case Else
                    Why &= "bad record" : Return Nothing
            End Select
        Next
        Why = "no end of file record"
        Return Nothing
    End Function

End Module
