' Wraps one shared SpeechSynthesizer. It lists the installed voices into a ListView or ComboBox,
' selects a voice by combo index, sets rate and volume, and speaks text asynchronously. Combo
' index 0 means no voice, so index n selects installed voice n-1. Changing voice or closing first
' cancels queued speech and waits until the synthesizer is Ready.
Imports System
Imports System.Speech.Synthesis
Imports System.Collections.Generic
Imports System.Threading

Module Module_Speech

    Friend TTS As New SpeechSynthesizer
    ''' <summary>
    ''' Combo index last passed to TTS_SetVoiceByIndex; TTS_GetVoiceLanguage returns an empty string
    ''' while it is 0.
    ''' </summary>
    Friend VoiceIndex As Integer  ' 0 = No voice

    Friend Sub CloseAllSpeechObjects()
        TTS_StopAsyncSpeak()
        TTS.Dispose()
    End Sub

    ' put the voices in a ListView
    Friend Sub TTS_InstalledVoiceNames_ToList(ByVal list As ListView)
        Dim lvi As ListViewItem
        list.View = View.Details
        list.FullRowSelect = True
        list.HideSelection = False
        list.Columns.Add("Name", 150, HorizontalAlignment.Left)
        list.Columns.Add("Culture", 50, HorizontalAlignment.Left)
        list.Columns.Add("Gender", 50, HorizontalAlignment.Left)
        list.Columns.Add("Age", 50, HorizontalAlignment.Left)
        list.Columns.Add("Id", 200, HorizontalAlignment.Left)
        For Each v As InstalledVoice In TTS.GetInstalledVoices
            lvi = New ListViewItem(v.VoiceInfo.Name)
            lvi.SubItems.Add(v.VoiceInfo.Culture.ToString)
            lvi.SubItems.Add(v.VoiceInfo.Gender.ToString)
            lvi.SubItems.Add(v.VoiceInfo.Age.ToString)
            lvi.SubItems.Add(v.VoiceInfo.Id.ToString)
            list.Items.Add(lvi)
        Next
    End Sub

    ' put the voices in a ComboBox
    Friend Sub TTS_InstalledVoiceNames_ToCombo(ByVal cmb As ComboBox)
        Dim names As String = ""
        For Each v As InstalledVoice In TTS.GetInstalledVoices
            names &= GetLanguageName(v) & vbLf
        Next
        ' Trim drops the last line feed, so no empty item follows the last voice; with no
        ' installed voices the split still gives one empty item after "No voice".
        names = names.Replace(vbCr, "").Trim
        Dim items() As String = names.Split(vbLf.ToCharArray)
        cmb.Items.Clear()
        cmb.Items.Add("No voice")
        cmb.Items.AddRange(items)
    End Sub

    Private Function GetLanguageName(ByVal v As InstalledVoice) As String
        ' Keeps the culture name before any parenthesis, padded to 8 characters: "English (United
        ' States)" with Female gives "English Female".
        Return v.VoiceInfo.Culture.EnglishName.Split("("c)(0).Trim.PadRight(8) + v.VoiceInfo.Gender.ToString
    End Function

    Friend Function TTS_GetVoiceLanguage() As String
        If VoiceIndex = 0 Then Return ""
        Return TTS.Voice.Culture.ThreeLetterISOLanguageName.ToUpper
    End Function

    Friend Sub TTS_SetVoice(ByVal voice As String)
        TTS_StopAsyncSpeak()
        TTS.SelectVoice(voice)
    End Sub

    Friend Sub TTS_SetVoiceByIndex(ByVal index As Integer)
        VoiceIndex = index
        TTS_StopAsyncSpeak()
        ' An index outside 1 to the voice count keeps the previously selected voice, though
        ' VoiceIndex already holds the new value.
        If VoiceIndex >= 1 And VoiceIndex <= TTS.GetInstalledVoices().Count Then
            TTS.SelectVoice(TTS.GetInstalledVoices()(VoiceIndex - 1).VoiceInfo.Name)
        End If
    End Sub

    ' Call this if both Volume and Speed are to be changed (much more efficient)
    Friend Sub TTS_SetSpeedAndVolume(ByVal speed As Integer, ByVal volume As Integer)
        ' SpeechSynthesizer accepts Rate from -10 to 10 and Volume from 0 to 100, and throws for
        ' values outside.
        TTS.Rate = speed
        TTS.Volume = volume
    End Sub

    Friend Sub SpeakText(ByVal text As String)
        'asynchronous
        TTS.SpeakAsync(text)
    End Sub

    ' Call this if speech is asynchronous and you want to cancel it
    Friend Sub TTS_StopAsyncSpeak()
        TTS.SpeakAsyncCancelAll()
        TTS_WaitEndSpeak()
    End Sub

    Friend Sub TTS_WaitEndSpeak()
        ' Sleeps at least once, then polls every 10 ms, blocking the caller until the synthesizer
        ' reports Ready.
        Do
            Thread.Sleep(10)
        Loop While TTS.State <> SynthesizerState.Ready
    End Sub

End Module
