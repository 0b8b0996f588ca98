Module Module_RichTextBox
#Region "Check Lines code"

    '=================================================================================================
    ' Check Global variables
    '=================================================================================================


    '---------------------------------------------------------------------------------------
    '   lines as array of strings  (for faster access from within the code)
    '---------------------------------------------------------------------------------------
    Friend RTB_Lines() As String

    '---------------------------------------------------------------------------------------
    '   Encoded Index and Byte numbers
    '---------------------------------------------------------------------------------------
    Friend AddressIndex As Byte         ' First byte of the range (0 to 254)
    ''' <summary>
    ''' After a successful DecodeAddress, AddressBytes is between 1 and MaxBytes and AddressIndex +
    ''' AddressBytes is at most 254.
    ''' </summary>
    Friend AddressBytes As Byte         ' Number of  bytes in the range (1 to inf)

    ' Sync  ( save them to be sure that they become eventually the same) 
    Private SyncAddrBytes As Integer
    ''' <summary>
    ''' -1 means no Sync range is recorded yet. It is an Integer so it cannot clash with a Byte
    ''' index of 0 to 254.
    ''' </summary>
    Private SyncAddrIndex As Integer = -1


    '=================================================================================================
    ' Check the Line types 
    '=================================================================================================


    '---------------------------------------------------------------------------------------
    ' check options for: Line_Slot_to_Serial()
    '---------------------------------------------------------------------------------------
    ' example:  slotToSerial  9  to dxp1  Q  1  9-1  sU  100
    ' remove dashes and underscores, then the letters: A, S, W, U, M
    Friend Function ValidOptions_SlotToSerial(ByVal s As String) As Boolean
        ' Dashes and underscores are dropped and case is ignored, so "u-M" is read as "UM".
        s = s.Replace("-", "")
        s = s.Replace("_", "")
        s = s.ToUpper.Trim
        ' An empty option field is accepted.
        If s = "" Then Return True

        ' Syntax control
        If s.Contains("S") And s.Contains("U") Then Return False

        ' Remove all the allowed options
        s = Replace(s, "A", "", 1, 1)
        ' These calls, like the "A" one above, remove one occurrence only. A repeated letter such
        ' as "AA" leaves a character behind, so the options are rejected.
        s = Replace(s, "S", "", 1, 1)
        s = Replace(s, "W", "", 1, 1)
        s = Replace(s, "U", "", 1, 1)
        s = Replace(s, "M", "", 1, 1)

        Return (s = "")
    End Function


    '---------------------------------------------------------------------------------------
    ' check options for: Line_Serial_to_Slot()
    '---------------------------------------------------------------------------------------
    ' example:   serialToSlot 9  to dxp1  slot 9-1
    Friend Function ValidOptions_SerialToSlot(ByVal s As String) As Boolean
        s = s.Replace("-", "")
        s = s.Replace("_", "")
        s = s.ToUpper.Trim
        If s = "" Then Return True

        ' Remove all the allowed options
        s = Replace(s, "D01", "", 1, 1)
        s = Replace(s, "D12", "", 1, 1)
        s = Replace(s, "U", "", 1, 1)
        s = Replace(s, "M", "", 1, 1)

        Return (s = "")
    End Function


    '---------------------------------------------------------------------------------------
    ' check options for: Line_Buffer_To_Slot()
    '---------------------------------------------------------------------------------------
    ' example:   bufferToSlot  9-1  to slot  313  D01
    Friend Function ValidOptions_BufferToSlot(ByVal s As String) As Boolean
        s = s.Replace("-", "")
        s = s.Replace("_", "")
        s = s.ToUpper.Trim
        If s = "" Then Return True

        ' Remove all the allowed options
        s = Replace(s, "D01", "", 1, 1)
        s = Replace(s, "D12", "", 1, 1)
        s = Replace(s, "U", "", 1, 1)
        s = Replace(s, "M", "", 1, 1)

        Return (s = "")
    End Function


    ' Immediate
    Friend Function ValidLine_ImmediateToSerial(ByVal sa() As String) As Boolean
        ' immediate  1  to dxp1  Q  1  9-1  uM  100
        If IsNumeric(sa(0)) = False Then Return False
        If sa(1) <> "to" Then Return False
        If sa(2) <> "dxp1" Then Return False
        If IsNumeric(sa(3)) = False Then Return False
        If ValidDevice(sa(3)) = False Then Return False
        If DecodeAddress(sa(4), 4) = False Then Return False

        ' The only option accepted here is the exact token "u". The number comes first on this
        ' line, so the indices start at 0.
        If (sa.Length = 6) AndAlso (sa(5) <> "u") Then Return False

        Return True
    End Function

    ' Slot to serial
    Friend Function ValidLine_SlotToSerial(ByVal sa() As String) As Boolean
        ' SlotToSerial  9  to dxp1  Q  1  9-1  uM  100
        If IsNumeric(sa(1)) = False Then Return False
        If ValidSlotNumbers(sa(1)) = False Then Return False
        If sa(2) <> "to" Then Return False
        If sa(3) <> "dxp1" Then Return False
        If IsNumeric(sa(4)) = False Then Return False
        If ValidDevice(sa(4)) = False Then Return False
        If DecodeAddress(sa(5), 4) = False Then Return False

        ' Runs after sa(5) has already passed DecodeAddress, so the unchecked DecodeAddress inside
        ' it sees a valid range. The line needs at least six tokens; a seventh holds the options.
        If Valid_SlotToSerial_WithSync(sa) = False Then Return False


        If (sa.Length = 7) AndAlso (ValidOptions_SlotToSerial(sa(6)) = False) Then Return False

        Return True
    End Function

    ' Serial to slot
    Friend Function ValidLine_SerialToSlot(ByVal sa() As String) As Boolean
        ' SerialToSlot   1  9-1  to slot  9  d01
        If IsNumeric(sa(1)) = False Then Return False
        If ValidDevice(sa(1)) = False Then Return False
        If DecodeAddress(sa(2), 4) = False Then Return False
        If sa(3) <> "to" Then Return False
        If sa(4) <> "slot" Then Return False
        If IsNumeric(sa(5)) = False Then Return False
        If ValidSlotNumbers(sa(5)) = False Then Return False

        If (sa.Length = 7) AndAlso (ValidOptions_SerialToSlot(sa(6)) = False) Then Return False

        Return True
    End Function

    ' Action
    Friend Function ValidLine_Action(ByVal sa() As String) As Boolean
        ' Action  To     dxp1
        If sa(0) <> "action" Then Return False
        If sa(1) <> "to" Then Return False
        If sa(2) <> "dxp1" Then Return False
        Return True
    End Function

    ' Sync
    Friend Function ValidLine_Sync(ByVal sa() As String) As Boolean
        ' sync  To     dxp1
        If sa(0) <> "sync" Then Return False
        If sa(1) <> "to" Then Return False
        If sa(2) <> "dxp1" Then Return False
        Return True
    End Function

    ' SerialToBuffer
    Friend Function ValidLine_SerialToBuffer(ByVal sa() As String) As Boolean
        '  SerialToBuffer    1  9-1  To     Buffer
        If IsNumeric(sa(1)) = False Then Return False
        If ValidDevice(sa(1)) = False Then Return False
        ' Buffer transfers may span up to 254 bytes; slot and immediate lines allow at most 4.
        If DecodeAddress(sa(2), 254) = False Then Return False
        If sa(3) <> "to" Then Return False
        If sa(4) <> "buffer" Then Return False
        Return True
    End Function

    ' BufferToSlot
    Friend Function ValidLine_BufferToSlot(ByVal sa() As String) As Boolean
        ' BufferToSlot    1-5 To  slot  313   d01
        If DecodeAddress(sa(1), 4) = False Then Return False
        If sa(2) <> "to" Then Return False
        If sa(3) <> "slot" Then Return False
        If IsNumeric(sa(4)) = False Then Return False
        If ValidSlotNumbers(sa(4)) = False Then Return False

        If (sa.Length = 6) AndAlso (ValidOptions_BufferToSlot(sa(5)) = False) Then Return False

        Return True
    End Function
    ' Section selection
    Friend Function ValidLine_SectionSelectionSlot(ByVal sa() As String) As Boolean
        ' SectionSelectionSlot   153
        If IsNumeric(sa(1)) = False Then Return False
        If Val(sa(1)) < 1 Then Return False
        If Val(sa(1)) > 999 Then Return False
        Return True
    End Function


    ' Valid devices and slot numbers
    Private Function ValidDevice(ByVal s As String) As Boolean
        Dim v As Integer
        ' Val reads only the leading number. StringToInt32 keeps it in the Integer range and
        ' rounds ties to even, so "1.5" becomes device 2 and "2.5" also becomes 2.
        v = StringToInt32(s)
        ' Devices 1 to 254 are valid; 0 and 255 are rejected.
        If (v > 0) And (v < 255) Then Return True
        Return False
    End Function

    Friend Function ValidSlotNumbers(ByVal s1 As String) As Boolean
        ' The length test runs first, so "0999" fails even though its value is in range.
        If s1.Length > 3 Then Return False
        Dim v1 As Integer = CInt(Val(s1))
        If v1 < 1 Then Return False
        If v1 > 999 Then Return False
        Return True
    End Function


    ' Baud rates list
    Friend Function ValidLine_BaudRates(ByVal sa() As String) As Boolean
        ' baud_rates    31k  250k 500k 461.5k  1m  1.4375m  2.5m  
        Dim sb() As String = sa(1).Split(" "c)
        ' Splitting on single spaces turns double spaces into empty items, and those must pass
        ' ValidBaudRate too.
        For i As Integer = 0 To sb.Length - 1
            If ValidBaudRate(sb(i)) = False Then Return False
        Next
        Return True
    End Function
    Friend Function GetBaudRatesArray(ByVal sa() As String) As Integer()
        ' baud_rates    31k  250k 500k 461.5k  1m  1.4375m  2.5m  
        Dim sb() As String = sa(1).Split(" "c)
        ' One entry per token, in the order written.
        Dim sc(sb.Length - 1) As Integer
        For i As Integer = 0 To sb.Length - 1
            sc(i) = StringToBaudRate(sb(i))
        Next
        Return sc
    End Function

    ' Valid baud rates
    Private Function ValidBaudRate(ByVal s As String) As Boolean
        Dim v As Integer = StringToBaudRate(s)
        ' The accepted range is 9600 to 10000000 inclusive.
        If v < 9600 Then Return False
        If v > 10000000 Then Return False
        Return True
    End Function
    Private Function StringToBaudRate(ByVal s As String) As Integer
        Dim v As Long = StringToInt32(s)
        ' The suffix only multiplies what StringToInt32 returns, and only lowercase "k" and "m"
        ' are recognised. If StringToInt32 yields 250 for "250k", the result is 250000.
        If s.EndsWith("k") Then v = v * 1000
        ' The product is a Long and the result is kept in the Integer range, so a number above
        ' 2147 with "m" fails ValidBaudRate instead of throwing.
        If s.EndsWith("m") Then v = v * 1000000
        Return CInt(Math.Max(Integer.MinValue, Math.Min(Integer.MaxValue, v)))
    End Function


    '-----------------------------------------------------------------------------------------------------------------
    '  check Register.s
    '-----------------------------------------------------------------------------------------------------------------
    Friend Function ValidLine_BaudRateRegister(ByVal sa() As String) As Boolean
        '   BaudRateRegister   50
        If IsNumeric(sa(1)) = False OrElse ValidRegister(sa(1)) = False Then Return False
        Return True
    End Function
    Private Function ValidRegister(ByVal s As String) As Boolean
        If IsNumeric(s) = False Then Return False
        ' Register values 0 to 255 inclusive are valid.
        If Val(s) < 0 Or Val(s) > 255 Then Return False
        Return True
    End Function


    '-----------------------------------------------------------------------------------------------------------------
    '  check LoopTimeMillisec
    '-----------------------------------------------------------------------------------------------------------------
    Friend Function ValidLoopTimeMillisec(ByVal s As String) As Boolean
        ' Val returns 0 for text without a leading number, so such text passes as 0 ms. The upper
        ' limit is 100.
        If Val(s) < 0 Or Val(s) > 100 Then Return False
        Return True
    End Function

    '-----------------------------------------------------------------------------------------------------------------
    '  decode slot number
    '-----------------------------------------------------------------------------------------------------------------
    Friend Function DecodeSlot(ByVal s As String) As Integer
        Return StringToInt32(s)
    End Function

    '-----------------------------------------------------------------------------------------------------------------
    '  decode device number
    '-----------------------------------------------------------------------------------------------------------------
    Friend Function DecodeDevice(ByVal s As String) As Byte
        Return StringToByte(s)
    End Function

    '-----------------------------------------------------------------------------------------------------------------
    '  decode address encoded like: 9-12
    '-----------------------------------------------------------------------------------------------------------------
    Friend Function DecodeAddress(ByVal s As String, ByVal MaxBytes As Integer) As Boolean
        ' decode address like  9-12 
        ' separate by dash
        Dim sa() As String = s.Split("-"c)
        ' must be two integers
        If sa.Length <> 2 Then Return False

        ' These module fields are written before the range checks, so they change even when False
        ' is returned. Valid_SlotToSerial_WithSync reads them right after its own call.
        AddressIndex = StringToByte(sa(0))
        AddressBytes = StringToByte(sa(1))

        ' double check the address range
        If AddressBytes < 1 Then Return False
        ' Callers pass 4 for slot and immediate ranges and 254 for buffer ranges.
        If AddressBytes > MaxBytes Then Return False
        ' CInt makes the sum an Integer, so a Byte sum above 255 cannot overflow. Example: 250-4
        ' gives 254 and passes, while 250-5 gives 255 and is rejected.
        If CInt(AddressIndex) + AddressBytes > 254 Then Return False
        Return True
    End Function


    '-----------------------------------------------------------------------------------------------------------------
    '  Check "Slot to Serial"   send command with Sync
    '-----------------------------------------------------------------------------------------------------------------
    ' Checks that the Syncs are all with the same address

    ' example:
    ' slot        9  to   dxp1  2  9-1  u  100  ms  s
    '                                            1 indication that it is a Sync with range 9-1  
    ' slot 102      to   dxp1  2 10-1  u  200  ms  s
    '                                            1 indication that it is a Sync with range 10-1  
    ' slot 103      to   dxp1  2  9-1



    Private Function Valid_SlotToSerial_WithSync(ByVal sa() As String) As Boolean

        ' quit if it has no option (that could be Sync)
        If sa.Length <= 6 Then Return True
        ' quit if it has no "s" for Sync
        If sa(6).Contains("s") = False Then Return True

        ' get address range
        DecodeAddress(sa(5), 4)

        ' The first time assign the values and go OK
        If SyncAddrIndex < 0 Then
            ' The first Sync-marked line sets the reference range. Later ones must match both
            ' index and byte count exactly, so 9-1 followed by 10-1 is rejected.
            SyncAddrIndex = AddressIndex
            SyncAddrBytes = AddressBytes
            Return True
        End If

        ' The next times compare with the first list.
        ' All the Sync lists of the file MUST be the SAME
        If SyncAddrIndex <> AddressIndex Then Return False
        If SyncAddrBytes <> AddressBytes Then Return False

        Return True
    End Function


    ''' <summary>
    ''' After this reset, the next Sync-marked SlotToSerial line records its range as the new
    ''' reference.
    ''' </summary>
    Friend Sub SyncLineEncountered()
        ' When starting at a new line control the Sync always for the first
        SyncAddrIndex = -1
    End Sub

#End Region

End Module
