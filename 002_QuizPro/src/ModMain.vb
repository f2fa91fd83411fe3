Imports QuizPro.ModCommon
Imports QuizPro.ModSt

Module ModMain

#Region " === Constants === "
''' <summary>
''' Default value for the ProfileName local setting in SettingsLocalInit.
''' </summary>
Public Const ProfileDefaultName As String = "YourName"

''' <summary>
''' Point values for scoring: a wrong word costs half of what a right word earns, and a hint costs a
''' quarter of it.
''' </summary>
Public Const SCORE_WORD_RIGHT As Integer = 100
Public Const SCORE_WORD_WRONG As Integer = -50
Public Const SCORE_HINT As Integer = -25
Public Const SCORE_PASS_FACTOR As Integer = -10
Public Const SCORE_BONUS_TENTHWORD As Integer = 10
Public Const SCORE_BONUS_PERFECTVERSE_FACTOR As Integer = 10
Public Const SCORE_BONUS_ALMOSTPERFECT_FACTOR As Integer = 7
Public Const SCORE_BONUS_NEVERGIVEUP_FACTOR As Integer = 3

Public Const QuizMinutesStandard As Integer = 5 ' Max time allowed per verse besides first

#End Region
#Region " === Variables === "
''' <summary>
''' Folder where QuizProScoreFileSave creates score files.
''' </summary>
Public PathQuizPro As String
Public GameQuesFile As String

''' <summary>
''' Filled by QuizProRangesPop. QuizProRangeCodeList and QuizProRangeCodesCbo enumerate it, so Pop
''' must run before either of them, or they meet Nothing.
''' </summary>
Public QuizProRanges As List(Of ModQuizPro.StructQuizProRange)

#End Region
#Region " === SettingsLocal ===== "

''' <summary>
''' Each member is a column index into SettingsLocal and the field key passed to
''' ModSettingsFile.SettingsField.
''' </summary>
Public Enum EnumSettingsLocal
   VersionCheckFlag
   FirstRun
   ProfileId
   ProfileState
   ProfileName
   ProfilePerson
   ProfileIds
   ProfileLast
   AnswerStyle
   TypewriterFlag
   HideWordBankFlag
   ShowMinuteWarningFlag
   RepeatModeFlag
   QuoteBeeModeFlag
   SuppressPopupsFlag
   ShowMemoryVersePromptFlag
   ScrambleFontsize
   StudyAutoNextFlag
   TimerMinutes
   ScoresRangeCode
   ScoresWho
   ScoresSynch
   UserIds
   BeeGamesTimerMinutes
   ScoreDocumentDefault
   HostName
   UserName
