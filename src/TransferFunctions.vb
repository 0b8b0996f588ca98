' Turns the transfer script held in Form1.RTB into a list of TransferData rows and runs that list
' on a background thread, moving values between slots and devices on the serial bus.
' ReinitTransferLists reads the script twice: a first pass sets per-address factors and bus
' settings from every line, and a second builds the rows, honouring sections and a closing end
' line. FastThread_Execute repeats ReadWriteRegisters with a LoopTimeMillisec pause, or runs
' Test_MotorID_Reply while the ID sequence flag is set. UpdateSectionSelector re-parses when the
' selector slot changes, and Statistics_Update turns the counters into FPS and activity figures.
Imports System.Threading
Imports Pribevel

Module TransferFunctions

    ''' <summary>
    ''' Cleared on every parse and set only by a one-word disablereturnpackets line.
    ''' </summary>
    Friend DisableReturnPackets As Boolean = False

    ' TRANSFER VARIABLES AND DATA FOR TRANSFER BETWEEN SLOTS AND SERIAL PORT
    ' =======================================================================
    '
    ' -----------------------------------------------------------------
    ' NOTES ABOUT MOTORS SOFTWARE
    ' -----------------------------------------------------------------
    '
    '      They have different StepsPerUnit for send and receive
    '      because the data returned by the motors is in units different
    '      from the units used by commands.
    '
    '      They are implemented as if they were like "Gain" in amplifiers
    '      and so in the transfer screen they behave as follows:
    '
    '                        StepsPerUnit StepsPerUnit
    '           Card units <-----------------------------> Steps command
    '
    '                             
    '                        StepsPerUnit Send
    '           Card units ----------------------------->  Steps command
    '
    '                             
    '                       StepsPerUnit Receive 
    '         Card units <-----------------------------    Steps returned
    '
    '
    ' -----------------------------------------------------------------
    ' NOTES ABOUT THE SYNTAX
    ' -----------------------------------------------------------------
    '
    ' caution: I wrote this, but in the end does not look true
    '
    '      Syntax similar to the commands provided to
    '      the motors has been selected mainly so that
    '      in case you want to write a "language script"
    '      it will be as easy as possible
    '
    '' ------------------------------------------------------------------


    ' StepsPerUnit
    ' -----------------------------------------------------------------
    '
    '    - When receiving, it is used to convert from "steps"     to "physical units"
    '      ( "physical units" = "Slots" = "internally to the Card" ) 
    '
    '    - When sending,   it is used to convert from "physical units" to "steps"
    '
    ' note: The slots are integer, and with 0.001 resolution.
    '       In this way the conversion of steps to physical units
    '       can be made with a good resolution ( 1/1999 ).
    '
    Friend StepsPerUnits_Send(255) As Single       ' can be negative
    ''' <summary>
    ''' Both arrays hold 256 factors, one per address 0 to 255, and are zeroed on every parse before
    ''' stepsperunit lines fill them.
    ''' </summary>
    Friend StepsPerUnits_Receive(255) As Single    ' can be negative

    ''' <summary>
    ''' Per-address value set by mirror lines, zeroed on every parse.
    ''' </summary>
    Friend MirrorValues(255) As Single

    Friend Mod_Accumulator(255) As Integer
    Friend Mod_OldValue(255) As Single

    ''' <summary>
    ''' Section number most recently named by a section line during the second parse pass; it starts
    ''' at 0 on each parse.
    ''' </summary>
    Private ActualSection As Integer
    ''' <summary>
    ''' Selector slot value in force; rows from sections other than this one and section 0 are
    ''' skipped.
    ''' </summary>
    Private ActualSectionSlotValue As Integer
    Friend SlotToEnable As Integer = -1
    Friend SlotForFPS As Integer = -1
    ''' <summary>
    ''' Milliseconds slept after each pass of ReadWriteRegisters; set back to 1 on every parse.
    ''' </summary>
    Private LoopTimeMillisec As Integer = 1             ' = 1000 Hz otherwise limit to 1 kHz exactly
    ''' <summary>
    ''' Sections are used only when this is above 0.
    ''' </summary>
    Private SectionSelectorSlot As Integer = -1         ' = -1 = none
    ''' <summary>
    ''' Device of the last valid five-token dxp1 line, taken by the buffer rows that follow it;
    ''' ReinitTransferLists does not reset it.
    ''' </summary>
    Private LastBufferDevice As Byte = 0

    ''' <summary>
    ''' Activity level from 0 to 15, raised by each Statistics_Update call that saw sent packets and
    ''' lowered by each that saw none.
    ''' </summary>
    Friend Stat_Working As Double
    Friend Stat_FPS As Double
    ''' <summary>
    ''' Passes of ReadWriteRegisters since the last Statistics_Update.
    ''' </summary>
    Private ExchangedFrames As Integer

    Private FastTimerThread As Threading.Thread            ' Thread for FastTimer

    ''' <summary>
    ''' Raised by FastTimer_Stop; the thread loop and each pass of ReadWriteRegisters check it.
    ''' </summary>
    Friend StopThreadFlag As Boolean


    ' ======================================================================
    ' PARSE THE TRANSFER LIST IN THE TEXT CONTROL
    ' ======================================================================
    Private TransferData_List As New List(Of TransferData)
    Friend TransferDataAccumulator As New List(Of TransferData)

    Friend Enum TransferTypes
        SerialToSlot = 0
        SlotToSerial = 1
        ImmediateToSerial = 2
        SerialToBuffer = 3
        BufferToSlot = 4
        Action = 5
        Sync = 6
    End Enum

    ''' <summary>
    ''' One executable row of the script: the kind of transfer, the slot it reads or fills (-1 for
    ''' immediate rows), the device and decoded address, the upper-cased options and, for immediate
    ''' rows, the value to send once.
    ''' </summary>
    Friend Class TransferData
        Public TransferType As TransferTypes
        Public Slot As Integer
        Public Device As Byte
        Public Address As Byte
        Public NumBytes As Byte
        Public OldValue As Single
        Public Options As String
        Public ImmediateValue As Single
        Public Executed As Boolean = False
        Public Sub New(ByVal TransferType As TransferTypes, ByVal Slot As Integer, ByVal Device As Byte, ByVal Address As Byte, ByVal NumBytes As Byte, Optional ByVal Options As String = "", Optional ByVal ImmediateValue As Single = 0)
            Me.TransferType = TransferType
            Me.Slot = Slot
            Me.Device = Device
            Me.Address = Address
            Me.NumBytes = NumBytes
            ' Starts at -2147483647, so the first change test in ReadWriteRegisters passes and the
            ' slot is sent on the first pass, unless the slot is within 0.0001 of that number.
            Me.OldValue = -2147483647
            Me.Options = Options
            Me.ImmediateValue = ImmediateValue
        End Sub
    End Class

    ''' <summary>
    ''' Rebuilds all settings and rows from scratch on each call, so immediate rows created here are
    ''' unsent and will be sent once more.
    ''' </summary>
    Friend Sub ReinitTransferLists(ByVal la() As String)

        SectionSelectorSlot = -1
        ' An empty baud-rate list and index -1 stand until a valid baudrates or baudrateregister
        ' line is read.
        ReDim BaudRates(-1)
        BaudRateRegisterIndex = -1
        ActualSection = 0
        DisableReturnPackets = False     ' possible override of driver parameter
        ' ReDim without Preserve sets every factor and mirror value back to 0 before the lines
        ' are read, and the loop time goes back to its default.
        ReDim StepsPerUnits_Send(255)
        ReDim StepsPerUnits_Receive(255)
        ReDim MirrorValues(255)
        LoopTimeMillisec = 1
        SlotToEnable = -1
        SlotForFPS = -1

        Dim lx() As String
        ' First pass: reads settings from every line with the RTB tokenizer, ignoring sections and
        ' any end line, so settings placed after end still apply.
        For Each l As String In la
            lx = Form1.RTB.Tokenize(l)
            Select Case lx.Length
                Case 1
                    Select Case lx(0)
                        Case "disablereturnpackets" : DisableReturnPackets = True
                    End Select
                Case 2
                    Select Case lx(0)
                        Case "baudrates" : If ValidLine_BaudRates(lx) Then BaudRates = GetBaudRatesArray(lx)
                        Case "baudrateregister" : If ValidLine_BaudRateRegister(lx) Then BaudRateRegisterIndex = StringToInt32(lx(1))
                        Case "looptimemillisec" : If ValidLoopTimeMillisec(lx(1)) Then LoopTimeMillisec = StringToInt32(lx(1))
                        Case "sectionselectorslot" : If ValidLine_SectionSelectionSlot(lx) Then SectionSelectorSlot = StringToInt32(lx(1))
                    End Select
                Case 3
                    Select Case lx(0)
                        ' Three tokens set one factor for both directions: stepsperunit 12 0.5
                        ' makes send and receive 0.5 for address 12. Four tokens set them apart,
                        ' as in stepsperunit 12 0.5 2. Addresses outside 0 to 255 are ignored.
                        Case "stepsperunit", "stepsperdegree", "stepspermm"
                            If IsNumeric(lx(1)) And IsNumeric(lx(2)) Then
                                Dim adr As Integer = StringToInt32(lx(1))
                                If adr >= 0 And adr <= 255 Then
                                    StepsPerUnits_Send(adr) = CSng(Val(lx(2)))
                                    StepsPerUnits_Receive(adr) = StepsPerUnits_Send(adr)
                                End If
                            End If
                        Case "mirror"
                            If IsNumeric(lx(1)) And IsNumeric(lx(2)) Then
                                Dim adr As Integer = StringToInt32(lx(1))
                                If adr >= 0 And adr <= 255 Then
                                    MirrorValues(adr) = CSng(Val(lx(2)))
                                End If
                            End If
                    End Select
                Case 4
                    Select Case lx(0)
                        Case "stepsperunit", "stepsperdegree", "stepspermm"
                            If IsNumeric(lx(1)) And IsNumeric(lx(2)) And IsNumeric(lx(3)) Then
                                Dim adr As Integer = StringToInt32(lx(1))
                                If adr >= 0 And adr <= 255 Then
                                    StepsPerUnits_Send(adr) = CSng(Val(lx(2)))
                                    StepsPerUnits_Receive(adr) = CSng(Val(lx(3)))
                                End If
                            End If
                    End Select
            End Select
        Next


        TransferData_List.Clear()
        TransferDataAccumulator.Clear()

        Dim str As String

        ' Second pass: each line is reduced to single spaces, lower case and no comments, then
        ' split on spaces; the token count and first token choose the row kind.
        For Each l As String In la

            str = ReplaceMultipleSpacesAndTabAndTrim(l).ToLower
            Form1.RTB.RemoveComments(str)
            lx = str.Split(" "c)

            ' With selector value 2, lines after section 1 are skipped, while lines before any
            ' section line, after section 2 or after section 0 are kept. A kept section line is
            ' then dropped, since no two-token row exists.
            If SectionSelectorSlot > 0 Then
                If lx.Length = 2 AndAlso lx(0) = "section" Then ActualSection = StringToInt32(lx(1))
                If ActualSection <> ActualSectionSlotValue And ActualSection <> 0 Then Continue For
            End If

            Select Case lx.Length
                Case 1
                    Select Case lx(0)
                        ' Stops building rows at the first end line; any other single word is
                        ' ignored.
                        Case "end" : GoTo EXIT_READ_LIST
                        Case Else : Continue For
                    End Select
                Case 3
                    Select Case lx(0)
                        Case "action" : If ValidLine_Action(lx) Then TransferData_List.Add(New TransferData(TransferTypes.Action, 0, 0, 0, 0))
                    End Select
                    Select Case lx(0)
                        ' In a single-line If, both statements after Then depend on the test, so
                        ' SyncLineEncountered runs only for a valid sync line.
                        Case "sync" : If ValidLine_Sync(lx) Then TransferData_List.Add(New TransferData(TransferTypes.Sync, 0, 0, 0, 0)) : SyncLineEncountered()
                    End Select
                Case 4
                    Select Case lx(0)
                        ' Set by the second pass, these two slots follow sections and the end
                        ' line, unlike the first-pass settings.
                        Case "fps" : If lx(1) = "to" And lx(2) = "slot" And IsNumeric(lx(3)) AndAlso ValidSlotNumbers(lx(3)) Then SlotForFPS = DecodeSlot(lx(3))
                        Case "slot" : If IsNumeric(lx(1)) And lx(2) = "to" And lx(3) = "enable" AndAlso ValidSlotNumbers(lx(1)) Then SlotToEnable = DecodeSlot(lx(1))
                    End Select
                Case 5

                    Select Case lx(0)
                        Case "dxp1"
                            If ValidLine_SerialToBuffer(lx) Then
                                ' DecodeAddress leaves its result in AddressIndex and
                                ' AddressBytes, which are read straight after each call.
                                DecodeAddress(lx(2), 254)
                                TransferData_List.Add(New TransferData(TransferTypes.SerialToBuffer, 0, DecodeDevice(lx(1)), AddressIndex, AddressBytes))
                                LastBufferDevice = DecodeDevice(lx(1))
                            End If
                        Case "buffer"
                            If ValidLine_BufferToSlot(lx) Then
                                DecodeAddress(lx(1), 4)
                                TransferData_List.Add(New TransferData(TransferTypes.BufferToSlot, DecodeSlot(lx(4)), LastBufferDevice, AddressIndex, AddressBytes))
                            End If
                        Case Else
                            ' Any other valid 5-token line starts with its immediate value,
                            ' read with StringToSingle as in 6-token lines.
                            If ValidLine_ImmediateToSerial(lx) Then
                                DecodeAddress(lx(4), 4)
                                ' Token layout: value first, device fourth, address fifth; the
                                ' slot is -1 because no slot is involved.
                                TransferData_List.Add(New TransferData(TransferTypes.ImmediateToSerial, -1, DecodeDevice(lx(3)), AddressIndex, AddressBytes, "", StringToSingle(lx(0))))
                            End If
                    End Select
                Case 6
                    Select Case lx(0)
                        Case "slot"
                            If ValidLine_SlotToSerial(lx) Then
                                ' Slot second, device fifth, address sixth and, on seven-token
                                ' lines, options seventh.
                                DecodeAddress(lx(5), 4)
                                TransferData_List.Add(New TransferData(TransferTypes.SlotToSerial, DecodeSlot(lx(1)), DecodeDevice(lx(4)), AddressIndex, AddressBytes))
                            End If
                        Case "dxp1"
                            If ValidLine_SerialToSlot(lx) Then
                                ' Device second, address third, slot sixth and, on seven-token
                                ' lines, options seventh.
                                DecodeAddress(lx(2), 4)
                                TransferData_List.Add(New TransferData(TransferTypes.SerialToSlot, DecodeSlot(lx(5)), DecodeDevice(lx(1)), AddressIndex, AddressBytes))
                            End If
                        Case "buffer"
                            If ValidLine_BufferToSlot(lx) Then
                                DecodeAddress(lx(1), 4)
                                ' Options are upper-cased because the line was lowered, so
                                ' ReadWriteRegisters can test for "A".
                                TransferData_List.Add(New TransferData(TransferTypes.BufferToSlot, DecodeSlot(lx(4)), LastBufferDevice, AddressIndex, AddressBytes, lx(5).ToUpper))
                            End If
                        Case Else
                            If ValidLine_ImmediateToSerial(lx) Then
                                DecodeAddress(lx(4), 4)
                                TransferData_List.Add(New TransferData(TransferTypes.ImmediateToSerial, -1, DecodeDevice(lx(3)), AddressIndex, AddressBytes, lx(5).ToUpper, StringToSingle(lx(0))))
                            End If
                    End Select
                Case 7
                    Select Case lx(0)
                        Case "slot"
                            If ValidLine_SlotToSerial(lx) Then
                                DecodeAddress(lx(5), 4)
                                TransferData_List.Add(New TransferData(TransferTypes.SlotToSerial, DecodeSlot(lx(1)), DecodeDevice(lx(4)), AddressIndex, AddressBytes, lx(6).ToUpper))
                            End If
                        Case "dxp1"
                            If ValidLine_SerialToSlot(lx) Then
                                DecodeAddress(lx(2), 4)
                                TransferData_List.Add(New TransferData(TransferTypes.SerialToSlot, DecodeSlot(lx(5)), DecodeDevice(lx(1)), AddressIndex, AddressBytes, lx(6).ToUpper))
                            End If
                    End Select
                Case Else
                    Continue For
            End Select
        Next
EXIT_READ_LIST:

    End Sub

    Friend Sub UpdateSectionSelector()
        If SectionSelectorSlot <= 0 Then Exit Sub
        ' CInt rounds to the nearest integer with halves to even, so a slot value of 2.5 selects
        ' section 2; the script is re-parsed only when this number changes.
        Dim v As Integer = CInt(Slots.ReadSlot(SectionSelectorSlot))
        If v = ActualSectionSlotValue Then Exit Sub
        ' Stored before re-parsing, so the section filter uses the new value.
        ActualSectionSlotValue = v
        RTB_Lines = Form1.RTB.Lines
        ReinitTransferLists(RTB_Lines)
    End Sub

    ''' <summary>
    ''' One pass over the rows in script order, stopping early when the stop flag is raised or the
    ''' port is closed.
    ''' </summary>
    Friend Sub ReadWriteRegisters()

        Dim NewValue As Single
        Try
            For Each tdRow As TransferData In TransferData_List
                If StopThreadFlag Or Not COM_IsOpened() Then Exit For

                Select Case tdRow.TransferType

                    Case TransferTypes.SlotToSerial    ' from a slot to a serial port
                        ' Rows with option A are sent on every pass; others only when the slot
                        ' moved by more than 0.0001 since the last send. With 1.0 last sent,
                        ' 1.00005 is skipped, while 1.0002 is sent and stored.
                        If tdRow.Options.Contains("A") Then
                            RS485_SlotToSerial(tdRow)
                        Else
                            NewValue = Slots.ReadSlot_NoNan(tdRow.Slot)
                            If Math.Abs(NewValue - tdRow.OldValue) > 0.0001 Then
                                tdRow.OldValue = NewValue
                                RS485_SlotToSerial(tdRow)
                            End If
                        End If

                    Case TransferTypes.Action
                        RS485_ActionCommand()

                    Case TransferTypes.Sync
                        RS485_SyncCommand()

                    ' Executed stays set until a re-parse creates new rows, so each immediate
                    ' value goes out once per parse.
                    Case TransferTypes.ImmediateToSerial            ' Any command having an "immediate" as data, sent only once
                        If tdRow.Executed = False Then
                            RS485_ImmediateToSerial(tdRow)
                            tdRow.Executed = True
                        End If

                    Case TransferTypes.SerialToSlot
                        RS485_SerialToSlot(tdRow)
                    Case TransferTypes.SerialToBuffer
                        RS485_SerialToBuffer(tdRow)
                    Case TransferTypes.BufferToSlot
                        RS485_BufferToSlot(tdRow)

                End Select

            Next
            ' Sleeps one millisecond more when no packet has been received since the last
            ' Statistics_Update. An early exit still counts the frame, but an exception ends the
            ' pass without counting it.
            If ReceivedPackets = 0 Then Thread.Sleep(1)
            ExchangedFrames += 1
        Catch
        End Try
    End Sub


    ' ----------------------------------------------------------------------
    ' STATISTICS  
    ' ----------------------------------------------------------------------
    Friend Sub Statistics_Update()
        ' Each call moves Stat_Working one step toward 15 if packets were sent since the previous
        ' call, or toward 0 if not.
        If SentPackets = 0 Then
            Stat_Working -= 1
            If Stat_Working < 0 Then Stat_Working = 0
        Else
            Stat_Working += 1
            If Stat_Working > 15 Then Stat_Working = 15
        End If

        ' The static stopwatch measures the time between calls; the first call only starts it and
        ' resets the counters.
        Static sw As New Stopwatch
        Dim t As Double = sw.Elapsed.TotalMilliseconds
        ' A repeated call with no elapsed time returns before the counters are cleared, so its
        ' frames count in the next period.
        If sw.IsRunning And t = 0 Then Exit Sub
        sw.Reset()
        sw.Start()

        ' Passes per second: 500 passes over 250 ms give 2000, smoothed into Stat_FPS.
        If t > 0 Then SmoothValue_Pow_Adaptive(Stat_FPS, (ExchangedFrames * 1000) / t, 10)
        SentPackets = 0
        ReceivedPackets = 0
        ExchangedFrames = 0
    End Sub

    ' ----------------------------------------------------------------------
    ' START PROGRAM EXECUTION   
    ' ----------------------------------------------------------------------
    Friend Sub FastTimer_Start()
        ' Stop the thread that executes the code
        FastTimer_Stop()
        ' Stopping first leaves at most one fast thread; SchedulerMaxPrecision is paired with
        ' SchedulerDefaultPrecision in FastTimer_Stop.
        SchedulerMaxPrecision()
        ' Re-start thread that executes the code
        FastTimerThread = New Threading.Thread(AddressOf FastThread_Execute)
        FastTimerThread.IsBackground = True
        FastTimerThread.Priority = ThreadPriority.AboveNormal
        ' FastTimer_Stop leaves the flag raised, so it must be cleared before the new thread
        ' starts.
        StopThreadFlag = False
        FastTimerThread.Start()
    End Sub

    ' ----------------------------------------------------------------------
    ' STOP PROGRAM EXECUTION   
    ' ----------------------------------------------------------------------
    Friend Sub FastTimer_Stop()
        If FastTimerThread Is Nothing Then Exit Sub
        If Not FastTimerThread.IsAlive Then Exit Sub

        COM_WaitDataReceived_Stop()
        StopThreadFlag = True
        ' After a 10 ms join, the loop below waits in 10 ms steps while Application.DoEvents keeps
        ' the window processing messages.
        FastTimerThread.Join(10)

        ' wait for FastTimerThread to stop
        Try
            While FastTimerThread.IsAlive
                Thread.Sleep(10)
                Application.DoEvents()
            End While
            If FastTimerThread.IsAlive Then
                MessageBox.Show("ExecutionThread not closed correctly.", "Message from Pribevel-485", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                FastTimerThread.Abort()
            End If
        Catch
            Try : FastTimerThread.Abort() : Catch : End Try
        End Try
        ' Clearing the reference makes the next FastTimer_Stop return at once.
        FastTimerThread = Nothing
        SchedulerDefaultPrecision()
    End Sub

    ' ----------------------------------------------------------------------
    ' PERFORM REAL-TIME FUNCTION TO CONTROL THE MOTORS  
    '
    '   Here is executed code that writes values in Arduino registers
    '   but without making very slow serial writes  
    ' ----------------------------------------------------------------------
    Friend FastTimer_Calls_MotorID_Reply As Boolean = False

    ''' <summary>
    ''' The flag is read at the top of every iteration, so a switch takes effect on the next pass;
    ''' the stop flag is tested at the end, so one pass always runs.
    ''' </summary>
    Private Sub FastThread_Execute()
        Do
            If FastTimer_Calls_MotorID_Reply Then
                Test_MotorID_Reply()
                Thread.Sleep(1) ' =  fast ID setting sequence
            Else

                ReadWriteRegisters()
                Thread.Sleep(LoopTimeMillisec) ' = execute every XX.XX milliseconds (default 1000 Hz)
            End If
        Loop While Not StopThreadFlag
    End Sub

End Module
