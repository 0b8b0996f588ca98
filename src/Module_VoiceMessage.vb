''' <summary>
''' Spoken messages of the ID setting sequence (Module_SetMultipleID), in Italian when the chosen
''' voice is Italian, otherwise in English. Called from the fast thread: SpeakText only queues.
''' </summary>
Module Module_VoiceMessage

    Friend Enum VoiceMessages
        StartOfSelectionProcedure
        EndOfSelectionProcedure
        SelectWithMagnet
    End Enum

    ' n is the motor ID for SelectWithMagnet, unused by the others
    Friend Sub VoiceMessage(ByVal msg As VoiceMessages, ByVal n As Integer)
        If VoiceIndex = 0 Then Exit Sub ' No voice
        Dim ita As Boolean = TTS_GetVoiceLanguage() = "ITA"
        Select Case msg
            Case VoiceMessages.StartOfSelectionProcedure
                SpeakText(If(ita, "Inizia la sequenza di impostazione degli ID", "The ID setting sequence starts"))
            Case VoiceMessages.SelectWithMagnet
                SpeakText(If(ita, "Seleziona il motore " & n & " con il magnete", "Select motor " & n & " with the magnet"))
            Case VoiceMessages.EndOfSelectionProcedure
                SpeakText(If(ita, "La sequenza di impostazione degli ID è terminata", "The ID setting sequence has ended"))
        End Select
    End Sub

End Module
