Imports System.Speech.Synthesis

Public Module ModSpeech

  ''' <summary>
  ''' -1 means no position has been seen yet, so the first progress event counts as a new word.
  ''' </summary>
  Public SpeechCharacterPositionLast As Long 'keeps track of the word processed
  Public SpeechSpeaking As Boolean

  ''' <summary>
  ''' Voicex is a zero-based position in GetInstalledVoices order, counting only non-sample voices
  ''' as SpeechLoad numbers them. A value past the end keeps the current voice. Rate must lie
  ''' between -10 and 10 for SpeechSynthesizer.
  ''' </summary>
  Sub SpeechInit(ByRef Speech As SpeechSynthesizer, ByVal Voicex As Integer, ByVal Rate As Integer)
    'Purpose: Reset the speech object to a given voice and rate
    'Input: Speech        - speech object
    '       Voicex        - voice id, 0-NN
    '       Rate          - rate, 0-NN

    UpdateMessage(True, "Initializing speech...", False)

    'select the voice
    Dim VoiceNumber As Integer
    For Each SpeechVoice As InstalledVoice In Speech.GetInstalledVoices
      If SpeechVoice.VoiceInfo.Name.ToUpper.IndexOf("SAMPLE") >= 0 Then Continue For
      If VoiceNumber = Voicex Then
        Speech.SelectVoice(SpeechVoice.VoiceInfo.Name)
        Exit For
      End If
      VoiceNumber += 1
    Next

    'set rate of speech
    Speech.Rate = Rate

    'reset counter for balloon help
    SpeechCharacterPositionLast = -1

    UpdateMessage(True, 0, False)

  End Sub

  Sub SpeechSpeak(ByVal Speech As SpeechSynthesizer, ByVal Arg As String, ByVal Wait As Boolean)
    'Purpose: Read a given string
    'Input: Speech        - speech object
    '       Arg           - string to read
    '       Wait          - wait to return until the string has been read?

    Try

      SpeechSpeaking = True
      RemoveHandler Speech.SpeakCompleted, AddressOf Speech_SpeakCompleted
      AddHandler Speech.SpeakCompleted, AddressOf Speech_SpeakCompleted
      ' Any speech already queued is cancelled, so only this text plays.
      Speech.SpeakAsyncCancelAll()
      Speech.SpeakAsync(Arg)

      ' Pumping the message loop lets SpeakCompleted run and clear the flag. Without it the loop
      ' would never end.
      If Wait Then
        Do
          Application.DoEvents()
        Loop Until Not SpeechSpeaking
      End If

      SpeechSpeaking = False

    Catch EX As Exception
      ' The flag is still set only when the failure happened while starting speech. In that case
      ' the speech setting is turned off and saved.
      If SpeechSpeaking Then
        MessageBox.Show("Your PC cannot play the sound because:" & vbLf &
                        "(1) No speech recognition engine Is installed On this PC, Or" & vbLf &
                        "(2) This PC has no sound card" & vbLf & vbLf &
                        "Speech has been turned OFF.", ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        SettingsGlobal(0, EnumSettingsGlobal.AutoVoice).Bool = False
        SettingsSave(0, SettingsGlobalFile, SettingsGlobal)
      End If

    End Try

  End Sub

  Private Sub Speech_SpeakCompleted(ByVal sender As Object, ByVal e As SpeakCompletedEventArgs)
    'ends the wait loop in SpeechSpeak; a prompt cancelled by a later one does not end its wait

    If Not e.Cancelled Then SpeechSpeaking = False

  End Sub

  Sub SpeechQuote(ByVal Speech As SpeechSynthesizer, ByVal Refx As Integer, ByVal Arg As String)
    'Purpose: Pronounce a quote, including overrides
    'Like a Bible verse
    'Input: Speech        - speech object
    '       Refx          - position of the quote to be processed
    '       Arg           - quote

    'delete parentheses
    Arg = Arg.Replace("(", "")
    ' Parentheses are removed before parsing, so they are neither parsed nor spoken.
    Arg = Arg.Replace(")", "")

    'parse the words into array "Parse()"
    Dim Parse() As StructParse = ParseText(Arg, True, 0, False)

    'put the words back into the sentence position, including the override text
    Dim SpeechText As String = String.Empty
    ' Parsed words start at index 1. Each word keeps its text before and after it.
    For Wpos As Integer = 1 To Parse.GetUpperBound(0)
      SpeechText &= Parse(Wpos).Bef & SpeechPronounce(Refx, Wpos, Parse(Wpos).WordxKey, Parse(Wpos).Word) & Parse(Wpos).Aft
    Next

    'remove junk characters so the voices don't pronounce it during read
    SpeechText = SpeechText.Replace(Chr(34), "") 'double quote 
    SpeechText = SpeechText.Replace(Chr(39), "") 'single quote 
    SpeechText = SpeechText.Replace(ChrW(8212), "") 'em dash
    SpeechText = SpeechText.Replace(Chr(10), " ") 'newline

    'speak the whole quote
    SpeechSpeak(Speech, SpeechText, True)

  End Sub

  Private Function SpeechPronounce(ByVal Refx As Integer, ByVal Wpos As Integer, ByVal WordxKey As Integer, ByVal Word As String) As String
    'Purpose: Get the text to pronounce for a word
    'Input: Refx          - position of the word object
    '       Wpos          - position of the word to be processed
    '       WordxKey      - key of the word
    '       Word          - word to be processed
    'Output:              - string to pronounce

    'the voice doesn't pronounce "-" as "through" reliably, so replace "-" with " through "

    Dim SpeechWord As String = String.Empty

    ' "3:16" gives "3 verse 16", "3:16,18" gives "3 verses 16 and 18" and "3:16-18" gives "3
    ' verses 16 through 18". The word must start with a number above 0.
    If Val(Word) > 0 And Word.IndexOf(":") >= 0 And Val(Word.Substring(Word.IndexOf(":") + 1)) > 0 Then
      'found "n:n" format; change the first ":" to "verse" 
      SpeechWord = Word.Substring(0, Word.IndexOf(":")) & " verse " & Word.Substring(Word.IndexOf(":") + 1)
      If SpeechWord.Contains(",") Then
        SpeechWord = SpeechWord.Replace("verse", "verses")
        SpeechWord = SpeechWord.Replace(",", " and ")
      ElseIf SpeechWord.Contains("-") Then
        SpeechWord = SpeechWord.Replace("verse", "verses")
        SpeechWord = SpeechWord.Replace("-", " through ")
      End If

    ElseIf Val(Word) > 0 And Word.IndexOf("-") >= 0 Then
      SpeechWord = Word.Replace("-", " through ")

    Else

      ' Key 0 or a key above 10000 uses the word itself in proper case. Other keys use the stored
      ' word text.
      If WordxKey = 0 Or WordxKey > 10000 Then
        If SpeechWord = String.Empty Then SpeechWord = StrConv(Word, VbStrConv.ProperCase)
      Else
        SpeechWord = StringCase(TextData.Wordxs(WordxKey).Word, EnumCase.Proper)
      End If

    End If

    ' Spaces become hyphens, so "3 verse 16" is passed on as "3-verse-16".
    SpeechWord = SpeechWord.Replace(" ", "-")

    SpeechPronounce = SpeechWord

  End Function

  Sub SpeechReset(ByRef Speech As SpeechSynthesizer)

    Speech.SpeakAsyncCancelAll()
    SpeechSpeaking = False
    SpeechCharacterPositionLast = -1

  End Sub

  ''' <summary>
  ''' The result is False when the position repeats or Speaking is False. The position is recorded
  ''' either way.
  ''' </summary>
  Function SpeechWordSpoken(ByVal CharacterPosition As Long, ByVal Speaking As Boolean) As Boolean
    'Purpose: Has a new word been spoken? Meant to be called from the SpeakProgress event handler
    '         after SpeechSpeak(); a character position registers only once.
    'Input: CharacterPosition     - current speech character position
    '       Speaking              - return true if speaking
    'Output:                      - True if word has been spoken; False if has not (ie CharacterPosition matches the last position)

    '(1) get the last position
    If SpeechCharacterPositionLast = CharacterPosition Then Exit Function
    SpeechCharacterPositionLast = CharacterPosition

    '(2) return the result
    If Speaking Then Return True

  End Function

  Sub SpeechSayWord(ByVal Speech As SpeechSynthesizer, ByVal Refx As Integer, ByVal Wpos As Integer, ByVal WordxKey As Integer, ByVal Word As String, ByVal Wait As Boolean)
    'Purpose: Pronounce a word
    'Input: Speech        - speech engine
    '       Refx          - position of the word object
    '       Wpos          - position of the word
    '       WordxKey      - key of the word
    '       Word          - word to say
    '       Wait          - wait to return until the speech is done?

    SpeechReset(Speech)
    ' The reset cancels any current speech, so the word starts at once.
    SpeechSpeak(Speech, SpeechPronounce(Refx, Wpos, WordxKey, Word), Wait)

  End Sub

  ''' <summary>
  ''' Numbering counts only non-sample voices. Selected starts at 0, so the first voice is checked
  ''' when the saved voice is not found. At least one non-sample voice must be installed.
  ''' </summary>
  Sub SpeechLoad(ByVal LsvEx As ListViewEx)
    'Purpose: Load a listview with the speech voices
    'Input: LsvEx         - list view

    'query the installed voices
    Dim Query As New Speech.Synthesis.SpeechSynthesizer

    Dim LsvItem As ListViewItem
    Dim VoiceX As Integer, Selected As Integer
    For Each SpeechVoice As InstalledVoice In Query.GetInstalledVoices

      'skip sample voices
      If SpeechVoice.VoiceInfo.Name.ToUpper.IndexOf("SAMPLE") = -1 Then

        'add to listview
        LsvItem = LsvEx.Items.Add(SpeechVoice.VoiceInfo.Name)
        LsvItem.Tag = VoiceX.ToString
        If VoiceX = SettingsGlobal(0, EnumSettingsGlobal.AutoVoicex).Int Then
          Selected = LsvItem.Index
        End If
        VoiceX += 1

      End If

    Next

    LsvEx.HideSelection = True
    LsvEx.Initialized = True 'tell user they can turn it on or off
    LsvEx.Items(Selected).Checked = True

    Query = Nothing

  End Sub

  Sub SpeechDemo(ByVal Voicex As Integer, ByVal Rate As Integer)
    'Purpose: Tell the user the current voice and tempo

    Dim Speech As New SpeechSynthesizer

    SpeechInit(Speech, Voicex, Rate)
    ' Wait=True keeps the demo voice alive until the sentence ends.
    SpeechSpeak(Speech, "This is a test of the computer generated voices.", True)

    Speech = Nothing

  End Sub

End Module
