Imports System.IO
Imports System.IO.Ports
Imports System.Threading

''' <summary>
''' The serial port of the RS485 bus. A reader thread puts the received bytes in a queue, from
''' which COM_ReadByte takes them with a timeout. Mono's SerialPort cannot open a pseudo-terminal
''' ("Inappropriate ioctl for device"), so off Windows a path that SerialPort refuses (such as the
''' socat link /tmp/ttyTelreMex) is opened as a FileStream; its speed is then left to socat.
''' </summary>
Module Module_COM

    Private Port As SerialPort
    Private PortStream As Stream                ' Port.BaseStream, or the FileStream of a pty
    ' A pty is opened twice, to read and to write: a Mono FileStream shares its buffer between a
    ' Read and a Write from two threads, and sends buffered bytes twice.
    Private WriteStream As Stream
    Private ReadOnly RxQueue As New Queue(Of Byte)
    Private ReadOnly RxEvent As New AutoResetEvent(False)
    Private WaitStopped As Boolean

    ''' <summary>
    ''' A name that opens neither way leaves the port closed (COM_IsOpened False), without errors.
    ''' </summary>
    Friend Sub COM_Open(ByVal PortName As String, ByVal BaudRate As Integer)
        COM_Close()
        Dim st As Stream = Nothing, ws As Stream = Nothing
        Try
            Port = New SerialPort(PortName, BaudRate, Parity.None, 8, StopBits.One)
            ' The reader thread wakes up every 100 ms, so it sees a closed port.
            Port.ReadTimeout = 100
            Port.Open()
            st = Port.BaseStream
            ws = st
        Catch
            Port = Nothing
            If Not Pribevel.OperatingSystemIsWindows Then
                Try
                    st = New FileStream(PortName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1)
                    ws = New FileStream(PortName, FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1)
                Catch
                    If st IsNot Nothing Then st.Close()
                    Exit Sub
                End Try
            End If
        End Try
        If st Is Nothing Then Exit Sub
        SyncLock RxQueue : RxQueue.Clear() : End SyncLock
        WriteStream = ws
        PortStream = st
        Dim t As New Thread(AddressOf ReaderThread_Execute)
        t.IsBackground = True
        t.Start(st)
    End Sub

    ''' <summary>
    ''' Does nothing when no port is open. A pty reader blocked in Read keeps waiting, then sees that
    ''' its stream is no longer the port and ends.
    ''' </summary>
    Friend Sub COM_Close()
        Dim st As Stream = PortStream, ws As Stream = WriteStream
        PortStream = Nothing
        WriteStream = Nothing
        COM_WaitDataReceived_Stop()
        Try
            If Port IsNot Nothing Then Port.Close() Else If st IsNot Nothing Then ws.Close() : st.Close()
        Catch
        End Try
        Port = Nothing
    End Sub

    Friend Function COM_IsOpened() As Boolean
        Return PortStream IsNot Nothing
    End Function

    ''' <summary>
    ''' Ends at once the wait of COM_ReadByte, which then gives -1. The next COM_DiscardInput (the
    ''' start of the next exchange) lets waits run again.
    ''' </summary>
    Friend Sub COM_WaitDataReceived_Stop()
        WaitStopped = True
        RxEvent.Set()
    End Sub

    ''' <summary>
    ''' Nothing is sent when the port is closed. A failed write closes the port (a lost port), so
    ''' the Reconnect option opens it again.
    ''' </summary>
    Friend Sub COM_Write(ByVal data() As Byte)
        Dim st As Stream = WriteStream
        If st Is Nothing Then Exit Sub
        Try
            st.Write(data, 0, data.Length)
            st.Flush()
        Catch
            COM_Close()
        End Try
    End Sub

    ''' <summary>
    ''' Drops what was received so far (late replies), before a new packet is sent.
    ''' </summary>
    Friend Sub COM_DiscardInput()
        SyncLock RxQueue : RxQueue.Clear() : End SyncLock
        WaitStopped = False
    End Sub

    ''' <summary>
    ''' The next received byte (0..255), or -1 when none comes within TimeoutMS.
    ''' </summary>
    Friend Function COM_ReadByte(ByVal TimeoutMS As Integer) As Integer
        Dim sw As Stopwatch = Stopwatch.StartNew
        Do
            SyncLock RxQueue
                If RxQueue.Count > 0 Then Return RxQueue.Dequeue
            End SyncLock
            Dim left As Integer = TimeoutMS - CInt(sw.ElapsedMilliseconds)
            If WaitStopped Or left <= 0 Or PortStream Is Nothing Then Return -1
            RxEvent.WaitOne(left)
        Loop
    End Function

    Private Sub ReaderThread_Execute(ByVal s As Object)
        Dim st As Stream = DirectCast(s, Stream)
        Dim buf(255) As Byte
        Dim n As Integer
        Do
            Try
                n = st.Read(buf, 0, buf.Length)
            Catch ex As TimeoutException
                n = -1
            Catch
                n = 0
            End Try
            If st IsNot PortStream Then Exit Sub
            ' End of stream or an error: the port is lost (a USB adapter unplugged, socat ended)
            If n = 0 Then COM_Close() : Exit Sub
            If n > 0 Then
                SyncLock RxQueue
                    For i As Integer = 0 To n - 1 : RxQueue.Enqueue(buf(i)) : Next
                End SyncLock
                RxEvent.Set()
            End If
        Loop
    End Sub

End Module
