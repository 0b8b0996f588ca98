''' <summary>
''' The serial port of the RS485 bus.
''' </summary>
Module Module_COM

    Friend Sub COM_Open(ByVal PortName As String, ByVal BaudRate As Integer)
        Throw New NotImplementedException
    End Sub

    Friend Sub COM_Close()
        Throw New NotImplementedException
    End Sub

    Friend Function COM_IsOpened() As Boolean
        Throw New NotImplementedException
    End Function

    Friend Sub COM_WaitDataReceived_Stop()
        Throw New NotImplementedException
    End Sub

End Module