End Enum
''' <summary>
''' One row (index 0) with one column per EnumSettingsLocal member; the column count comes from the
''' enum names, so adding a member grows the array without editing this line.
''' </summary>
Public SettingsLocal(0, [Enum].GetNames(GetType(EnumSettingsLocal)).Length - 1) As ModSettingsFile.StructSettings
Public SettingsLocalFile As String
''' <summary>
''' Sets the settings file path, then passes each local field's column, value type and default value
''' to ModSettingsFile.SettingsField for row 0 of SettingsLocal.
''' </summary>
Public Sub SettingsLocalInit()

   ' The file name is the program Id with the extension from ExtWithDot, inside
   ' PathAppDataSettings.
   SettingsLocalFile = PathAppDataSettings & "\" & ProgInfo.Id.ToString _
    & ExtWithDot(EnumExt.txt)
   Call ModSettingsFile.SettingsField(0, SettingsLocal, EnumSettingsLocal.VersionCheckFlag, ModSettingsFile.EnumSettingsType.Bool, True)
   Call ModSettingsFile.SettingsField(0, SettingsLocal, EnumSettingsLocal.FirstRun, ModSettingsFile.EnumSettingsType.Bool, True)
   ' The default profile Id is always eight characters: the random number's text is padded with
   ' zeros and cut to eight, so 12345 gives 12345000 and a longer number keeps only its first
   ' eight digits. A new value is drawn on each call.
   Call ModSettingsFile.SettingsField(0, SettingsLocal, EnumSettingsLocal.ProfileId, ModSettingsFile.EnumSettingsType.Str, (ModCommon.RandomGet(1, -1).ToString & "00000000").Substring(0, 8))
   Call ModSettingsFile.SettingsField(0, SettingsLocal, EnumSettingsLocal.ProfileState, ModSettingsFile.EnumSettingsType.Str, "ZZ")
   Call ModSettingsFile.SettingsField(0, SettingsLocal, EnumSettingsLocal.ProfileName, ModSettingsFile.EnumSettingsType.Str, ModMain.ProfileDefaultName)
   Call ModSettingsFile.SettingsField(0, SettingsLocal, EnumSettingsLocal.ProfileIds, ModSettingsFile.EnumSettingsType.Str, "")
   Call ModSettingsFile.SettingsField(0, SettingsLocal, EnumSettingsLocal.ProfileLast, ModSettingsFile.EnumSettingsType.Str, "")
   Call ModSettingsFile.SettingsField(0, SettingsLocal, EnumSettingsLocal.ProfilePerson, ModSettingsFile.EnumSettingsType.Int, 0)
   Call ModSettingsFile.SettingsField(0, SettingsLocal, EnumSettingsLocal.AnswerStyle, ModSettingsFile.EnumSettingsType.Bool, ModQuizPro.EnumQuizProAnswerStyle.QuadWords)
   Call ModSettingsFile.SettingsField(0, SettingsLocal, EnumSettingsLocal.TypewriterFlag, ModSettingsFile.EnumSettingsType.Bool, True)
   Call ModSettingsFile.SettingsField(0, SettingsLocal, EnumSettingsLocal.HideWordBankFlag, ModSettingsFile.EnumSettingsType.Bool, False)
   Call ModSettingsFile.SettingsField(0, SettingsLocal, EnumSettingsLocal.ShowMinuteWarningFlag, ModSettingsFile.EnumSettingsType.Bool, True)
   Call ModSettingsFile.SettingsField(0, SettingsLocal, EnumSettingsLocal.RepeatModeFlag, ModSettingsFile.EnumSettingsType.Bool, False)
   Call ModSettingsFile.SettingsField(0, SettingsLocal, EnumSettingsLocal.QuoteBeeModeFlag, ModSettingsFile.EnumSettingsType.Bool, False)
   Call ModSettingsFile.SettingsField(0, SettingsLocal, EnumSettingsLocal.SuppressPopupsFlag, ModSettingsFile.EnumSettingsType.Bool, False)
   Call ModSettingsFile.SettingsField(0, SettingsLocal, EnumSettingsLocal.ShowMemoryVersePromptFlag, ModSettingsFile.EnumSettingsType.Bool, True)
   Call ModSettingsFile.SettingsField(0, SettingsLocal, EnumSettingsLocal.ScrambleFontsize, ModSettingsFile.EnumSettingsType.Int, 0)
   Call ModSettingsFile.SettingsField(0, SettingsLocal, EnumSettingsLocal.StudyAutoNextFlag, ModSettingsFile.EnumSettingsType.Bool, True)
   Call ModSettingsFile.SettingsField(0, SettingsLocal, EnumSettingsLocal.TimerMinutes, ModSettingsFile.EnumSettingsType.Int, 5)
   Call ModSettingsFile.SettingsField(0, SettingsLocal, EnumSettingsLocal.ScoresRangeCode, ModSettingsFile.EnumSettingsType.Str, "")
   Call ModSettingsFile.SettingsField(0, SettingsLocal, EnumSettingsLocal.ScoresWho, ModSettingsFile.EnumSettingsType.Str, "")
   Call ModSettingsFile.SettingsField(0, SettingsLocal, EnumSettingsLocal.ScoresSynch, ModSettingsFile.EnumSettingsType.Bool, False)
   Call ModSettingsFile.SettingsField(0, SettingsLocal, EnumSettingsLocal.UserIds, ModSettingsFile.EnumSettingsType.Str, "~")
   Call ModSettingsFile.SettingsField(0, SettingsLocal, EnumSettingsLocal.BeeGamesTimerMinutes, ModSettingsFile.EnumSettingsType.Int, 5)
   Call ModSettingsFile.SettingsField(0, SettingsLocal, EnumSettingsLocal.ScoreDocumentDefault, ModSettingsFile.EnumSettingsType.Str, "")
   Call ModSettingsFile.SettingsField(0, SettingsLocal, EnumSettingsLocal.HostName, ModSettingsFile.EnumSettingsType.Str, ComputerId)
   Call ModSettingsFile.SettingsField(0, SettingsLocal, EnumSettingsLocal.UserName, ModSettingsFile.EnumSettingsType.Str, ModCommon.GetUserName())

