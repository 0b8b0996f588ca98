' Stand-in for System.Speech off Windows (Mono has none): the members TelreMex calls, speaking
' through the espeak-ng command line. Without espeak-ng there are no voices and nothing is spoken.
Imports System
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.Diagnostics
Imports System.Globalization
Imports System.Threading

Namespace System.Speech.Synthesis

    Public Enum SynthesizerState
        Ready
        Speaking
        Paused
    End Enum

    Public Enum VoiceGender
        NotSet
        Male
        Female
        Neutral
    End Enum

    Public Enum VoiceAge
        NotSet = 0
        Child = 10
        Teen = 15
        Adult = 30
        Senior = 65
    End Enum

    Public Class VoiceInfo
        Public ReadOnly Property Name As String
        Public ReadOnly Property Culture As CultureInfo
        Public ReadOnly Property Gender As VoiceGender
        Public ReadOnly Property Age As VoiceAge = VoiceAge.NotSet
        ' The espeak-ng voice file, such as "roa/it", given to "espeak-ng -v".
        Public ReadOnly Property Id As String

        Friend Sub New(ByVal name As String, ByVal language As String, ByVal gender As VoiceGender, ByVal id As String)
            Me.Name = name
            Me.Culture = LanguageToCulture(language)
            Me.Gender = gender
            Me.Id = id
        End Sub

        ' "en-gb" gives en-GB; a code Mono does not know is tried without its suffixes
        ' ("cmn-latn-pinyin" -> "cmn"), then it becomes the invariant culture.
        Private Shared Function LanguageToCulture(ByVal language As String) As CultureInfo
            Do
                Try
                    Return CultureInfo.GetCultureInfo(language)
                Catch ex As CultureNotFoundException
                End Try
                Dim i As Integer = language.LastIndexOf("-"c)
                If i < 0 Then Return CultureInfo.InvariantCulture
                language = language.Substring(0, i)
            Loop
        End Function
    End Class

    Public Class InstalledVoice
        Public ReadOnly Property VoiceInfo As VoiceInfo

        Friend Sub New(ByVal info As VoiceInfo)
            VoiceInfo = info
        End Sub
    End Class

    Public Class SpeechSynthesizer
        Implements IDisposable

        Private ReadOnly Queue As New Queue(Of String)
        Private ReadOnly Lock As New Object
        Private Proc As Process
        Private Busy As Boolean ' the speaking thread runs: a process or queued text

        ' espeak-ng's own default voice until SelectVoice is called
        Private CurrentVoice As New VoiceInfo("English", "en", VoiceGender.Male, "en")
        Public Property Rate As Integer     ' -10..10
        Public Property Volume As Integer = 100  ' 0..100

        Public ReadOnly Property Voice As VoiceInfo
            Get
                Return CurrentVoice
            End Get
        End Property

        Public ReadOnly Property State As SynthesizerState
            Get
                SyncLock Lock
                    Return If(Busy, SynthesizerState.Speaking, SynthesizerState.Ready)
                End SyncLock
            End Get
        End Property

        ' Read from "espeak-ng --voices" on each call:
        ' Pty Language Age/Gender VoiceName File Other Languages
        '  5  it       --/M       Italian   roa/it
        Public Function GetInstalledVoices() As ReadOnlyCollection(Of InstalledVoice)
            Dim list As New List(Of InstalledVoice)
            Dim lines() As String = {}
            Try
                Using p As Process = RunEspeak("--voices")
                    lines = p.StandardOutput.ReadToEnd.Split(ChrW(10))
                End Using
            Catch ex As ComponentModel.Win32Exception ' no espeak-ng
            End Try
            For i As Integer = 1 To lines.Length - 1
                Dim f() As String = lines(i).Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                If f.Length < 5 Then Continue For
                Dim gender As VoiceGender = If(f(2).EndsWith("F"), VoiceGender.Female, VoiceGender.Male)
                list.Add(New InstalledVoice(New VoiceInfo(f(3).Replace("_", " ").Trim, f(1), gender, f(4))))
            Next
            Return list.AsReadOnly
        End Function

        Public Sub SelectVoice(ByVal name As String)
            For Each v As InstalledVoice In GetInstalledVoices()
                If v.VoiceInfo.Name = name Then CurrentVoice = v.VoiceInfo : Return
            Next
            Throw New ArgumentException("Cannot set voice. No matching voice is installed.", NameOf(name))
        End Sub

        Public Sub SpeakAsync(ByVal text As String)
            SyncLock Lock
                Queue.Enqueue(text)
                If Busy Then Return
                Busy = True
            End SyncLock
            Dim t As New Thread(AddressOf SpeakQueue)
            t.IsBackground = True
            t.Start()
        End Sub

        Public Sub SpeakAsyncCancelAll()
            SyncLock Lock
                Queue.Clear()
                Try
                    If Proc IsNot Nothing Then Proc.Kill()
                Catch ex As InvalidOperationException ' already ended
                End Try
            End SyncLock
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            SpeakAsyncCancelAll()
        End Sub

        ' Speaks the queued texts one espeak-ng process at a time. Rate -10..10 gives 74..414 words
        ' per minute around espeak-ng's 175; Volume is the amplitude (espeak-ng's default is 100).
        Private Sub SpeakQueue()
            Do
                Dim p As Process = Nothing
                SyncLock Lock
                    If Queue.Count = 0 Then Busy = False : Return
                    Dim text As String = Queue.Dequeue
                    Try
                        Proc = RunEspeak("--stdin -v " & CurrentVoice.Id & " -s " & CInt(175 * 1.09 ^ Rate) & " -a " & Volume)
                        Proc.StandardInput.Write(text)
                        Proc.StandardInput.Close()
                        p = Proc
                    Catch ex As ComponentModel.Win32Exception ' no espeak-ng: nothing is spoken
                    End Try
                End SyncLock
                If p Is Nothing Then Continue Do
                p.WaitForExit()
                SyncLock Lock
                    Proc = Nothing
                End SyncLock
                p.Dispose()
            Loop
        End Sub

        ' Without a sound device espeak-ng only prints errors on the redirected standard error.
        Private Shared Function RunEspeak(ByVal args As String) As Process
            Dim psi As New ProcessStartInfo("espeak-ng", args)
            psi.UseShellExecute = False
            psi.RedirectStandardInput = True
            psi.RedirectStandardOutput = True
            psi.RedirectStandardError = True
            Return Process.Start(psi)
        End Function
    End Class

End Namespace
