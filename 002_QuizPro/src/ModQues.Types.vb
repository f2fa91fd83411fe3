Partial Module ModQues

#Region "Structures"

    ''' <summary>
    ''' One question, as a row of the Ques table (read by QuesQdMap, written by QuesQdSave).
    ''' </summary>
    Public Structure StructQuesQd
        Public Key As Integer
        Public Guid As Guid
        Public Guids As List(Of Guid)
        Public GuidUsedCount As Integer
        Public Id As Integer
        Public DateTimeCreated As Date
        Public DateTimeModified As Date
        Public Author As String
        ''' <summary>
        ''' QuesCatboardPost uses Setx as an index into arrays sized by SetMax, so there it must lie
        ''' between 0 and SetMax.
        ''' </summary>
        Public Setx As Integer
        Public Nbr As Integer
        Public Keywordx As Integer
        ''' <summary>
        ''' QuesQdsFromSqs sets RefxLow from the first merged row and RefxHigh from the last. The
        ''' Chrono sort orders by RefxLow, then RefxHigh.
        ''' </summary>
        Public RefxLow As Integer
        Public RefxHigh As Integer
        Public Blockx As Integer
        Public Listid As Integer
        Public Listid2 As Integer
        Public Listids As String
        ''' <summary>
        ''' Holds the integer value of one of the kind enumerations. QuesQdsFromSqs stores
        ''' EnumQuesKind values here, and QuesAutoTagsGet compares Kind against that enumeration.
        ''' </summary>
        Public Kind As Integer
        Public Category As Integer
        Public CategoryName As String
        Public Points As Integer
        Public Level As Integer
        Public Rating As Integer
        ''' <summary>
        ''' QuesSpeedCalc produces 0, 1 or 2 from the uncommon words in the answers divided by four.
        ''' Six such words give 1.5 and so 2, four give exactly 1 and so 1, and none give 0.
        ''' </summary>
        Public Speed As Integer
        Public ErrorLevel As Integer
        Public Header As String
        ''' <summary>
        ''' QuesQdsFromSqs builds this as question and answer lines joined by line feeds, with each
        ''' "=" in an answer turned into "--".
        ''' </summary>
        Public Question As String
        Public Answer As String
        ''' <summary>
        ''' Both tag fields are space-separated lists that QuesTagInfosFromQd splits, with AutoTags
        ''' read first. QuesAutoTagsGet produces text of the form "#QUOTE".
        ''' </summary>
        Public AutoTags As String
        Public Tags As String
        Public Status As Integer
        Public UsedCount As Integer
        Public BatchKey As Integer
        Public TournKey As Integer
        Public Extra As Boolean
        Public SaveMe As Boolean
        Public ShowVersesCount As Boolean
        Public ShowVersesFrom As Boolean
        Public XPartsA As Integer
        Public XPartsQ As Integer
        Public XPartsV As Integer
        Public XDbx As Integer
        Public Parts As EnumQuesParts
        ''' <summary>
        ''' The modifiers found in the header, each between tildes: "~AG_Complete~AG_Statement~".
        ''' </summary>
        Public Modds As String
        Public ModdFM_S As Boolean
        Public ModdUPCI_CrossReference As Boolean

        ''' <summary>
        ''' Looks for the whole token with a tilde on each side, so one stored name that only
        ''' contains another never matches it. For Modds "~AG_Complete~AG_Statement~", AG_Statement
        ''' gives True. When Modds is Nothing it counts as empty and gives False.
        ''' </summary>
        Public Function ModdCheck(Modd As EnumQuesModd) As Boolean
            Return If(Modds, "").Contains("~" & Modd.ToString & "~")
        End Function

        ''' <summary>
        ''' The token is always removed before it is added again. Adding never makes a duplicate,
        ''' and it moves an existing token to the end, so "~FM_M~FM_S~" with FM_M added becomes
        ''' "~FM_S~FM_M~".
        ''' </summary>
        Public Sub ModdsAddRemove(Modd As EnumQuesModd, Add As Boolean)
            ' Replacing the token with a single tilde keeps the separator between its neighbours.
            ' "~AG_Complete~AG_Statement~" minus AG_Complete becomes "~AG_Statement~". Removing
            ' the only token leaves "~", which the next line turns back into "".
            Modds = If(Modds, "").Replace("~" & Modd.ToString & "~", "~")
            If Modds = "~" Then Modds = ""
            If Add Then
                ' An empty string needs the opening tilde before the first name, so adding
                ' BBX_2Part to "" gives "~BBX_2Part~".
                If Modds = "" Then Modds = "~"
                Modds &= Modd.ToString & "~"
            End If
        End Sub
    End Structure

    ''' <summary>
    ''' The question file's header, as the Info row (QuesConnToQi, QuesQiSave).
    ''' </summary>
    Public Structure StructQuesQi
        Public Author As String
        Public CodeValidThru As String
        Public Copyright As String
        Public Descrip As String
        Public Package As String
        Public Theme As String
        Public Valcode As String
        Public DateTimeCreated As Date
        Public Ext As EnumExt
        Public Guid As Guid
        Public QuesMax As Integer
        Public SetMax As Integer
        Public SetQuesPer As Integer
        Public SetsWithQues As Integer
        Public Range As ModSt.StructRange
        Public Segs As EnumQuesSegs
        Public SetInfos() As StructQuesSetInfo
    End Structure

    ''' <summary>
    ''' How QuesFormat lays out a question. Tabs are the tab stops in pixels (at least five, see
    ''' QuesFormatTabs).
    ''' </summary>
    Public Structure StructQuesFormatSettings
        Public BoldAll As Boolean
        Public ColorFlag As Boolean
        Public CompetitionFormat As Boolean
        Public DividerBetweenQues As Boolean
        Public PreJumpUnderline As Boolean
        Public SameLineAns As Boolean
        Public SameLineHQA As Boolean
        Public ShowAlternate As Boolean
        Public ShowAuthor As Boolean
        Public ShowCategory As Boolean
        Public ShowHiliteKeywordsInAnswer As Boolean
        Public ShowHiliteKeywordsInQuestion As Boolean
        Public ShowId As Boolean
        Public ShowRangeOfSet As Boolean
        Public ShowSuppressHeader As Boolean
        Public ShowVerse As Boolean
        Public SkipLineBetweenQuesAns As Boolean
        Public UseColumns As Boolean
        ''' <summary>
        ''' QuesCoveragesPop resizes this to 100 entries, indexes 0 to 99, and fills only the
        ''' entries whose Setx it is given.
        ''' </summary>
        Public CoverageHeadingByQuiz() As String
        ''' <summary>
        ''' QuesCoveragesPop builds this from Qi.Package and the last coverage row with a positive
        ''' RefxHigh.
        ''' </summary>
        Public CoverageHeadingTotal As String
        ''' <summary>
        ''' QuesCoveragesPop reads Coverages(0) to find the quiz offset, so the coverage table it
        ''' reads must not be empty.
        ''' </summary>
        Public Coverages As List(Of StructQuesCoverage)
        Public Filenames As List(Of String)
        Public FontSize As Single
        Public Fontx As ModSettings.EnumSettingsFonts
        Public Heading As String
        Public Parameters As String
        Public Qi As StructQuesQi
        Public SetInfo() As StructQuesSetInfo
        Public Tabs() As Integer
        Public Width As Integer
    End Structure

    ''' <summary>
    ''' A question split into paragraphs by QuesMap. Pars holds every non-empty line in order;
    ''' Answers holds one entry per Answer paragraph, in the same order; Questions holds each
    ''' question paragraph that has answer lines below it.
    ''' </summary>
    Public Structure StructQuesMap
        Public Answer As String
        Public Leadin As String
        Public Question As String
        ''' <summary>
        ''' IComparerSortMapAnswer can reorder these by the length of Edit, then by Wpos.
        ''' </summary>
        Public Answers() As StructMapAnswer
        Public Questions() As StructMapQuestion
        Public Pars() As StructMapPar

        Public Structure StructMapAnswer
            ''' <summary>
            ''' Both sorters read Edit.Length, so Edit must not be Nothing before Answers is sorted.
            ''' QuesSpeedCalc parses this text into words.
            ''' </summary>
            Public Edit As String
            Public Location As ModSt.StructLocation
            Public ParX As Integer
            Public QuestionX As Integer
        End Structure

        Public Structure StructMapPar
            Public Text As String
            Public Zone As EnumQuesZone
        End Structure

        Public Structure StructMapQuestion
            ''' <summary>
            ''' Index of the question's first entry in Answers, -1 when it has none.
            ''' </summary>
            Public AnswerX As Integer
            Public ParX As Integer
            Public Nans As Integer
            Public Points As Integer
        End Structure
    End Structure

    Public Structure StructQuesMapAnswerJBQ
        Public AnswerEdited As String
    End Structure

    ''' <summary>
    ''' QuesTagInfosFromQd sets Type to 0 for a tag from AutoTags and 1 for one from Tags. Count is
    ''' how often the tag was seen, and Min and Max both start at -1.
    ''' </summary>
    Public Structure StructQuesTagInfo
        Public Count As Integer
        Public Max As Integer
        Public Min As Integer
        Public Type As Integer
        Public Text As String
    End Structure

    ''' <summary>
    ''' A row of the Coverage table.
    ''' </summary>
    Public Structure StructQuesCoverage
        Public Key As Integer
        Public NewVerses As Integer
        Public QuizHigh As Integer
        Public QuizLow As Integer
        Public RefxHigh As Integer
        Public RefxLow As Integer
    End Structure

    ''' <summary>
    ''' A row of the Segs table of QuesFileSegs.
    ''' </summary>
    Public Structure StructQuesSeg
        Public Key As Integer
        Public Guid As Guid
        Public Source As EnumQuesSegsSource
        Public Location As ModSt.StructLocation
        Public WordxKey As Integer
        Public Keywordx As Integer
        ''' <summary>
        ''' QuesSegsDbLoad fills this through QuesSegsListidsGet, so after a load it is an empty
        ''' list rather than Nothing when the row has no codes.
        ''' </summary>
        Public Listids As List(Of ModSt.EnumListid)
        Public Answer As String
        Public Question As String
        Public QuestionRaw As String
        Public UsedCount As Integer
        ''' <summary>
        ''' QuesSegsDbLoad gives each seg its own value from RandomGet when it is read. The Random,
        ''' WlenRandom and Used orders of IComparerSortQuesSeg use it to shuffle segs or to break
        ''' ties at random.
        ''' </summary>
        Public Random As Integer
    End Structure

    ''' <summary>
    ''' A set's heading (SetInfo table) with its question count and error levels.
    ''' </summary>
    Public Structure StructQuesSetInfo
        Public Key As Integer
        Public Count As Integer
        Public Author As String
        Public Code As String
        Public Heading As String
        Public Subheading As String
        Public ErrorLevel As EnumQuesErrorLevel
        Public ErrorLevelDistribution As EnumQuesErrorLevel
    End Structure

    Public Structure StructQuesAnswer
        ''' <summary>
        ''' IComparerSortAnswer orders answers by this value, then by Refx, then by Text, which
        ''' gives a shuffled order.
        ''' </summary>
        Public Random As Integer
        Public Refx As Integer
        Public Text As String
    End Structure

    Public Structure StructQuesCount
        ''' <summary>
        ''' IComparerSortQuesCount puts higher counts first and breaks ties by Question.
        ''' </summary>
        Public Count As Integer
        Public Question As String
    End Structure

    ''' <summary>
    ''' The questions of one set, as QuizlikeFromQds groups them.
    ''' </summary>
    Public Structure StructQuizlike
        Public Setx As Integer
        Public Qds As List(Of StructQuesQd)
    End Structure

    Public Structure StructFilters
        Public WorkXanswerzx As Integer
    End Structure

