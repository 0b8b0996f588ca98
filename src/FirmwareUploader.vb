''' <summary>
''' Writes a TMOT firmware HEX file to the boot loaders of all the connected motors.
''' </summary>
Module FirmwareUploader

    Friend PageWritingTimeMS As Integer

    Friend Sub FirmwareUpload()
        Throw New NotImplementedException
    End Sub

End Module
