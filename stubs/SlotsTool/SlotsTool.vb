' SlotsTool: a stand-in for the other programs of the machine that read and write the slots
' TelreMex shares (the very same src/Slots.vb, linked into this project).
'
'   mono SlotsTool.exe 5          prints slot 5
'   mono SlotsTool.exe 5 12.5     sets slot 5 to 12.5
Module SlotsTool

    Sub Main(ByVal args() As String)
        If args.Length < 1 Or args.Length > 2 Then
            Console.WriteLine("usage: mono SlotsTool.exe SLOT [VALUE]")
            Exit Sub
        End If
        Dim slot As Integer = CInt(Val(args(0)))
        If args.Length = 2 Then Slots.WriteSlot(slot, CSng(Val(args(1))))
        Console.WriteLine(Slots.ReadSlot(slot).ToString(Globalization.CultureInfo.InvariantCulture))
    End Sub

End Module
