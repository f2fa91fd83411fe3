' Turns question categories into the header phrases that name them, maps categories to and from
' the word-list identifiers in ModSt, and builds or parses a question's header text in the style
' of the current organization code. QuesTagsFromCategory supplies uppercase phrase variants, and
' QuesCategoryTagsCheck searches a text for them. Callers share one ByRef position between
' QuesCategoryTagsCheck calls, so the earliest match wins across categories. QuesHeader and
' QuesHeaderParse switch on the organization code and hand the question data to one builder or
' parser for each organization. Organizations without a case keep the stored Qd.Header text, or
' get the Qd back unchanged.
Imports System.Data.SQLite
Imports System.Net.Mail
Imports System.Text.RegularExpressions
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Partial Module ModQues

    ''' <summary>
    ''' Builds every uppercase phrasing a header might use to name the category, so matching can
    ''' compare against one list. The same category can yield several spellings, such as hyphenated
    ''' and unhyphenated ones.
    ''' </summary>
    Public Function QuesTagsFromCategory(Kind As EnumQuesKindBBX, Category As EnumQuesCategoryBBX) As List(Of String)
        Dim Result As New List(Of String)

        ' Computed once with both trailing flags False and uppercased. Only the cases that reuse
        ' the title read it, and the rest use fixed phrases.
        Dim CategoryTitle As String = QuesCategoryTitle(ModInfo.Orgcodex, Kind, Category, False, False).ToUpper

        Select Case Category
            Case EnumQuesCategoryBBX.None
                Result.AddRange(New String() {"LETTER WORDS"})
            Case EnumQuesCategoryBBX.Numbers
                Result.AddRange(New String() {"NUMBER", "NUMBERS"})
            Case EnumQuesCategoryBBX.People
                Result.AddRange(New String() {"WHO AM I", "A PERSON", "PEOPLE"})
            Case EnumQuesCategoryBBX.Places
                Result.AddRange(New String() {"A PLACE", "PLACES", "PROPER NAMED PLACES"})
            Case EnumQuesCategoryBBX.Nationalities
                Result.AddRange(New String() {"A PROPER NAMED GROUP", "PROPER NAMED GROUPS", "A GROUP", "GROUPS"})
            Case EnumQuesCategoryBBX.BackToBack
                Result.AddRange(New String() {"BACK TO BACK KEYWORDS", "BACK-TO-BACK KEYWORDS", "BACK-TO-BACK-TO-BACK KEYWORDS",
                                              "BACK-TO-BACK ONCE USED WORDS", "BACK-TO-BACK TWICE USED WORDS"})
            Case EnumQuesCategoryBBX.PutTogether, EnumQuesCategoryBBX.PutTogetherCommonPhrase, EnumQuesCategoryBBX.PutTogetherNonsensePhrase
                Result.AddRange(New String() {"PUT THESE WORDS TOGETHER", "PUT THESE TWO WORDS TOGETHER", "PUT THESE THREE WORDS TOGETHER"})
            Case EnumQuesCategoryBBX.WordWithinWord
                ' Replace removes every "S" in the title, not only a plural ending. A title such
                ' as "WORDS WITHIN WORDS" becomes "WORD WITHIN WORD", which is the singular form
                ' the list needs.
                Result.AddRange(New String() {CategoryTitle, CategoryTitle.Replace("S", ""), "WORD WITHIN A WORD", "WORD-WITHIN-A-WORD", "WORD-WITHIN-WORD", "WORDS-WITHIN-WORDS", "WORDS WITHIN A WORD"})
            Case EnumQuesCategoryBBX.WordsOneLetterDifferent
                ' The title is listed again with "THAT" swapped for "WHICH", so both wordings of
                ' the same category are recognized.
                Result.AddRange(New String() {CategoryTitle, CategoryTitle.Replace("THAT", "WHICH"),
                                              "WORDS THAT DIFFER BY 1 LETTER", "WORDS WHICH DIFFER BY 1 LETTER", "WORDS ONE LETTER DIFFERENT", "WORDS 1 LETTER DIFFERENT", "WORDS DIFFERING BY ONE LETTER", "WORDS DIFFERING BY 1 LETTER"})
            Case EnumQuesCategoryBBX.BeginWith
                ' The two calls differ only in the last flag, giving both title variants for this
                ' category before the fixed synonyms are added.
                Result.Add(QuesCategoryTitle(ModInfo.Orgcodex, Kind, Category, True, True).ToUpper)
                Result.Add(QuesCategoryTitle(ModInfo.Orgcodex, Kind, Category, True, False).ToUpper)
                Result.Add("STARTING WITH")
                Result.Add("START WITH")
            Case EnumQuesCategoryBBX.EndWith
                Result.Add(QuesCategoryTitle(ModInfo.Orgcodex, Kind, Category, True, True).ToUpper)
                Result.Add(QuesCategoryTitle(ModInfo.Orgcodex, Kind, Category, True, False).ToUpper)
                Result.Add("ENDING WITH")
                Result.Add("ENDING IN")
            Case EnumQuesCategoryBBX.Contain
                Result.Add(QuesCategoryTitle(ModInfo.Orgcodex, Kind, Category, True, True).ToUpper)
                Result.Add(QuesCategoryTitle(ModInfo.Orgcodex, Kind, Category, True, False).ToUpper)
                Result.Add(" WORDS")
            Case EnumQuesCategoryBBX.Verse, EnumQuesCategoryBBX.Acrostic, EnumQuesCategoryBBX.AcrosticFinal, EnumQuesCategoryBBX.Abc, EnumQuesCategoryBBX.ChainLink, EnumQuesCategoryBBX.WordLadder
                Result.AddRange(New String() {CategoryTitle})
            Case EnumQuesCategoryBBX.OnceUsed, EnumQuesCategoryBBX.TwiceUsed
                Const W1 As String = "WORD"
                Const W2 As String = "WORDS"
                Const K1 As String = "KEYWORD"
                Const K2 As String = "KEYWORDS"

                ' Each form replaces "WORDS" in the title. A title such as "ONCE USED WORDS" gives
                ' "ONCE USED WORD", "ONCE USED WORDS", "ONCE USED KEYWORD" and "ONCE USED
                ' KEYWORDS". A title without "WORDS" yields four identical entries.
                Dim WordForms() As String = {W1, W2, K1, K2}
                For Each WordForm As String In WordForms
                    Result.Add(CategoryTitle.Replace(W2, WordForm))
                Next
            Case EnumQuesCategoryBBX.BuildA
                Result.Add("BUILD-A-BONUS")
            Case EnumQuesCategoryBBX.AllWords
                Result.AddRange(New String() {"ALL OF THE FOLLOWING WORDS", "ALL OF THESE WORDS"})
            Case EnumQuesCategoryBBX.PhraseInChapters
                Result.AddRange(New String() {"THESE PHRASES", "THE FOLLOWING PHRASES"})
            Case EnumQuesCategoryBBX.WordInChapters
                Result.AddRange(New String() {"THESE WORDS", "THE FOLLOWING WORDS"})
            ' Any category without its own case gets the plain title plus the variant with the
            ' last flag True.
            Case Else
                Result.AddRange(New String() {CategoryTitle, QuesCategoryTitle(ModInfo.Orgcodex, Kind, Category, False, True).ToUpper})
        End Select

        Return Result
    End Function

    ''' <summary>
    ''' Returns Category when one of Tags occurs in Arg at or before the earliest tag position
    ''' recorded so far, and returns None otherwise. TagFirstWpos is -1 until a first match is seen,
    ''' and is lowered on each accepted match. Because the test is &lt;=, a later call that matches
    ''' at the same position replaces an earlier category.
    ''' </summary>
    Private Function QuesCategoryTagsCheck(Arg As String, Category As EnumQuesCategoryBBX, Tags() As String, ByRef TagFirstWpos As Integer) As EnumQuesCategoryBBX
        Dim Result As EnumQuesCategoryBBX = EnumQuesCategoryBBX.None

        ' Empty text can hold no tag, so it returns None and leaves TagFirstWpos untouched.
        If Arg = "" Then Return Result
        Dim StartOffset As Integer = 0

        Dim Tagpos As Integer = IndexOfWords(StartOffset, Arg, Tags, "", True, False)
        If Tagpos < 0 Then Return Result

        ' For Contain, the position is still recorded even when the punctuation test below fails.
        ' The category then returns None but still claims that position against later calls.
        If TagFirstWpos = -1 Or Tagpos <= TagFirstWpos Then
            TagFirstWpos = Tagpos
            If Category = EnumQuesCategoryBBX.Contain Then
                ' A Contain header only counts when the text has a leading dash, a "- " sequence,
                ' an apostrophe or a double quote.
                If Arg.StartsWith("-") Or Arg.Contains("- ") Or Arg.Contains("'") Or Arg.Contains("""") Then
                    Result = Category
                End If
            Else
                Result = Category
            End If
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Chooses the word list a question draws on. Concordance questions use the concordance list
    ''' whatever their category. A category not listed below leaves Result at the enum's default
    ''' zero value, while BuildA is set to None explicitly.
    ''' </summary>
    Public Function QuesCategoryListid(Kind As EnumQuesKindBBX, Category As EnumQuesCategoryBBX) As ModSt.EnumListid
        Dim Result As ModSt.EnumListid
        Select Case Kind
            Case EnumQuesKindBBX.BoConcordance
                Result = EnumListid.Concordance
                Return Result
            Case Else
        End Select

        Select Case Category
            Case EnumQuesCategoryBBX.OnceUsed
                Result = EnumListid.Keywords1
            Case EnumQuesCategoryBBX.TwiceUsed
                Result = EnumListid.Keywords2
            Case EnumQuesCategoryBBX.Verse
                Result = EnumListid.Verse
            Case EnumQuesCategoryBBX.Alliteration
                Result = EnumListid.Alliterations
            Case EnumQuesCategoryBBX.BackToBack
                Result = EnumListid.BackToBacks
            Case EnumQuesCategoryBBX.Numbers
                Result = EnumListid.Numbers
            Case EnumQuesCategoryBBX.Possessives
                Result = EnumListid.Possessives
            Case EnumQuesCategoryBBX.People
                Result = EnumListid.ProperPeople
            Case EnumQuesCategoryBBX.Places
                Result = EnumListid.ProperPlaces
            Case EnumQuesCategoryBBX.Nationalities
                Result = EnumListid.ProperGroups
            Case EnumQuesCategoryBBX.BodyParts
                Result = EnumListid.BodyParts
            Case EnumQuesCategoryBBX.Animals
                Result = EnumListid.Animals
            Case EnumQuesCategoryBBX.Foods
                Result = EnumListid.Foods
            Case EnumQuesCategoryBBX.Colors
                Result = EnumListid.Colors
            Case EnumQuesCategoryBBX.BeginWith
                Result = EnumListid.BeginWith
            Case EnumQuesCategoryBBX.EndWith
                Result = EnumListid.EndWith
            Case EnumQuesCategoryBBX.Contain
                Result = EnumListid.Contain
            Case EnumQuesCategoryBBX.WordWithinWord
                Result = EnumListid.WordWithinWord
            Case EnumQuesCategoryBBX.WordsOneLetterDifferent
                Result = EnumListid.WordsOneLetterDifferent
            Case EnumQuesCategoryBBX.Anagrams
                Result = EnumListid.Anagrams
            Case EnumQuesCategoryBBX.PutTogether
                Result = EnumListid.PutTogether
            Case EnumQuesCategoryBBX.PutTogetherCommonPhrase
                Result = EnumListid.PutTogetherCommonPhrase
            Case EnumQuesCategoryBBX.PutTogetherNonsensePhrase
                Result = EnumListid.PutTogetherNonsensePhrase
            Case EnumQuesCategoryBBX.Acrostic
                Result = EnumListid.Acrostic
            Case EnumQuesCategoryBBX.AcrosticFinal
                Result = EnumListid.AcrosticFinal
            Case EnumQuesCategoryBBX.Abc
                Result = EnumListid.Abc
            Case EnumQuesCategoryBBX.ChainLink
                Result = EnumListid.ChainLink
            Case EnumQuesCategoryBBX.WordLadder
                Result = EnumListid.WordLadder
            Case EnumQuesCategoryBBX.BuildA
                Result = EnumListid.None
            Case EnumQuesCategoryBBX.AndOrPairs
                Result = EnumListid.AndOrPairs
        End Select

        Return Result
    End Function

    ''' <summary>
    ''' Gives the keyword-use count of a category: 1 for once-used, 2 for twice-used, and 0 for
    ''' every other category.
    ''' </summary>
    Function QuesCategoryKeyword(Category As EnumQuesCategoryBBX) As Integer
        Dim Result As Integer

        Select Case Category
            Case EnumQuesCategoryBBX.OnceUsed
                Result = 1
            Case EnumQuesCategoryBBX.TwiceUsed
                Result = 2
        End Select

        Return Result
    End Function

    Function QuesCategoryGet(Code As String, Ques As String) As Integer
        Dim Result As Integer = -1

        Return Result
    End Function

    ''' <summary>
    ''' Only the BBT and BBB organizations get a code. It is the member name of the category, or the
    ''' number itself as text when the value is not a defined member. All other organizations get an
    ''' empty string.
    ''' </summary>
    Public Function QuesCategoryCode(Category As Integer) As String
        Dim Result As String = String.Empty

        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB
                Result = CType(Category, EnumQuesCategoryBBX).ToString
            Case Else
        End Select

        Return Result
    End Function

    ''' <summary>
    ''' Starts at -1 rather than None so that an unmapped list id is distinguishable from a real
    ''' None. Verse, PutTogether, PutTogetherNonsensePhrase and WordLadder fall through to -1.
    ''' </summary>
    Public Function QuesCategoryFromListid(Listid As EnumListid) As EnumQuesCategoryBBX
        Dim Result As EnumQuesCategoryBBX = CType(-1, EnumQuesCategoryBBX)

        Select Case Listid
            Case EnumListid.None
                Result = EnumQuesCategoryBBX.None
            Case EnumListid.Keywords1
                Result = EnumQuesCategoryBBX.OnceUsed
            Case EnumListid.Keywords2
                Result = EnumQuesCategoryBBX.TwiceUsed
            Case EnumListid.Numbers
                Result = EnumQuesCategoryBBX.Numbers
            Case EnumListid.Alliterations
                Result = EnumQuesCategoryBBX.Alliteration
            Case EnumListid.BackToBacks
                Result = EnumQuesCategoryBBX.BackToBack
            Case EnumListid.Possessives
                Result = EnumQuesCategoryBBX.Possessives
            Case EnumListid.AndOrPairs
                Result = EnumQuesCategoryBBX.AndOrPairs
            Case EnumListid.ProperPeople
                Result = EnumQuesCategoryBBX.People
            Case EnumListid.ProperPlaces
                Result = EnumQuesCategoryBBX.Places
            Case EnumListid.ProperGroups
                Result = EnumQuesCategoryBBX.Nationalities
            Case EnumListid.BodyParts
                Result = EnumQuesCategoryBBX.BodyParts
            Case EnumListid.Animals
                Result = EnumQuesCategoryBBX.Animals
            Case EnumListid.Foods
                Result = EnumQuesCategoryBBX.Foods
            Case EnumListid.Colors
                Result = EnumQuesCategoryBBX.Colors
            Case EnumListid.Abc
                Result = EnumQuesCategoryBBX.Abc
            Case EnumListid.ChainLink
                Result = EnumQuesCategoryBBX.ChainLink
            Case EnumListid.Acrostic
                Result = EnumQuesCategoryBBX.Acrostic
            Case EnumListid.AcrosticFinal
                Result = EnumQuesCategoryBBX.AcrosticFinal
            Case EnumListid.WordWithinWord
                Result = EnumQuesCategoryBBX.WordWithinWord
            Case EnumListid.WordsOneLetterDifferent
                Result = EnumQuesCategoryBBX.WordsOneLetterDifferent
            Case EnumListid.Anagrams
                Result = EnumQuesCategoryBBX.Anagrams
            Case EnumListid.BeginWith
                Result = EnumQuesCategoryBBX.BeginWith
            Case EnumListid.EndWith
                Result = EnumQuesCategoryBBX.EndWith
            Case EnumListid.Contain
                Result = EnumQuesCategoryBBX.Contain
            Case EnumListid.PutTogetherCommonPhrase
                Result = EnumQuesCategoryBBX.PutTogetherCommonPhrase
            Case EnumListid.Mystery
                Result = EnumQuesCategoryBBX.Mystery
        End Select

        Return Result
    End Function

    ''' <summary>
    ''' Not an exact inverse of QuesCategoryFromListid. Mystery and PutTogetherCommonPhrase map from
    ''' a list id but fall back to None here, as does every category without a case.
    ''' </summary>
    Public Function QuesListidFromCategory(Category As EnumQuesCategoryBBX) As EnumListid
        Dim Result As EnumListid = EnumListid.None

        Select Case Category
            Case EnumQuesCategoryBBX.None
                Result = EnumListid.None
            Case EnumQuesCategoryBBX.OnceUsed
                Result = EnumListid.Keywords1
            Case EnumQuesCategoryBBX.TwiceUsed
                Result = EnumListid.Keywords2
            Case EnumQuesCategoryBBX.Numbers
                Result = EnumListid.Numbers
            Case EnumQuesCategoryBBX.Alliteration
                Result = EnumListid.Alliterations
            Case EnumQuesCategoryBBX.BackToBack
                Result = EnumListid.BackToBacks
            Case EnumQuesCategoryBBX.Possessives
                Result = EnumListid.Possessives
            Case EnumQuesCategoryBBX.AndOrPairs
                Result = EnumListid.AndOrPairs
            Case EnumQuesCategoryBBX.People
                Result = EnumListid.ProperPeople
            Case EnumQuesCategoryBBX.Places
                Result = EnumListid.ProperPlaces
            Case EnumQuesCategoryBBX.Nationalities
                Result = EnumListid.ProperGroups
            Case EnumQuesCategoryBBX.BodyParts
                Result = EnumListid.BodyParts
            Case EnumQuesCategoryBBX.Animals
                Result = EnumListid.Animals
            Case EnumQuesCategoryBBX.Foods
                Result = EnumListid.Foods
            Case EnumQuesCategoryBBX.Colors
                Result = EnumListid.Colors
            Case EnumQuesCategoryBBX.Abc
                Result = EnumListid.Abc
            Case EnumQuesCategoryBBX.ChainLink
                Result = EnumListid.ChainLink
            Case EnumQuesCategoryBBX.Acrostic
                Result = EnumListid.Acrostic
            Case EnumQuesCategoryBBX.AcrosticFinal
                Result = EnumListid.AcrosticFinal
            Case EnumQuesCategoryBBX.WordWithinWord
                Result = EnumListid.WordWithinWord
            Case EnumQuesCategoryBBX.WordsOneLetterDifferent
                Result = EnumListid.WordsOneLetterDifferent
            Case EnumQuesCategoryBBX.Anagrams
                Result = EnumListid.Anagrams
            Case EnumQuesCategoryBBX.BeginWith
                Result = EnumListid.BeginWith
            Case EnumQuesCategoryBBX.EndWith
                Result = EnumListid.EndWith
            Case EnumQuesCategoryBBX.Contain
                Result = EnumListid.Contain
        End Select

        Return Result
    End Function

    ''' <summary>
    ''' Only FM and DB get a notice. The other organizations return an empty string.
    ''' </summary>
    Public Function QuesCopyrightNotice(G As Graphics, X As Integer, Width As Integer) As String
        Dim Result As String = String.Empty

        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.FM, EnumOrgcodex.DB
                ' The ├…┤ codes switch bold, italic and underline on before the prohibition clause
                ' and off after it.
                Const Template As String = "Permission is granted to copy this material for members of the same Church — ├\b1┤├\i1┤├\ul1┤COPYING or REDISTRIBUTION TO OTHERS IS PROHIBITED├\ul0┤├\i0┤├\b0┤"
                ' RtzJustify centers the formatted text across Width, starting at X on the given
                ' Graphics.
                Result = RtzJustify(G, HorizontalAlignment.Center, Template, X, Width, "")
            Case Else

        End Select
        Return Result
    End Function

    ''' <summary>
    ''' BBT, BBB and any organization without a case return the stored Qd.Header unchanged. The
    ''' other organizations rebuild the header from the question fields.
    ''' </summary>
    Public Function QuesHeader(Orgcodex As EnumOrgcodex, Qd As StructQuesQd) As String
        Dim Result As String = String.Empty

        Select Case Orgcodex
            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB
                Result = Qd.Header
            Case EnumOrgcodex.AG, EnumOrgcodex.PH
                Result = QuesHeader_AG(Qd)
            Case EnumOrgcodex.UPCSR, EnumOrgcodex.UPCJR
                Result = QuesHeader_UPCI(Qd)
            Case EnumOrgcodex.AACS
                Result = QuesHeader_AACS(Qd)
            Case EnumOrgcodex.FM
                Result = QuesHeader_FM(Qd)
            Case EnumOrgcodex.CMA
                Result = QuesHeader_CMA(Qd)
            Case Else
                Result = Qd.Header
        End Select
        Return Result
    End Function

    ''' <summary>
    ''' Assembles up to three sentences after a points prefix. The first describes the question
    ''' (statement, parts, scripture, application, kind). The second gives answer instructions. The
    ''' third is a "~From …" source reference.
    ''' </summary>
    Public Function QuesHeader_AG(Qd As StructQuesQd) As String
        Dim Result As String = String.Empty

        '#Source & Application
        If Qd.ModdCheck(EnumQuesModd.AG_Statement) Then Result &= QuesModdTag(EnumQuesModd.AG_Statement).ToLower & " and "

        '2-part
        If Qd.XPartsQ > 1 Then Result &= Qd.XPartsQ.ToString & "-part "
        ' Each selected modifier adds its tag in lowercase, followed by a space, so the pieces
        ' read as one phrase before "question." is appended.
        If Qd.ModdCheck(EnumQuesModd.AG_Scripture) Then Result &= QuesModdTag(EnumQuesModd.AG_Scripture).ToLower & " "
        If Qd.ModdCheck(EnumQuesModd.AG_Application) Then Result &= QuesModdTag(EnumQuesModd.AG_Application).ToLower & " "

        ' Basic kinds add no kind title. Every other kind appends its title.
        Select Case Qd.Kind
            Case EnumQuesKindAG.Basic
            Case Else
                Result &= QuesKindTitle(Qd.Kind) & " "
        End Select
        '#question.
        If Result <> "" Then Result &= "question."

        Dim PartxPartsA As String = String.Empty
        Dim PartxChapterAnalysis As String = String.Empty
        Dim PartxAnswer As String = String.Empty
        Dim PartxComplete As String = String.Empty

        ' Complete replaces both the chapter-analysis and the multi-part wording. An XPartsA of 1
        ' gives "give a complete answer", and 3 gives "give 3 complete" followed by the plural
        ' form StringPlural picks for 3.
        If Qd.ModdCheck(EnumQuesModd.AG_Complete) Then
            If Qd.XPartsA > 1 Then PartxComplete = Qd.XPartsA.ToString Else PartxComplete = "a"
            PartxComplete = "give " & PartxComplete & " complete " & StringPlural(Qd.XPartsA, "answer", "answers")
        Else
            If Qd.ModdCheck(EnumQuesModd.AG_ChapterAnalysis) Then
                PartxChapterAnalysis = QuesModdTag(EnumQuesModd.AG_ChapterAnalysis).ToLower
                PartxAnswer = "answer"
            End If
            If Qd.XPartsA > 1 Then
                PartxPartsA = Qd.XPartsA.ToString & "-part"
                PartxAnswer = "answer"
            End If
        End If
        ' Each piece is prefixed with a space and right-trimmed, so an empty piece adds nothing.
        ' For example, "3-part", "" and "answer" give " 3-part answer".
        Dim PartxAll As String = (" " & PartxPartsA).TrimEnd & (" " & PartxChapterAnalysis).TrimEnd & (" " & PartxAnswer).TrimEnd & (" " & PartxComplete).TrimEnd

        ' The Trim drops the single leading space left by the first non-empty piece before the
        ' sentence is closed.
        If PartxAll <> "" Then PartxAll = PartxAll.Trim & ". "
        '~Book verse ranges~
        Dim RefxSource As String = String.Empty
        ' The source reference is recovered from the existing header text. "From ", a leading "of
        ' " and periods are then stripped, because that wording is added back when PartxSource is
        ' built below.
        Truncate(Qd.Header, "~", RefxSource)
        Truncate(RefxSource, "verses", RefxSource)
        RefxSource = RefxSource.Replace("From ", "").Trim
        If RefxSource.StartsWith("of ") Then RefxSource = RefxSource.Substring(3)
        RefxSource = RefxSource.Replace(".", "")
        RefxSource = RefxSource.Trim

        Dim RefxAll As String = String.Empty

        '4 verses, consecutive verses
        If Qd.RefxLow <> Qd.RefxHigh Then
            Dim Refxs As List(Of Integer) = QuesRefxsGet(Qd.Answer)
            If Refxs.Count > 1 Then
                Dim VerseCount As Integer
                Dim ConsecutiveVersesX As String = String.Empty
                Dim ConsecutiveCount As Integer = QuesConsecutiveCount(Qd.Answer)
                ' A run longer than one verse is described as "consecutive" with the run length as
                ' the count. Otherwise the verses are "separate" and the count is the number of
                ' references. For example, answer references 5, 6 and 7 read "3 consecutive
                ' verses" if QuesConsecutiveCount returns 3.
                If ConsecutiveCount > 1 Then
                    ConsecutiveVersesX = "consecutive"
                    VerseCount = ConsecutiveCount
                Else
                    ConsecutiveVersesX = "separate"
                    VerseCount = Refxs.Count
                End If
                ' ShowVersesFrom controls whether the phrase appears at all, and ShowVersesCount
                ' controls whether the number leads it. The " of " joiner is only added when there
                ' is a source to follow it.
                If Qd.ShowVersesFrom Then
                    If Qd.ShowVersesCount Then RefxAll = VerseCount.ToString & " "
                    RefxAll &= ConsecutiveVersesX & " verses"
                    If RefxSource <> "" Then RefxAll &= " of "
                End If
            End If
        End If

        Dim PartxSource As String = String.Empty
        If RefxSource <> "" Or RefxAll <> "" Then
            PartxSource = "~From " & RefxAll & RefxSource & "."
            ' Moves a period that follows a closing double quote inside the quote.
            PartxSource = PartxSource.Replace(""".", ".""")
        End If

        ' Points are (Points + 1) multiplied by QuesJeopardyBonusMax. The TrimEnd after each
        ' append removes the joining space whenever the appended piece was empty, so no double or
        ' trailing spaces remain.
        Result = (Qd.Points + 1) * QuesJeopardyBonusMax & " points." & " " & StringCase(Result, EnumCase.Sentence)
        Result = Result.TrimEnd
        Result &= " " & StringCase(PartxAll, EnumCase.Sentence)
        Result = Result.TrimEnd
        Result &= " " & PartxSource
        Result = Result.TrimEnd
        Return Result
    End Function

    ''' <summary>
    ''' Produces a parenthesized uppercase tag such as "(QUOTATION QUESTION)". Kinds that are
    ''' neither titled nor multi-part, with no cross reference, give an empty string.
    ''' </summary>
    Public Function QuesHeader_UPCI(Qd As StructQuesQd) As String
        Dim Result As String = String.Empty

        Dim KindTitle As String = String.Empty

        Select Case Qd.Kind
            Case EnumQuesKindUPCI.Quotation, EnumQuesKindUPCI.Completion
                KindTitle = QuesKindTitle(Qd.Kind) & " "
            Case EnumQuesKindUPCI.Twopart, EnumQuesKindUPCI.Multiple
                ' Two-part is fixed at 2 parts and multiple at no fewer than 3. The part count is
                ' written out by NumericToEnglish, so multiple with 4 parts and a cross reference
                ' reads "(" + that word + "-PART CROSS REFERENCE QUESTION)" in uppercase.
                Select Case Qd.Kind
                    Case EnumQuesKindUPCI.Twopart
                        Qd.XPartsQ = 2
                    Case EnumQuesKindUPCI.Multiple
                        If Qd.XPartsQ < 3 Then Qd.XPartsQ = 3
                End Select

                Result = NumericToEnglish(Qd.XPartsQ) & "-part "
        End Select

        Dim CrossReference As String = String.Empty
        If Qd.ModdUPCI_CrossReference Then CrossReference = "cross reference "
        ' Result only holds the part prefix at this point. For kinds other than two-part and
        ' multiple it is still empty.
        Dim Template As String = Result & CrossReference & KindTitle
        If Template <> "" Then Template = "(" & Template & "question)"
        Result = Template.ToUpper

        Return Result
    End Function

    ''' <summary>
    ''' The AACS header is just the kind's code from QuesKindToCode. The function is declared
    ''' without an As clause, so it returns Object.
    ''' </summary>
    Public Function QuesHeader_AACS(Qd As StructQuesQd)
        Return QuesKindToCode(Qd.Kind)
    End Function

    ''' <summary>
    ''' Builds a short tag from an abbreviation for the three daring kinds plus a part count, joined
    ''' by "/". For example, DaringQuote with XPartsQ 2 gives "Quote/2-pt", and a non-daring kind
    ''' with 3 parts gives "3-pt".
    ''' </summary>
    Public Function QuesHeader_FM(Qd As StructQuesQd) As String
        Dim Result As String = String.Empty

        Select Case Qd.Kind
            Case EnumQuesKindBBX.DaringQuote
                Result &= "Quote"
            Case EnumQuesKindBBX.DaringX1Chapter
                Result &= "X-ch"
            Case EnumQuesKindBBX.DaringX1Book
                Result &= "X-bk"
        End Select

        If Qd.XPartsQ > 1 Then
            If Result <> "" Then Result &= "/"
            Result &= Qd.XPartsQ.ToString & "-pt"
        End If
        Return Result
    End Function

    Public Function QuesHeader_CMA(Qd As StructQuesQd) As String
        Dim Result As String = String.Empty

        ' The kind is read as the CMA enum, and its underlying number becomes the header text
        ' through implicit conversion. A kind value of 3 yields "3".
        Dim Kind As EnumQuesKindCMA = Qd.Kind
        Result = CInt(Kind)

        Return Result
    End Function

    ''' <summary>
    ''' Fills question fields from the header text by handing off to the organization's parser. An
    ''' empty header, or an organization without a case, returns Qd as given.
    ''' </summary>
    Public Function QuesHeaderParse(Orgcodex As EnumOrgcodex, Qd As StructQuesQd) As StructQuesQd
        Dim Result As StructQuesQd = Qd

        If Qd.Header = "" Then Return Result

        '#BB
        Select Case Orgcodex
            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB
                Result = QuesHeaderParse_BBX(Qd)
            Case EnumOrgcodex.AG, EnumOrgcodex.PH
                Result = QuesHeaderParse_AG(Qd)
            Case EnumOrgcodex.UPCSR, EnumOrgcodex.UPCJR
                Result = QuesHeaderParse_UPCI(Qd)
            Case EnumOrgcodex.FM
                Result = QuesHeaderParse_FM(Qd)
            Case Else

        End Select

        Return Result

    End Function

    ''' <summary>
    ''' The BBT and BBB branch currently returns the question data unchanged.
    ''' </summary>
    Public Function QuesHeaderParse_BBX(Qd As StructQuesQd) As StructQuesQd
        Return Qd
    End Function

End Module
