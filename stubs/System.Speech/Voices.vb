' ---------- (c) stand-in: System.Speech (voices and event arguments of System.Speech.Synthesis) ----------
' See SpeechSynthesizer.vb. A voice is one of espeak-ng's; File is what espeak-ng's -v takes.
Namespace Global.System.Speech.Synthesis

    Public Class InstalledVoice
        Public ReadOnly Property VoiceInfo As VoiceInfo
        Friend Sub New(Info As VoiceInfo)
            VoiceInfo = Info
        End Sub
    End Class

    Public Class VoiceInfo
        Public ReadOnly Property Name As String
        Friend ReadOnly File As String
        Friend Sub New(Name As String, File As String)
            Me.Name = Name
            Me.File = File
        End Sub
    End Class

    Public Class SpeakProgressEventArgs
        Inherits EventArgs
        ''' <summary>Where the word being spoken starts in the text.</summary>
        Public ReadOnly Property CharacterPosition As Integer
        Friend Sub New(CharacterPosition As Integer)
            Me.CharacterPosition = CharacterPosition
        End Sub
    End Class

    Public Class SpeakCompletedEventArgs
        Inherits ComponentModel.AsyncCompletedEventArgs
        Friend Sub New(Failure As Exception, Cancelled As Boolean)
            MyBase.New(Failure, Cancelled, Nothing)
        End Sub
    End Class

End Namespace
