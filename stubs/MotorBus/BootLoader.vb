''' <summary>
''' Part of the MotorBus stand-in: the boot loader of the TMOT motors, which they restart into on
''' RESET. It takes the page frames of TelreMex's FirmwareUploader: AA 55, page address (4 bytes),
''' page size (2 bytes), data, NOT(sum of address, size and data bytes) AND FF, little-endian. A
''' frame of size 0 ends the upload: the image is written to ImageFile as raw bytes from the
''' lowest page address to the end of the highest page, FF where no page came.
''' </summary>
Module BootLoader

    Friend ImageFile As String
    Private Frame As New List(Of Byte)
    Private Pages As New SortedDictionary(Of Long, Byte())

    Friend Sub Start()
        Frame.Clear()
        Pages.Clear()
        Console.WriteLine("boot loader: started, waiting for pages")
    End Sub

    ''' <summary>
    ''' Returns False after the end frame, when the motors leave the boot loader.
    ''' </summary>
    Friend Function ReceiveByte(ByVal b As Byte) As Boolean
        ' Bytes before a start marker AA 55 are not part of a frame.
        If (Frame.Count = 0 And b <> &HAA) Or (Frame.Count = 1 And b <> &H55) Then
            Frame.Clear()
            If b = &HAA Then Frame.Add(b)
            Return True
        End If
        Frame.Add(b)
        If Frame.Count < 8 Then Return True
        Dim f() As Byte = Frame.ToArray
        Dim Size As Integer = BitConverter.ToUInt16(f, 6)
        If Frame.Count < 9 + Size Then Return True
        Frame.Clear()
        Dim Address As Long = BitConverter.ToUInt32(f, 2)
        If ((Not f.Skip(2).Take(6 + Size).Sum(Function(x) CInt(x))) And &HFF) <> f(8 + Size) Then
            Console.WriteLine("boot loader: bad checksum, page 0x" & Address.ToString("X8") & " dropped")
            Return True
        End If
        If Size > 0 Then
            Pages(Address) = f.Skip(8).Take(Size).ToArray
            Console.WriteLine("boot loader: page 0x" & Address.ToString("X8") & ", " & Size.ToString & " bytes")
            Return True
        End If
        WriteImage()
        Return False
    End Function

    Private Sub WriteImage()
        Dim Image As New List(Of Byte)
        If Pages.Count > 0 Then
            Dim First As Long = Pages.Keys.First
            Dim Last As KeyValuePair(Of Long, Byte()) = Pages.Last
            Image.AddRange(Enumerable.Repeat(CByte(&HFF), CInt(Last.Key + Last.Value.Length - First)))
            For Each p As KeyValuePair(Of Long, Byte()) In Pages
                For i As Integer = 0 To p.Value.Length - 1
                    Image(CInt(p.Key - First + i)) = p.Value(i)
                Next
            Next
            Console.WriteLine("boot loader: end, " & Pages.Count.ToString & " pages, " & Image.Count.ToString &
                              " bytes from 0x" & First.ToString("X8"))
        Else
            Console.WriteLine("boot loader: end, no pages")
        End If
        If ImageFile <> "" Then
            IO.File.WriteAllBytes(ImageFile, Image.ToArray)
            Console.WriteLine("boot loader: image written to " & ImageFile & ", starting the new firmware")
        End If
    End Sub

End Module