End Sub

#End Region
#Region " === Structures === "
   ''' <summary>
   ''' Answers holds the choices in sorted order. Correct and Selected are parallel to Answers. For
   ''' the Test tool, Correct marks the right choice with -1. For other tools, CorrectAnswerx holds
   ''' the index of the right choice, and it stays -1 for Test.
   ''' </summary>
   Public Structure StructMultipleChoice
      Public Answers As List(Of String)
      Public Correct() As Integer
      Public Selected() As Boolean
      Public CorrectAnswerx As Integer
   End Structure
#End Region
#Region " === Procedures === "

#Region " === QuizPro Score === "

   ''' <summary>
   ''' The score is stored in the file name, not the file body. The fields are joined with "~",
   ''' check digits from CheckDigits are appended, and an empty file with that name is written. The
   ''' returned string is the name without folder or extension. Any field containing "~" or a
   ''' character not allowed in file names would break the record or the write.
   ''' </summary>
   Public Function QuizProScoreFileSave(ByVal Score As ModQuizPro.StructQuizProScore) As String
      Dim Result As String
      Dim FileContent As String
      Dim FileNamex As String
      ' The time is formatted with invariant culture, and its dashes are removed, leaving a fixed
      ' 14-digit yyyyMMddHHmmss field that does not change with locale.
      FileContent = FtpStartsWithSeasonAndOrgcode() & Score.RangeCode & "~" _
       & ModQuizPro.QuizProTargetAndStyleToCode(Score.Target, Score.Style) & "~" _
       & Score.Person.ToString & "~" _
       & Score.Who & "~" _
       & Score.Score.ToString & "~" _
       & Score.QuizDateTime.ToString("yyyy-MM-dd-HH-mm-ss", System.Globalization.DateTimeFormatInfo.InvariantInfo).Replace("-", "") & "~" _
       & Score.PostSource.ToString & "~"
      Result = FileContent & (CheckDigits(FileContent, 4))
      FileNamex = PathQuizPro & "\" & Result & ExtWithDot(EnumExt.txt)
      ' The empty content is deliberate: every field already lives in the name.
      ModCommon.FileWriteAllText(FileNamex, "", False)
      Return Result
   End Function

   ''' <summary>
   ''' In breakdown mode the raw range code is returned. Otherwise the first three characters are
   ''' the chapter code and the rest the colon code. For a code ABC12, the lookup key is "ABC 12",
   ''' and the chapter's Full text is returned. Codes shorter than three characters make Substring
   ''' throw. The style name is appended only for Quote.
   ''' </summary>
   Public Function QuizProScoreRangeDescrip(ByVal Score As ModQuizPro.StructQuizProScore, IncludeStyle As Boolean) As String
      Dim Result As String = String.Empty
      Dim ChapterCode As String
      Dim ColonCode As String
      Dim ChapterIndex As Integer
      If ForceBreakdownMode Then
         Result = Score.RangeCode
      Else
         ChapterCode = Score.RangeCode.Substring(0, 3)
         ColonCode = Score.RangeCode.Substring(3)
         ChapterIndex = ChapterChapterx(ChapterCode & " " & ColonCode)
         Result = TextData.Chapters(ChapterIndex).Full
         If IncludeStyle Then
            If Score.Style = ModQuizPro.EnumQuizProStyle.Quote Then
               Result = Result & " " & Score.Style.ToString
            End If
         End If
      End If
      Return Result
   End Function

   ''' <summary>
   ''' Rebuilds QuizProRanges from scratch, with HasData reset to False on every entry. In breakdown
   ''' mode the entries come from BreakdownsFilter. Otherwise they come from the Unitx = 0 rows of
   ''' TextData.Breakdowns that have a chapter, or a block when the organization allows blocks.
   ''' </summary>
   Public Sub QuizProRangesPop()
      QuizProRanges = New List(Of ModQuizPro.StructQuizProRange)
      If ForceBreakdownMode Then
         ' Inside this branch ForceBreakdownMode is True, so each "Not ForceBreakdownMode"
         ' argument passes False, and titles take the "Code (Description)" form.
         For Each BreakdownData As ModSt.StructBreakdown In BreakdownsFilter(Not ForceBreakdownMode, False, Not ForceBreakdownMode, True, True, False, False)
            Dim NewMenuRange As New ModQuizPro.StructQuizProRange
            NewMenuRange.Code = BreakdownData.Code
            Dim Title As String = String.Empty
            If ForceBreakdownMode Then
               Title = BreakdownData.Code & " (" & BreakdownData.Description & ")"
            Else
               Title = BreakdownData.Description.Replace("||", "|")
               Title = ModSt.BreakdownDescripEdit(Title)
            End If
            NewMenuRange.Title = Title
            NewMenuRange.HasData = False
            QuizProRanges.Add(NewMenuRange)
         Next
      Else
         ' Stays False for every organization except BQT and BQBH, so only those two get
         ' block-based ranges.
         Dim BlocksAllowed As Boolean
         Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BQT, EnumOrgcodex.BQBH
               BlocksAllowed = True
            Case Else
         End Select
         For i = 0 To TextData.Breakdowns.Length - 1 ' e.g., Mat 1:2a
            If TextData.Breakdowns(i).Unitx = 0 Then
               If TextData.Breakdowns(i).Chapterx > 0 Or (BlocksAllowed And TextData.Breakdowns(i).Blockx > 0) Then
                  Dim NewRange As New ModQuizPro.StructQuizProRange
                  NewRange.Code = TextData.Breakdowns(i).Code
                  Dim Title As String = TextData.Breakdowns(i).Description.Replace("||", "|") ' e.g., Come Follow Me || 1 Ne. 2:6-9)
                  Title = ModSt.BreakdownDescripEdit(Title)
                  NewRange.Title = Title
                  NewRange.HasData = False
                  QuizProRanges.Add(NewRange)
               End If
            End If
         Next
      End If
   End Sub

   ''' <summary>
   ''' Returns the codes in the same order as QuizProRanges, so an index here matches the list built
   ''' by QuizProRangeCodesCbo.
   ''' </summary>
   Public Function QuizProRangeCodeList() As List(Of String)
      Dim Result As New List(Of String)
      For Each RangeData As ModQuizPro.StructQuizProRange In QuizProRanges
         Result.Add(RangeData.Code)
      Next
      Return Result
   End Function

   ''' <summary>
   ''' Appends one item per range, with the range code in the item's Tag, and selects the item whose
   ''' code equals RangeCodeTarget. If no code matches, TargetIndex stays 0, so the first item is
   ''' selected. If codes repeat, the last match wins. Existing items are not cleared.
   ''' </summary>
   Public Sub QuizProRangeCodesCbo(Cbo As ComboBox, FontSize As Single, RangeCodeTarget As String, ShowHasData As Boolean)
      Cbo.Font = New Font("Arial", FontSize)
      Dim TargetIndex As Integer
      For Each QuizRange As ModQuizPro.StructQuizProRange In QuizProRanges
         Dim HasData As String = String.Empty
         If ShowHasData Then
            If QuizRange.HasData Then
               HasData = "►" 'u25ba
            Else
               ' Four spaces stand in for the marker so that titles line up when ShowHasData is
               ' on.
               HasData = "    "
            End If
         End If
         Dim NewItem As MyListBoxItem = New MyListBoxItem(HasData & " " & QuizRange.Title, 0, QuizRange.Code)
         Cbo.Items.Add(NewItem)
         If DirectCast(NewItem.Tag, String) = RangeCodeTarget Then
            TargetIndex = Cbo.Items.Count - 1
         End If
      Next
      Cbo.SelectedIndex = TargetIndex
   End Sub
   ''' <summary>
   ''' Maps a target and tool to the styles offered. Verses get Completion, FullCompletion, Fitb and
   ''' Quote for every tool. Memorys get Answer only. The question targets get Answer, and for BQF
   ''' outside Compete they also get Quizmaster.
   ''' </summary>
   Public Function QuizProStylesGet(ByVal Target As ModQuizPro.EnumQuizProTarget, ByVal Tool As ModQuizPro.EnumQuizProTool) As List(Of ModQuizPro.EnumQuizProStyle)
      Dim Result As New List(Of ModQuizPro.EnumQuizProStyle)
      Dim Styles() As ModQuizPro.EnumQuizProStyle = Nothing
      Select Case Target
         Case ModQuizPro.EnumQuizProTarget.Verses
            Select Case Tool
               Case ModQuizPro.EnumQuizProTool.Compete
                  Styles = {ModQuizPro.EnumQuizProStyle.Completion,
                   ModQuizPro.EnumQuizProStyle.FullCompletion,
                   ModQuizPro.EnumQuizProStyle.Fitb,
                   ModQuizPro.EnumQuizProStyle.Quote}
               Case Else
                  Styles = {ModQuizPro.EnumQuizProStyle.Completion,
                   ModQuizPro.EnumQuizProStyle.FullCompletion,
                   ModQuizPro.EnumQuizProStyle.Fitb,
                   ModQuizPro.EnumQuizProStyle.Quote}
            End Select
         Case ModQuizPro.EnumQuizProTarget.Memorys
            Styles = {ModQuizPro.EnumQuizProStyle.Answer}
         Case ModQuizPro.EnumQuizProTarget.StudyQuestions, ModQuizPro.EnumQuizProTarget.Questions, ModQuizPro.EnumQuizProTarget.Test
            Select Case Tool
               Case ModQuizPro.EnumQuizProTool.Compete
                  Styles = {ModQuizPro.EnumQuizProStyle.Answer}
               Case Else
                  Select Case ModInfo.Orgcodex
                     Case EnumOrgcodex.BQT, EnumOrgcodex.BQBH
                        Styles = {ModQuizPro.EnumQuizProStyle.Answer}
                     Case EnumOrgcodex.BQF
                        Styles = {ModQuizPro.EnumQuizProStyle.Answer, ModQuizPro.EnumQuizProStyle.Quizmaster}
                     Case Else
                        Styles = {ModQuizPro.EnumQuizProStyle.Answer}
                  End Select
            End Select
         Case Else

      End Select
      Result.AddRange(Styles)
      Return Result
   End Function

   ''' <summary>
   ''' Qd is changed in place. For the PH organization, BracketsDelete strips "[]"-bracketed text
   ''' from each answer. Other organizations leave answers unchanged. An empty array (upper bound
   ''' -1) skips the loop.
   ''' </summary>
   Public Sub StartSelectQuesStrip(ByRef Qd() As ModQues.StructQuesQd)
      For Qdx As Integer = 0 To Qd.GetUpperBound(0)
         Select Case ModCommon.ModInfo.Orgcodex
            Case EnumOrgcodex.PH
               Qd(Qdx).Answer = BracketsDelete("[]", Qd(Qdx).Answer, "", 0, -1, False)
            Case Else

         End Select
      Next
   End Sub

#End Region
#Region " === Multiple Choice === "

   ''' <summary>
   ''' Builds one correct choice and three false ones. The correct answer is upper-cased, with "+"
   ''' turned into spaces. Its first letter becomes HotLetter. The word list of WordxKey picks which
   ''' words serve as false answers. An empty CorrectAnswer makes Substring throw.
   ''' </summary>
   Public Function QuadWordsProcessGet(Tool As ModQuizPro.EnumQuizProTool, CorrectAnswer As String, WordxKey As Integer) As StructMultipleChoice
      Dim Result As New StructMultipleChoice
      Dim ListidsForFalseAnswers As New List(Of EnumListid)
      Dim ProperFalseAnswers As New List(Of String)
      ListidsForFalseAnswers.AddRange({EnumListid.ProperPeople,
                                       EnumListid.ProperPlaces,
                                       EnumListid.ProperGroups})
      If TextData.Wordxs IsNot Nothing Then
         ' Index 0 of Wordxs is skipped. The proper-noun pool gathered here feeds the second stage
         ' of FalseAnswersGet.
         For wordIndex As Integer = 1 To TextData.Wordxs.Length - 1
            If ListidsForFalseAnswers.Contains(TextData.Wordxs(wordIndex).Listid) Then
               ProperFalseAnswers.Add(TextData.Wordxs(wordIndex).Word)
            End If
         Next
      End If

      CorrectAnswer = CorrectAnswer.ToUpper.Replace("+", " ") ' Word may have spaces, e.g., GUERRILLA+WARFARE
      Dim HotLetter As String = CorrectAnswer.Substring(0, 1)
      Result.Answers = New List(Of String)
      Result.Answers.Add(CorrectAnswer)
      Dim listid As EnumListid
      listid = EnumListid.None
      ' Keys of 10000 or more are not looked up and keep listid None, which makes FalseAnswersGet
      ' skip its list-matching stage.
      If WordxKey < 10000 Then
         Select Case TextData.Wordxs(WordxKey).Listid
            Case EnumListid.MultiBoth
               ' For a word in several lists, the lowest list id after sorting is used.
               Dim Listids As List(Of EnumListid) = WordxListids(WordxKey, False)
               Listids.Sort()
               listid = Listids(0)
            Case Else
               listid = TextData.Wordxs(WordxKey).Listid
         End Select
      End If
      Dim TargetLetter As String = String.Empty
      Dim FalseAnswers As List(Of String) = FalseAnswersGet(Result.Answers.ToArray, listid, HotLetter, TargetLetter, 3, ListidsForFalseAnswers, ProperFalseAnswers)

      Result.Answers.AddRange(FalseAnswers)

      ' Sorting alphabetically puts the correct answer at a position that depends only on
      ' spelling, not always first.
      Result.Answers.Sort()
      Result.CorrectAnswerx = -1
      ReDim Result.Correct(Result.Answers.Count - 1)
      ReDim Result.Selected(Result.Answers.Count - 1)
      For i = 0 To Result.Answers.Count - 1
         If Tool = ModQuizPro.EnumQuizProTool.Test Then
            If Result.Answers(i) = CorrectAnswer Then
               Result.Correct(i) = -1
            End If
         Else
            If Result.Answers(i) = CorrectAnswer Then
               Result.CorrectAnswerx = i
               Exit For
            End If
         End If
      Next
      Return Result
   End Function
   ''' <summary>
   ''' Works in three stages and stops adding once three false answers exist. Stage one shuffles
   ''' words from HotListid's list (filtered by TargetLetter when given) and takes up to FalseLimit
   ''' of them. Stage two, only for proper-noun lists, draws from the shuffled ProperFalseAnswers.
   ''' Stage three fills the rest with random words. Hot words and duplicates are never added.
   ''' </summary>
   Public Function FalseAnswersGet(HotWords() As String, HotListid As EnumListid, HotLetter As String, TargetLetter As String, FalseLimit As Integer, ProperListids As List(Of EnumListid), ProperFalseAnswers As List(Of String)) As List(Of String)
      '    ProperFalseAnswers is list of proper nouns only, for wordanswers support
      Dim Result As New List(Of String)
      Dim CountFalse As Integer
      Select Case HotListid
         Case EnumListid.None
         Case Else
            Dim ListidMatches As New List(Of String)
            For wordx As Integer = 1 To TextData.Wordxs.Length - 1
               If Array.IndexOf(HotWords, TextData.Wordxs(wordx).Word) = -1 Then 'Not HotWord
                  If (HotListid = EnumListid.None And TextData.Wordxs(wordx).Word.Substring(0, 1) = HotLetter) _
                   Or (HotListid <> EnumListid.None And TextData.Wordxs(wordx).Listid = HotListid) Then
                     If TargetLetter = "" Or TextData.Wordxs(wordx).Word.Substring(0, 1) = TargetLetter Then
                        ListidMatches.Add(TextData.Wordxs(wordx).Word)
                     End If
                  End If
               End If
            Next
            If ListidMatches.Count > 0 Then
               ListidMatches = FalseAnswersSort(ListidMatches)
               For Each Candidate As String In ListidMatches
                  If Array.IndexOf(HotWords, Candidate) = -1 And Not Result.Contains(Candidate) Then
                     Result.Add(Candidate)
                     CountFalse += 1
                     If CountFalse = FalseLimit Then
                        Exit For
                     End If
                  End If
               Next
            End If
      End Select
      ' Stages two and three count toward a fixed three, not FalseLimit.
      If CountFalse < 3 Then
         If ProperListids.Contains(HotListid) Then
            ProperFalseAnswers = FalseAnswersSort(ProperFalseAnswers)
            For Each Candidate As String In ProperFalseAnswers
               If Array.IndexOf(HotWords, Candidate) = -1 And Not Result.Contains(Candidate) Then
                  Result.Add(Candidate)
                  CountFalse += 1
                  If CountFalse = FalseLimit Then
                     Exit For
                  End If
               End If
            Next
         End If
      End If
      If CountFalse < 3 Then
         ' The number of random fills is 3 minus CountFalse. With CountFalse = 1, i runs 2 and 3,
         ' adding two words.
         For i As Integer = CountFalse + 1 To 3
            Dim loops As Integer = 0
            Do
               loops += 1
               Dim wordx As Integer = RandomGet(0, TextData.Wordxs.GetUpperBound(0))
               If Array.IndexOf(HotWords, TextData.Wordxs(wordx).Word) = -1 Then 'Not HotWord
                  If Not Result.Contains(TextData.Wordxs(wordx).Word) Then
                     ' Words with the same first letter as HotLetter are preferred. After 500
                     ' tries any unused word is accepted, so a small vocabulary cannot stall on
                     ' the letter rule.
                     If HotLetter = "" Or TextData.Wordxs(wordx).Word.Substring(0, 1) = HotLetter Or loops >= 500 Then
                        Result.Add(TextData.Wordxs(wordx).Word)
                        Exit Do
                     End If
                  End If
               End If
            Loop
         Next
      End If
      Return Result
   End Function
   ''' <summary>
   ''' Returns a new list in the index order that IntegerRandomizers gives for Arg.Count. An empty
   ''' input gives an empty list.
   ''' </summary>
   Private Function FalseAnswersSort(ByVal Arg As List(Of String)) As List(Of String)
      Dim Result As New List(Of String)
      If Arg.Count > 0 Then
         Dim RandomOrder() As Integer = ModCommon.IntegerRandomizers(Arg.Count)
         For Each index As Integer In RandomOrder
            Result.Add(Arg.Item(index))
         Next
      End If
      Return Result
   End Function
#End Region
#End Region
End Module
