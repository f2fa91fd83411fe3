''' <summary>
''' Collects a quiz's settings in a modal dialog, builds the list of passages or questions it will
''' use, and returns them through the public fields. Load fills the target list and the range
''' control, and checking the first target starts a chain: the styles list is refilled and its first
''' style is checked, which sets PublicStyle. The check boxes and answer-style buttons read from and
''' write back to SettingsLocal. ButExOk saves those settings, runs the selection routine for the
''' chosen target, and then checks the result. Setting DialogResult to Abort cancels FormClosing, so
''' the dialog stays open after a warning instead of closing.
''' </summary>
Friend Class FrmStart
    ''' <summary>
    ''' Title, tool and image are read in Load, so they must be set before the form is shown;
    ''' target, style, answer style and the three arrays are outputs that the form fills.
    ''' </summary>
    Public PublicTitle As String
    Public PublicTool As ModQuizPro.EnumQuizProTool
    Public PublicTarget As ModQuizPro.EnumQuizProTarget
    Public PublicStyle As ModQuizPro.EnumQuizProStyle
    Public PublicAnswerStyle As ModQuizPro.EnumQuizProAnswerStyle
    Public PublicImage As Image
    ''' <summary>
    ''' Filled only for the Verses and Memorys targets; ButExOk treats Nothing here as no results.
    ''' </summary>
    Public PublicPassages() As ModSt.StructPassage
    ''' <summary>
    ''' Filled for the StudyQuestions, Questions and Test targets; Nothing means no questions were
    ''' found.
    ''' </summary>
    Public PublicQds() As ModQues.StructQuesQd
    ''' <summary>
    ''' Holds questions taken from the whole question file, outside the chosen range, and serves as
    ''' the word bank's source of false answers.
    ''' </summary>
    Public PublicFalseQds() As ModQues.StructQuesQd
    Private Sub FrmStart_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' A modal form closes when DialogResult is set, so cancelling on Abort keeps the dialog
        ' open after ButExOk has shown a warning.
        If DialogResult = DialogResult.Abort Then
            e.Cancel = True
        End If
    End Sub
    Private Sub FrmStart_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        FrmInit(Me, PublicImage, PublicTitle, PanBar, New Button() {ButExOk, ButExCancel})
        ButExRules.Visible = PublicTool <> ModQuizPro.EnumQuizProTool.Bibliobee
        LsvExStyle.SmallImageList = FrmBitmaps.Iml16x16
        LsvExTarget.SmallImageList = FrmBitmaps.Iml16x16
        ' Turning Initialized off makes LsvExTarget_ItemChecked ignore the items while they are
        ' being added.
        LsvExTarget.Initialized = False
        LsvColAdd(LsvExTarget, "", "", 0, HorizontalAlignment.Left, -1, False)
        LsvColWidth(LsvExTarget, 0, False)
        Dim Targets As List(Of ModQuizPro.EnumQuizProTarget) = ModQuizPro.QuizProTargetsGet(PublicTool)
        ' Each item's Tag keeps its enum value, which LsvExTarget_ItemChecked reads back later.
        For Each Target As ModQuizPro.EnumQuizProTarget In Targets
            With LsvItemAdd(LsvExTarget, False)
                .Text = ModQuizPro.QuizProTargetDescrip(Target, True, False)
                .ImageIndex = ImageListGetIndex(.ImageList, "QuizProTarget" & Target.ToString)
                .Tag = Target
            End With
        Next
        LsvExTarget.Initialized = True
        ' At least one target must exist, or Items(0) throws. Checking the item raises
        ' LsvExTarget_ItemChecked now that Initialized is on, and that handler fills the styles
        ' list.
        LsvExTarget.Items(0).Checked = True
        ' If this changes the check, RadAnswerStyle_CheckedChanged runs and stores QuadWords in
        ' the AnswerStyle setting.
        RadAnswerStyleQuadWords.Checked = True
        'Initialize the Range control
        Select Case PublicTool
            Case ModQuizPro.EnumQuizProTool.Compete
                ' In Compete mode a combo box of range codes replaces the range control, and the
                ' saved scores range code is preselected.
                ModMain.QuizProRangeCodesCbo(CboExRanges.Cbo, 9, ModMain.SettingsLocal(0, EnumSettingsLocal.ScoresRangeCode).Str, False)
                CboExRanges.Visible = True
            Case Else
                Range1.Visible = True
        End Select
        With Range1
            Select Case ModCommon.ModInfo.Orgcodex
                Case ModCommon.EnumOrgcodex.JBQ
                    .AlternateFlag = True
                    .ShowBreakdown = True
                    .ShowChapters = False
                    .ShowCustom = False
                    ' JBQ shows only the breakdown, and it offers the range filter only outside
                    ' Compete.
                    .ShowRangeFilter = (PublicTool <> ModQuizPro.EnumQuizProTool.Compete)
                Case Else
                    .ShowBreakdown = True
                    .ShowBreakdownFromTo = ForceBreakdownMode Or OrgcodexIn(EnumOrgcodex.BBB)
                    .ShowBreakdownChapters = True
                    .ShowBreakdownUnits = True
                    .ShowChapters = (Not ForceBreakdownMode)
                    .ShowChaptersMulti = (PublicTool <> ModQuizPro.EnumQuizProTool.Compete)
                    .ShowCustom = (PublicTool <> ModQuizPro.EnumQuizProTool.Compete)
                    .ShowCustomVerses = (PublicTool <> ModQuizPro.EnumQuizProTool.Compete) And (Not ForceBreakdownMode)
                    .ShowRangeFilter = (PublicTool <> ModQuizPro.EnumQuizProTool.Compete)
                    .EnableRangeFilter = .ShowRangeFilter
                    ' Restriction applies only to Compete under UPCSR or UPCJR while
                    ' ForceBreakdownMode is on.
                    .RestrictFlag = (PublicTool = ModQuizPro.EnumQuizProTool.Compete And OrgcodexIn(ModCommon.EnumOrgcodex.UPCSR, ModCommon.EnumOrgcodex.UPCJR) And ForceBreakdownMode)
            End Select
            ' Running after the Select means JBQ also gets EnableRangeFilter set from
            ' ShowRangeFilter.
            .EnableRangeFilter = .ShowRangeFilter
            .Save = True
            ' The range saved in the main settings must be loaded and every flag must be set
            ' before Initialize runs.
            .ed = ModSt.RangeFromSettings(ModSt.EnumSettingsRangeFileType.Main)
            .Initialize()
        End With
        ChkPredictedScore.Visible = (PublicTool <> ModQuizPro.EnumQuizProTool.Bibliobee)
        ChkMinuteWarning.Visible = (PublicTool <> ModQuizPro.EnumQuizProTool.Bibliobee)
        ChkRepeatMode.Visible = (PublicTool = ModQuizPro.EnumQuizProTool.Practice)
        ChkQuoteBeeMode.Visible = (PublicTool = ModQuizPro.EnumQuizProTool.Study) And OrgcodexIn(EnumOrgcodex.PH)
        ChkSuppressPopups.Visible = (PublicTool <> ModQuizPro.EnumQuizProTool.Bibliobee)
        ChkMemoryPrompt.Visible = OrgcodexIn({EnumOrgcodex.BBT, EnumOrgcodex.BBB})
        ' Each option starts from its stored local setting, and ButExOk writes them all back.
        ChkTypewriter.Checked = SettingsLocal(0, ModMain.EnumSettingsLocal.TypewriterFlag).Bool
        ChkAnswerStyleWordBankHide.Checked = SettingsLocal(0, ModMain.EnumSettingsLocal.HideWordBankFlag).Bool
        ChkMinuteWarning.Checked = SettingsLocal(0, EnumSettingsLocal.ShowMinuteWarningFlag).Bool
        ChkRepeatMode.Checked = SettingsLocal(0, EnumSettingsLocal.RepeatModeFlag).Bool
        ChkQuoteBeeMode.Checked = SettingsLocal(0, ModMain.EnumSettingsLocal.QuoteBeeModeFlag).Bool
        ChkSuppressPopups.Checked = SettingsLocal(0, EnumSettingsLocal.SuppressPopupsFlag).Bool
        ChkMemoryPrompt.Checked = SettingsLocal(0, EnumSettingsLocal.ShowMemoryVersePromptFlag).Bool
        ' Fits the options group to its flow panel plus 3 pixels of margin, then places the timer
        ' group 5 pixels below it.
        GbxOptions.Height = FlwOptions.Top + FlwOptions.Height + 3
        GbxTimer.Top = GbxOptions.Top + GbxOptions.Height + 5
        GbxTimer.Visible = PublicTool = ModQuizPro.EnumQuizProTool.Practice
        UpdOptionsTimerMinutes.Value = SettingsLocal(0, EnumSettingsLocal.TimerMinutes).Int
        GbxQuesFilter.Visible = (PublicTarget = ModQuizPro.EnumQuizProTarget.Questions)
        Select Case ModCommon.ModInfo.Orgcodex
            ' Only these codes fill the question filters, and NAZ has no inner case. Under NAZ the
            ' lists are only disabled for Compete and marked initialized.
            Case ModCommon.EnumOrgcodex.PH, ModCommon.EnumOrgcodex.BQF, ModCommon.EnumOrgcodex.NAZ, ModCommon.EnumOrgcodex.JBQ
                Select Case ModCommon.ModInfo.Orgcodex
                    Case ModCommon.EnumOrgcodex.JBQ
                        QuesSellistCols(LsvExQuesFilter0, True, True, True, , True)
                        QuesSellistPoints(LsvExQuesFilter0)
                        QuesSellistCols(LsvExQuesFilter1, True, True, True, , True)
                        QuesSellistCategory(LsvExQuesFilter1, -1, False, True, True, True, False, False, Nothing)
                        ' JBQ stretches the filter group up to the options group and widens the
                        ' second list to fill it.
                        GbxQuesFilter.Width = GbxOptions.Left - GbxQuesFilter.Left - LsvExQuesFilter0.Left
                        LsvExQuesFilter1.Width = GbxQuesFilter.Width - LsvExQuesFilter1.Left - LsvExQuesFilter0.Left
                        GbxQuesFilter.Visible = (PublicTool <> ModQuizPro.EnumQuizProTool.Compete)
                    Case ModCommon.EnumOrgcodex.PH
                        QuesSellistCols(LsvExQuesFilter0, True, True, True, , True)
                        QuesSellistPoints(LsvExQuesFilter0)
                        QuesSellistCols(LsvExQuesFilter1, True, True, True, , True)
                        QuesSellistCategory(LsvExQuesFilter1, -1, False, True, True, True, False, False, Nothing)
                    Case ModCommon.EnumOrgcodex.BQF
                        LsvExQuesFilter0.Width = 200
                        QuesSellistCols(LsvExQuesFilter0, True, True, True, , True, True)
                        QuesSellistKind(LsvExQuesFilter0, EnumQuesTubo.Tossup, False, True, True, Nothing, Nothing)
                        ' BQF counts questions over the range already loaded into Range1.ed, so
                        ' this must run after Range1.Initialize.
                        Dim Sql As String = ModQues.QuesSql(Range1.ed, Nothing, False, False)
                        QuesSellistCounts(New String() {QuesFileOfficial}, LsvExQuesFilter0, 0, Sql)
                        LsvExQuesFilter1.Visible = False
                End Select
                ' In Compete the filters are shown but locked, so every competitor uses the same
                ' question set.
                LsvExQuesFilter0.Enabled = (PublicTool <> ModQuizPro.EnumQuizProTool.Compete)
                LsvExQuesFilter1.Enabled = (PublicTool <> ModQuizPro.EnumQuizProTool.Compete)
                LsvExQuesFilter0.Initialized = True
                LsvExQuesFilter1.Initialized = True
        End Select
        ' If no option leaves the flow panel with any height, the empty options group is hidden.
        If FlwOptions.Height = 0 Then GbxOptions.Visible = False
    End Sub
    Private Sub RadAnswerStyle_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadAnswerStyleQuadWords.CheckedChanged, RadAnswerStyleWordBank.CheckedChanged
        Select Case True
            ' The choice is written to the setting immediately, and UpdateEnabled and ButExOk read
            ' the setting rather than the buttons.
            Case RadAnswerStyleQuadWords.Checked : SettingsLocal(0, ModMain.EnumSettingsLocal.AnswerStyle).Int = ModQuizPro.EnumQuizProAnswerStyle.QuadWords
            Case RadAnswerStyleWordBank.Checked : SettingsLocal(0, ModMain.EnumSettingsLocal.AnswerStyle).Int = ModQuizPro.EnumQuizProAnswerStyle.WordBank
        End Select
        UpdateEnabled()
    End Sub
    Private Sub ChkAnswerStyleWordBankHide_CheckedChanged(sender As Object, e As EventArgs) Handles ChkAnswerStyleWordBankHide.CheckedChanged
        ' UpdateEnabled then rechecks this. Hiding the word bank forces the typewriter on and
        ' locks it.
        ChkTypewriter.Enabled = Not ChkAnswerStyleWordBankHide.Checked
        UpdateEnabled()
    End Sub
    Private Sub ChkQuoteBeeMode_CheckedChanged(sender As Object, e As EventArgs) Handles ChkQuoteBeeMode.CheckedChanged
        If ChkQuoteBeeMode.Checked Then
            ' Quote bee mode forces the first target in the list and locks the target group. The
            ' range filter is fixed to Verses and cannot be changed until the mode is turned off.
            LsvExTarget.Items(0).Checked = True
            GbxTarget.Enabled = False
            Range1.EnableRangeFilter = False
            Range1.RangeFilter = ModSt.EnumRangeFilter.Verses
        Else
            GbxTarget.Enabled = True
            Range1.EnableRangeFilter = True
        End If
    End Sub
    Private Sub LsvExTarget_ItemChecked(ByVal sender As Object, ByVal e As ItemCheckedEventArgs) Handles LsvExTarget.ItemChecked
        ' Items added during Load arrive here before Initialized is on, and only UpdateEnabled
        ' runs for them.
        If LsvExTarget.Initialized Then
            ' Unchecking an item changes nothing. Only the item being checked sets PublicTarget.
            If e.Item.Checked Then
                PublicTarget = CType(Val(e.Item.Tag), ModQuizPro.EnumQuizProTarget)
                Select Case PublicTarget
                    Case ModQuizPro.EnumQuizProTarget.Verses
                        Range1.LnkLabFilter.Visible = True
                        Range1.CbiFilter.Visible = True
                    ' Only BBT and BBB keep the range filter for memory passages. Other codes hide
                    ' it and reset it to its first entry.
                    Case ModQuizPro.EnumQuizProTarget.Memorys
                        Select Case ModCommon.ModInfo.Orgcodex
                            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB
                                Range1.LnkLabFilter.Visible = True
                                Range1.CbiFilter.Visible = True
                            Case Else
                                Range1.LnkLabFilter.Visible = False
                                Range1.CbiFilter.Visible = False
                                Range1.CbiFilter.SelectedIndex = 0
                        End Select
                    Case ModQuizPro.EnumQuizProTarget.Questions
                        Range1.LnkLabFilter.Visible = True
                        Range1.CbiFilter.Visible = True
                        ' Switching to Questions checks the first entry of each filter list.
                        LsvCheck(LsvExQuesFilter0, 0)
                        LsvCheck(LsvExQuesFilter1, 0)
                End Select
                UpdateCursor(True, Cursors.WaitCursor)
                LsvColAdd(LsvExStyle, "", "", 0, HorizontalAlignment.Left, -1, False)
                LsvColWidth(LsvExStyle, 0, False)
                LsvExStyle.Items.Clear()
                ' The styles list is cleared and refilled for the new target and tool while
                ' Initialized is off, so the adds raise no style changes.
                LsvExStyle.Initialized = False
                Dim Styles As List(Of ModQuizPro.EnumQuizProStyle) = ModMain.QuizProStylesGet(PublicTarget, PublicTool)
                For Each Style As ModQuizPro.EnumQuizProStyle In Styles
                    With LsvItemAdd(LsvExStyle, False)
                        .Text = ModQuizPro.QuizProStyleDescrip(Style)
                        .ImageIndex = ImageListGetIndex(.ImageList, "QuizProStyle" & Style.ToString)
                        .Tag = Style
                    End With
                Next
                LsvExStyle.Initialized = True
                ' At least one style must exist for the target. Checking it raises
                ' LsvExStyle_ItemChecked, which sets PublicStyle.
                LsvExStyle.Items(0).Checked = True
                Select Case ModCommon.ModInfo.Orgcodex
                    Case ModCommon.EnumOrgcodex.PH, ModCommon.EnumOrgcodex.BQF
                        Range1.ShowRangeFilter = (PublicTool <> ModQuizPro.EnumQuizProTool.Compete)
                        GbxQuesFilter.Visible = (PublicTarget = ModQuizPro.EnumQuizProTarget.Questions)
                End Select
                UpdateCursor(True, Cursors.Default)
            End If
        End If
        UpdateEnabled()
    End Sub
    Private Sub LsvExStyle_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles LsvExStyle.ItemChecked
        If e.Item.Checked Then
            ' The style comes from the first checked item rather than from e.Item.
            PublicStyle = CType(Val(LsvExStyle.CheckedItems(0).Tag), ModQuizPro.EnumQuizProStyle)
            UpdateEnabled()
        End If
    End Sub
    Private Sub ButExRules_Click(sender As Object, e As EventArgs) Handles ButExRules.Click
        ' QuizProTargetDescrip is called with different flag pairs to get the target wordings the
        ' rules text needs.
        Dim Target As String = ModQuizPro.QuizProTargetDescrip(PublicTarget, False, False).ToLower
        Dim Targetx As String = ModQuizPro.QuizProTargetDescrip(PublicTarget, False, True).ToLower
        ' The point values in the message come from the SCORE_ constants, so the text follows any
        ' change to them.
        Dim Msg As String = "Welcome to Quiz-Pro! Quiz-Pro is a fun and exiciting memory game over your assigned " & ModQuizPro.QuizProTargetDescrip(PublicTarget, True, False).ToLower & ". After choosing your range, you take a 5 minute quiz and complete verses from a list of words on the screen. After the quiz is over, you can synch your score to the leaderboard and see how your friends are doing!" & vbCrLf
        Msg &= vbCrLf
        Msg &= "BASIC SCORING:" & vbCrLf
        Msg &= "♦ +" & SCORE_WORD_RIGHT.ToString & " points for each correct word" & vbCrLf
        Msg &= "♦ " & SCORE_WORD_WRONG.ToString & " points for each incorrect word" & vbCrLf
        Msg &= vbCrLf
        Msg &= "HINTS & PASSES:" & vbCrLf
        Msg &= "♦ If you don't know the next word, you can tap HINT, and the computer will give you the next word. This will cost you " & SCORE_HINT.ToString & " points." & vbCrLf
        Msg &= "♦ If you want to pass the " & Targetx & ", tap PASS. This will cost you " & SCORE_PASS_FACTOR.ToString & " points for each word remaining in the " & Target & "." & vbCrLf
        Msg &= vbCrLf
        Msg &= "BONUSES:" & vbCrLf
        Msg &= "♦ Tenth Word Bonus: If you get ten words in a row correct, you get +" & SCORE_BONUS_TENTHWORD.ToString & " points. This is a continuous counter, and does not reset at the end of a " & Targetx & "." & vbCrLf
        Msg &= "♦ PERFECT " & Target.ToUpper & " BONUS: If you get a " & Targetx & " perfect, you get +" & SCORE_BONUS_PERFECTVERSE_FACTOR.ToString & " points per word in the " & Targetx & "." & vbCrLf
        Msg &= "♦ ALMOST PERFECT BONUS: If you miss only one word in the " & Targetx & ", you get +" & SCORE_BONUS_ALMOSTPERFECT_FACTOR.ToString & " points per word you got correct." & vbCrLf
        Msg &= "♦ NEVER GIVE UP BONUS: If you get more than half the words correct in the " & Targetx & ", you get +" & SCORE_BONUS_NEVERGIVEUP_FACTOR.ToString & " points per word you got correct." & vbCrLf
        Msg &= vbCrLf
        Select Case ModCommon.ModInfo.Orgcodex
            ' The PH case is empty, so PH leaves out the closing note.
            Case ModCommon.EnumOrgcodex.PH
            Case Else
                Msg &= "Note: The Android and Apple Study-Pro app also allows you to take limited Quiz-Pro quizzes!"
        End Select
        MessageBox.Show(Msg, ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    Private Sub ButExOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButExOk.Click
        Select Case PublicTool
            Case ModQuizPro.EnumQuizProTool.Compete
                ' Compete needs a range code selected in the combo box. The selected item's Tag is
                ' saved as the scores range code before the range is built from it.
                Dim Item As MyListBoxItem = CType(CboExRanges.Cbo.SelectedItem, MyListBoxItem)
                Dim Code As String = Item.Tag
                SettingsLocal(0, EnumSettingsLocal.ScoresRangeCode).Str = Code
                SettingsSave(0, SettingsLocalFile, SettingsLocal)
                Dim Range As New ModSt.StructRange
                ' A breakdown with a matching Code is tried first. Chapters are searched only if
                ' no breakdown matches, starting at index 1 and comparing Maxi with its spaces
                ' removed. For example, if chapter 3 matches, the range string is "3~".
                For I As Integer = 0 To TextData.Breakdowns.GetUpperBound(0)
                    If TextData.Breakdowns(I).Code = Code Then
                        Range.Type = ModSt.EnumRangeType.Breakdown
                        Range.Breakdownx = I
                        Exit For
                    End If
                Next
                ' A new range keeps Type None until a match is found, so a code that matches
                ' nothing leaves Range1.ed set to an empty range.
                If Range.Type = ModSt.EnumRangeType.None Then
                    For I As Integer = 1 To TextData.Chapters.GetUpperBound(0)
                        If TextData.Chapters(I).Maxi.Replace(" ", "") = Code Then
                            Range.Type = ModSt.EnumRangeType.Chapters
                            Range.Chapters = CStr(I) & "~"
                            Exit For
                        End If
                    Next
                End If
                Range1.ed = Range
            ' Other tools keep the range picked in the range control, and Save tells it to store
            ' that choice.
            Case Else : Range1.Save = True
        End Select
        Select Case True
            Case RadAnswerStyleQuadWords.Checked : PublicAnswerStyle = ModQuizPro.EnumQuizProAnswerStyle.QuadWords
            Case RadAnswerStyleWordBank.Checked : PublicAnswerStyle = ModQuizPro.EnumQuizProAnswerStyle.WordBank
        End Select
        ' The final value comes from the stored AnswerStyle setting, which
        ' RadAnswerStyle_CheckedChanged keeps in step with the checked button.
        PublicAnswerStyle = ModMain.SettingsLocal(0, ModMain.EnumSettingsLocal.AnswerStyle).Int
        SettingsLocal(0, EnumSettingsLocal.HideWordBankFlag).Bool = ChkAnswerStyleWordBankHide.Checked
        SettingsLocal(0, EnumSettingsLocal.TypewriterFlag).Bool = ChkTypewriter.Checked
        SettingsLocal(0, EnumSettingsLocal.ShowMinuteWarningFlag).Bool = ChkMinuteWarning.Checked
        SettingsLocal(0, EnumSettingsLocal.RepeatModeFlag).Bool = ChkRepeatMode.Checked
        SettingsLocal(0, EnumSettingsLocal.QuoteBeeModeFlag).Bool = ChkQuoteBeeMode.Checked
        SettingsLocal(0, EnumSettingsLocal.SuppressPopupsFlag).Bool = ChkSuppressPopups.Checked
        SettingsLocal(0, EnumSettingsLocal.ShowMemoryVersePromptFlag).Bool = ChkMemoryPrompt.Checked
        SettingsLocal(0, EnumSettingsLocal.TimerMinutes).Int = UpdOptionsTimerMinutes.Value
        ' The settings are saved before the selection runs, so they persist even if the dialog is
        ' then aborted.
        SettingsSave(0, SettingsLocalFile, SettingsLocal)
        ' Each routine fills PublicPassages or PublicQds. Questions and Test share the same
        ' selection routine.
        Select Case PublicTarget
            Case ModQuizPro.EnumQuizProTarget.Verses : StartSelectVerses()
            Case ModQuizPro.EnumQuizProTarget.Memorys : StartSelectMemorys()
            Case ModQuizPro.EnumQuizProTarget.StudyQuestions : StartSelectSq()
            Case ModQuizPro.EnumQuizProTarget.Questions, ModQuizPro.EnumQuizProTarget.Test : StartSelectQues()
        End Select
        ' Quizmaster needs AutoVoice switched on. This branch skips the none-found check.
        If PublicTarget = ModQuizPro.EnumQuizProTarget.Questions And PublicStyle = ModQuizPro.EnumQuizProStyle.Quizmaster Then
            If SettingsGlobal(0, EnumSettingsGlobal.AutoVoice).Bool = False Then
                MessageBox.Show("SPEECH must be turned ON before you can use the QUIZMASTER style.", ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                DialogResult = DialogResult.Abort
            End If
        Else
            Dim NoneFound As Boolean
            Select Case PublicTarget
                ' Verse and memory targets are judged by the passages, and every other target by
                ' the questions.
                Case ModQuizPro.EnumQuizProTarget.Verses, ModQuizPro.EnumQuizProTarget.Memorys : NoneFound = PublicPassages Is Nothing
                Case Else : NoneFound = PublicQds Is Nothing
            End Select
            If NoneFound Then
                MessageBox.Show("None found. Change the criteria and try again.", ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                DialogResult = DialogResult.Abort
            End If
        End If
        ' After an abort, FormClosing keeps the dialog open so the user can change the criteria.
        If DialogResult <> DialogResult.Abort Then
            ' In Compete the profile dialog is shown again until it returns OK with a name and
            ' state that pass the check, or until it is cancelled. Cancel aborts. An invalid
            ' profile shows a warning and asks again. Other tools leave on the first pass.
            Do
                Select Case PublicTool
                    Case ModQuizPro.EnumQuizProTool.Compete
                        With FrmProfile
                            .ShowDialog()
                            DialogResult = .DialogResult
                            .Dispose()
                            Select Case .DialogResult
                                Case System.Windows.Forms.DialogResult.OK
                                    ' A profile with the default name or the state "ZZ" counts as
                                    ' not filled in.
                                    If ModMain.SettingsLocal(0, EnumSettingsLocal.ProfileName).Str = ModMain.ProfileDefaultName Or ModMain.SettingsLocal(0, EnumSettingsLocal.ProfileState).Str = "ZZ" Then
                                        MessageBox.Show("Please enter valid state/province and name.", ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                        DialogResult = DialogResult.Abort
                                    Else
                                        Exit Do
                                    End If
                                Case System.Windows.Forms.DialogResult.Cancel
                                    DialogResult = DialogResult.Abort
                                    Exit Do
                            End Select
                        End With
                    Case Else : Exit Do
                End Select
            Loop
        End If
    End Sub
    Private Function QuizproinitNotes() As String
        ' Questions adds nothing after "Style=", and only the other targets name a style.
        Dim Style As String = "Style="
        Select Case PublicTarget
            Case ModQuizPro.EnumQuizProTarget.Memorys : Style &= "Completion OR Quote"
            Case ModQuizPro.EnumQuizProTarget.Verses, ModQuizPro.EnumQuizProTarget.StudyQuestions, ModQuizPro.EnumQuizProTarget.Test : Style &= "Answer completion"
        End Select
        Style &= vbLf
        Dim Range As String = String.Empty
        Select Case ModCommon.ModInfo.Orgcodex
            ' JBQ gets no range line, and PH alone gets a line for working with the text.
            Case ModCommon.EnumOrgcodex.JBQ
            Case Else : Range = "Range=1 chapter" & vbLf
        End Select
        Dim WorkWith As String = String.Empty
        Dim RepeatMode As String = "Repeat mode=Unchecked"

        Select Case ModCommon.ModInfo.Orgcodex
            Case ModCommon.EnumOrgcodex.PH : WorkWith = "Work With=TEXT" & vbCrLf
        End Select
        ' Joins the notes into a message that lists the choices needed to compete, with the timer
        ' fixed at five minutes.
        Return "Results of these Quizzes may be posted to the " & "internet for national ranking. To compete, you must choose:" & vbLf & vbCrLf & Range & Style & WorkWith & "Timer=" & "5 minutes" & IfNotNull(RepeatMode, vbLf & "Repeat mode=Unchecked")
    End Function
    Private Sub StartSelectVerses()
        UpdateCursor(True, Cursors.WaitCursor)
        UpdateMessage(True, 13)
        ' PublicPassages is reset first, so a range with no verse indexes leaves it Nothing and
        ' ButExOk reports none found.
        PublicPassages = Nothing
        Dim Passages As New Collections.Generic.List(Of ModSt.StructPassage)
        ' The range is turned into verse indexes, and each index becomes a passage of one verse.
        Dim Refxs() As Integer = ModSt.RangeRefxs(Range1.ed, False)
        If Refxs IsNot Nothing Then
            For Each Refx As Integer In Refxs
                ' Progress is measured against the highest verse index, not against how many
                ' verses were selected.
                UpdateProgress(True, Refx, ModSt.TextData.Verses.GetUpperBound(0))
                Dim Passage As New ModSt.StructPassage
                Dim UpciLocator As String = String.Empty
                ' In breakdown mode both headings get the verse's locator appended.
                If ModSt.ForceBreakdownMode Then UpciLocator = ModSt.UpciLocatorGet(Refx, True)
                Passage.RefxLow = Refx
                Passage.RefxHigh = Refx
                Passage.Memory = ModSt.TextData.Verses(Refx)._Memory
                Passage.Heading = ModSt.RefxFormat(Passage.RefxLow, Passage.RefxHigh, ModSt.EnumRefStyle.Mini) & UpciLocator
                Passage.HeadingFull = ModSt.RefxFormat(Passage.RefxLow, Passage.RefxHigh, ModSt.EnumRefStyle.Full) & UpciLocator
                Passage.Text = ModSt.TextData.Verses(Passage.RefxLow).Text
                ' In quote bee mode each passage gets a Sort key from RandomGet. The array is then
                ' sorted with IComparerSortPassage, but only if at least one passage was built.
                If ChkQuoteBeeMode.Checked Then Passage.Sort = RandomGet(0, -1)
                Passages.Add(Passage)
            Next
            ' An empty index array gives an empty array here rather than Nothing.
            PublicPassages = Passages.ToArray
            If ChkQuoteBeeMode.Checked And Passages.Count > 0 Then Array.Sort(PublicPassages, New ModSt.IComparerSortPassage)
        End If
        UpdateProgress(True, 0, 0)
        UpdateMessage(True, 0)
        UpdateCursor(True, Cursors.Default)
    End Sub
    Private Sub StartSelectMemorys()
        UpdateCursor(True, Cursors.WaitCursor)
        UpdateMessage(True, 13)
        PublicPassages = Nothing
        ' The memory records are read for the chosen range and the range control's current filter.
        Dim Verses As ModSt.StructTextData.StructMemory() = ModSt.MemoryDbRead(Range1.ed, Range1.RangeFilter)
        If Verses IsNot Nothing Then
            Dim Passages As New Collections.Generic.List(Of ModSt.StructPassage)
            For Each Verse As ModSt.StructTextData.StructMemory In Verses
                Dim Passage As New ModSt.StructPassage
                Passage.Memory = Verse.Type
                Passage.RefxLow = Verse.RefxLow
                Passage.RefxHigh = Verse.RefxHigh
                Passage.Heading = Verse.Heading
                Passage.HeadingFull = Verse.HeadingFull
                ' With the memory prompt option on, the record's prompt is added to the full
                ' heading after a comma.
                If ChkMemoryPrompt.Checked Then Passage.HeadingFull &= ", " & Verse.Prompt
                Select Case ModCommon.ModInfo.Orgcodex
                    ' PH and BQF build the text from the record's segments, formatted with the
                    ' "[00] " marker. Other codes use the verse text, or a joined passage when the
                    ' record spans more than one verse.
                    Case EnumOrgcodex.PH, EnumOrgcodex.BQF
                        Passage.Text = ModSt.MemorySegsFormatForParsing(Verse.Segs, "[00] ")
                    Case Else
                        If Verse.RefxLow <> Verse.RefxHigh Then
                            Passage.Text = ModSt.PassageFromRefx(Verse.RefxLow, Verse.RefxHigh, True)
                        Else
                            Passage.Text = ModSt.TextData.Verses(Verse.RefxLow).Text
                        End If
                End Select
                ' Memory passages also get the random Sort key in quote bee mode, but this routine
                ' does not sort them.
                If ChkQuoteBeeMode.Checked Then Passage.Sort = ModCommon.RandomGet(0, -1)
                Passages.Add(Passage)
            Next
            PublicPassages = Passages.ToArray
        End If
        UpdateMessage(True, 0)
        UpdateCursor(True, Cursors.Default)
    End Sub
    Private Sub StartSelectSq()
        ' The questions come from the study-question data for the chosen range.
        PublicQds = ModQues.QuesQdsFromSqs(Range1.ed)
        ' The word bank takes its false answers from the question file's answers, as for Questions.
        PublicFalseQds = ModQues.QuesRangeToQd({ModQues.QuesFileOfficial}, ModQues.QuesSql(Nothing, Nothing, False, False), False, EnumSortOrder.Chrono)
    End Sub
    Private Sub StartSelectQues()
        UpdateCursor(True, Cursors.WaitCursor)
        UpdateMessage(True, 1)
        PublicQds = Nothing
        ' The official question file is used for both the false-answer query and the main query.
        GameQuesFile = ModQues.QuesFileOfficial
        Dim SortOrder As EnumSortOrder = EnumSortOrder.Chrono
        Select Case ModCommon.ModInfo.Orgcodex
            ' JBQ orders the chosen questions by key, and every other code keeps chronological
            ' order.
            Case ModCommon.EnumOrgcodex.JBQ : SortOrder = EnumSortOrder.Key
        End Select
        Dim Sql1 As String = SqlLsv(LsvExQuesFilter0)
        Dim Sql2 As String = SqlLsv(LsvExQuesFilter1)
        ' The two filter lists are each wrapped in parentheses and ANDed together, so a question
        ' must pass both.
        Dim Sql As String = SqlAnd(SqlParen(Sql1), SqlParen(Sql2))
        Dim SqlKind As String = String.Empty
        Select Case ModCommon.ModInfo.Orgcodex
            ' Only BBT adds a question-kind clause: BoContext for StudyQuestions and Seg for Test.
            Case EnumOrgcodex.BBT
                Dim Kind As ModQues.EnumQuesKindBBX
                Select Case PublicTarget
                    Case ModQuizPro.EnumQuizProTarget.StudyQuestions : Kind = ModQues.EnumQuesKindBBX.BoContext
                    Case ModQuizPro.EnumQuizProTarget.Test : Kind = ModQues.EnumQuesKindBBX.Seg
                End Select
                SqlKind = "QuesKind=" & CInt(Kind)
        End Select
        Sql = SqlAnd(Sql, SqlKind)
        Dim FromSql As String
        Const GetRefxOnly As Boolean = True
        Const Replacement As Boolean = False
        ' The false-answer query passes Nothing as the range, so it covers the whole file and
        ' applies only the filters.
        FromSql = ModQues.QuesSql(Nothing, Nothing, Replacement, False, Sql, GetRefxOnly)
        PublicFalseQds = ModQues.QuesRangeToQd({GameQuesFile}, FromSql, False, EnumSortOrder.Chrono)
        ' StartSelectQuesStrip runs on both sets, and only when they are not Nothing.
        If PublicFalseQds IsNot Nothing Then ModMain.StartSelectQuesStrip(PublicFalseQds)
        ' The main query adds Range1.ed. The filter clause is ANDed on again after QuesSql builds
        ' its text.
        FromSql = ModQues.QuesSql(Range1.ed, Nothing, Replacement, False, Sql, GetRefxOnly)
        FromSql = ModSql.SqlAnd(FromSql, Sql)
        Dim Qds As ModQues.StructQuesQd() = ModQues.QuesRangeToQd({GameQuesFile}, FromSql, False, SortOrder)
        ' PublicQds stays Nothing when no question matches, and ButExOk then reports none found.
        If Qds IsNot Nothing Then
            PublicQds = Qds
            ModMain.StartSelectQuesStrip(PublicQds)
        End If
        UpdateMessage(True, 0)
        UpdateCursor(True, Cursors.Default)
    End Sub
    Private Sub UpdateEnabled()
        Select Case ModCommon.ModInfo.Orgcodex
            ' Under PH and BQF the word bank is offered only for Verses and Memorys.
            ' StudyQuestions and Test are switched back to QuadWords.
            Case ModCommon.EnumOrgcodex.PH, ModCommon.EnumOrgcodex.BQF
                Select Case PublicTarget
                    Case ModQuizPro.EnumQuizProTarget.Verses, ModQuizPro.EnumQuizProTarget.Memorys
                        RadAnswerStyleQuadWords.Enabled = True
                        RadAnswerStyleWordBank.Enabled = True
                    Case ModQuizPro.EnumQuizProTarget.StudyQuestions, ModQuizPro.EnumQuizProTarget.Test
                        ' Checking QuadWords here writes the setting through
                        ' RadAnswerStyle_CheckedChanged, so the word-bank checks below see
                        ' QuadWords.
                        RadAnswerStyleQuadWords.Checked = True
                        RadAnswerStyleQuadWords.Enabled = True
                        RadAnswerStyleWordBank.Enabled = False
                End Select
        End Select
        ChkAnswerStyleWordBankHide.Visible = (PublicTool <> ModQuizPro.EnumQuizProTool.Compete)
        ' The hide-word-bank option is enabled only when the stored answer style is WordBank.
        ChkAnswerStyleWordBankHide.Enabled = SettingsLocal(0, ModMain.EnumSettingsLocal.AnswerStyle).Int = ModQuizPro.EnumQuizProAnswerStyle.WordBank
        ' Hiding the word bank forces the typewriter on and locks it. Otherwise the typewriter can
        ' be changed only under the word-bank style.
        If ChkAnswerStyleWordBankHide.Checked Then
            ChkTypewriter.Checked = True
            ChkTypewriter.Enabled = False
        Else
            ChkTypewriter.Enabled = SettingsLocal(0, ModMain.EnumSettingsLocal.AnswerStyle).Int = ModQuizPro.EnumQuizProAnswerStyle.WordBank
        End If
        ' The memory prompt only changes memory passages, so it is enabled only for the Memorys
        ' target.
        ChkMemoryPrompt.Enabled = (PublicTarget = ModQuizPro.EnumQuizProTarget.Memorys)
    End Sub
End Class
