' Gives consecutive IDs to devices on the RS485 bus, one at a time. StartMultipleID_Sequence
' broadcasts the opening commands, sets the first ID and turns the fast thread of
' TransferFunctions from register exchange to Test_MotorID_Reply. Test_MotorID_Reply then steps a
' small state machine on each pass: it broadcasts the tolerance and the ID, reads back from the
' device at that ID until it answers with that ID, and moves on to the next one.
' EndMultipleID_Sequence stops the state machine under StatusLock, broadcasts the closing commands
' and returns the thread to register exchange.
Imports System.Threading

Module Module_SetMultipleID

    ''' <summary>
    ''' ID being offered now; set to IDsettingFirstID at start and advanced by Test_MotorID_Reply.
    ''' </summary>
    Private MotorID As Integer = 1
    Private Enum MultipleID_Commands
        DoNothing = 0
        [Start] = 200
        EndSequence = 201
    End Enum
    Friend Const TMOT_WriteProtectionON As Byte = 1
    Friend Const TMOT_WriteProtectionOFF As Byte = 0
    Friend Const TMOT_WriteProtection As Byte = 150
    Private Const TMOT_WorkingMode As Byte = 151

    Private Const TMOT_ID As Byte = 155
    Private Const TMOT_IDtolerance As Byte = 156

    ''' <summary>
    ''' Look of the Options checkbox, saved at start and put back at end; its ForeColor is not saved
    ''' and is set to black on end.
    ''' </summary>
    Private OldSetIDColor As Color
    Private OldSetIDText As String

    Friend IDsettingTolerance As Integer
    Friend IDsettingFirstID As Integer
    Friend IDsettingLastID As Integer

    Friend Sub StartMultipleID_Sequence()
        OldSetIDColor = Form_Options.CheckBox_IDsettingSequence.BackColor
        OldSetIDText = Form_Options.CheckBox_IDsettingSequence.Text
        Form_Options.CheckBox_IDsettingSequence.Text = "THE ID SETTING SEQUENCE IS RUNNING"
        Form_Options.CheckBox_IDsettingSequence.BackColor = Color.Orange
        Form_Options.CheckBox_IDsettingSequence.ForeColor = Color.White
        Form_Options.CheckBox_IDsettingSequence.Update()

        ' When the status is DoNothing here, as it is by default and after EndMultipleID_Sequence,
        ' the fast thread only idles until SendID is set below.
        FastTimer_Calls_MotorID_Reply = True
        RS485_BroadcastSingleByte(TMOT_WriteProtection, TMOT_WriteProtectionOFF)
        Thread.Sleep(50)
        RS485_BroadcastSingleByte(TMOT_WorkingMode, MultipleID_Commands.EndSequence)
        Thread.Sleep(50)
        RS485_BroadcastSingleByte(TMOT_WorkingMode, MultipleID_Commands.Start)
        Thread.Sleep(50)
        ' Set before SendID, so the first pass of Test_MotorID_Reply offers IDsettingFirstID.
        MotorID = IDsettingFirstID
        Waiting_MotorID_Status = Waiting_MotorID_States.SendID
        VoiceMessage(VoiceMessages.StartOfSelectionProcedure, 0)
    End Sub

    Friend Sub EndMultipleID_Sequence()
        ' The fast thread ends its pass of Test_MotorID_Reply first and then idles, so it neither
        ' polls nor sends an ID while the closing broadcasts are sent.
        SyncLock StatusLock : Waiting_MotorID_Status = Waiting_MotorID_States.DoNothing : End SyncLock
        RS485_BroadcastSingleByte(TMOT_WorkingMode, MultipleID_Commands.EndSequence)
        Thread.Sleep(50)
        RS485_BroadcastSingleByte(TMOT_WorkingMode, MultipleID_Commands.DoNothing)
        Thread.Sleep(50)
        RS485_BroadcastSingleByte(TMOT_WriteProtection, TMOT_WriteProtectionON)
        Thread.Sleep(50)
        FastTimer_Calls_MotorID_Reply = False
        VoiceMessage(VoiceMessages.EndOfSelectionProcedure, 0)
        Form_Options.CheckBox_IDsettingSequence.Checked = False
        Form_Options.CheckBox_IDsettingSequence.BackColor = OldSetIDColor
        Form_Options.CheckBox_IDsettingSequence.ForeColor = Color.Black
        Form_Options.CheckBox_IDsettingSequence.Text = OldSetIDText
        Form_Options.CheckBox_IDsettingSequence.Update()
    End Sub


    Friend Enum Waiting_MotorID_States As Byte
        DoNothing = 0
        SendID = 1
        WaitResponse = 2
        EndOfSequence = 3
    End Enum
    Friend Waiting_MotorID_Status As Waiting_MotorID_States
    ''' <summary>
    ''' Held by Test_MotorID_Reply for a whole pass, and by EndMultipleID_Sequence while it stops
    ''' the state machine.
    ''' </summary>
    Private ReadOnly StatusLock As New Object


    Friend Sub Test_MotorID_Reply()
        SyncLock StatusLock
            Select Case Waiting_MotorID_Status
                Case Waiting_MotorID_States.DoNothing
                Case Waiting_MotorID_States.SendID
                    VoiceMessage(VoiceMessages.SelectWithMagnet, MotorID)
                    RS485_BroadcastSingleByte(TMOT_IDtolerance, IDsettingTolerance)
                    RS485_BroadcastSingleByte(TMOT_ID, MotorID)
                    Waiting_MotorID_Status = Waiting_MotorID_States.WaitResponse
                Case Waiting_MotorID_States.WaitResponse
                    Dim answer = RS485_ReadSingleByte(MotorID, TMOT_ID)
                    ' Example with IDs 1 to 3: once device 1 answers 1, the ID becomes 2 and is
                    ' sent on the next pass. After device 3 answers, the ID becomes 4, past the
                    ' last, and the state is EndOfSequence. That state has no case here, so later
                    ' passes do nothing.
                    If answer = MotorID Then
                        Waiting_MotorID_Status = Waiting_MotorID_States.SendID
                        MotorID += 1
                        If MotorID > IDsettingLastID Then
                            Waiting_MotorID_Status = Waiting_MotorID_States.EndOfSequence
                        End If
                    End If
            End Select
        End SyncLock
    End Sub


End Module
