''' <summary>
''' Packets on the RS485 bus (dxp1: Dynamixel protocol 1.0 framing).
''' </summary>
Module Module_RS485

    Friend SentPackets As Integer
    Friend ReceivedPackets As Integer
    Friend BaudRates() As Integer = {}
    Friend BaudRateRegisterIndex As Integer = -1

    Friend Sub RS485_BroadcastSingleByte(ByVal Address As Byte, ByVal Value As Byte)
        Throw New NotImplementedException
    End Sub

    Friend Function RS485_ReadSingleByte(ByVal ID As Byte, ByVal Address As Byte) As Integer
        Throw New NotImplementedException
    End Function

    Friend Sub RS485_SetDeviceIdentifier(ByVal EnableAddress As Byte, ByVal IDAddress As Byte, ByVal Identifier As Byte)
        Throw New NotImplementedException
    End Sub

    Friend Sub RS485_WriteProtectOFF()
        Throw New NotImplementedException
    End Sub

    Friend Sub RS485_WriteProtectON()
        Throw New NotImplementedException
    End Sub

    Friend Sub RS485_ResetMicro()
        Throw New NotImplementedException
    End Sub

    Friend Sub RS485_WriteSerialNumber(ByVal SerialNumber As Double, ByVal Password As String)
        Throw New NotImplementedException
    End Sub

    Friend Sub RS485_SlotToSerial(ByVal td As TransferData)
        Throw New NotImplementedException
    End Sub

    Friend Sub RS485_ImmediateToSerial(ByVal td As TransferData)
        Throw New NotImplementedException
    End Sub

    Friend Sub RS485_SerialToSlot(ByVal td As TransferData)
        Throw New NotImplementedException
    End Sub

    Friend Sub RS485_SerialToBuffer(ByVal td As TransferData)
        Throw New NotImplementedException
    End Sub

    Friend Sub RS485_BufferToSlot(ByVal td As TransferData)
        Throw New NotImplementedException
    End Sub

    Friend Sub RS485_ActionCommand()
        Throw New NotImplementedException
    End Sub

    Friend Sub RS485_SyncCommand()
        Throw New NotImplementedException
    End Sub

End Module