#End Region

#Region "Enumerations"

    ''' <summary>
    ''' Kinds that UPC files take over from other organizations; the values are those organizations'
    ''' EnumOrgcodex values, so they cannot clash with the UPC kinds 0 to 5.
    ''' </summary>
    Public Enum EnumQues
        PH = 13
        AACS = 21
        FMQ = 30
    End Enum

    Public Enum EnumQuesAutoTags
        QUOTE
        ESSENCE
    End Enum

    Public Enum EnumQuesType
        None
        ChapterId
        AuthorId
    End Enum

    Public Enum EnumWorkXanswerz
        None
        AnswerOnly
        WorkOnly
    End Enum

    Public Enum EnumQuesZone
        Question
        Answer
        CommentLeft
        CommentAnswer
    End Enum

    Public Enum EnumQuesCategoryCMA
        CR
        CRMA
        CVR
        CVRMA
        F2V
        FT
        FTN
        FTV
        MA
        Q
        Q2V
        SIT
    End Enum

    ''' <summary>
    ''' The first letter is the kind's code (QuesKindToCode, image KindBQF_&lt;letter&gt;); the text
    ''' after the underscore is its title.
    ''' </summary>
    Public Enum EnumQuesKindBQF
        O_Who
        T_What
        N_When
        R_Where
        Y_Why
        H_How
        Q_Quote
    End Enum

    Public Enum EnumQuesKindFM
        B_Basic
        Q_Quote_Reference
        C_Completion
        R_Reference
    End Enum

    ''' <summary>
    ''' The code is the text before the first underscore.
    ''' </summary>
    Public Enum EnumQuesKindNZ
        G_General
        Q_Quote
        R_Reference
        V_Finish_Verse
        X_Finish_Verse_Reference
        BC_Book_Chapter
        A_Application
        S_Situation
    End Enum

    Public Enum EnumQuesKindUPCI
        Direct
        Quotation
        Completion
        Twopart
        Multiple
        Locate
    End Enum

    ''' <summary>
    ''' The order sets precedence in QuesCategoryFromArg, and Places To Foods is the range of
    ''' categories that a NOT in the question rules out.
    ''' </summary>
    Public Enum EnumQuesCategoryBBX
        None
        BackToBack
        OnceUsed
        TwiceUsed
        People
        Places
        Nationalities
        BodyParts
        Animals
        Foods
        Colors
        Alliteration
        Numbers
        Possessives
        AndOrPairs
        BeginWith
        EndWith
        Contain
        WordWithinWord
        WordsOneLetterDifferent
        Anagrams
        Acrostic
        AcrosticFinal
        Abc
        ChainLink
        WordLadder
        BuildA
        PutTogether
        PutTogetherCommonPhrase
        PutTogetherNonsensePhrase
        Verse
        AllWords
        WordInChapters
        PhraseInChapters
        Mystery
    End Enum

    ''' <summary>
    ''' Toss-up or bonus; -1 stands for both.
    ''' </summary>
    Public Enum EnumQuesTubo
        Tossup
        Bonus
    End Enum

    ''' <summary>
    ''' Values 0 to 6 follow QuesKindTitle (Seg is the test segment, kind 0; BoContext is the study
    ''' question, kind 2).
    ''' </summary>
    Public Enum EnumQuesKindBBX
        Seg
        Jeopardy
        BoContext
        BoMemoryVerse
        BoCategory
        BoConcordance
        BoChapterId
        BoLocateTheVerse
        BoOddOneOut
        Name_Phrase
        Sequence
        Toss
        Bonus
        DaringQuote
        DaringX1Book
        DaringX1Chapter
        FCV
        ID
    End Enum

    Public Enum EnumQuesKind
        SquizRefx
        SquizQuote
        SquizQuoteBook
        SquizAccident
        SquizRefxGap
    End Enum

    Public Enum EnumQuesKindAAC
        Frq = 20
        Vig = 21
    End Enum

    Public Enum EnumQuesKindAACS
        G_General
        F_Finish
        E_Essence
        P_Paraphrase
        K_Quote_Keyword
        Q_Quote_Reference
        R_Reference
    End Enum

    Public Enum EnumQuesKindAG
        Basic
        Quotation
        QuotationCompletion
        Essence
        EssenceCompletion
    End Enum

    Public Enum EnumQuesKindBBC
        None
        Casino
        Pondering
        Brock
    End Enum

    Public Enum EnumQuesKindCMA
        I_Interrogative
        M_Multiple_Answer
        R_Reference
        Q_Quote
        F_Finish
        S_Situation
    End Enum

    ''' <summary>
    ''' PH uses the AG kinds; None is the "no kind" passed as -1.
    ''' </summary>
    Public Enum EnumQuesKindPH
        None = -1
    End Enum

    ''' <summary>
    ''' ModdCheck and ModdsAddRemove store and look up these members by their ToString names.
    ''' Renaming a member would stop existing Modds text from matching it.
    ''' </summary>
    Public Enum EnumQuesModd
        AG_Statement
        AG_Scripture
        AG_ChapterAnalysis
        AG_Application
        AG_MultiQ
        AG_MultiA
        AG_Complete
        BBX_2Part
        BBX_2Answer
        BBX_3Answer
        BBX_Quotation
        FM_M
        FM_S
        UPCI_CrossReference
    End Enum

    ''' <summary>
    ''' Values are the points themselves.
    ''' </summary>
    Public Enum EnumQuesPointsBBX
        X20 = 20
        X25 = 25
        X30 = 30
        X35 = 35
        X40 = 40
    End Enum

    ''' <summary>
    ''' Values are the zero-based levels stored in QuesPoints (level n is worth (n + 1) * 10).
    ''' </summary>
    Public Enum EnumQuesPointsAG
        X10
        X20
        X30
    End Enum

    Public Enum EnumQuesParts
        None
        OnePart
        TwoPart
    End Enum

    Public Enum EnumQuesOutput
        Clipboard
        Rtf
        Txt
    End Enum

    Public Enum EnumQuesErrorLevel
        None
        Low
        Medium
        High
    End Enum

    Public Enum EnumQuesListAction
        View
    End Enum

    Public Enum EnumQuesSegs
        None
        Jeopardy
    End Enum

    Public Enum EnumQuesSegsSource
        None
    End Enum

    Public Enum EnumQuestionCategory
        None
        CommonPhrase
        NonsensePhrase
    End Enum

#End Region

#Region "Comparers"

    ''' <summary>
    ''' QuesSegsSortFromList passes an array of segs to Array.Sort with this comparer, then writes
    ''' the sorted items back into the caller's list.
    ''' </summary>
    Friend Class IComparerSortQuesSeg
        Implements IComparer

        ''' <summary>
        ''' Set once by the constructor. It picks which branch of Compare is used for every pair.
        ''' </summary>
        Private SortOrder As EnumSortOrder
        Public Sub New(InSortOrder As EnumSortOrder)
            Me.SortOrder = InSortOrder
        End Sub

        ''' <summary>
        ''' Both arguments must be boxed StructQuesSeg values, or CType throws. Each order compares
        ''' one key and uses a second key only to break ties. A pair equal on both keys, or an order
        ''' with no case here, reaches the end of the function and returns the Integer default 0, so
        ''' those items are treated as equal.
        ''' </summary>
        Private Function Compare(ByVal InX As Object, ByVal InY As Object) As Integer Implements IComparer.Compare

            Dim X As StructQuesSeg = CType(InX, StructQuesSeg)
            Dim Y As StructQuesSeg = CType(InY, StructQuesSeg)

            ' Because TestReversed is True, each test "TestReversed = (a <> b)" is simply "a <>
            ' b". Each branch is therefore taken only when that key differs.
            Dim TestReversed As Boolean = True
            Select Case SortOrder
                ' Text order puts segs by Refx, then by word position Wpos.
                Case EnumSortOrder.Chrono
                    If TestReversed = (X.Location.Refx <> Y.Location.Refx) Then
                        Return X.Location.Refx.CompareTo(Y.Location.Refx)
                    ElseIf TestReversed = (X.Location.Wpos <> Y.Location.Wpos) Then
                        Return X.Location.Wpos.CompareTo(Y.Location.Wpos)
                    End If
                Case EnumSortOrder.Random
                    If TestReversed = (X.Random <> Y.Random) Then
                        Return X.Random.CompareTo(Y.Random)
                    ElseIf TestReversed = (X.Key <> Y.Key) Then
                        Return X.Key.CompareTo(Y.Key)
                    End If
                ' Shorter Wlen comes first, and segs of one length are shuffled by Random.
                Case EnumSortOrder.WlenRandom
                    If TestReversed = (X.Location.Wlen <> Y.Location.Wlen) Then
                        Return X.Location.Wlen.CompareTo(Y.Location.Wlen)
                    ElseIf TestReversed = (X.Random <> Y.Random) Then
                        Return X.Random.CompareTo(Y.Random)
                    End If
                ' Least-used segs come first, with random order among equal counts.
                Case EnumSortOrder.Used
                    If TestReversed = (X.UsedCount <> Y.UsedCount) Then
                        Return X.UsedCount.CompareTo(Y.UsedCount)
                    ElseIf TestReversed = (X.Random <> Y.Random) Then
                        Return X.Random.CompareTo(Y.Random)
                    End If
            End Select

        End Function

    End Class

    Partial Friend Class IComparerSortQuesQd

        ''' <summary>
        ''' Each order ends on the key, so no two questions of one file compare equal. Alpha
        ''' ignores case; Length puts the shortest answer first.
        ''' </summary>
        Private Function Compare(ByVal InX As Object, ByVal InY As Object) As Integer Implements IComparer.Compare

            Dim X As StructQuesQd = CType(InX, StructQuesQd)
            Dim Y As StructQuesQd = CType(InY, StructQuesQd)

            Dim TestReversed As Boolean = True
            Select Case SortOrder
                ' The first key is RefxLow. A question starting at 5 comes before one starting at
                ' 7 whatever their RefxHigh values are, and RefxHigh decides only when RefxLow is
                ' equal.
                Case EnumSortOrder.Chrono
                    If TestReversed = (X.RefxLow <> Y.RefxLow) Then
                        Return X.RefxLow.CompareTo(Y.RefxLow)
                    ElseIf TestReversed = (X.RefxHigh <> Y.RefxHigh) Then
                        Return X.RefxHigh.CompareTo(Y.RefxHigh)
                    End If
                ' Set first, then Nbr within the set.
                Case EnumSortOrder.SetNbr
                    If TestReversed = (X.Setx <> Y.Setx) Then
                        Return X.Setx.CompareTo(Y.Setx)
                    ElseIf TestReversed = (X.Nbr <> Y.Nbr) Then
                        Return X.Nbr.CompareTo(Y.Nbr)
                    End If
                ' Three keys apply in turn: Kind, then Category, then RefxLow.
                Case EnumSortOrder.Kind
                    If TestReversed = (X.Kind <> Y.Kind) Then
                        Return X.Kind.CompareTo(Y.Kind)
                    ElseIf TestReversed = (X.Category <> Y.Category) Then
                        Return X.Category.CompareTo(Y.Category)
                    ElseIf TestReversed = (X.RefxLow <> Y.RefxLow) Then
                        Return X.RefxLow.CompareTo(Y.RefxLow)
                    End If
                Case EnumSortOrder.Alpha
                    ' String.Compare sorts a Nothing Question before any text.
                    Dim Result As Integer = String.Compare(X.Question, Y.Question, StringComparison.OrdinalIgnoreCase)
                    If Result <> 0 Then Return Result
                Case EnumSortOrder.Length
                    ' An Answer of Nothing counts as length 0, so it sorts before any non-empty
                    ' answer.
                    Dim XLength As Integer = If(X.Answer, "").Length
                    Dim YLength As Integer = If(Y.Answer, "").Length
                    If XLength <> YLength Then Return XLength.CompareTo(YLength)
            End Select
            ' Reached whenever the keys above are equal, and also for any order without a case
            ' here, such as Random. Those orders therefore sort by Key alone.
            Return X.Key.CompareTo(Y.Key)

        End Function

    End Class

#End Region

End Module
