''' <summary>
''' Reading numbers from the tokens of the commands text: only the leading number counts, so
''' "250k" gives 250 and "9x" gives 9. Text without a leading number gives 0.
''' </summary>
Module Module_Conversions

    Friend Function StringToInt32(ByVal s As String) As Integer
        Return CInt(Math.Max(Integer.MinValue, Math.Min(Integer.MaxValue, Val(s))))
    End Function

    Friend Function StringToByte(ByVal s As String) As Byte
        Return CByte(Math.Max(0, Math.Min(255, Val(s))))
    End Function

    Friend Function StringToSingle(ByVal s As String) As Single
        Return CSng(Val(s))
    End Function

End Module
