Imports System.IO
Imports System.IO.MemoryMappedFiles

''' <summary>
''' The 1000 slots (0..999), Single values shared with the other programs of the machine. On
''' Windows they are a named memory map. Mono's named maps are not shared between processes, so
''' elsewhere the same map is backed by the file TelreMex_Slots.bin in the temp folder.
''' </summary>
Module Slots

    Friend Const SlotsCount As Integer = 1000
    Private Const MapName As String = "TelreMex_Slots"
    Private Accessor As MemoryMappedViewAccessor

    Private Function View() As MemoryMappedViewAccessor
        If Accessor Is Nothing Then
            Dim map As MemoryMappedFile
            If Pribevel.OperatingSystemIsWindows Then
                map = MemoryMappedFile.CreateOrOpen(MapName, SlotsCount * 4)
            Else
                Dim fs As New FileStream(Path.Combine(Path.GetTempPath(), MapName & ".bin"), FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.ReadWrite)
                If fs.Length < SlotsCount * 4 Then fs.SetLength(SlotsCount * 4)
                map = MemoryMappedFile.CreateFromFile(fs, Nothing, SlotsCount * 4, MemoryMappedFileAccess.ReadWrite, HandleInheritability.None, False)
            End If
            Accessor = map.CreateViewAccessor(0, SlotsCount * 4)
        End If
        Return Accessor
    End Function

    Friend Function ReadSlot(ByVal Slot As Integer) As Single
        Return View.ReadSingle(Slot * 4)
    End Function

    Friend Function ReadSlot_NoNan(ByVal Slot As Integer) As Single
        Dim v As Single = ReadSlot(Slot)
        If Single.IsNaN(v) Then Return 0
        Return v
    End Function

    Friend Sub WriteSlot(ByVal Slot As Integer, ByVal Value As Single)
        View.Write(Slot * 4, Value)
    End Sub

End Module
