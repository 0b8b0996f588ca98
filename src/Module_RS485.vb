''' <summary>
''' Packets on the RS485 bus (dxp1: Dynamixel protocol 1.0 framing).
'''   instruction: FF FF ID LEN INST params CHK      status: FF FF ID LEN ERR params CHK
'''   LEN = params + 2, CHK = NOT(ID + LEN + INST/ERR + params) AND FF
''' Values are little-endian two's complement on NumBytes bytes. Broadcast (FE) is never answered.
''' Runs on the fast thread too: nothing here touches a Form.
''' </summary>
Module Module_RS485

    Friend SentPackets As Integer
    Friend ReceivedPackets As Integer
    Friend BaudRates() As Integer = {}
    Friend BaudRateRegisterIndex As Integer = -1

    Private Const INST_READ As Byte = &H2
    Private Const INST_WRITE As Byte = &H3
    Private Const INST_REG_WRITE As Byte = &H4
    Private Const INST_ACTION As Byte = &H5
    Private Const INST_RESET As Byte = &H6
    Private Const INST_SYNC_WRITE As Byte = &H83
    Private Const BROADCAST_ID As Byte = &HFE

    ' Serial number block: 4 bytes of the number (little-endian, unsigned), then 12 bytes of the
    ' password (ASCII, padded with 0), written together from this register.
    Private Const TMOT_SerialNumber As Byte = 160
    Private Const PasswordLength As Integer = 12

    ' The wait for a status packet. A motor that does not answer within it gives no value.
    Private Const ReplyTimeoutMS As Integer = 20

    ' One packet and its reply at a time: the fast thread and the Options window share the bus.
    Private ReadOnly BusLock As New Object

    ' "dxp1 N a-b to buffer" lines copy the registers of device N here, at their own addresses.
    ' BufferValid is False when the last reading of that device got no reply.
    Private Buffers(255)() As Byte
    Private BufferValid(255) As Boolean


    ' ======================================================================
    ' OPTIONS COMMANDS
    ' ======================================================================
    Friend Sub RS485_BroadcastSingleByte(ByVal Address As Byte, ByVal Value As Byte)
        Exchange(BROADCAST_ID, INST_WRITE, {Address, Value}, 0)
    End Sub

    ''' <summary>
    ''' The register value (0..255), or -1 when nothing (or a bad packet) answers.
    ''' </summary>
    Friend Function RS485_ReadSingleByte(ByVal ID As Byte, ByVal Address As Byte) As Integer
        Dim b() As Byte = Exchange(ID, INST_READ, {Address, 1}, 1)
        If b Is Nothing Then Return -1
        Return b(0)
    End Function

    ''' <summary>
    ''' For the one motor on the bus: eeprom unlocked (0 to EnableAddress), the ID written, eeprom
    ''' locked again (1), all to broadcast.
    ''' </summary>
    Friend Sub RS485_SetDeviceIdentifier(ByVal EnableAddress As Byte, ByVal IDAddress As Byte, ByVal Identifier As Byte)
        RS485_BroadcastSingleByte(EnableAddress, 0)
        RS485_BroadcastSingleByte(IDAddress, Identifier)
        RS485_BroadcastSingleByte(EnableAddress, 1)
    End Sub

    Friend Sub RS485_WriteProtectOFF()
        RS485_BroadcastSingleByte(TMOT_WriteProtection, TMOT_WriteProtectionOFF)
    End Sub

    Friend Sub RS485_WriteProtectON()
        RS485_BroadcastSingleByte(TMOT_WriteProtection, TMOT_WriteProtectionON)
    End Sub

    ''' <summary>
    ''' TMOT motors restart into their boot loader.
    ''' </summary>
    Friend Sub RS485_ResetMicro()
        Exchange(BROADCAST_ID, INST_RESET, {}, 0)
    End Sub

    Friend Sub RS485_WriteSerialNumber(ByVal SerialNumber As Double, ByVal Password As String)
        Dim p As New List(Of Byte) From {TMOT_SerialNumber}
        p.AddRange(ValueToBytes(CLng(SerialNumber), 4))
        p.AddRange(Text.Encoding.ASCII.GetBytes(Password.PadRight(PasswordLength, Chr(0)).Substring(0, PasswordLength)))
        Exchange(BROADCAST_ID, INST_WRITE, p.ToArray, 0)
    End Sub


    ' ======================================================================
    ' TRANSFER ROWS (TransferFunctions.ReadWriteRegisters)
    ' ======================================================================

    ''' <summary>
    ''' Option S: the row joins TransferDataAccumulator and the next sync line sends it. Option W:
    ''' REG_WRITE, carried out by the next action line. Otherwise WRITE.
    ''' </summary>
    Friend Sub RS485_SlotToSerial(ByVal td As TransferData)
        If HasOption(td, "S") Then
            If Not TransferDataAccumulator.Contains(td) Then TransferDataAccumulator.Add(td)
        Else
            WriteRegisters(td, Slots.ReadSlot_NoNan(td.Slot), If(HasOption(td, "W"), INST_REG_WRITE, INST_WRITE))
        End If
    End Sub

    Friend Sub RS485_ImmediateToSerial(ByVal td As TransferData)
        WriteRegisters(td, td.ImmediateValue, INST_WRITE)
    End Sub

    Friend Sub RS485_SerialToSlot(ByVal td As TransferData)
        Dim b() As Byte = Exchange(td.Device, INST_READ, {td.Address, td.NumBytes}, td.NumBytes)
        If b IsNot Nothing Then Slots.WriteSlot(td.Slot, StepsToValue(td, BytesToValue(b, 0, td.NumBytes)))
    End Sub

    Friend Sub RS485_SerialToBuffer(ByVal td As TransferData)
        Dim b() As Byte = Exchange(td.Device, INST_READ, {td.Address, td.NumBytes}, td.NumBytes)
        BufferValid(td.Device) = b IsNot Nothing
        If b Is Nothing Then Exit Sub
        If Buffers(td.Device) Is Nothing Then ReDim Buffers(td.Device)(255)
        b.CopyTo(Buffers(td.Device), td.Address)
    End Sub

    ''' <summary>
    ''' The row's Device is the device of the buffer line above it.
    ''' </summary>
    Friend Sub RS485_BufferToSlot(ByVal td As TransferData)
        If Not BufferValid(td.Device) Then Exit Sub
        Slots.WriteSlot(td.Slot, StepsToValue(td, BytesToValue(Buffers(td.Device), td.Address, td.NumBytes)))
    End Sub

    Friend Sub RS485_ActionCommand()
        Exchange(BROADCAST_ID, INST_ACTION, {}, 0)
    End Sub

    ''' <summary>
    ''' One SYNC_WRITE with the rows gathered since the last sync line (the parser made their
    ''' ranges equal), each with the present value of its slot. Nothing is sent when none.
    ''' </summary>
    Friend Sub RS485_SyncCommand()
        If TransferDataAccumulator.Count = 0 Then Exit Sub
        Dim first As TransferData = TransferDataAccumulator(0)
        Dim p As New List(Of Byte) From {first.Address, first.NumBytes}
        For Each td As TransferData In TransferDataAccumulator
            p.Add(td.Device)
            p.AddRange(ValueToBytes(ValueToSteps(td, Slots.ReadSlot_NoNan(td.Slot)), first.NumBytes))
        Next
        TransferDataAccumulator.Clear()
        Exchange(BROADCAST_ID, INST_SYNC_WRITE, p.ToArray, 0)
    End Sub


    ' ======================================================================
    ' VALUES
    ' ======================================================================

    ' Options are upper case; dashes and underscores are ignored, as in the validators.
    Private Function HasOption(ByVal td As TransferData, ByVal opt As String) As Boolean
        Return td.Options.Replace("-", "").Replace("_", "").Contains(opt)
    End Function

    ''' <summary>
    ''' Sending: U = x StepsPerUnits_Send(address), then M = MirrorValues(address) minus the value
    ''' in steps. A factor 0 (no stepsperunit line for the address) leaves the value unscaled.
    ''' </summary>
    Private Function ValueToSteps(ByVal td As TransferData, ByVal v As Single) As Long
        If HasOption(td, "U") AndAlso StepsPerUnits_Send(td.Address) <> 0 Then v *= StepsPerUnits_Send(td.Address)
        If HasOption(td, "M") Then v = MirrorValues(td.Address) - v
        Return CLng(Math.Round(v, MidpointRounding.AwayFromZero))
    End Function

    ''' <summary>
    ''' Reading: D01 / D12 = a reading that wraps round, unwrapped: over the whole range of its
    ''' NumBytes (D01) or over 12 bits, 0..4095 (D12). Each motor is unwrapped on its own:
    ''' Mod_OldValue(device) keeps its last reading, Mod_Accumulator(device) counts the wraps (a
    ''' jump of more than half the range), both start again with the first reading of a new row.
    ''' Then M = MirrorValues(address) minus the steps, then U = / StepsPerUnits_Receive(address)
    ''' (a factor 0 leaves the value unscaled).
    ''' </summary>
    Private Function StepsToValue(ByVal td As TransferData, ByVal steps As Long) As Single
        Dim v As Single = steps
        Dim range As Single = If(HasOption(td, "D12"), 4096, If(HasOption(td, "D01"), CSng(2 ^ (8 * td.NumBytes)), 0))
        If range > 0 Then
            Dim a As Byte = td.Device
            ' OldValue of a reading row is used only to mark its first reading.
            If td.OldValue = -2147483647 Then Mod_OldValue(a) = v : Mod_Accumulator(a) = 0 : td.OldValue = 0
            If v - Mod_OldValue(a) < -range / 2 Then Mod_Accumulator(a) += 1
            If v - Mod_OldValue(a) > range / 2 Then Mod_Accumulator(a) -= 1
            Mod_OldValue(a) = v
            v += Mod_Accumulator(a) * range
        End If
        If HasOption(td, "M") Then v = MirrorValues(td.Address) - v
        If HasOption(td, "U") AndAlso StepsPerUnits_Receive(td.Address) <> 0 Then v /= StepsPerUnits_Receive(td.Address)
        Return v
    End Function

    Private Function ValueToBytes(ByVal v As Long, ByVal NumBytes As Integer) As Byte()
        Dim b(NumBytes - 1) As Byte
        For i As Integer = 0 To NumBytes - 1
            b(i) = CByte((v >> (8 * i)) And &HFF)
        Next
        Return b
    End Function

    ' Sign-extended from the top bit of the last byte
    Private Function BytesToValue(ByVal b() As Byte, ByVal Index As Integer, ByVal NumBytes As Integer) As Long
        Dim v As Long = 0
        For i As Integer = NumBytes - 1 To 0 Step -1
            v = (v << 8) Or b(Index + i)
        Next
        If b(Index + NumBytes - 1) >= 128 Then v -= 1L << (8 * NumBytes)
        Return v
    End Function


    ' ======================================================================
    ' PACKETS
    ' ======================================================================

    ' DisableReturnPackets: writes do not wait for a status packet.
    Private Sub WriteRegisters(ByVal td As TransferData, ByVal Value As Single, ByVal Instruction As Byte)
        Dim p As New List(Of Byte) From {td.Address}
        p.AddRange(ValueToBytes(ValueToSteps(td, Value), td.NumBytes))
        Exchange(td.Device, Instruction, p.ToArray, If(DisableReturnPackets, -1, 0))
    End Sub

    ''' <summary>
    ''' Sends a packet. Then, unless ID is broadcast or ReplyCount is -1, waits for the status
    ''' packet of ID with ReplyCount parameters and returns them: Nothing when no good reply comes
    ''' (not counted as received). Nothing is sent while the port is closed.
    ''' </summary>
    Private Function Exchange(ByVal ID As Byte, ByVal Instruction As Byte, ByVal Params() As Byte, ByVal ReplyCount As Integer) As Byte()
        If Not COM_IsOpened() Then Return Nothing
        Dim p As New List(Of Byte) From {&HFF, &HFF, ID, CByte(Params.Length + 2), Instruction}
        p.AddRange(Params)
        p.Add(Checksum(p.Skip(2)))
        SyncLock BusLock
            COM_DiscardInput()
            COM_Write(p.ToArray)
            SentPackets += 1
            If ID = BROADCAST_ID Or ReplyCount < 0 Then Return Nothing
            Return ReceiveStatus(ID, ReplyCount)
        End SyncLock
    End Function

    Private Function Checksum(ByVal bytes As IEnumerable(Of Byte)) As Byte
        Return CByte((Not bytes.Sum(Function(x) CInt(x))) And &HFF)
    End Function

    ' Packets of other IDs or lengths (late replies) are skipped; a bad checksum ends the wait.
    Private Function ReceiveStatus(ByVal ID As Byte, ByVal Count As Integer) As Byte()
        Dim prev As Integer = -1
        Do
            Dim b As Integer = COM_ReadByte(ReplyTimeoutMS)
            If b < 0 Then Return Nothing
            If prev = &HFF And b = &HFF Then
                Dim idlen() As Byte = ReadBytes(2)
                If idlen Is Nothing Then Return Nothing
                Dim rest() As Byte = ReadBytes(idlen(1))        ' ERR, params, CHK
                If rest Is Nothing OrElse rest.Length < 2 Then Return Nothing
                If Checksum(idlen.Concat(rest.Take(rest.Length - 1))) <> rest(rest.Length - 1) Then Return Nothing
                If idlen(0) = ID And rest.Length = Count + 2 Then
                    ReceivedPackets += 1
                    Return rest.Skip(1).Take(Count).ToArray
                End If
                b = -1
            End If
            prev = b
        Loop
    End Function

    Private Function ReadBytes(ByVal n As Integer) As Byte()
        Dim r(n - 1) As Byte
        For i As Integer = 0 To n - 1
            Dim b As Integer = COM_ReadByte(ReplyTimeoutMS)
            If b < 0 Then Return Nothing
            r(i) = CByte(b)
        Next
        Return r
    End Function

End Module
