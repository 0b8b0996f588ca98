' MotorBus: a stand-in for the motors of the RS485 bus, to run TelreMex without hardware.
' It opens the far end of a socat pty pair and answers the dxp1 packets (READ, WRITE, REG_WRITE +
' ACTION, SYNC_WRITE, RESET, broadcast FE) for the motor IDs it is given, 256 registers each,
' printing every packet it receives or sends and every register it changes.
'
'   socat -d -d pty,raw,echo=0,link=/tmp/ttyMotors pty,raw,echo=0,link=/tmp/ttyTelreMex &
'   mono MotorBus.exe /tmp/ttyMotors 1 2 3 [--image FILE]
'
' Registers: 5 = ID (as Dynamixel / FeeTech: a write changes the ID, so SET DEVICE ID works),
' TMOT 150 = write protection (starts at 1: while it is 1, writes to the registers above 150 are
' refused, register by register), 151 = working mode (200 = ID setting: each broadcast write of
' 155 is taken by the next motor that has not taken one since 200 was written, as a magnet would
' pick it; until then that motor answers no ID), 155 = ID, 160..175 = serial number block: 4 bytes
' of the number, then a 12-byte password that must be SerialNumberPassword (the number is kept,
' not the password). After RESET every byte goes to the boot loader (BootLoader.vb) until its
' ReceiveByte returns False.
Module MotorBus

    Private Class Motor
        Public ID As Byte
        Public Regs(255) As Byte
        Public Picked As Boolean        ' took an ID since the ID setting mode started
        Public Pending() As Byte        ' the parameters of a REG_WRITE waiting for ACTION
    End Class

    Private Const BROADCAST_ID As Byte = &HFE
    Private Const REG_ID As Integer = 5
    Private Const TMOT_WriteProtection As Integer = 150
    Private Const TMOT_WorkingMode As Integer = 151
    Private Const TMOT_ID As Integer = 155
    Private Const TMOT_SerialNumber As Integer = 160
    Private Const SerialNumberPassword As String = "TMOT"

    Private Motors As New List(Of Motor)
    Private Port As FileStream
    Private InBootLoader As Boolean

    Sub Main(ByVal args() As String)
        Dim a As New List(Of String)(args)
        Dim i As Integer = a.IndexOf("--image")
        If i >= 0 And i + 1 < a.Count Then BootLoader.ImageFile = a(i + 1) : a.RemoveRange(i, 2)
        If a.Count < 2 Then
            Console.WriteLine("usage: mono MotorBus.exe PTY ID [ID ...] [--image FILE]")
            Exit Sub
        End If
        For Each s As String In a.Skip(1)
            Dim m As New Motor
            m.ID = CByte(s)
            m.Regs(REG_ID) = m.ID
            m.Regs(TMOT_ID) = m.ID
            m.Regs(TMOT_WriteProtection) = 1
            Motors.Add(m)
        Next
        Port = New FileStream(a(0), FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1)
        Console.WriteLine("MotorBus on " & a(0) & ", motors " & String.Join(" ", Motors.Select(Function(x) x.ID)))

        Dim buf(255) As Byte
        Dim p As New List(Of Byte)
        Do
            Dim n As Integer = Port.Read(buf, 0, buf.Length)
            If n <= 0 Then Exit Do
            For k As Integer = 0 To n - 1
                Dim b As Byte = buf(k)
                If InBootLoader Then InBootLoader = BootLoader.ReceiveByte(b) : Continue For
                p.Add(b)
                ' FF FF ID LEN ...: bytes before a header are dropped, FF FF FF keeps the last two
                If p.Count <= 2 And b <> &HFF Then p.Clear()
                If p.Count = 3 And b = &HFF Then p.RemoveAt(0)
                If p.Count >= 4 AndAlso p.Count = p(3) + 4 Then HandlePacket(p.ToArray) : p.Clear()
            Next
        Loop
        Console.WriteLine("MotorBus: the port was closed")
    End Sub

    Private Function HexText(ByVal p As IEnumerable(Of Byte)) As String
        Return String.Join(" ", p.Select(Function(x) x.ToString("X2")))
    End Function

    Private Function Checksum(ByVal bytes As IEnumerable(Of Byte)) As Byte
        Return CByte((Not bytes.Sum(Function(x) CInt(x))) And &HFF)
    End Function

    Private Sub HandlePacket(ByVal p() As Byte)
        Dim id As Byte = p(2)
        Dim inst As Byte = p(4)
        Dim prm() As Byte = p.Skip(5).Take(p.Length - 6).ToArray
        Dim names As New Dictionary(Of Byte, String) From {{2, "READ"}, {3, "WRITE"}, {4, "REG_WRITE"}, {5, "ACTION"}, {6, "RESET"}, {&H83, "SYNC_WRITE"}}
        Console.WriteLine("<- " & HexText(p) & "   " & If(names.ContainsKey(inst), names(inst), "?") & " to " & If(id = BROADCAST_ID, "broadcast", id.ToString))
        If Checksum(p.Skip(2).Take(p.Length - 3)) <> p(p.Length - 1) Then Console.WriteLine("   bad checksum, ignored") : Exit Sub

        ' A motor in the ID setting mode answers no ID until it has taken one.
        Dim targets As List(Of Motor) = Motors.Where(Function(m) id = BROADCAST_ID Or (m.ID = id And Not (m.Regs(TMOT_WorkingMode) = 200 And Not m.Picked))).ToList
        Select Case inst
            Case 2      ' READ: address, count
                If id = BROADCAST_ID Or targets.Count = 0 Then Exit Sub
                Reply(targets(0).ID, targets(0).Regs.Skip(prm(0)).Take(prm(1)).ToArray)
                Exit Sub
            Case 3      ' WRITE: address, data
                If id = BROADCAST_ID And prm(0) = TMOT_ID And Motors.Any(Function(m) m.Regs(TMOT_WorkingMode) = 200) Then
                    Dim m As Motor = Motors.FirstOrDefault(Function(x) x.Regs(TMOT_WorkingMode) = 200 And Not x.Picked)
                    If m Is Nothing Then Console.WriteLine("   no motor left to take an ID") : Exit Sub
                    m.Picked = True
                    SetID(m, prm(1))
                    Exit Sub
                End If
                For Each m As Motor In targets : WriteRegisters(m, prm) : Next
            Case 4      ' REG_WRITE: address, data, kept until ACTION
                For Each m As Motor In targets : m.Pending = prm : Next
            Case 5      ' ACTION
                For Each m As Motor In targets
                    If m.Pending IsNot Nothing Then WriteRegisters(m, m.Pending) : m.Pending = Nothing
                Next
            Case 6      ' RESET: the motors restart into their boot loader
                BootLoader.Start()
                InBootLoader = True
                Exit Sub
            Case &H83   ' SYNC_WRITE: address, length, then ID and data for each motor
                Dim len As Integer = prm(1)
                For j As Integer = 2 To prm.Length - len - 1 Step len + 1
                    Dim data() As Byte = {prm(0)}.Concat(prm.Skip(j + 1).Take(len)).ToArray
                    Dim mid As Byte = prm(j)
                    For Each m As Motor In Motors.Where(Function(x) x.ID = mid) : WriteRegisters(m, data) : Next
                Next
                Exit Sub
        End Select
        If id <> BROADCAST_ID And targets.Count > 0 Then Reply(targets(0).ID, {})
    End Sub

    Private Sub Reply(ByVal id As Byte, ByVal data() As Byte)
        Dim p As New List(Of Byte) From {&HFF, &HFF, id, CByte(data.Length + 2), 0}
        p.AddRange(data)
        p.Add(Checksum(p.Skip(2)))
        Port.Write(p.ToArray, 0, p.Count)
        Port.Flush()
        Console.WriteLine("-> " & HexText(p))
    End Sub

    ' prm: address, then the data
    Private Sub WriteRegisters(ByVal m As Motor, ByVal prm() As Byte)
        Dim adr As Integer = prm(0)
        If adr = TMOT_SerialNumber And prm.Length = 17 Then
            If Text.Encoding.ASCII.GetString(prm, 5, 12).TrimEnd(Chr(0)) <> SerialNumberPassword Then
                Console.WriteLine("   motor " & m.ID & ": wrong serial number password, refused")
                Exit Sub
            End If
            prm = prm.Take(5).ToArray
        End If
        For j As Integer = 1 To prm.Length - 1
            Dim r As Integer = adr + j - 1
            If r > TMOT_WriteProtection And m.Regs(TMOT_WriteProtection) = 1 Then
                Console.WriteLine("   motor " & m.ID & ": register " & r & " is write protected, refused")
            ElseIf r = REG_ID Then
                SetID(m, prm(j))
            ElseIf r <= 255 Then
                SetRegister(m, r, prm(j))
                If r = TMOT_WorkingMode And prm(j) = 200 Then m.Picked = False
            End If
        Next
    End Sub

    Private Sub SetRegister(ByVal m As Motor, ByVal r As Integer, ByVal v As Byte)
        If m.Regs(r) = v Then Exit Sub
        Console.WriteLine("   motor " & m.ID & ": register " & r & " = " & v & " (was " & m.Regs(r) & ")")
        m.Regs(r) = v
    End Sub

    ' The ID is kept in register 5 and in TMOT register 155.
    Private Sub SetID(ByVal m As Motor, ByVal id As Byte)
        If m.ID <> id Then Console.WriteLine("   motor " & m.ID & ": ID = " & id)
        m.ID = id
        SetRegister(m, REG_ID, id)
        SetRegister(m, TMOT_ID, id)
    End Sub

End Module
