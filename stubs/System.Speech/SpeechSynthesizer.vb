' ---------- (c) stand-in: System.Speech (the .NET Framework's speech synthesis; Mono has none) ----------
' Only the members that ModSpeech and FrmGame call. It speaks through Debian's espeak-ng: word by word
' to the sound device, raising SpeakProgress before each word; where there is no sound device
' (no /dev/snd) the whole text goes into "System.Speech.wav" in the temporary folder and the words are
' reported after it. Each prompt ends with SpeakCompleted (Cancelled when SpeakAsyncCancelAll ended it).

Namespace Global.System.Speech.Synthesis

    Public Class SpeechSynthesizer
        ''' <summary>-10 (slowest) to 10 (fastest); 0 is espeak-ng's 175 words a minute.</summary>
        Public Property Rate As Integer
        Public Event SpeakProgress As EventHandler(Of SpeakProgressEventArgs)
        Public Event SpeakCompleted As EventHandler(Of SpeakCompletedEventArgs)

        Private ReadOnly Context As Threading.SynchronizationContext = Threading.SynchronizationContext.Current
        Private ReadOnly Gate As New Object
        Private Prompts As Task = Task.FromResult(0)
        Private CancelCount As Integer
        Private Current As Process
        Private VoiceFile As String = String.Empty

        ''' <summary>The English voices of espeak-ng (the mbrola ones need a program that is not installed).</summary>
        Public Function GetInstalledVoices() As ReadOnlyCollection(Of InstalledVoice)
            Dim Voices As New List(Of InstalledVoice)
            Dim Output As String = Run("--voices=en", Nothing, True)
            ' Columns: Pty Language Age/Gender VoiceName File [Other Languages]
            For Each Line As String In Output.Split(CChar(vbLf)).Skip(1)
                Dim Cols() As String = Line.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                If Cols.Length >= 5 AndAlso Cols(1) <> "variant" AndAlso Not Cols(4).StartsWith("mb/") Then
                    Voices.Add(New InstalledVoice(New VoiceInfo(Cols(3), Cols(4))))
                End If
            Next
            Return Voices.AsReadOnly
        End Function

        Public Sub SelectVoice(Name As String)
            VoiceFile = GetInstalledVoices.First(Function(V) V.VoiceInfo.Name = Name).VoiceInfo.File
        End Sub

        ''' <summary>
        ''' Queues Text; prompts are spoken one after another, each on a thread of its own (LongRunning),
        ''' so that it starts at once, as the framework's does, and not when the thread pool has a thread free.
        ''' </summary>
        Public Sub SpeakAsync(Text As String)
            SyncLock Gate
                Dim Generation As Integer = CancelCount
                Prompts = Prompts.ContinueWith(Sub(T) Speak(Text, Generation), TaskContinuationOptions.LongRunning)
            End SyncLock
        End Sub

        Public Sub SpeakAsyncCancelAll()
            SyncLock Gate
                CancelCount += 1
                Try
                    Current?.Kill()
                Catch ex As InvalidOperationException
                    ' it had ended already
                End Try
                Current = Nothing
            End SyncLock
        End Sub

        Private Sub Speak(Text As String, Generation As Integer)
            Dim Failure As Exception = Nothing
            Try
                Dim Words = Regex.Matches(Text, "\S+").Cast(Of Match)()
                If IO.Directory.Exists("/dev/snd") Then
                    For Each Word In Words
                        If Generation <> CancelCount Then Exit For
                        Post(Sub() RaiseEvent SpeakProgress(Me, New SpeakProgressEventArgs(Word.Index)))
                        Run(String.Empty, Word.Value, False)
                    Next
                ElseIf Generation = CancelCount Then
                    Run("-w """ & IO.Path.Combine(IO.Path.GetTempPath, "System.Speech.wav") & """", Text, False)
                    For Each Word In Words
                        Post(Sub() RaiseEvent SpeakProgress(Me, New SpeakProgressEventArgs(Word.Index)))
                    Next
                End If
            Catch ex As Exception
                Failure = ex
            End Try
            Dim Cancelled As Boolean = Generation <> CancelCount
            Post(Sub() RaiseEvent SpeakCompleted(Me, New SpeakCompletedEventArgs(Failure, Cancelled)))
        End Sub

        ''' <summary>Events reach the thread that made the synthesizer, as the framework's do.</summary>
        Private Sub Post(Handler As Action)
            If Context Is Nothing Then
                Handler()
            Else
                Context.Post(Sub(State) Handler(), Nothing)
            End If
        End Sub

        ''' <summary>Runs espeak-ng with Args, the rate and the voice, Text on its input; returns what it printed when ReadOutput.</summary>
        Private Function Run(Args As String, Text As String, ReadOutput As Boolean) As String
            Dim Info As New ProcessStartInfo("espeak-ng")
            If Text IsNot Nothing Then
                Info.Arguments = "--stdin -s " & CInt(175 * 3 ^ (Rate / 10)).ToString & If(VoiceFile = "", "", " -v " & VoiceFile) & " " & Args
            Else
                Info.Arguments = Args
            End If
            Info.UseShellExecute = False
            Info.RedirectStandardInput = True
            Info.RedirectStandardOutput = ReadOutput
            Dim P As Process = Process.Start(Info)
            SyncLock Gate
                Current = P
            End SyncLock
            If Text IsNot Nothing Then P.StandardInput.Write(Text)
            P.StandardInput.Close()
            Dim Output As String = If(ReadOutput, P.StandardOutput.ReadToEnd, String.Empty)
            P.WaitForExit()
            Dim Killed As Boolean
            SyncLock Gate
                Killed = Current IsNot P
                Current = Nothing
            End SyncLock
            If P.ExitCode <> 0 AndAlso Not Killed Then Throw New InvalidOperationException("espeak-ng ended with code " & P.ExitCode.ToString)
            Return Output
        End Function
    End Class

End Namespace
