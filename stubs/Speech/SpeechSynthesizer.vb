' Stand-in for the speech device (System.Speech.Synthesis, which Mono does not have): it holds
' the chosen voice and writes what it would say to the trace output instead of speaking it.
' Compiled into the engine (linked in GCA5Engine.vbproj), in the namespace the callers import.

Namespace Global.System.Speech.Synthesis

    Public Enum VoiceGender
        NotSet
        Male
        Female
        Neutral
    End Enum

    Public Enum VoiceAge
        NotSet
        Child = 10
        Teen = 15
        Adult = 30
        Senior = 65
    End Enum

    Public Class SpeechSynthesizer

        Public Property Gender As VoiceGender = VoiceGender.NotSet
        Public Property Age As VoiceAge = VoiceAge.NotSet

        Public Sub SelectVoiceByHints(ByVal Gender As VoiceGender, ByVal Age As VoiceAge)
            Me.Gender = Gender
            Me.Age = Age
        End Sub

        ''' <summary>
        ''' This device has no named voices, so any name is not installed.
        ''' </summary>
        Public Sub SelectVoice(ByVal name As String)
            Throw New ArgumentException("The voice '" & name & "' is not installed.", "name")
        End Sub

        Public Sub Speak(ByVal textToSpeak As String)
            Diagnostics.Trace.WriteLine("Speak: " & textToSpeak)
        End Sub

        Public Sub SpeakAsync(ByVal textToSpeak As String)
            Speak(textToSpeak)
        End Sub
    End Class

End Namespace
