' Runs a single quiz session in which verses, memory passages or questions are built word by word
' while the player answers. The player picks the next word from a word bank, picks one of four
' buttons, or types the word's first letter. Load lays out the controls for the chosen tool and
' answer style and fills the index list, and then QuizproLoad starts play. From there
' QuizproAdvance chooses an item, QuizProInit parses it into GameParse, draws it and builds the
' word bank, and WordBankCheck or QuadWordsCheck scores each pick, draws the revealed word and
' moves WordsCount forward. When an item finishes, QuizproContinue and WordBankCheckIfFinished
' decide whether an answer phase follows, the next item loads, or the session ends. A timer drives
' the clock and the end-of-session scoring, and an optional speech synthesizer reads quizmaster
' questions aloud, revealing words as it goes.
Option Explicit On

Imports System.ComponentModel
Imports System.Speech
Imports System.Speech.Synthesis

''' <summary>
''' Callers fill the Public fields before the form is shown, because Load reads all of them at once
''' to build the layout and the index list. Everything else is private session state that the
''' handlers below share.
''' </summary>
Friend Class FrmGame
    Public PublicTool As EnumQuizProTool
    Public PublicTarget As EnumQuizProTarget
    Public PublicStyle As EnumQuizProStyle
    Public PublicAnswerStyle As EnumQuizProAnswerStyle
    Public PublicTitle As String
    Public PublicScore As ModQuizPro.StructQuizProScore
    Public PublicRange As ModSt.StructRange
    Public PublicQuesFile As String
    ''' <summary>
    ''' These are indexed by the number stored in each index row's Tag, not by the row's position.
    ''' That lets QuizproRandom re-sort the rows while each row still points at its source passage
    ''' or question.
    ''' </summary>
    Public PublicPassages() As ModSt.StructPassage
    Public PublicQds() As ModQues.StructQuesQd
    Public PublicFalseQds() As ModQues.StructQuesQd
    ''' <summary>
    ''' Unlike the arrays above, this one is read by row position (SelectedItems(0).Index) in the
    ''' Test handlers. Each entry holds the per-choice Selected flags that the player toggles and
    ''' the Correct entries they are graded against.
    ''' </summary>
    Public PublicMultipleChoices() As ModMain.StructMultipleChoice
    ''' <summary>
    ''' Count of selected items. Load adds one index row for each value 0 to PublicSelectedMax - 1
    ''' and reads PublicPassages or PublicQds at that index, so the arrays must hold at least this
    ''' many entries.
    ''' </summary>
    Public PublicSelectedMax As Integer
    ''' <summary>
    ''' Set only at the very end of Load, so Resize does not lay out ButQuads before Load has
    ''' assigned the four buttons.
    ''' </summary>
    Private Popped As Boolean
    Private CurrentlyStudying As Boolean
    ''' <summary>
    ''' Row position in LsvExIndex of the current item. Convert it through the row's Tag to reach
    ''' the passage or question arrays.
    ''' </summary>
    Private SelIndex As Integer
    ''' <summary>
    ''' WordsCount is the 1-based position of the word now expected, in both GameParse and
    ''' WordBankx. WordsMax is the number of word bank entries. WordsOffset is the number of leading
    ''' words given away for free; -1 is used when studying.
    ''' </summary>
    Private WordsCount As Integer
    Private WordsMax As Integer
    Private WordsOffset As Integer
    ''' <summary>
    ''' Both values are in seconds. TimeQuiz is the countdown for Practice and Compete and stays 0
    ''' for Study and Test. TimeQuote caps how long a Quote session may run.
    ''' </summary>
    Private TimeQuiz As Integer
    Private TimeQuote As Integer
    Private RightCount As Integer
    Private WrongCount As Integer
    Private ScoreCount As Long
    Private Repeated As Boolean
    Private Hinting As Boolean
    Private TimesUp As Boolean
    ''' <summary>
    ''' While True, LsvExIndex_SelectedIndexChanged ignores selection changes, so selecting a row
    ''' from code does not reload the item a second time.
    ''' </summary>
    Private IndexBypass As Boolean
    Private TypeWriterFlag As Boolean
    Private QuizmasterToSpeak As String
    Private TimeStart As Date
    ''' <summary>
    ''' Waiting, Reading or Halted. UpdateEnabled uses it to enable the quizmaster buttons.
    ''' Speech_SpeakProgress and WordBankCheck use it to tell whether the synthesizer is reading.
    ''' </summary>
    Private Status As EnumQuizProStatus
    ''' <summary>
    ''' The style of the phase being answered right now. It starts equal to PublicStyle for each
    ''' item and switches to Answer once a question phase is complete (see QuizproContinue).
    ''' </summary>
    Private ActualStyle As EnumQuizProStyle
    Private Qi As ModQues.StructQuesQi
    ''' <summary>
    ''' Progress through segmented questions that QuesGetSegs lays out with blanks. It counts the
    ''' segments fully answered, the words in the current segment, and how many of those are
    ''' answered.
    ''' </summary>
    Private QuesSegsComplete As Integer
    Private QuesSegWordsMax As Integer
    Private QuesSegWordsComplete As Integer
    ''' <summary>
    ''' Streak of right answers since the last wrong answer, hint or pass. When it reaches 10,
    ''' ScoreRightDo pays the tenth-word bonus and resets it.
    ''' </summary>
    Private CorrectWordCount As Integer
    ''' <summary>
    ''' Per-item counters behind the perfect-item bonuses. Setting VerseWordsTarget to -1 (done by
    ''' hint and pass) means VerseWordsRight, which only counts up from 0 or more, can never reach
    ''' it, so that item earns no bonus.
    ''' </summary>
    Private VerseWordsTarget As Integer
    Private VerseWordsRight As Integer
    Private VerseWordsWrong As Integer
    Private ToastMessages As New List(Of String)
    ''' <summary>
    ''' The WordxKey expected at each answer position, 1-based. A pick is right when its list item's
    ''' ItemData equals WordBankx(WordsCount).
    ''' </summary>
    Private WordBankx() As Integer
    ''' <summary>
    ''' Pixel position where each kept word's text begins in the passage bitmap, indexed like the
    ''' compacted GameParse. QuizProDraw reads them to paint a revealed word in place.
    ''' </summary>
    Private VerseStartX() As Long
    Private VerseStartY() As Long
    Private UsedQuiz() As Boolean
    ''' <summary>
    ''' Parsed words of the current item, each with its before-text, word, after-text and dictionary
    ''' key. Every loop reads from index 1, and GameParseMax is the last valid entry after
    ''' compaction.
    ''' </summary>
    Friend GameParse() As ModCommon.StructParse
    Private GameParseMax As Integer
    Private GameQd As ModQues.StructQuesQd
    ''' <summary>
    ''' Filled with the four answer buttons only when the answer style is QuadWords. Other styles
    ''' leave the entries Nothing.
    ''' </summary>
    Private ButQuads(3) As Button

    'Speech synthesizer
    Private WithEvents Speech As SpeechSynthesizer

    Private Sub FrmGame_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        UpdateMessage(True, 0, False)
    End Sub

    Private Sub FrmGame_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Closing is refused while the synthesizer is speaking, including Escape. The player must
        ' wait for speech to finish, or use Halt.
        If SpeechSpeaking Then e.Cancel = True
    End Sub

    Private Sub FrmGame_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Escape : Me.Close()
        End Select
    End Sub

    Private Sub FrmGame_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles Me.KeyPress
        Dim I As Integer
        Dim MatchIndex As Integer
        Dim TypedChar As Char

        ' Typed answers work only in typewriter mode and while the bank has entries. Letters are
        ' compared upper-case, because bank entries are stored upper-case with a leading space.
        If TypeWriterFlag And LstWordBank.Items.Count > 0 Then
            I = Asc(e.KeyChar.ToString.ToUpper)
            TypedChar = Chr(I)
            Select Case TypedChar
                Case " "
                    Select Case PublicTool
                        Case EnumQuizProTool.Study
                            ' In Study, the space bar toggles between the study view and the quiz
                            ' view, whichever button is showing.
                            If ButStudy.Visible Then ButStudy_Click(Nothing, Nothing) Else ButQuiz_Click(Nothing, Nothing)
                    End Select
                Case "A" To "Z", "0" To "9"
                    Select Case PublicAnswerStyle
                        Case EnumQuizProAnswerStyle.QuadWords
                            MatchIndex = -1
                            For X = 0 To 3
                                ' Only a button whose Tag is nonzero (the correct one) is compared
                                ' with the typed letter, so any other key counts as wrong.
                                ' Example: if "MOSES" holds Tag 1, typing M is right, while typing
                                ' the first letter of a wrong button is wrong.
                                If Val(ButQuads(X).Tag) > 0 Then
                                    If ButQuads(X).Text.StartsWith(Chr(I)) Then
                                        MatchIndex = X
                                        Exit For
                                    End If
                                End If
                            Next
                            If MatchIndex >= 0 Then
                                QuadWordsCheck(Nothing, EnumQuizProAction.Right)
                            Else
                                QuadWordsCheck(Nothing, EnumQuizProAction.Wrong)
                            End If
                        Case EnumQuizProAnswerStyle.WordBank
                            ' Finds the bank entry carrying the expected key and tests the typed
                            ' letter against that entry only. Example: if LIGHT is due, typing L
                            ' passes its index as a right pick, and any other letter goes through
                            ' WordBankCheck(-1, True) as a wrong word.
                            Dim WordKey As Integer = WordBankx(WordsCount)
                            For X = 0 To LstWordBank.Items.Count - 1
                                Dim CurItem As MyListBoxItem = DirectCast(LstWordBank.Items(X), MyListBoxItem)
                                If CurItem.ItemData = WordKey Then
                                    If LstWordBank.Items(X).ToString.Trim.StartsWith(Chr(I)) Then
                                        WordBankCheck(X, False)
                                    Else
                                        WordBankCheck(-1, True)
                                    End If
                                    UpdateScore()
                                    ' Clearing KeyChar stops the typed character from reaching any
                                    ' control.
                                    e.KeyChar = vbNullChar
                                    Exit For
                                End If
                            Next
                    End Select
            End Select
        End If
    End Sub

    Private Sub FrmGame_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim Image As Drawing.Image
        Dim RangeText As String
        Dim X As Integer
        Dim ShowStudyAnswers As Boolean
        Dim ShowQuiz As Boolean

        Image = ImageListGetImage(FrmBitmaps.Iml16x16, "QuizPro" & PublicTool.ToString)
        RangeText = RangeDescrip(PublicRange, EnumRefStyle.Mini, False, False)
        FrmInit(Me, Image, PublicTitle & " - " & RangeText, Nothing, Nothing)

        'Initiate Speech
        Try
            ' The synthesizer exists only when AutoVoice is set. If creating or configuring it
            ' throws, AutoVoice is switched off and saved, so later sessions run without voice and
            ' the Go and Halt buttons stay hidden.
            If SettingsGlobal(0, EnumSettingsGlobal.AutoVoice).Bool Then
                Speech = New SpeechSynthesizer
                SpeechInit(Speech, SettingsGlobal(0, EnumSettingsGlobal.AutoVoicex).Int, SettingsGlobal(0, EnumSettingsGlobal.AutoRate).Int)
            End If
        Catch ex As Exception
            SettingsGlobal(0, EnumSettingsGlobal.AutoVoice).Bool = False
            SettingsSave(0, SettingsGlobalFile, SettingsGlobal)
        End Try

        'Initiate buttons
        ButHint.Image = ImageListGetImage(ImlGame, "Hint")
        ButPass.Image = ImageListGetImage(ImlGame, "Pass")
        ButCompress.Image = ImageListGetImage(ImlGame, "Compress")
        ButGo.Image = ImageListGetImage(ImlGame, "Go")
        ButHalt.Image = ImageListGetImage(ImlGame, "Halt")

        'Initiate score labels
        LabScoreTitle.Visible = ((Not PublicTool = EnumQuizProTool.Study) And (Not PublicTool = EnumQuizProTool.Test))
        ' Score labels are hidden for Study and Test. UpdateScore also writes the score only for
        ' Practice and Compete.
        LabScore.Visible = ((Not PublicTool = EnumQuizProTool.Study) And (Not PublicTool = EnumQuizProTool.Test))

        'Initiate font drop down and set defaults
        TrkFontsize.Value = SettingsLocal(0, EnumSettingsLocal.ScrambleFontsize).Int
        LabRangeDescrip.Text = RangeText
        LabRangeDescrip.Visible = True

        'Initiate index listview
        LsvExIndex.Visible = ((PublicTool = EnumQuizProTool.Study) Or (PublicTool = EnumQuizProTool.Test))
        LsvExIndex.SmallImageList = FrmBitmaps.Iml16x16
        ' The hidden, zero-width Sort column holds the random keys that QuizproRandom writes
        ' before it re-sorts the rows.
        LsvColAdd(LsvExIndex, "Sort", "", 0, HorizontalAlignment.Left, -1, False)
        ' Columns depend on the target and on ModInfo.Orgcodex. Question targets also load Qi from
        ' the question file, which QuesIndexData and QuesPic need later.
        Select Case PublicTarget
            Case EnumQuizProTarget.Verses, EnumQuizProTarget.Memorys
                LsvColAdd(LsvExIndex, "", "", 0, HorizontalAlignment.Left, -1, True)
                Select Case ModInfo.Orgcodex
                    Case EnumOrgcodex.JBQ, EnumOrgcodex.PH
                        If ForceBreakdownMode Then
                            LsvColAdd(LsvExIndex, "Sequence", "", 30, HorizontalAlignment.Left, -1, False)
                            LsvColAdd(LsvExIndex, "Section", "", 50, HorizontalAlignment.Left, -1, False)
                        End If
                    Case Else
                        LsvColAdd(LsvExIndex, "Memory", "", 17, HorizontalAlignment.Left, -1, True)
                End Select
                LsvColAdd(LsvExIndex, "Ref", "", 100, HorizontalAlignment.Left, -1, True)
            Case EnumQuizProTarget.StudyQuestions
                LsvColAdd(LsvExIndex, "Ref", "", 98, HorizontalAlignment.Left, -1, False)
            Case EnumQuizProTarget.Questions
                Select Case ModInfo.Orgcodex
                    Case EnumOrgcodex.BBT, EnumOrgcodex.BBB
                        LsvColAdd(LsvExIndex, "Ref", "", IndexColWidthRef, HorizontalAlignment.Left, -1, False)

                    Case EnumOrgcodex.PH
                        LsvColAdd(LsvExIndex, "Points", "", 17, HorizontalAlignment.Left, -1, True)
                        LsvColAdd(LsvExIndex, "Kind", "", 17, HorizontalAlignment.Left, -1, True)
                        LsvColAdd(LsvExIndex, "Category", "", 17, HorizontalAlignment.Left, -1, True)
                        LsvColAdd(LsvExIndex, "Ref", "", IndexColWidthRef, HorizontalAlignment.Left, -1, False)

                    Case EnumOrgcodex.BQF
                        LsvColAdd(LsvExIndex, "Kind", "", 17, HorizontalAlignment.Left, -1, True)
                        LsvColAdd(LsvExIndex, "Ref", "", 60, HorizontalAlignment.Left, -1, False)
                        LsvColAdd(LsvExIndex, "Key", "Nbr", 45, HorizontalAlignment.Left, -1, False)
                End Select
                Qi = QuesFileToQi(GameQuesFile, False)
            Case EnumQuizProTarget.Test
                LsvColAdd(LsvExIndex, "Answered", "", 18, HorizontalAlignment.Left, -1, True)
                LsvColAdd(LsvExIndex, "Nbr", "", 25, HorizontalAlignment.Right, -1, False)
                Qi = QuesFileToQi(GameQuesFile, False)
        End Select
        ' The Test tool marks each item answered, whatever the target.
        If PublicTool = EnumQuizProTool.Test And PublicTarget <> EnumQuizProTarget.Test Then LsvColAdd(LsvExIndex, "Answered", "", 18, HorizontalAlignment.Left, -1, True)
        LsvAutoSizeWidth(LsvExIndex)
        LsvExIndex.HideSelection = True
        LsvExIndex.Initialized = True

        'Initiate the timers
        If DevelopmentMode Then
            ' DevelopmentMode shortens both limits to 6 seconds. Otherwise Quote gets 3600
            ' seconds, Practice gets the minutes setting times 60 (5 minutes gives 300), and
            ' Compete gets a fixed 300.
            TimeQuiz = 6
            TimeQuote = 6
        Else
            TimeQuote = 3600
            Select Case PublicTool
                Case EnumQuizProTool.Practice : TimeQuiz = 60 * SettingsLocal(0, EnumSettingsLocal.TimerMinutes).Int
                Case EnumQuizProTool.Compete : TimeQuiz = 300
            End Select
        End If

        'Initiate type writer flag (set to false for QuadWords)
        TypeWriterFlag = SettingsLocal(0, EnumSettingsLocal.TypewriterFlag).Bool
        ' QuadWords turns typewriter mode off whatever the setting. Its four buttons replace the
        ' word bank list.
        Select Case PublicAnswerStyle
            Case EnumQuizProAnswerStyle.QuadWords
                TypeWriterFlag = False
                ' The panel is shortened and moved down by the same 60 pixels, so its bottom edge
                ' stays put and room opens above it.
                PanSelection.Height -= 60
                PanSelection.Top += 60
                For X = 0 To 3
                    Select Case X
                        Case 0 : ButQuads(X) = ButQuadWords0
                        Case 1 : ButQuads(X) = ButQuadWords1
                        Case 2 : ButQuads(X) = ButQuadWords2
                        Case 3 : ButQuads(X) = ButQuadWords3
                    End Select
                Next
                ' Adding the buttons to PanStats moves them from their old container onto the
                ' stats panel. QuadWordsResize then positions them there.
                PanStats.Controls.Add(ButHint)  'relocate buttons over score
                PanStats.Controls.Add(ButPass)
                ButGo.Visible = False
                ButHalt.Visible = False
                ButCompress.Visible = False
                TrkFontsize.Visible = False
                LstWordBank.Visible = False
            Case EnumQuizProAnswerStyle.WordBank
                ControlWidth(LstWordBank, PanSelection.Width)
                ControlHeight(LstWordBank, PanSelection.Height - LstWordBank.Top)
                ' Hint and Pass are hidden only in Quote style for Practice and Compete outside
                ' development mode. Study, Test and every other style show them.
                ButHint.Visible = ((PublicTool = EnumQuizProTool.Study) Or _
                            (PublicTool = EnumQuizProTool.Test) Or _
                           (Not PublicStyle = EnumQuizProStyle.Quote) Or _
                            DevelopmentMode)
                ButPass.Visible = ((PublicTool = EnumQuizProTool.Study) Or _
                            (PublicTool = EnumQuizProTool.Test) Or _
                           (Not PublicStyle = EnumQuizProStyle.Quote) Or _
                            DevelopmentMode)
                ' Go and Halt appear only when voice is on for quizmaster-style questions.
                ButGo.Visible = (SettingsGlobal(0, EnumSettingsGlobal.AutoVoice).Bool And (PublicTarget = EnumQuizProTarget.Questions) And (PublicStyle = EnumQuizProStyle.Quizmaster))
                ButHalt.Visible = (SettingsGlobal(0, EnumSettingsGlobal.AutoVoice).Bool And (PublicTarget = EnumQuizProTarget.Questions) And (PublicStyle = EnumQuizProStyle.Quizmaster))
                Select Case PublicTool
                    Case EnumQuizProTool.Study, EnumQuizProTool.Practice
                        LstWordBank.Visible = (Not SettingsLocal(0, EnumSettingsLocal.HideWordBankFlag).Bool)
                        ButCompress.Visible = (Not SettingsLocal(0, EnumSettingsLocal.HideWordBankFlag).Bool)
                        TrkFontsize.Visible = (Not SettingsLocal(0, EnumSettingsLocal.HideWordBankFlag).Bool)
                End Select
        End Select

        'Initiate panels and picturebox(es)
        Select Case PublicTool
            ' Study and Test place the index list on the left, the study panel on top, and the
            ' game and study picture boxes below it. Test starts in quiz view with the Test
            ' buttons showing.
            Case EnumQuizProTool.Study, EnumQuizProTool.Test
                Select Case PublicTool
                    Case EnumQuizProTool.Study
                        ChkStudyAutoNext.Checked = SettingsLocal(0, EnumSettingsLocal.StudyAutoNextFlag).Bool
                        ButStudy.Image = ImageListGetImage(FrmBitmaps.Iml16x16, "FillUpHS")
                        ButQuiz.Image = ImageListGetImage(FrmBitmaps.Iml16x16, "FillDownHS")
                        ButQuiz.Visible = True
                        ' Quizmaster study opens on the quiz box; other styles open on the study
                        ' answers.
                        ShowQuiz = (PublicStyle = EnumQuizProStyle.Quizmaster)
                        ShowStudyAnswers = (PublicStyle <> EnumQuizProStyle.Quizmaster)
                    Case EnumQuizProTool.Test
                        CurrentlyStudying = False
                        PanSelection.Visible = True
                        PictureBoxHiliteStudy.Visible = False
                        PictureBoxHiliteGame.Visible = True
                        UpdateEnabled()
                        LabMode.Visible = False
                        ShowQuiz = True
                        ShowStudyAnswers = False
                        ButTestComplete.Visible = True
                        ButTestNext.Visible = True
                End Select
                PanSelection.Left = LsvExIndex.Left + LsvExIndex.Width + 3
                ProTime.Visible = False
                With PanStudy
                    .Top = 0
                    .Left = PanSelection.Left
                    .Width = Me.ClientSize.Width - LsvExIndex.Width - 5
                    .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                    .Visible = True
                End With
                With PictureBoxHiliteGame
                    .Top = PanStudy.Height
                    .Left = PanSelection.Left
                    .Visible = ShowQuiz
                End With
                ControlHeight(PictureBoxHiliteGame, PanSelection.Top - PictureBoxHiliteGame.Top - 3)
                With PictureBoxHiliteStudy
                    .Top = PanStudy.Height
                    .Left = PanSelection.Left
                    .Visible = ShowStudyAnswers
                End With
                ControlHeight(PictureBoxHiliteStudy, Me.ClientSize.Height - PictureBoxHiliteStudy.Top - 3)
                LsvExIndex.Top = PictureBoxHiliteStudy.Top
                ControlHeight(LsvExIndex, Me.ClientSize.Height - LsvExIndex.Top - 3)

            ' Practice and Compete hide the index list and stretch the game box across the form.
            Case EnumQuizProTool.Practice, EnumQuizProTool.Compete
                PanSelection.Left = 3
                LsvExIndex.Visible = False
                ControlHeight(PictureBoxHiliteGame, PanSelection.Top - PictureBoxHiliteGame.Top - 3)
                ControlWidth(PictureBoxHiliteGame, Me.ClientSize.Width - PanSelection.Left - 3)
                Select Case PublicStyle
                    Case EnumQuizProStyle.Quote
                        With LabQuoteRef
                            .Left = PictureBoxHiliteGame.Left
                            .Top = LabTime.Top
                            .ForeColor = SettingsColors(0, EnumSettingsColors.Quote).Color
                        End With
                End Select
        End Select
        ControlWidth(PanSelection, Me.ClientSize.Width - PanSelection.Left - 3)
        ControlHeight(PanSelection, Me.ClientSize.Height - PanSelection.Top - 3)
        ControlWidth(PictureBoxHiliteStudy, PanSelection.Width)
        ControlWidth(PictureBoxHiliteGame, PanSelection.Width)
        PictureBoxHiliteGame.PanText.AutoScroll = False
        PictureBoxHiliteStudy.PanText.AutoScroll = False

        'Populate index listview and a list of quiz use
        UpdateMessage(True, 13, False)
        ' Each row's Tag stores I, so a row keeps pointing at its source entry after shuffling.
        ' For verse targets, Sequence shows the running row count, giving 1, 2, 3 and so on.
        For I = 0 To PublicSelectedMax - 1
            UpdateProgress(True, I, PublicSelectedMax, "")
            Dim Lsvi As ListViewItem
            Lsvi = LsvItemAdd(LsvExIndex, False, "")

            With Lsvi
                Select Case PublicTarget
                    Case EnumQuizProTarget.Verses, EnumQuizProTarget.Memorys
                        For Each ColumnHeader As ColumnHeader In LsvExIndex.Columns
                            Select Case ColumnHeader.Name
                                Case "Sequence"
                                    .SubItems(ColumnHeader.Name).Text = LsvExIndex.Items.Count.ToString
                                Case "Section"
                                    .SubItems(ColumnHeader.Name).Text = UpciLocatorGet(PublicPassages(I).RefxLow, False)
                                Case "Memory"
                                    Select Case ModInfo.Orgcodex
                                        Case EnumOrgcodex.CMA
                                            ' CMA takes the memory marks from the verse data at
                                            ' the passage's first reference. Other org codes use
                                            ' the passage's own Memory value.
                                            LsvSubitem(Lsvi, ColumnHeader.Name, "", RangeFilterImageIndex(ModInfo.Orgcodex, TextData.Verses(PublicPassages(I).RefxLow)._Memory, TextData.Verses(PublicPassages(I).RefxLow)._MemoryConsec))
                                        Case Else
                                            LsvSubitem(Lsvi, ColumnHeader.Name, "", RangeFilterImageIndex(ModInfo.Orgcodex, PublicPassages(I).Memory, EnumRangeFilter.None))
                                    End Select
                                Case "Ref"
                                    .SubItems(ColumnHeader.Name).Text = PublicPassages(I).Heading
                            End Select
                        Next
                    Case EnumQuizProTarget.StudyQuestions, EnumQuizProTarget.Questions, EnumQuizProTarget.Test
                        QuesIndexData(Lsvi, PublicQds(I), Qi, False)
                End Select
                .Tag = I.ToString
            End With
        Next
        UpdateProgress(True, 0, 0, "")
        UpdateMessage(True, PublicSelectedMax.ToString & " selected.", False)

        'Initiate clock
        If PublicStyle = EnumQuizProStyle.Quote Then
            ' In Quote style the progress bar counts items, and QuizproTimer sets it to the
            ' current row. Otherwise it counts seconds up to TimeQuiz.
            ProTime.Maximum = LsvExIndex.Items.Count
        Else
            ProTime.Maximum = TimeQuiz
        End If
        LabTime.Visible = ((Not PublicTool = EnumQuizProTool.Study) And (Not PublicTool = EnumQuizProTool.Test))
        ' The stats panel is also hidden in Quote style, where only time is shown.
        PanStats.Visible = ((Not PublicTool = EnumQuizProTool.Study) And (Not PublicTool = EnumQuizProTool.Test) And (Not PublicStyle = EnumQuizProStyle.Quote))
        Select Case PublicTool
            Case EnumQuizProTool.Study
                Dim Lab As New Label
                With Lab
                    .Location = New System.Drawing.Point(LsvExIndex.Left, PictureBoxHiliteStudy.Top - Lab.Height)
                    .Text = LsvExIndex.Items.Count.ToString & "—"
                    .Font = New Font(Lab.Font.Name, 12, FontStyle.Bold)
                End With
                Me.Controls.Add(Lab)

            Case EnumQuizProTool.Test
                ButTestNext.Left = CInt((PanSelection.Width / 2) - (ButTestNext.Width / 2) + PanSelection.Left)
                ButTestNext.Top = PanSelection.Top - ButTestNext.Height - 5
            Case Else
                ' Practice and Compete size the form to the main window less a margin and then
                ' center it.
                Me.Width = FrmMdi.Width - 50
                Me.Height = FrmMdi.Height - 75
                CenterToScreen()
        End Select
        PictureBoxHiliteGame.PanText.VerticalScroll.Visible = False
        PictureBoxHiliteStudy.PanText.VerticalScroll.Visible = False

        'Quadword interface settings
        Select Case PublicAnswerStyle
            Case EnumQuizProAnswerStyle.QuadWords : QuadWordsResize()
        End Select

        'Start quiz
        QuizproLoad(True)
        ' Popped is set only after QuizproLoad returns, so resizing during load does not run
        ' QuadWordsResize.
        Popped = True
        PictureBoxHiliteGame.Focus()
    End Sub

    Private Sub FrmGame_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        If Popped Then
            Select Case PublicAnswerStyle
                Case EnumQuizProAnswerStyle.QuadWords
                    QuadWordsResize()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Positions 0, 1 and 2 map to 8, 10 and 12 points. The column width is 20 pixels per point, so
    ''' 10 points gives 200. The position is saved on every change.
    ''' </summary>
    Private Sub TrkFontsize_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrkFontsize.ValueChanged
        Dim FontSize As Integer

        'Save settings
        SettingsLocal(0, EnumSettingsLocal.ScrambleFontsize).Int = TrkFontsize.Value
        SettingsSave(0, SettingsLocalFile, SettingsLocal)

        'Control fonts
        Select Case TrkFontsize.Value
            Case 0 : FontSize = 8
            Case 1 : FontSize = 10
            Case 2 : FontSize = 12
        End Select
        LstWordBank.Font = FontSet(LstWordBank.Font.Name, FontSize, True, False, False)
        LstWordBank.ColumnWidth = FontSize * 20
    End Sub

    Private Sub LstWordBank_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LstWordBank.Click
        ' The clicked index is checked as a pick. Once time is up, the score labels are no longer
        ' refreshed.
        WordBankCheck(LstWordBank.SelectedIndex, False)
        If Not TimesUp Then UpdateScore()
    End Sub

    Private Sub LsvExIndex_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles LsvExIndex.SelectedIndexChanged
        ' In Quizmaster style, picking a row only clears the view and waits for Go. Otherwise
        ' QuizproAdvance(False) loads the newly picked row, because SelIndex has already been set.
        If Not IndexBypass And LsvExIndex.SelectedItems.Count > 0 Then
            SelIndex = LsvExIndex.SelectedItems(0).Index
            If PublicStyle = EnumQuizProStyle.Quizmaster Then
                Status = EnumQuizProStatus.Waiting
                PictureBoxHiliteGame.Clear()
                LstWordBank.Items.Clear()
                UpdateEnabled()
            Else
                QuizproAdvance(False)
            End If
        End If
    End Sub

    Private Sub TimerGame_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerGame.Tick
        QuizproTimer(False)
    End Sub

    Private Sub ChkStudyAutoNext_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkStudyAutoNext.CheckedChanged
        SettingsLocal(0, EnumSettingsLocal.StudyAutoNextFlag).Bool = ChkStudyAutoNext.Checked
        SettingsSave(0, SettingsLocalFile, SettingsLocal)
    End Sub

    Private Sub ButStudy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButStudy.Click
        CurrentlyStudying = True
        ButStudy.Visible = False
        ButQuiz.Visible = True
        PanSelection.Visible = False
        PictureBoxHiliteGame.Visible = False
        PictureBoxHiliteStudy.Visible = True
        UpdateEnabled()
        QuizproButtons()
    End Sub

    Private Sub ButQuiz_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButQuiz.Click
        CurrentlyStudying = False
        ButQuiz.Visible = False
        ButStudy.Visible = True
        PanSelection.Visible = True
        PictureBoxHiliteStudy.Visible = False
        PictureBoxHiliteGame.Visible = True
        UpdateEnabled()
        QuizproButtons()
    End Sub

    ''' <summary>
    ''' Grades every row: it counts as correct only if each choice's Selected flag converts to its
    ''' Correct entry, and the first mismatch marks it incorrect. Example: with only the second
    ''' choice correct, selecting the second and third choices is incorrect.
    ''' </summary>
    Private Sub ButTestComplete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButTestComplete.Click
        Dim Correct As Integer
        Dim Incorrect As Integer
        Dim AllTrue As Boolean

        If MessageBox.Show("Are you finished and ready to get your score?", ProgTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            For Each Lvi As ListViewItem In LsvExIndex.Items
                With Lvi
                    AllTrue = True
                    For I = 0 To PublicMultipleChoices(.Index).Selected.Length - 1
                        If Not CInt(PublicMultipleChoices(.Index).Selected(I)) = PublicMultipleChoices(.Index).Correct(I) Then AllTrue = False : Exit For
                    Next

                    If AllTrue Then
                        LsvSubitem(Lvi, "Answered", "", "AnsweredCorrect.png")
                        Correct += 1
                    Else
                        LsvSubitem(Lvi, "Answered", "", "AnsweredIncorrect.png")
                        Incorrect += 1
                    End If
                End With
            Next
            MessageBox.Show("Correct: " & Correct.ToString & ControlChars.CrLf & "Incorrect: " & Incorrect.ToString, ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub
    ''' <summary>
    ''' Removes the blank placeholders left by answered words. It walks backwards so removing an
    ''' item does not shift entries not yet visited. Picks are matched by key, so removal does not
    ''' disturb later checks.
    ''' </summary>
    Private Sub ButCompress_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButCompress.Click
        Dim I As Integer
        Dim ItemCount As Integer

        ItemCount = LstWordBank.Items.Count

        'remove blank entries
        For I = (ItemCount - 1) To 0 Step -1
            If LstWordBank.Items(I).ToString.Trim = String.Empty Then
                LstWordBank.Items.Remove(LstWordBank.Items(I))
            End If
        Next
    End Sub

    Private Sub ButHint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButHint.Click
        ' Hinting stops a second hint from starting mid-hint, and while it is set WordBankCheck
        ' skips ScoreRightDo, so a hinted word is not scored as right. The streak resets, and the
        ' -1 target rules out this item's bonus.
        If Hinting Then Exit Sub
        ScoreCount += SCORE_HINT
        CorrectWordCount = 0
        VerseWordsTarget = -1
        Hinting = True
        WordBankHint()
        ' QuadWords has no visible bank, but the bank list is still filled. The hint therefore
        ' places the word through it, and QuadWordsProcess then loads choices for the next word.
        If PublicAnswerStyle = EnumQuizProAnswerStyle.QuadWords Then QuadWordsProcess()
        UpdateScore()
        Hinting = False
    End Sub

    Private Sub ButPass_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButPass.Click
        Dim WordsLeft As Integer
        ' The penalty is 10 points for each word not yet answered. With 20 words and the 13th
        ' due, 80 points are taken off.
        WordsLeft = WordsMax - WordsCount + 1
        ScoreCount += (SCORE_PASS_FACTOR * WordsLeft)
        ' As with a hint, the streak resets and the item bonus is ruled out before the next item
        ' is loaded.
        CorrectWordCount = 0
        VerseWordsTarget = -1
        QuizproAdvance(True)
    End Sub

    Private Sub ButHalt_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButHalt.Click
        ' Halt stops reading and resets the synthesizer, and DoEvents lets pending events run. PH
        ' moves straight to the answer phase. BQF and NAZ instead compress and reveal the word
        ' bank.
        Status = EnumQuizProStatus.Halted
        If SettingsGlobal(0, EnumSettingsGlobal.AutoVoice).Bool Then SpeechReset(Speech)
        Application.DoEvents()
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.PH
                QuizproContinue()
                ActualStyle = EnumQuizProStyle.Answer
            Case EnumOrgcodex.BQF, EnumOrgcodex.NAZ
                ButCompress_Click(Nothing, Nothing)
                LstWordBank.Visible = True
        End Select
        UpdateEnabled()
    End Sub

    Private Sub ButGo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButGo.Click
        ' Go reads the item already laid out by QuizproAdvanceQuizmaster(0), without moving to the
        ' next row.
        Status = EnumQuizProStatus.Reading
        QuizproAdvanceQuizmaster(0)
    End Sub

    Private Sub ButQuadWords_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButQuadWords0.Click, ButQuadWords1.Click, _
        ButQuadWords2.Click, ButQuadWords3.Click
        Dim But As Button
        Dim X As Integer
        Dim I As Integer
        Dim Lvi As ListViewItem

        But = DirectCast(sender, Button)

        ' In Test, a click toggles that choice and colors it, using the choice index stored in the
        ' Tag. In other tools the Tag is 1 for the correct button and 0 otherwise.
        If PublicTool = EnumQuizProTool.Test Then
            I = LsvExIndex.SelectedItems(0).Index
            X = CInt(Val(But.Tag))
            PublicMultipleChoices(I).Selected(X) = Not PublicMultipleChoices(I).Selected(X)
            If PublicMultipleChoices(I).Selected(X) Then
                But.BackColor = Color.LightBlue
            Else
                But.BackColor = Color.LightGray
            End If

            'update listview (if at all) with whether or not to answer or not
            Lvi = LsvExIndex.SelectedItems(0)
            ' The row is first marked not answered and then moved to pending as soon as any choice
            ' is selected.
            LsvSubitem(Lvi, "Answered", "", "AnsweredNot.png")
            For S = 0 To PublicMultipleChoices(I).Selected.Length - 1
                If PublicMultipleChoices(I).Selected(S) Then LsvSubitem(Lvi, "Answered", "", "AnsweredPending.png") : Exit For
            Next
        Else
            If Not Val(But.Tag) = 0 Then
                QuadWordsCheck(But, EnumQuizProAction.Right)
            Else
                QuadWordsCheck(But, EnumQuizProAction.Wrong)
            End If
        End If
    End Sub

    Private Sub ButTestNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButTestNext.Click
        Dim X As Integer
        X = LsvExIndex.SelectedItems(0).Index
        ' Selecting the next row fires SelectedIndexChanged, which loads it. Nothing happens on
        ' the last row.
        If X < LsvExIndex.Items.Count - 1 Then LsvExIndex.Items(X + 1).Selected = True
    End Sub

    Private Sub Speech_SpeakProgress(ByVal sender As Object, ByVal e As SpeakProgressEventArgs) Handles Speech.SpeakProgress
        ' Each time SpeechWordSpoken reports a new word while reading, that word is revealed from
        ' the bank. Hinting is not set here, so WordBankCheck counts it as right, and one point is
        ' then taken off for each word read.
        If SpeechWordSpoken(e.CharacterPosition + 1, Status = EnumQuizProStatus.Reading) Then
            If Not WordsCount > WordsMax Then
                WordBankHint()
                ScoreCount -= 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Finds the first non-blank bank entry whose key matches the expected word and places it. If
    ''' none matches, nothing changes.
    ''' </summary>
    Private Sub WordBankHint()
        Dim I As Integer

        For I = 0 To LstWordBank.Items.Count - 1
            If Not LstWordBank.Items(I).ToString = "" Then
                If DirectCast(LstWordBank.Items(I), MyListBoxItem).ItemData = WordBankx(WordsCount) Then
                    WordBankCheck(I, False)
                    Exit For
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' The Select Case True order matters: a blank spot or index -1 without a keypress only plays a
    ''' click sound and scores nothing. A key mismatch, or any call from a failed keypress, scores
    ''' wrong. Only then is the pick right. Repeated words share a key, so either copy is accepted.
    ''' </summary>
    Private Function WordBankCheck(ByVal Ix As Integer, ByVal KeypressedFlag As Boolean) As Integer
        'Ix = Index
        'KeyPressedFlag = whether or not a key pressed and in the process of being tested

        Dim TestWordKey As Integer = -1
        Dim Ret As Integer              'Return code: 0, wrong spot; 1, wrong word; 2, right; 3, done

        LstWordBank.SelectedIndex = Ix
        If Ix >= 0 Then
            If Not LstWordBank.Items(Ix).ToString.Trim = "" Then
                With DirectCast(LstWordBank.Items(Ix), MyListBoxItem)
                    TestWordKey = .ItemData
                End With
            End If
        End If

        Select Case True
            Case TestWordKey = -1 And Not KeypressedFlag 'Wrong spot clicked 
                SoundPlay(SettingsGlobal(0, EnumSettingsGlobal.WrongClick).Str, AudioPlayMode.Background, False)
                Ret = 0
            Case TestWordKey <> WordBankx(WordsCount) Or KeypressedFlag
                ' Quote style plays the sound but does not count wrong picks.
                If Not PublicStyle = EnumQuizProStyle.Quote Then ScoreWrongDo()
                SoundPlay(SettingsGlobal(0, EnumSettingsGlobal.Ding).Str, AudioPlayMode.Background, False)
                Ret = 1
            Case Else 'Right spot
                If Not Hinting Then ScoreRightDo()

                ' Segment progress moves before drawing, so QuesGetSegs already includes this
                ' word.
                QuesSegsAdvance()
                QuizProDraw(CurrentlyStudying)
                ' For quizmaster items, IndexBypass is held on the last word, and reset below, so
                ' selection changes made while the next item is set up are ignored.
                If PublicStyle = EnumQuizProStyle.Quizmaster And WordsCount = WordsMax Then IndexBypass = True
                LstWordBank.Enabled = Not (WordsCount = WordsMax)
                ' The word is spoken unless the synthesizer is already reading. The last argument
                ' flags the final word of a quizmaster item.
                If Not Status = EnumQuizProStatus.Reading And SettingsGlobal(0, EnumSettingsGlobal.AutoVoice).Bool Then
                    Dim WordItem As MyListBoxItem = DirectCast(LstWordBank.Items(Ix), MyListBoxItem)
                    SpeechSayWord(Speech, CInt(Val(LsvExIndex.Items(SelIndex).Tag)), WordsOffset + WordsCount, WordItem.ItemData, LstWordBank.Text.Trim, (PublicStyle = EnumQuizProStyle.Quizmaster) And (WordsCount = WordsMax))
                End If

                If Ix >= 0 Then
                    ' The entry is replaced by a blank rather than removed, so other entries keep
                    ' their positions. ButCompress removes blanks on request.
                    LstWordBank.Items(Ix) = New MyListBoxItem(String.Empty, 0, String.Empty)

                    ' On the last word the whole bank is blanked, false answers included, and
                    ' QuizproContinue decides between an answer phase (2) and completion (3).
                    ' Otherwise WordsCount moves to the next word and 2 is returned.
                    If WordsCount = WordsMax Then
                        For X = 0 To LstWordBank.Items.Count - 1
                            LstWordBank.Items(X) = New MyListBoxItem(String.Empty, 0, String.Empty)
                        Next
                        Ret = QuizproContinue()
                    Else
                        WordsCount += 1
                        Ret = 2
                    End If

                    If Ret = 3 Then

                        'is it the last one in a quote?
                        WordBankCheckIfFinished()
                    End If
                End If
                IndexBypass = False
        End Select
        Return Ret
    End Function

    Private Sub WordBankCheckIfFinished()
        ' A Quote session in Practice or Compete ends after the last row by stopping the timer and
        ' calling QuizproTimer(True).
        If Not PublicTool = EnumQuizProTool.Study And
            Not PublicTool = EnumQuizProTool.Test And
             PublicStyle = EnumQuizProStyle.Quote AndAlso
             LsvExIndex.Items(SelIndex).Index = LsvExIndex.Items.Count - 1 Then
            TimerGame.Stop()
            QuizproTimer(True)
        Else
            Dim AutoNext As Boolean = SettingsLocal(0, EnumSettingsLocal.StudyAutoNextFlag).Bool
            Select Case True
                ' Practice and Compete always advance, pausing a second for quizmaster items.
                ' Study and Test follow the AutoNext setting; with it off, QuizproAdvance(False)
                ' reloads the same row for another try.
                Case PublicTool = EnumQuizProTool.Practice,
                     PublicTool = EnumQuizProTool.Compete
                    If PublicStyle = EnumQuizProStyle.Quizmaster Then Wait(1, True)
                    AutoNext = True
                Case PublicStyle = EnumQuizProStyle.Quizmaster
                    ' The next item is laid out but not read; Go reads it.
                    Status = EnumQuizProStatus.Waiting
                    QuizproAdvanceNext(AutoNext)
                    Exit Sub
            End Select
            QuizproAdvance(AutoNext)
        End If
    End Sub

    ''' <summary>
    ''' Verse targets paint only the just-answered word over its hidden spot, using its keyword
    ''' color. Question targets append the word to the question or answer text and redraw all of it.
    ''' </summary>
    Private Sub QuizProDraw(Studying As Boolean)
        Dim SegText As String
        Dim AnswerPosY As Integer

        Select Case PublicTarget
            Case EnumQuizProTarget.Verses, EnumQuizProTarget.Memorys
                Dim PicImage As Drawing.Bitmap = CType(PictureBoxHiliteGame.PicText.Image, Drawing.Bitmap)
                Dim PicGraphic As Graphics = GraphicsInit(PictureBoxHiliteGame.PicText.Width, PictureBoxHiliteGame.PicText.Height, Nothing, PicImage)
                ' PrintX starts at the word's stored position and is moved by each measured width,
                ' so before-text, word and after-text sit side by side.
                PrintX = VerseStartX(WordsCount)
                PicGraphic.DrawString(GameParse(WordsCount).Bef, ModRtz.PrintFont, New SolidBrush(SettingsColors(0, EnumSettingsColors.Text).Color), PrintX, VerseStartY(WordsCount), StringFormat.GenericTypographic)
                PrintX += MeasureTextWidth(PicGraphic, GameParse(WordsCount).Bef, ModRtz.PrintFont)
                PicGraphic.DrawString(GameParse(WordsCount).Word, ModRtz.PrintFont, New SolidBrush(SettingsColors(0, TextData.Wordxs(GameParse(WordsCount).WordxKey).Keyword).Color), PrintX, VerseStartY(WordsCount), StringFormat.GenericTypographic)
                PrintX += MeasureTextWidth(PicGraphic, GameParse(WordsCount).Word, ModRtz.PrintFont)
                PicGraphic.DrawString(GameParse(WordsCount).Aft, ModRtz.PrintFont, New SolidBrush(SettingsColors(0, EnumSettingsColors.Text).Color), PrintX, VerseStartY(WordsCount), StringFormat.GenericTypographic)
                PictureBoxHiliteGame.PicText.Image = PicImage
                PicGraphic.Dispose()

                '==========================================4/29/12 NEW
                Dim YTextOffset As Integer = CInt(PrintFont.Height * 2.5)
                ' The scroll target keeps the answered line about two and a half lines above the
                ' bottom of the view. Example: Y 800, view 400 and font height 20 give 800 - 400 +
                ' 50 = 450, clamped to the scroll range.
                Dim YRef As Integer = CInt(VerseStartY(WordsCount) - PictureBoxHiliteGame.PanText.Height + YTextOffset)
                With PictureBoxHiliteGame.VscManual
                    .Minimum = 0
                    .Maximum = NotLessThan(CInt(PictureBoxHiliteGame.PicText.Height - PictureBoxHiliteGame.PanText.Height + (PrintFont.Height / 2)), 0)
                    .Value = NotGreaterThan(NotLessThan(YRef, .Minimum), .Maximum)
                End With
                With PictureBoxHiliteStudy.VscManual
                    .Minimum = 0
                    .Maximum = NotLessThan(CInt(PictureBoxHiliteStudy.PicText.Height - PictureBoxHiliteStudy.PanText.Height + (PrintFont.Height / 2)), 0)
                    .Value = NotGreaterThan(NotLessThan(YRef, .Minimum), .Maximum)
                End With
                '==========================================End NEW
            Case EnumQuizProTarget.StudyQuestions, EnumQuizProTarget.Questions, EnumQuizProTarget.Test
                ' ActualStyle decides whether the segment extends the answer (answer phase) or the
                ' question.
                SegText = GameParse(WordsCount).Bef & GameParse(WordsCount).Word & GameParse(WordsCount).Aft
                Select Case ActualStyle
                    Case EnumQuizProStyle.Answer : GameQd.Answer &= " " & SegText
                    Case Else : GameQd.Question &= " " & SegText
                End Select
                QuizproDrawQues(PictureBoxHiliteGame, CurrentlyStudying, GameQd)

                ' AnswerPosY is never assigned here, so it stays 0 and the scroll value clamps to
                ' the top of its range.
                PanVerticalScrollSet(PictureBoxHiliteGame.PanText, PictureBoxHiliteGame.PicText.Height, (PictureBoxHiliteGame.PicText.Height > PictureBoxHiliteGame.PanText.Height))
                With PictureBoxHiliteGame.VscManual
                    .Minimum = 0
                    .Maximum = NotLessThan(PictureBoxHiliteGame.PicText.Height - PictureBoxHiliteGame.PanText.Height, 0)
                    .Value = NotGreaterThan(NotLessThan(AnswerPosY, .Minimum), .Maximum)
                    PictureBoxHiliteGame.VscManual.Value = .Value
                End With
        End Select
    End Sub

    ''' <summary>
    ''' For BBT and BBB outside study view, the drawn question comes from QuesGetSegs, with blanks
    ''' for unrevealed answers. Other org codes draw the question as is.
    ''' </summary>
    Private Sub QuizproDrawQues(ByVal Pbh As PictureBoxHilite, ByVal Studying As Boolean, ByVal Qd As ModQues.StructQuesQd)
        Dim SegQd As New ModQues.StructQuesQd
        Dim QuesFormatSettings As ModQues.StructQuesFormatSettings

        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB
                If Studying Then
                    SegQd = Qd
                Else
                    SegQd = QuesGetSegs(Qd)
                End If
            Case Else
                SegQd = Qd
        End Select

        'Initialize
        QuesFormatSettings = New ModQues.StructQuesFormatSettings
        With QuesFormatSettings
            .ColorFlag = True
            .SkipLineBetweenQuesAns = True
            .Fontx = EnumSettingsFonts.Questions
            .PreJumpUnderline = False
            Select Case ModInfo.Orgcodex
                Case EnumOrgcodex.BBT, EnumOrgcodex.BBB
                    .ShowHiliteKeywordsInQuestion = (Not PublicTool = EnumQuizProTool.Test)
                    .ShowHiliteKeywordsInAnswer = (Not PublicTool = EnumQuizProTool.Test)
                    If PublicTool = EnumQuizProTool.Test Then
                        .FontSize = 25
                    Else
                        .FontSize = 25
                    End If

                Case Else
                    .ShowHiliteKeywordsInQuestion = False
                    .ShowHiliteKeywordsInAnswer = False
                    .FontSize = SettingsFonts(0, EnumSettingsFonts.Questions).Font.Size
            End Select

            .ShowSuppressHeader = True
        End With

        'Populate
        QuesPic(Pbh.PanText, Pbh.PicText, Qi, SegQd, "", QuesFormatSettings, False)
        ' And binds tighter than Or, so the text is scrolled to show its bottom either outside
        ' Study and Test, or whenever the Quiz button is hidden.
        If Not PublicTool = EnumQuizProTool.Study And Not PublicTool = EnumQuizProTool.Test Or Not ButQuiz.Visible Then
            If Pbh.PicText.Height > Pbh.PanText.Height Then
                Dim Ytop As Integer = Pbh.PicText.Height - Pbh.PanText.Height
                Pbh.PicText.Top = -Ytop
            End If
        End If
    End Sub

    ''' <summary>
    ''' Study and Test select row 0, and SelectedIndexChanged loads it or waits for Go. Practice and
    ''' Compete shuffle, confirm, start the timer, and set TimeStart only after the start sound
    ''' finishes, so the sound's length is not counted.
    ''' </summary>
    Private Sub QuizproLoad(ByVal Randomize As Boolean)
        ReDim UsedQuiz(PublicSelectedMax)

        Status = EnumQuizProStatus.Waiting
        Select Case PublicTool
            Case EnumQuizProTool.Study
                MyBase.Show()
                QuizproButtons()
                Select Case PublicStyle
                    Case EnumQuizProStyle.Quizmaster
                        Status = EnumQuizProStatus.Waiting
                End Select
                LsvSelect(LsvExIndex, 0)
            Case EnumQuizProTool.Test
                LsvSelect(LsvExIndex, 0)

            Case EnumQuizProTool.Practice, EnumQuizProTool.Compete
                If Randomize Then QuizproRandom()
                MessageBox.Show("Ready? Click OK to start time and begin!", ProgTitle, MessageBoxButtons.OK)
                Me.Refresh()
                TimerGame.Start()
                SoundPlay(SettingsGlobal(0, EnumSettingsGlobal.OhGo).Str, AudioPlayMode.WaitToComplete, False)
                TimeStart = Date.Now
                MyBase.Show()
                QuizproAdvance(False)
        End Select
    End Sub

    ''' <summary>
    ''' The label names the current mode: a visible Study button means the player is quizzing.
    ''' Quizmaster style hides both toggle buttons.
    ''' </summary>
    Private Sub QuizproButtons()
        Dim ModeName As String = String.Empty

        If PublicStyle = EnumQuizProStyle.Quizmaster Then
            ModeName = "Study/Quiz"
            ChkStudyAutoNext.Visible = True
            ButQuiz.Visible = False
            ButStudy.Visible = False
        Else
            If ButStudy.Visible Then
                ModeName = "Quiz"
                ChkStudyAutoNext.Visible = True
            Else
                ModeName = "Study"
                ChkStudyAutoNext.Visible = False
            End If
        End If
        LabMode.Text = ModeName & " Mode"
    End Sub

    Private Sub QuizProInit()
        ' The row Tag gives the array index. The study box is built before the game box because
        ' both builds write the same GameParse, word bank and WordsOffset, so the game box's
        ' values are the ones play uses.
        Dim Ix As Integer = CInt(Val(LsvExIndex.Items(SelIndex).Tag))

        Select Case PublicTarget
            Case EnumQuizProTarget.Verses, EnumQuizProTarget.Memorys
                If PublicTool = EnumQuizProTool.Study Or PublicTool = EnumQuizProTool.Test Then QuizproInitText(PictureBoxHiliteStudy, True, PublicStyle, PublicPassages(Ix))
                QuizproInitText(PictureBoxHiliteGame, False, PublicStyle, PublicPassages(Ix))
            Case EnumQuizProTarget.StudyQuestions, EnumQuizProTarget.Questions, EnumQuizProTarget.Test
                If PublicTool = EnumQuizProTool.Study Then QuizproInitQues(PictureBoxHiliteStudy, True, PublicStyle, Ix, "")
                QuizproInitQues(PictureBoxHiliteGame, False, PublicStyle, Ix, "")
        End Select

        Select Case PublicAnswerStyle
            Case EnumQuizProAnswerStyle.QuadWords : QuadWordsProcess()
        End Select
    End Sub

    ''' <summary>
    ''' Draws the whole passage into a bitmap, hiding the words still to be answered. It records
    ''' where each kept word starts, compacts GameParse to those words, and builds the word bank.
    ''' LockWindowUpdate holds repainting of the panel until the end.
    ''' </summary>
    Friend Sub QuizproInitText(ByVal Pbh As PictureBoxHilite, ByVal Studying As Boolean, ByVal Style As EnumQuizProStyle, ByVal Passage As ModSt.StructPassage)
        Dim PasseOutput As Drawing.Bitmap
        Dim PasseGraphic As Graphics
        Dim RefCount As Integer
        Dim PrintRatio As Single
        Dim PrintUnderlineHeight As Long

        'These variables are used to determine the offset of word placement
        Dim Patterns() As Drawing.Color                                                'Patterns stores the coding for keyword placement
        Dim PatternsTargets() As Drawing.Color                                         'Pattern targets stores the actual coding validation for keyword/color placement
        Dim PatternsNames() As Drawing.Color
        Dim CommonCount As Integer
        Dim X As Integer
        Dim AllCommonFlag As Boolean                                                        'all words in a verse should not be hidden for vocab game
        Dim NewCount As Integer
        Dim TagHeading As String
        Dim QuadWordsAllowance As Integer
        Dim LenBef As Long
        Dim LenWord As Long
        Dim LenAft As Long
        Dim KeptCount As Integer

        Dll.LockWindowUpdate(CInt(Pbh.PanText.Handle))

        'Initialize
        Erase VerseStartX
        Erase VerseStartY

        'Test ratio of font to size for fit feature
        RefCount = (Passage.RefxHigh - Passage.RefxLow) + 1
        ' Starting bitmap height scales with font size and verse count. Example: 12 point over 3
        ' verses gives 1.2 × 4 = 4.8 panel heights. The height is trimmed to the text at the end.
        PrintRatio = SettingsFonts(0, EnumSettingsFonts.VerseView).Font.Size / 10 * (RefCount + 1)

        ControlHeight(Pbh.PicText, CLng(Pbh.PanText.ClientSize.Height * PrintRatio))
        ControlWidth(Pbh.PicText, Pbh.PanText.ClientSize.Width - 5)
        PasseOutput = Nothing
        PasseGraphic = GraphicsInit(NotLessThan(Pbh.PicText.Width, 1), NotLessThan(Pbh.PicText.Height, 1), Color.White, PasseOutput)

        ' PrintStart sets the print state used below: PrintFont, PrintX and PrintY.
        PrintStart(False, EnumPaperSize.Letter, New Drawing.Font(SettingsFonts(0, EnumSettingsFonts.VerseView).Font.Name, SettingsFonts(0, EnumSettingsFonts.VerseView).Font.Size), 1, 0, 0, False)
        PrintFont = FontSet(PrintFont.Name, PrintFont.Size, True, False, False)
        Dim FontRefHeading = New Drawing.Font(PrintFont.Name, 12, FontStyle.Bold)
        PrintUnderlineHeight = CLng(PrintFont.Height * 0.1)
        Dim FontHeading = New Drawing.Font(PrintFont.Name, 15, FontStyle.Bold Or FontStyle.Underline)

        PasseGraphic.DrawString(Passage.HeadingFull, FontHeading, New SolidBrush(SettingsColors(0, EnumSettingsColors.VerseHeading).Color), PrintX, PrintY, StringFormat.GenericTypographic)
        PrintY += (MeasureTextHeight(PasseGraphic, "X", FontHeading) * 1.5)

        'Offset remarks
        QuadWordsAllowance = CInt(MeasureWidth("[999]", FontRefHeading) * 1.1)

        ' The offset controls coloring. With -1 the swap below, at word WordsOffset + 1 = 0, never
        ' happens, so every word shows in color. With 0 it happens at word 1, hiding all words in
        ' white. With 3 (Completion) words 1 to 3 stay visible.
        If Studying Then
            WordsOffset = -1
        Else
            Select Case Style
                Case EnumQuizProStyle.Answer : WordsOffset = 0
                Case EnumQuizProStyle.Completion : WordsOffset = 3
                Case EnumQuizProStyle.FullCompletion : WordsOffset = 0
                Case EnumQuizProStyle.Fitb : WordsOffset = -1
                Case EnumQuizProStyle.Quote, EnumQuizProStyle.QuoteRandom : WordsOffset = 0
            End Select
        End If

        'Until now, it's been a waste of time mucking around with the verse paragraph, when a foreach loop could handle it easier...
        'Converting the verse paragraph (which mimics a 3D array into a special list of classes (4D list of classes if you will) )
        With Me
            ' ParseText returns a 1-based array, as every loop from 1 shows.
            .GameParse = ModSt.ParseText(Passage.Text, True, 0, False, "")
        End With

        'See if first word is a "[" (autoinsert insert option)
        If Passage.Text.StartsWith("[") Then
            Dim GameParseEx() As Object
            ReDim GameParseEx(GameParse.GetUpperBound(0))
            GameParse.CopyTo(GameParseEx, 0)
            With GameParseEx
                For I = 1 To .GetUpperBound(0)
                    If GameParseEx(I).Bef = "[" Then
                        GameParseEx(I + 1).Bef = GameParseEx(I).Full & GameParseEx(I + 1).Bef
                        GameParseEx(I + 1).Full = GameParseEx(I).Full & GameParseEx(I + 1).Full
                        GameParseEx(I).Full = ""
                    Else
                        NewCount += 1
                    End If
                Next
                ReDim GameParse(NewCount)
                For I = 1 To .GetUpperBound(0)
                    If Not GameParseEx(I).Full = "" Then
                        X += 1 : GameParse(X) = GameParseEx(I)
                    End If
                Next
            End With
        End If

        'it would be helpful to at what game GameParse index the key verse beginning starts
        GameParseMax = GameParse.GetUpperBound(0)

        'Validate WordsOffset
        If Not GameParseMax > WordsOffset Then WordsOffset = 1

        'Set up hilite pattern grid template arrays
        ReDim Patterns(4) : ReDim PatternsTargets(10)
        Patterns(0) = Color.White
        Patterns(1) = Color.White
        Patterns(2) = Color.White
        Patterns(3) = Color.White
        Patterns(4) = Color.White
        PatternsTargets(0) = SettingsColors(0, EnumSettingsColors.Text).Color
        PatternsTargets(1) = SettingsColors(0, EnumSettingsColors.Keyword1).Color
        PatternsTargets(2) = SettingsColors(0, EnumSettingsColors.Keyword2).Color
        PatternsTargets(3) = SettingsColors(0, EnumSettingsColors.Keyword3).Color
        PatternsTargets(4) = Color.Black
        PatternsTargets(5) = Color.Black
        PatternsTargets(6) = Color.Black
        PatternsTargets(7) = Color.Black
        PatternsTargets(8) = Color.Black
        PatternsTargets(9) = Color.Black
        PatternsTargets(10) = SettingsColors(0, EnumSettingsColors.Quote).Color
        ReDim PatternsNames(PatternsTargets.GetUpperBound(0))
        For X = 0 To PatternsTargets.Length - 1
            If X <= KeywordOccursHiliteLimit Then
                PatternsNames(X) = PatternsTargets(X)
            Else
                PatternsNames(X) = PatternsTargets(0)
            End If
        Next

        'Establish showheading shortcut to save time between keywordoccurs scan
        For X = 1 To GameParseMax
            'CommonWordFlag
            GameParse(X).Common = IsCommonWord(GameParse(X).Word)
            ' CommonCount lets the next loop see when every word is common. In that case the
            ' Common flags are cleared, so Fitb blanks every word instead of none.
            If GameParse(X).Common Then CommonCount += 1
        Next

        AllCommonFlag = True
        For I = 1 To GameParseMax
            'If there are too many, might as well reveal in the first place...disable common word flag for the entirety
            If CommonCount = GameParseMax Then GameParse(I).Common = False

            'Get heading
            TagHeading = String.Empty
            If GameParse(I).Bef.StartsWith("[") Then

                ' A before-text such as "[3] " yields the tag "[3]" and leaves what follows "] "
                ' as before-text. "[00]" is drawn as ">>".
                TagHeading = GameParse(I).Bef.Substring(0, GameParse(I).Bef.IndexOf("]") + 1)
                TagHeading = TagHeading.Replace("[00]", ">>")  'special has to do with backwards compatibility so that a section mark and the proceeding verse are on different lines.
                With GameParse(I)
                    .Bef = .Bef.Substring(GameParse(I).Bef.IndexOf("]") + 2)
                End With
            End If

            'Get word
            Dim Keyword As Integer = TextData.Wordxs(GameParse(I).WordxKey).Keyword

            'Get segment measurements to test if it's going to fit
            LenBef = CLng(MeasureTextWidth(PasseGraphic, GameParse(I).Bef, PrintFont))
            LenWord = CLng(MeasureTextWidth(PasseGraphic, GameParse(I).Word, PrintFont))
            LenAft = CLng(MeasureTextWidth(PasseGraphic, GameParse(I).Aft, PrintFont))

            'Get width
            If (LenBef + LenWord + LenAft + PrintX) > PasseOutput.Width - QuadWordsAllowance - PrintMarginLeft - SystemInformation.VerticalScrollBarWidth Then

                'start new line
                PrintY += PrintFont.Height * 1.1
                PrintX = PrintMarginLeft
                AllCommonFlag = True
            End If

            'Show The Word
            If Style = EnumQuizProStyle.Answer Or Style = EnumQuizProStyle.Quote Or Style = EnumQuizProStyle.QuoteRandom Or
               Style = EnumQuizProStyle.Completion And I > WordsOffset Or
               Style = EnumQuizProStyle.FullCompletion Or
               Style = EnumQuizProStyle.Fitb And Not GameParse(I).Common Then
                ' GameParse is compacted in place. KeptCount never runs ahead of I, so an entry is
                ' only overwritten after it has been read. The drawing below still reads
                ' GameParse(I) safely.
                KeptCount += 1
                ' Kept words: every word for Answer, Quote, QuoteRandom and FullCompletion; words
                ' past the offset for Completion; non-common words for Fitb. And binds tighter
                ' than Or in the condition.
                ReDim Preserve VerseStartX(KeptCount)
                ReDim Preserve VerseStartY(KeptCount)
                VerseStartX(KeptCount) = CLng(PrintX + QuadWordsAllowance)
                VerseStartY(KeptCount) = CLng(PrintY)
                GameParse(KeptCount) = GameParse(I)
            End If

            ' From this word on, slots 0 to 4 are white on the white bitmap, so the remaining text
            ' is drawn invisibly and revealed later by QuizProDraw.
            If I = WordsOffset + 1 Then Patterns.CopyTo(PatternsNames, 0)

            'Print heading first if exists
            If Not TagHeading = String.Empty Then
                PasseGraphic.DrawString(TagHeading, FontRefHeading, New SolidBrush(PatternsTargets(10)), PrintMarginLeft, PrintY, StringFormat.GenericTypographic)
            End If

            'Show The Before, Word, After
            PasseGraphic.DrawString(GameParse(I).Bef, PrintFont, New SolidBrush(PatternsNames(0)), PrintX + QuadWordsAllowance, PrintY, StringFormat.GenericTypographic)
            PrintX += LenBef

            ' Fitb draws a bar in place of each non-common word. The bar sits under the word's
            ' baseline at one tenth of the font height and uses its keyword color.
            If Not Studying And Style = EnumQuizProStyle.Fitb And Not GameParse(I).Common Then
                PasseGraphic.FillRectangle(New SolidBrush(PatternsNames(Keyword)), PrintX + QuadWordsAllowance, PrintY + PrintFont.Height, CSng(LenWord), PrintUnderlineHeight)
            Else
                PasseGraphic.DrawString(GameParse(I).Word, PrintFont, New SolidBrush(PatternsNames(Keyword)), PrintX + QuadWordsAllowance, PrintY, StringFormat.GenericTypographic)
            End If
            PrintX += LenWord

            PasseGraphic.DrawString(GameParse(I).Aft, PrintFont, New SolidBrush(PatternsNames(0)), PrintX + QuadWordsAllowance, PrintY, StringFormat.GenericTypographic)
            PrintX += LenAft

            ' When the next entry opens a bracketed tag, the next verse starts on a new line with
            ' one and a half times the line height.
            If I < GameParseMax AndAlso GameParse(I + 1).Bef.Contains("[") Then
                PrintY += PrintFont.GetHeight(PasseGraphic) * 1.5
                PrintX = PrintMarginLeft
                AllCommonFlag = True
            End If
        Next

        'Eliminate intitial hidden content and create wordbank for wordbank mode
        GameParseMax = KeptCount
        ' GameParseMax now counts only kept words, and WordBankCreate builds the bank from them.
        WordBankCreate()

        ' Words given away count as already right, so the target includes them. Example:
        ' Completion over 20 words keeps 17, so the target is 20, the count starts at 3, and the
        ' seventeenth right answer reaches 20.
        VerseWordsTarget = GameParseMax + WordsOffset
        VerseWordsRight = WordsOffset
        If VerseWordsRight <= 0 Then VerseWordsRight = 0
        VerseWordsWrong = 0

        'reset MaxPrintY
        With Pbh.PicText
            ' The picture is cut to the last line plus one line and the underline height, and the
            ' scroll range is reset to the top.
            .Image = PasseOutput
            .Height = CInt(PrintY + (PrintFont.Height + PrintUnderlineHeight))
        End With

        With Pbh.VscManual
            .Minimum = 0
            .Maximum = NotLessThan(CInt(Pbh.PicText.Height - Pbh.PanText.Height + (PrintFont.Height / 2)), 0)
            .Value = 0
            .Visible = True
        End With
        PasseGraphic.Dispose()

        Dll.LockWindowUpdate(CInt(IntPtr.Zero))
    End Sub

    Private Sub QuizproInitQues(ByVal Pbh As PictureBoxHilite, ByVal Studying As Boolean, ByVal Style As EnumQuizProStyle, ByVal Ix As Integer, ByVal Ques As String)
        Dim KeptCount As Integer

        'Initialize
        Pbh.PicText.Top = 0
        QuesSegsComplete = 0
        QuesSegWordsMax = 0
        QuesSegWordsComplete = 0

        'Get the boggled question (pertains to BBT and BBB)
        GameQd = PublicQds(Ix)

        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB
                GameQd.Answer = BracketsDelete("[]", GameQd.Answer, "", 0, -1, False)

                'Break up the publicquestion into game ready questions...only do it for a certain time
            Case EnumOrgcodex.PH
                ' For PH, a question passed in (the one shown in the question phase) replaces the
                ' stored one. When the answer has underline marks, only the underlined pieces are
                ' kept, joined with ", ".
                If Not Ques = "" Then GameQd.Question = Ques
                GameQd.Answer = BracketsDelete("[]", GameQd.Answer, "", 0, -1, False)
                GameQd.Answer = BracketsDelete("<>", GameQd.Answer, "", 0, -1, False)
                If GameQd.Answer.Contains("»\ul1«") Then
                    GameQd.Answer = BracketsDelete("{}", GameQd.Answer, "", 0, -1, False)
                    Dim Csv As String = String.Empty
                    Dim Words As List(Of String) = StringGetSub(GameQd.Answer, "»\ul1«", "»\ul0«")
                    If Words.Count > 0 Then
                        For X = 0 To Words.Count - 1
                            StringAddDelim(Csv, ", ")
                            Csv &= Words(X)
                        Next
                    End If
                    GameQd.Answer = Csv
                End If
                GameQd.Answer = RtzFormatStrip(GameQd.Answer)
            Case EnumOrgcodex.BQF
                'REFORMAT
                'The initial phase, show the questions...break it up
                If Not Studying Then
                    ' BQF cleans the answer only for the game box and leaves the study box
                    ' unchanged.
                    GameQd.Answer = RtzFormatStrip(GameQd.Answer)
                    GameQd.Answer = BracketsDelete("[]", GameQd.Answer, "", 0, -1, False)
                    GameQd.Answer = Truncate(GameQd.Answer, "(*FF*", "")
                End If

            Case EnumOrgcodex.NAZ
                GameQd.Answer = BracketsDelete("[]", GameQd.Answer, "", 0, -1, False)
        End Select

        'Set an offset if the computer is going to show the question right away
        If Studying Then
            ' When studying, 9999 effectively shows the whole question at once. Question style
            ' gives away three words; other styles give none.
            WordsOffset = 9999
        Else
            If Style = EnumQuizProStyle.Question Then
                WordsOffset = 3
            Else
                WordsOffset = 0
            End If
        End If
        LstWordBank.Visible = (PublicAnswerStyle = EnumQuizProAnswerStyle.WordBank And Not Style = EnumQuizProStyle.Quizmaster)

        'Create the words into a gameparse variable
        If Not Studying Then
            ' Only the game box builds GameParse and the bank. The study box only draws the
            ' question.
            Select Case Style
                Case EnumQuizProStyle.Answer 'Create the words and multiple choices
                    Dim AnswerText As String = GameQd.Answer

                    'Parse the question into a wordbank answer
                    Select Case PublicTarget
                        ' For StudyQuestions the answer words come from the question's lines that
                        ' begin with "--". Example: "--Moses" adds "Moses ".
                        Case EnumQuizProTarget.StudyQuestions
                            AnswerText = String.Empty
                            Dim Parts() As String = GameQd.Question.Split(New String() {vbLf}, StringSplitOptions.RemoveEmptyEntries)
                            For Each Part In Parts
                                If Part.StartsWith("--") Then
                                    AnswerText &= Part.Replace("--", "") & " "
                                End If
                            Next
                    End Select

                    GameParse = ModSt.ParseText(AnswerText, True, 0, False, "")
                    GameParseMax = GameParse.GetUpperBound(0)

                    'Compress the wordbank answer by removing all texts between hidden words.
                    GameQd.Answer = String.Empty
                    ' The answer is emptied so QuizProDraw can rebuild it word by word.
                    ' QuizproVerify gives unknown words keys, and WordBankConsolidate keeps only
                    ' keyed words. The array is passed ByVal, but changes to its elements still
                    ' reach GameParse.
                    QuizproVerify(GameParse, GameParseMax)
                    GameParseMax = WordBankConsolidate(GameParse, GameParseMax, GameParse)
                    WordBankCreate()

                    'Add false answers to the word bank
                    Select Case ModInfo.Orgcodex
                        ' BBT and BBB get no false answers; other org codes draw them from
                        ' PublicFalseQds.
                        Case EnumOrgcodex.BBT, EnumOrgcodex.BBB
                        Case Else
                            WordBankFalseAnswers_JBQ()
                    End Select
                Case EnumQuizProStyle.Question, EnumQuizProStyle.Quizmaster
                    ' The full question is kept for speaking, with "/" removed. The first
                    ' WordsOffset words are copied into the shown question, and the words after
                    ' them are compacted to the front of GameParse for answering.
                    QuizmasterToSpeak = GameQd.Question.Replace("/", "")
                    GameQd.Answer = String.Empty
                    Me.GameParse = ModSt.ParseText(GameQd.Question, True, 0, False, "")
                    GameParseMax = GameParse.GetUpperBound(0)
                    Dim QuesText As String = String.Empty
                    For I = 1 To GameParseMax
                        If Not I > WordsOffset Then
                            QuesText &= GameParse(I).Bef & GameParse(I).Word & GameParse(I).Aft
                        Else
                            KeptCount += 1
                            GameParse(KeptCount) = GameParse(I)
                        End If
                    Next
                    GameQd.Question = QuesText
                    GameParseMax = KeptCount

                    'Verifies words within brackets []
                    QuizproVerify(GameParse, GameParseMax)

                    'Create word bank
                    WordBankCreate()
            End Select
            ' WordBankCreate already sets 1, but this also covers styles that skip it.
            WordsCount = 1
        End If

        ' For questions the target is the count of words to answer, and the given-away words start
        ' as right.
        VerseWordsTarget = GameParseMax
        VerseWordsRight = WordsOffset
        VerseWordsWrong = 0

        'Question
        QuizproDrawQues(Pbh, Studying, GameQd)
    End Sub

    Private Sub QuizproAdvance(ByVal Advance As Boolean)
        If PublicStyle = EnumQuizProStyle.Quizmaster Then
            ' CInt(True) is -1 in Visual Basic, and CBool(-1) turns it back into True, so the flag
            ' passes through unchanged.
            QuizproAdvanceQuizmaster(CInt(Advance))
        Else
            QuizproAdvanceNext(Advance)
        End If
    End Sub

    Private Sub QuizproAdvanceNext(ByVal Advance As Boolean)
        UpdateCursor(True, Cursors.WaitCursor)

        ActualStyle = PublicStyle
        ' Each item starts in its own style, and SpeechWordSpoken starts counting from the
        ' beginning of the text.
        SpeechCharacterPositionLast = 0

        ' Past the last item the game wraps to the first and marks the run Repeated. It reshuffles
        ' unless repeat mode is on.
        If Advance Then
            If SelIndex < LsvExIndex.Items.Count - 1 Then
                SelIndex += 1
            Else
                SelIndex = 0
                Repeated = True
                If Not SettingsLocal(0, EnumSettingsLocal.RepeatModeFlag).Bool Then QuizproRandom()
            End If

            'If there is a scroll, reset the start of the scroll listview back to the first selected item
            If PublicTool = EnumQuizProTool.Study Or PublicTool = EnumQuizProTool.Test Then
                ' IndexBypass brackets the selection change so that SelectedIndexChanged does not
                ' load the item while it is loaded just below.
                IndexBypass = True
                LsvExIndex.Items(SelIndex).Selected = True
                LsvExIndex.EnsureVisible(SelIndex)
                IndexBypass = False
            End If
        End If

        PictureBoxHiliteGame.Clear()
        QuizProInit()
        UpdateScore()
        UpdateEnabled()
        UpdateCursor(True, Cursors.Default)
    End Sub

    Private Sub QuizproAdvanceQuizmaster(ByVal Advance As Integer)
        ' Reading status disables the index list and Go, and enables Halt. Refresh and DoEvents
        ' repaint before the item loads and the question is spoken. Afterwards, unless time ran
        ' out, Halted enables Hint, Pass and Compress.
        Status = EnumQuizProStatus.Reading
        Refresh()
        Application.DoEvents()
        QuizproAdvanceNext(CBool(Advance))
        SpeechQuote(Speech, 0, QuizmasterToSpeak)
        If TimesUp Then Exit Sub
        Status = EnumQuizProStatus.Halted
        UpdateEnabled()
    End Sub

    Private Sub QuizproTimer(ByVal QuotingDone As Boolean)
        Static TimePrev As Date
        Dim TimeNow As Date
        Dim TimeTotalI As Long
        Dim TimeLeftI As Integer
        Dim ScoreI As Integer

        TimeNow = Date.Now
        ' TimePrev is Static and holds the time of the previous tick. If the clock reads earlier
        ' than that, the session is stopped and the form closed.
        If TimeNow.Ticks < TimePrev.Ticks Then
            MessageBox.Show("Timer Error...Clock has been tampered with.", ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            TimerGame.Enabled = False
            Me.Close()
            Exit Sub
        Else
            TimePrev = TimeNow
        End If
        ' Whole seconds elapsed since TimeStart.
        TimeTotalI = DateDiff(DateInterval.Second, TimeStart, TimeNow)

        Select Case PublicStyle
            Case EnumQuizProStyle.Quote
                'Check if time is up
                If Not QuotingDone And (TimeTotalI >= TimeQuote) Then
                    ' In development mode the limit does not close the form. QuotingDone is then
                    ' set, so the finishing steps below run instead.
                    TimerGame.Stop()
                    TimesUp = True
                    QuotingDone = True
                    If Not DevelopmentMode Then
                        MessageBox.Show("Maximum time has been exceeded.", ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Me.Close()
                        Exit Sub
                    End If
                End If

                ProTime.Value = LsvExIndex.Items(SelIndex).Index
                TimeLeftI = CInt(TimeTotalI)
                ScoreI = CInt(TimeTotalI)
            Case Else
                ' Quote shows elapsed time and scores by it; the other styles count down. Example:
                ' TimeQuiz 300 and 75 seconds elapsed leave 225, which the next lines show as
                ' 3:45.
                If TimeTotalI > TimeQuiz Then TimeTotalI = TimeQuiz
                ProTime.Value = CInt(TimeTotalI)
                TimeLeftI = CInt(Int(TimeQuiz - TimeTotalI))
                ScoreI = CInt(ScoreCount)
        End Select

        Dim TimeMin As Integer = CInt(Int(TimeLeftI / 60))
        Dim TimeSec As Integer = Int(TimeLeftI - (TimeMin * 60))
        LabTime.Text = TimeMin.ToString & ":" & TimeSec.ToString("00")

        'If time is up
        If SettingsLocal(0, EnumSettingsLocal.ShowMinuteWarningFlag).Bool And TimeMin = 1 And TimeSec = 0 Then
            ' The one-minute warning fires only if a tick lands on exactly 1:00.
            LstWordBank.BackColor = Color.LightGray
        End If
        ' Returns unless the session is finishing: a Quote session only with QuotingDone, and the
        ' others at 0:00 or with QuotingDone.
        If ((PublicStyle = EnumQuizProStyle.Quote) AndAlso (Not QuotingDone)) OrElse
           (Not QuotingDone AndAlso (Not TimeMin = 0 OrElse Not TimeSec = 0)) Then Exit Sub
        If SettingsGlobal(0, EnumSettingsGlobal.AutoVoice).Bool Then SpeechReset(Speech)
        TimerGame.Stop()
        UpdateScore()
        If Not PublicStyle = EnumQuizProStyle.Quote Then
            SoundPlay(SettingsGlobal(0, EnumSettingsGlobal.TimesUp).Str, AudioPlayMode.WaitToComplete, False)
            Dim Clap As String = String.Empty
            ' Thresholds are checked from the top, so 260 plays the middle applause, and anything
            ' under 200 plays none.
            Select Case True
                Case ScoreI >= 300 : Clap = SettingsGlobal(0, EnumSettingsGlobal.ShusshGo3).Str
                Case ScoreI >= 250 : Clap = SettingsGlobal(0, EnumSettingsGlobal.ShusshGo2).Str
                Case ScoreI >= 200 : Clap = SettingsGlobal(0, EnumSettingsGlobal.ShusshGo1).Str
            End Select
            If Not Clap = "" Then SoundPlay(Clap, AudioPlayMode.WaitToComplete, False)
        End If

        TimesUp = True
        Select Case PublicTool
            Case EnumQuizProTool.Practice
                Select Case True
                    ' In repeat mode, OK resets the counters and restarts through
                    ' QuizproLoad(False), which keeps the current order. Cancel, like the other
                    ' branch, falls through to closing the form.
                    Case SettingsLocal(0, EnumSettingsLocal.RepeatModeFlag).Bool
                        If MessageBox.Show("Your score was: " & ScoreI.ToString & "." & ControlChars.CrLf & ControlChars.CrLf &
                                           "Click OK to repeat this practice session.", ProgTitle, MessageBoxButtons.OKCancel,
                                           MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.OK Then
                            PictureBoxHiliteGame.Clear()
                            LstWordBank.Items.Clear()
                            TimesUp = False
                            ScoreCount = 0
                            RightCount = 0
                            WrongCount = 0
                            UpdateScore()
                            QuizproLoad(False)
                            Exit Sub
                        End If
                    Case Else
                        MessageBox.Show("Practice session complete.", ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Select

            Case EnumQuizProTool.Compete
                Select Case True
                    ' Scores of 0 or less are not recorded except in Quote style, where the score
                    ' is the elapsed seconds.
                    Case Not PublicStyle = EnumQuizProStyle.Quote And ScoreI <= 0
                        MessageBox.Show("Session complete. This score will not be recorded because it was not above 0. Keep trying!", ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Case Else
                        Dim QuizproScoreFile As String

                        With PublicScore
                            .Score = ScoreI
                            .QuizDateTime = Date.Now
                        End With
                        ' The default score document name is set to the host name and user name
                        ' joined by "-", and saved before the score file is written.
                        SettingsLocal(0, EnumSettingsLocal.ScoreDocumentDefault).Str = SettingsLocal(0, EnumSettingsLocal.HostName).Str & "-" & SettingsLocal(0, EnumSettingsLocal.UserName).Str
                        SettingsSave(0, SettingsLocalFile, SettingsLocal)
                        QuizproScoreFile = QuizproScoreFileSave(PublicScore)
                        Me.Hide()
                        With FrmScores
                            .PublicFile = QuizproScoreFile & ExtWithDot(EnumExt.txt)
                            .ShowDialog()
                            .Dispose()
                        End With
                End Select
        End Select

        Me.Close()
    End Sub

    ''' <summary>
    ''' For question targets in Question or Quizmaster style, finishing the question phase loads the
    ''' answer phase and returns 2, and finishing the answer phase returns 3. Every other
    ''' combination returns 3 at once.
    ''' </summary>
    Private Function QuizproContinue() As Integer
        Dim Ret As Integer

        If (PublicTarget = EnumQuizProTarget.StudyQuestions Or PublicTarget = EnumQuizProTarget.Questions) And
          (PublicStyle = EnumQuizProStyle.Question Or PublicStyle = EnumQuizProStyle.Quizmaster) Then
            Select Case ActualStyle
                Case EnumQuizProStyle.Answer
                    Select Case ModInfo.Orgcodex
                        ' For PH, BQF and NAZ the answer phase completes only on the Questions
                        ' target. With StudyQuestions, Ret stays 0.
                        Case EnumOrgcodex.PH, EnumOrgcodex.BQF, EnumOrgcodex.NAZ
                            If PublicTarget = EnumQuizProTarget.Questions AndAlso Not ActualStyle = EnumQuizProStyle.Quizmaster Then
                                ActualStyle = PublicStyle
                                Ret = 3
                            End If
                        Case Else
                            ActualStyle = PublicStyle
                            Ret = 3
                    End Select
                Case EnumQuizProStyle.Question, EnumQuizProStyle.Quizmaster
                    ActualStyle = EnumQuizProStyle.Answer
                    QuizproInitQues(PictureBoxHiliteGame, False, ActualStyle, CInt(Val(LsvExIndex.Items(SelIndex).Tag)), GameQd.Question)
                    Ret = 2
            End Select
        Else
            Ret = 3
        End If

        If Not PublicTool = EnumQuizProTool.Study And Not PublicTool = EnumQuizProTool.Test Then SoundPlay(SettingsGlobal(0, EnumSettingsGlobal.OhGo).Str, AudioPlayMode.Background, False)
        Return Ret
    End Function

    ''' <summary>
    ''' WordBankx is resized here and its positions start again from 1.
    ''' </summary>
    Private Sub WordBankCreate()
        ReDim WordBankx(GameParseMax)

        'Remove word bank before going to next verse or segment here
        LstWordBank.Items.Clear()

        'declare wordbank and dimension wordbankx
        Dim WordBankMax As Integer
        ' Verses in Answer or Fitb style leave common words out of the bank. Every other target
        ' and style adds every word. Entries are upper-cased, prefixed with a space, carry their
        ' key as ItemData, and keep text order.
        For I = 1 To GameParseMax
            If (PublicTarget = EnumQuizProTarget.Verses And
               (PublicStyle = EnumQuizProStyle.Completion Or PublicStyle = EnumQuizProStyle.FullCompletion Or
                PublicStyle = EnumQuizProStyle.Quote Or PublicStyle = EnumQuizProStyle.QuoteRandom)) Or
                PublicTarget = EnumQuizProTarget.Memorys Or
                PublicTarget = EnumQuizProTarget.StudyQuestions Or
                PublicTarget = EnumQuizProTarget.Questions Or
                PublicTarget = EnumQuizProTarget.Test Or
               Not GameParse(I).Common Then
                WordBankMax += 1
                WordBankx(WordBankMax) = GameParse(I).WordxKey
                LstWordBank.Items.Add(New MyListBoxItem(" " & GameParse(I).Word.ToUpper, GameParse(I).WordxKey, String.Empty))
            End If
        Next

        WordsMax = WordBankMax
        WordsCount = 1
        LstWordBank.Enabled = True
    End Sub

    ''' <summary>
    ''' Words with no dictionary key get keys from 10001 upward. The same word, compared upper-case,
    ''' reuses its key, so repeated copies are interchangeable. Numbers in parentheses, such as
    ''' "(3)", keep key 0.
    ''' </summary>
    Private Sub QuizproVerify(ByVal Parse() As ModCommon.StructParse, ByVal Parsemax As Integer)
        Dim WordKey() As Integer
        Dim Word() As String
        Dim KnownCount As Integer
        Dim ParenNumber As Boolean

        ReDim WordKey(Parsemax)
        ReDim Word(Parsemax)
        For I = 1 To Parsemax

            'for lost books and vineyards
            ParenNumber = ((Parse(I).Bef.Trim = "(") And (Parse(I).Aft.Trim = ")") And (Val(Parse(I).Word) > 0))

            ' The lookup is a linear scan of the keys assigned so far in this call.
            If Parse(I).WordxKey = 0 And Not ParenNumber Then
                Dim Found As Boolean = False
                For W = 1 To KnownCount
                    If Word(W) = Parse(I).Word.ToUpper Then
                        Found = True
                        Parse(I).WordxKey = WordKey(W)
                        Exit For
                    End If
                Next
                If Not Found Then
                    KnownCount += 1
                    WordKey(KnownCount) = KnownCount + 10000
                    Word(KnownCount) = Parse(I).Word.ToUpper
                    Parse(I).WordxKey = WordKey(KnownCount)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Study, Test and Quote keep the given order. Otherwise each row gets a random five-character
    ''' Sort key, and setting the sorter re-sorts the list on that column.
    ''' </summary>
    Private Sub QuizproRandom()
        If Not PublicTool = EnumQuizProTool.Study And
           Not PublicTool = EnumQuizProTool.Test And
           Not PublicStyle = EnumQuizProStyle.Quote Then
            For Each Lvi As ListViewItem In LsvExIndex.Items
                Lvi.SubItems("Sort").Text = RandomGet(0, -1).ToString("00000").Substring(0, 5)
            Next
            LsvExIndex.ListViewItemSorter = New ListViewItemComparer(LsvExIndex.Columns("Sort").Index)
        End If
    End Sub

    ''' <summary>
    ''' Keyed entries are copied forward, and the text of unkeyed entries is carried into the next
    ''' keyed entry's before-text. Example: "the"(0) then "Lord"(key) gives "Lord" with "the " in
    ''' front. Trailing unkeyed text is dropped. The output index never passes I, so the same array
    ''' can be both input and output.
    ''' </summary>
    Private Function WordBankConsolidate(ByVal Oldparse() As ModCommon.StructParse, ByVal Max As Integer, ByRef Newparse() As ModCommon.StructParse) As Integer
        'Nbr compressed, Newparse
        Dim Nbr As Integer
        Dim Carried As String = String.Empty

        For I = 1 To Max
            If Oldparse(I).WordxKey > 0 Then
                Nbr += 1
                Newparse(Nbr) = Oldparse(I)
                Newparse(Nbr).Bef = Carried & Newparse(Nbr).Bef
                Carried = String.Empty
            Else
                Carried &= Oldparse(I).Bef & Oldparse(I).Word & Oldparse(I).Aft
            End If
        Next

        'GameParseMax
        Return Nbr
    End Function

    ''' <summary>
    ''' False entries come from the category's list in random order. Words already in the answer are
    ''' skipped, and at most FalseLimit entries are added, each with key 0.
    ''' </summary>
    Private Sub WordBankFalseAnswers_BBX(ByVal Words As List(Of String), ByVal FalseLimit As Integer)
        Dim Nbr As Integer
        Dim Category As ModQues.EnumQuesCategoryBBX
        Dim Listid As ModSt.EnumListid
        Dim Entries() As ModSt.StructEntry

        Category = CType(QuesCategoryFromQd(GameQd), ModQues.EnumQuesCategoryBBX)
        Listid = QuesCategoryListid(ModQues.EnumQuesKindBBX.BoCategory, Category)
        Entries = ModSt.ManlistDbread(Nothing, {Listid}, EnumSortOrder.Random, 0, 0, 0, "", False, True, True, False, False)
        If Entries IsNot Nothing Then
            For Each Entry In Entries
                If Not Words.Contains(Entry.Text) Then
                    LstWordBank.Items.Add(New MyListBoxItem(" " & Entry.Text, 0, String.Empty))
                    Nbr += 1
                    If Nbr = FalseLimit Then Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Random questions of the same category add their answer words until the bank has at least
    ''' five entries, or until every question has been tried. Tried keeps any question from being
    ''' tried twice. False words carry key 0, so picking one counts as wrong.
    ''' </summary>
    Private Sub WordBankFalseAnswers_JBQ()
        Dim Tried() As Boolean
        ReDim Tried(PublicFalseQds.GetUpperBound(0))

        'We should never use a GYM question twice...Label them
        Do Until LstWordBank.Items.Count >= 5 OrElse Array.IndexOf(Tried, False) = -1
            ' A random pick can land on a question already tried; the next pass of the loop simply
            ' draws again.
            Dim FalseIx As Integer = RandomGet(0, PublicFalseQds.GetUpperBound(0))

            'if the qd has been used already or the qd is not the same category as the one we are searching for, try again...
            If Tried(FalseIx) OrElse Not PublicFalseQds(FalseIx).Category = GameQd.Category Then Tried(FalseIx) = True : Continue Do
            Dim FalseQd As ModQues.StructQuesQd = PublicFalseQds(FalseIx)
            With FalseQd
                .Answer = .Answer.ToUpper
                .Answer = BracketsDelete("[]", .Answer, "", 0, -1, False)
                ' The answer is upper-cased to match bank entries, and "+" becomes a non-breaking
                ' space before parsing.
                .Answer = .Answer.Replace("+", ChrW(160))

                'Validations
                If Not .Answer = "" Then
                    Dim Parse() As ModCommon.StructParse = ModSt.ParseText(.Answer, False, 0, False, "")
                    For W = 1 To Parse.GetUpperBound(0)
                        Dim Found As Boolean = False
                        For I2 = 0 To LstWordBank.Items.Count - 1
                            ' A word is added only if no bank entry already has that text, so the
                            ' true answer's words are never added twice.
                            If LstWordBank.Items(I2).ToString.Trim = Parse(W).Word Then Found = True
                        Next
                        If Not Found Then LstWordBank.Items.Add(New MyListBoxItem(" " & Parse(W).Word, 0, String.Empty))
                    Next
                End If
            End With

            Tried(FalseIx) = True
        Loop
    End Sub

    ''' <summary>
    ''' Right and wrong counts always refresh; the score refreshes only for Practice and Compete.
    ''' </summary>
    Private Sub UpdateScore()
        LabRight.Text = RightCount.ToString
        LabWrong.Text = WrongCount.ToString
        Select Case PublicTool
            Case EnumQuizProTool.Practice, EnumQuizProTool.Compete : LabScore.Text = ScoreCount.ToString
        End Select
    End Sub

    Private Sub UpdateEnabled()
        ' The index list is locked while the synthesizer reads.
        LsvExIndex.Enabled = (Not Status = EnumQuizProStatus.Reading)
        Select Case PublicStyle
            Case EnumQuizProStyle.Quizmaster
                Select Case Status
                    Case EnumQuizProStatus.Reading
                        ButGo.Enabled = False
                        ButHalt.Enabled = True
                        ButHalt.BringToFront()
                    Case EnumQuizProStatus.Waiting
                        ButCompress.Enabled = False
                        ButHint.Enabled = False
                        ButPass.Enabled = False
                        ButHalt.Enabled = False
                        ButGo.Enabled = True
                        ButGo.BringToFront()
                    Case EnumQuizProStatus.Halted
                        ButCompress.Enabled = True
                        ButHint.Enabled = True
                        ButPass.Enabled = True
                        ButGo.Enabled = False
                        ButHalt.Enabled = False
                End Select
        End Select

        ' This runs last, so the bank is enabled whenever it has entries, whatever the status set
        ' above.
        LstWordBank.Enabled = LstWordBank.Items.Count > 0
        LabRepeated.Visible = Repeated And Not PublicTool = EnumQuizProTool.Study And Not PublicTool = EnumQuizProTool.Test
    End Sub

    Private Sub QuadWordsResize()
        Dim Ht As Integer
        Dim Wt As Integer

        'Adjust the size based on quadwords
        Ht = CInt(PanSelection.Height / 2 - 3)
        ' Each button is half the panel less 3 pixels. Example: a 400 × 200 panel gives 197 × 97
        ' buttons. 0 is top-left, 1 bottom-left, 2 top-right and 3 bottom-right.
        Wt = CInt(PanSelection.Width / 2 - 3)
        For X = 0 To 3
            With ButQuads(X)
                .Width = Wt
                .Height = Ht
                .Font = New Font(ButQuads(X).Font.Name, 20, FontStyle.Bold)
            End With
        Next

        'Reposition
        ButQuads(0).Location = New System.Drawing.Point(3, 3)
        ' Hint and Pass sit at the right end of the stats panel, with Pass to the left of Hint.
        ButQuads(1).Location = New System.Drawing.Point(3, ButQuads(0).Top + Ht + 3)
        ButQuads(2).Location = New System.Drawing.Point(Wt + 3, 3)
        ButQuads(3).Location = New System.Drawing.Point(Wt + 3, ButQuads(2).Top + Ht + 3)
        ButHint.Location = New System.Drawing.Point(PanStats.Width - ButHint.Width - 4, 1)
        ButPass.Location = New System.Drawing.Point(ButHint.Left - ButPass.Width - 4, 1)
    End Sub

    ''' <summary>
    ''' In Test, the row's stored choices are shown, tagged with their choice index and colored by
    ''' selection. Otherwise choices for the current word come from QuadWordsProcessGet, and only
    ''' CorrectAnswerx is tagged "1".
    ''' </summary>
    Private Sub QuadWordsProcess()
        Dim MC As ModMain.StructMultipleChoice
        Dim I As Integer

        If PublicTool = EnumQuizProTool.Test Then
            I = LsvExIndex.SelectedItems(0).Index
            MC = PublicMultipleChoices(I)
        Else
            MC = QuadWordsProcessGet(PublicTool, GameParse(WordsCount).Word, GameParse(WordsCount).WordxKey)
        End If

        For X = 0 To MC.Answers.Count - 1
            ButQuads(X).Text = MC.Answers(X)
            ButQuads(X).Visible = True

            If PublicTool = EnumQuizProTool.Test Then
                ButQuads(X).Tag = X.ToString
                If PublicMultipleChoices(I).Selected(X) Then
                    ButQuads(X).BackColor = System.Drawing.Color.LightBlue
                Else
                    ButQuads(X).BackColor = System.Drawing.Color.LightGray
                End If
            Else
                If X = MC.CorrectAnswerx Then
                    ButQuads(X).Tag = "1"
                Else
                    ButQuads(X).Tag = "0"
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' A right answer draws and scores before QuizproContinue runs.
    ''' </summary>
    Private Sub QuadWordsCheck(ByVal But As Button, ByVal Action As EnumQuizProAction)
        Select Case Action
            Case EnumQuizProAction.Right
                QuesSegsAdvance()
                QuizProDraw(CurrentlyStudying)
                ScoreRightDo()
                ' This draws the current word before WordsCount is raised. A result of 3 finishes
                ' the item, 2 offers the answer phase just loaded, and any other result advances.
                If WordsCount = GameParseMax Then
                    Select Case QuizproContinue()
                        Case 3 : WordBankCheckIfFinished()
                        Case 2 : QuadWordsProcess()
                        Case Else : QuizproAdvance(True)
                    End Select
                Else
                    WordsCount += 1
                    QuadWordsProcess()
                End If
            Case EnumQuizProAction.Wrong
                ScoreWrongDo()
                SoundPlay(SettingsGlobal(0, EnumSettingsGlobal.Ding).Str, AudioPlayMode.Background, False)
                ' A wrong button is blanked but keeps Tag "0", so clicking it again also counts as
                ' wrong. A typed miss passes Nothing and changes no button.
                If Not But Is Nothing Then But.Text = ""
        End Select
        UpdateScore()
    End Sub

    ''' <summary>
    ''' Rebuilds the question with every segment before the current one fully answered, then shows
    ''' the current segment's first QuesSegWordsComplete words with the rest blank, and stops there.
    ''' QuesSegWordsMax becomes the word length of the current segment's answers.
    ''' </summary>
    Private Function QuesGetSegs(ByVal Qd As ModQues.StructQuesQd) As ModQues.StructQuesQd
        Dim Map As ModQues.StructQuesMap
        Dim Ret As ModQues.StructQuesQd
        Dim Line As String

        'Exctract the question with blanks
        Map = ModQues.QuesMap(Qd)
        ' Example: if the current segment's answers are 2 and 3 words long with 3 done, the first
        ' answer shows in full and the second shows one word. W counts across both answers of the
        ' segment.
        Line = Map.Leadin
        If Map.Questions IsNot Nothing AndAlso Map.Questions.Length > 0 Then
            For I = 0 To Map.Questions.Length - 1
                Line &= vbCrLf & Map.Pars(Map.Questions(I).ParX).Text
                Dim W As Integer = 0
                For I2 = 0 To Map.Questions(I).Nans - 1
                    Line &= vbCrLf
                    Select Case True
                        Case I < QuesSegsComplete
                            Line &= "--" & Map.Answers(Map.Questions(I).AnswerX + I2).Edit
                        Case I = QuesSegsComplete AndAlso W < QuesSegWordsComplete
                            Line &= "--"
                            Dim Parse() As ModCommon.StructParse = ModSt.ParseText(Map.Answers(Map.Questions(I).AnswerX + I2).Edit, False, 0, False, "")
                            For I3 = 1 To Parse.Length - 1
                                W += 1
                                Line &= Parse(I3).Bef & Parse(I3).Word & Parse(I3).Aft
                                If W = QuesSegWordsComplete Then Exit For
                            Next
                        Case Else
                            Line &= "--"
                    End Select
                Next

                If I = QuesSegsComplete Then
                    QuesSegWordsMax = 0
                    For I2 = 0 To Map.Questions(I).Nans - 1
                        QuesSegWordsMax += Map.Answers(Map.Questions(I).AnswerX + I2).Location.Wlen
                    Next
                    Exit For
                End If
            Next
        End If
        Ret = New ModQues.StructQuesQd
        Select Case PublicTarget
            ' Only StudyQuestions and Test set a Kind; other targets leave it at its default.
            Case EnumQuizProTarget.StudyQuestions : Ret.Kind = ModQues.EnumQuesKindBBX.BoContext
            Case EnumQuizProTarget.Test : Ret.Kind = ModQues.EnumQuesKindBBX.Seg
        End Select

        Ret.Question = Line
        Return Ret
    End Function

    ''' <summary>
    ''' Example: with a segment of 5 words, the fifth right word moves to the next segment and
    ''' resets the word count to 0.
    ''' </summary>
    Private Sub QuesSegsAdvance()
        QuesSegWordsComplete += 1
        If QuesSegWordsComplete = QuesSegWordsMax Then
            QuesSegsComplete += 1
            QuesSegWordsComplete = 0
        End If
    End Sub

    ''' <summary>
    ''' Adds the word score and, in Practice and Compete, checks the tenth-word and item bonuses.
    ''' Any bonus text is queued in ToastMessages to be shown.
    ''' </summary>
    Private Sub ScoreRightDo()
        RightCount += 1
        VerseWordsRight += 1
        CorrectWordCount += 1
        ScoreCount += SCORE_WORD_RIGHT

        Select Case PublicTool
            Case EnumQuizProTool.Practice, EnumQuizProTool.Compete
                'Toasting starts here
                Dim BonusScore As Integer
                Dim BonusMsg As String
                ToastMessages.Clear()

                ' The streak resets at 10, so with no misses the bonus repeats every ten words.
                If CorrectWordCount = 10 Then
                    ToastMessages.Add("Tenth Word: +10 points")
                    ScoreCount += SCORE_BONUS_TENTHWORD
                    CorrectWordCount = 0
                End If

                If VerseWordsRight = VerseWordsTarget Then
                    'No Mistakes
                    BonusMsg = String.Empty
                    ' Bonuses scale with the right count: 0 wrong is perfect, 1 wrong is almost
                    ' perfect, and more pays only when wrong is at most half the target. Example:
                    ' target 20 with 8 wrong pays, since CInt(10) is 10. CInt rounds 4.5 to 4.
                    Select Case VerseWordsWrong
                        Case 0
                            BonusScore = VerseWordsRight * SCORE_BONUS_PERFECTVERSE_FACTOR
                            BonusMsg = "Perfect " & QuizProTargetDescrip(PublicTarget, False, True)
                        Case 1
                            BonusScore = VerseWordsRight * SCORE_BONUS_ALMOSTPERFECT_FACTOR
                            BonusMsg = "Almost Perfect"
                        Case Else
                            If VerseWordsWrong <= CInt(VerseWordsTarget / 2) Then 'at most half of the words were wrong
                                BonusScore = VerseWordsRight * SCORE_BONUS_NEVERGIVEUP_FACTOR
                                BonusMsg = "Never Give Up"
                            End If
                    End Select
                    If BonusScore > 0 Then
                        ToastMessages.Add(BonusMsg & ": +" & BonusScore.ToString & " points")
                        ScoreCount += BonusScore
                    End If
                End If

                'Toast show here if ready to be show n the toast is waiting
                If Not TimesUp AndAlso ToastMessages.Count > 0 Then
                    ' Suppressing popups shows the bonus in the status message instead of a toast
                    ' window.
                    If SettingsLocal(0, EnumSettingsLocal.SuppressPopupsFlag).Bool Then
                        ' Suppressing popups puts the bonus text in the status bar instead of a
                        ' toast.
                        UpdateMessage(True, Join(ToastMessages.ToArray, " / "), False)
                        SoundPlay(SettingsGlobal(0, EnumSettingsGlobal.GroupApplause).Str, AudioPlayMode.Background, False)
                    Else
                        Dim bw As New BackgroundWorker
                        ' Add the event handler.
                        With bw
                            ' ToastShow runs on a worker thread, so its three-second wait does not
                            ' hold up play.
                            AddHandler .DoWork, AddressOf ToastShow
                            .RunWorkerAsync()
                        End With
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Shows the queued messages with applause for three seconds, then closes.
    ''' </summary>
    Private Sub ToastShow()
        Dim Toast As FrmToast
        Toast = New FrmToast("Bonus", ToastMessages)
        Toast.Show()
        SoundPlay(SettingsGlobal(0, EnumSettingsGlobal.GroupApplause).Str, AudioPlayMode.Background, False)
        Wait(3, True)
        Toast.Close()
    End Sub

    ''' <summary>
    ''' Besides counting the miss, it ends the streak toward the tenth-word bonus and adds a miss to
    ''' the item's bonus check.
    ''' </summary>
    Private Sub ScoreWrongDo()
        WrongCount += 1
        VerseWordsWrong += 1
        CorrectWordCount = 0
        ScoreCount += SCORE_WORD_WRONG
    End Sub
End Class
