' Parses a question record's header, and sometimes its question text, into kind, category, points,
' part counts and flags, using rules chosen per Orgcodex. QuesParse dispatches to QuesParse_BBX,
' _AG, _UPCI or _AACS. Each takes the StructQuesQd, fills fields and returns the updated record,
' which the caller must keep. The AG and BBX paths call their header-parse routine last, after
' kind and points are set. The point-limit helpers read the global ModInfo.Orgcodex rather than
' taking it as a parameter.
Option Explicit On

Imports System.ComponentModel
Imports System.Data.SQLite
Imports QuizPro.ModCommon

Partial Module ModQues
''' <summary>
''' QuesParse_BBX compares this phrase upper-cased, so it matches questions that start with it in
''' any letter case.
''' </summary>
Public Const QuesPhraseFor5Points As String = "For 5 points each:"

''' <summary>
''' Rewrites number words before "-part" in Qd.Header as digits, so "three-part" becomes "3-Part".
''' It sets Modds flags whose tag appears in the header and derives the question, answer and verse
''' part counts. The question and answer counts default to 1.
''' </summary>
Public Function QuesHeaderParse_AG(Qd As StructQuesQd) As StructQuesQd
    Dim HeaderText As String = (Qd.Header & " ").Trim & " "
    HeaderText = HeaderText.Replace(" -", "-")
    HeaderText = HeaderText.Replace("  ", " ")
    HeaderText = HeaderText.Trim
    Dim Parses() As StructParse
    If Qd.Header <> "" Then
        Parses = ParseText(HeaderText, False, 0, False, "")
        If Parses IsNot Nothing Then
            ' Index 0 of Parses is not examined.
            For ParseIndex = 1 To Parses.GetUpperBound(0)
                If Parses(ParseIndex).Word.ToLower.Contains("-part") Then
                    Dim WordParts() As String = Parses(ParseIndex).Word.Split("-")
                    ' WordParts(0) is the text before the first hyphen, such as "two" in
                    ' "two-part", and EnglishTextToValue converts it to a number.
                    Dim PartCount As Integer = EnglishTextToValue(WordParts(0), True, Nothing)
                    Parses(ParseIndex).Word = PartCount.ToString & "-Part"
                End If
            Next
            Qd.Header = ParsesJoin(Parses, -1, -1, False, False)
        End If
    End If
    ' HeaderText still holds the text from before the digit rewrite, so the number words stay as
    ' words in the part scan below.
    HeaderText = HeaderText.ToUpper
    Qd.Modds = ""
    ' Only Modd members whose names begin with the current Orgcodex plus "_" are tested, for
    ' example AG_Complete when Orgcodex is AG.
    For Each Modd As EnumQuesModd In [Enum].GetValues(GetType(EnumQuesModd))
        If Modd.ToString.StartsWith(ModInfo.Orgcodex.ToString & "_") Then
            If HeaderText.Contains(QuesModdTag(Modd)) Then Qd.ModdsAddRemove(Modd, True)
        End If
    Next
    Dim AnswerTags() As String = {"ANSWER", "CHAPTER ANALYSIS ANSWER"}
    Dim TagPos As Integer = -1
    Do
        ' The trailing space is required, so a "-PART" at the very end of the trimmed header is
        ' not found. Each hit overwrites the count from an earlier hit.
        TagPos = HeaderText.IndexOf("-PART ", TagPos + 1)
        If TagPos >= 0 Then
            Dim WordBefore As String = StringWordBefore(HeaderText, TagPos)
            Dim IsAnswerPart As Boolean = False
            For Each AnswerTag In AnswerTags
                ' When "ANSWER" or "CHAPTER ANALYSIS ANSWER" follows "-PART ", the count goes to
                ' the answer parts instead of the question parts.
                If HeaderText.Substring(TagPos + "-PART ".Length).StartsWith(AnswerTag) Then
                    IsAnswerPart = True
                    Exit For
                End If
            Next
            If IsAnswerPart Then
                ' Val reads leading digits only, so "THREE" gives 0 while "3" gives 3.
                Qd.XPartsA = Val(WordBefore)
            Else
                Qd.XPartsQ = Val(WordBefore)
            End If
        End If
    Loop Until TagPos = -1
    '
    TagPos = HeaderText.IndexOf(QuesModdTag(EnumQuesModd.AG_Complete))
    If TagPos >= 0 Then
        Dim WordBefore As String = StringWordBefore(HeaderText, TagPos - 1)
        Dim AnswerCount As Integer = EnglishTextToValue(WordBefore, True, Nothing)
        Qd.XPartsA = AnswerCount
    End If
    ' A zero count, whether the tag was missing or the word had no digits, becomes 1.
    If Qd.XPartsQ = 0 Then Qd.XPartsQ = 1
    If Qd.XPartsA = 0 Then Qd.XPartsA = 1
    Qd.XPartsV = 0
    Dim VerseTags() As String = {"CONSECUTIVE", "SEPARATE"}
    For Each VerseTag As String In VerseTags
        ' The search runs in the rewritten Qd.Header. The first tag found ends the loop even when
        ' no count is read. For "QUOTE 2 CONSECUTIVE", TextBefore is "QUOTE 2", LastSpace is 5 and
        ' XPartsV becomes 2.
        Dim VerseTagPos As Integer = Qd.Header.ToUpper.IndexOf(VerseTag)
        If VerseTagPos >= 0 Then
            Dim TextBefore As String = Qd.Header.Substring(0, Math.Max(VerseTagPos - 1, 0))
            Dim LastSpace As Integer = TextBefore.LastIndexOf(" ")
            Dim VerseCountText As String = TextBefore.Substring(LastSpace + 1)
            If Val(VerseCountText) > 0 Then Qd.XPartsV = Val(VerseCountText)
            Exit For
        End If
    Next
    '
    Return Qd
End Function
''' <summary>
''' Sets the cross-reference flag, chooses the kind from header phrases, takes the question part
''' count from the number word before "-PART", and sets Points from a prefix tied to
''' QuesJeopardyBonusMax.
''' </summary>
Public Function QuesHeaderParse_UPCI(Qd As StructQuesQd) As StructQuesQd
    ' IndexOf here is case-sensitive, so the tag must match the header's letter case exactly.
    Qd.ModdUPCI_CrossReference = (Qd.Header <> "") AndAlso (Qd.Header.IndexOf(QuesModdTag(EnumQuesModd.UPCI_CrossReference)) >= 0)
    Qd.XPartsQ = 1
    Dim Div As EnumDivision = DivisionFromString(SettingsGlobal(0, EnumSettingsGlobal.Division).Str)
    ' The first true case wins. "QUOTATION COMPLETION" must come before "QUOTATION", and
    ' "TWO-PART" before "-PART", because the later strings also match those headers.
    Select Case True
        Case (Qd.Header <> "") AndAlso (Qd.Header.IndexOf("QUOTATION COMPLETION") >= 0)
            Qd.Kind = EnumQuesKindUPCI.Completion
        Case (Qd.Header <> "") AndAlso (Qd.Header.IndexOf("QUOTATION") >= 0)
            Qd.Kind = EnumQuesKindUPCI.Quotation
        Case (Qd.Header <> "") AndAlso (Qd.Header.IndexOf("TWO-PART") >= 0)
            Qd.Kind = EnumQuesKindUPCI.Twopart
        Case (Qd.Header <> "") AndAlso (Qd.Header.IndexOf("-PART") >= 0)
            Qd.Kind = EnumQuesKindUPCI.Multiple
        ' Locate is chosen only when no header case matched and the division from global settings
        ' is Junior or Beginner.
        Case (Qd.Question <> "") AndAlso Qd.Question.ToUpper.StartsWith("LOCATE THIS VERSE:") And (Div = EnumDivision.UPCJR_Junior Or Div = EnumDivision.UPCJR_Beginner)
            Qd.Kind = EnumQuesKindUPCI.Locate
        Case Else
            Qd.Kind = EnumQuesKindUPCI.Direct
    End Select
    '
    If Qd.Header <> "" Then
        Dim TextWord As String
        Dim TextPart As Integer
        Dim PartPos As Integer = -1
        Do
            ' The last "-PART" occurrence sets XPartsQ.
            PartPos = Qd.Header.IndexOf("-PART", PartPos + 1)
            If PartPos >= 0 Then
                TextWord = StringWordBefore(Qd.Header, PartPos)
                TextPart = EnglishTextToValue(TextWord, True, Nothing)
                Qd.XPartsQ = TextPart
            End If
        Loop Until PartPos = -1
        '
        For V = 0 To 2
            ' Points is the index V whose multiple, (V + 1) × QuesJeopardyBonusMax followed by
            ' "P", starts the header. A later V overwrites an earlier match.
            If Qd.Header.StartsWith(((V + 1) * QuesJeopardyBonusMax).ToString & "P") Then
                Qd.Points = V
            End If
        Next
    End If
    '
    Return Qd
End Function
''' <summary>
''' Maps header keywords to kinds 0 through 3 and reads the part count from the digit just before
''' "-PT".
''' </summary>
Public Function QuesHeaderParse_FM(Qd As StructQuesQd) As StructQuesQd
    Dim HeaderText As String = Qd.Header.ToUpper
    '
    Select Case True
        Case HeaderText.IndexOf("QUOTE") >= 0
            Qd.Kind = 1
        Case HeaderText.IndexOf("X-CH") >= 0
            Qd.Kind = 2
        Case HeaderText.IndexOf("X-BK") >= 0
            Qd.Kind = 3
        Case Else
            Qd.Kind = 0
    End Select
    '
    Dim PartPos As Integer = HeaderText.IndexOf("-PT")
    Dim PartCount As Integer
    If PartPos >= 0 Then
        ' Only one character is read, so "3-PT" gives 3 and "12-PT" gives 2. A non-digit gives 0.
        PartCount = Val(HeaderText.Substring(PartPos - 1, 1))
    Else
        PartCount = 1
    End If
    Qd.XPartsQ = PartCount
    '
    Return Qd
End Function
''' <summary>
''' An empty header, or an Orgcodex that no case handles, returns the record unchanged.
''' </summary>
Public Function QuesParse(Orgcodex As EnumOrgcodex, Qd As StructQuesQd) As StructQuesQd
    Dim Result As StructQuesQd = Qd
    '
    If Qd.Header <> "" Then
        Select Case Orgcodex
            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB
                Result = QuesParse_BBX(Qd)
            Case EnumOrgcodex.AG, EnumOrgcodex.PH
                Result = QuesParse_AG(Qd)
            Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR
                Result = QuesParse_UPCI(Qd)
            Case EnumOrgcodex.AACS
                Result = QuesParse_AACS(Qd)
        End Select
    End If
    '
    Return Result
End Function
''' <summary>
''' Classifies toss-ups and bonuses by header, and bonuses further by the lead-in from QuesMap. Any
''' other header is Jeopardy and returns at once with only Kind set. The header checks are
''' case-sensitive.
''' </summary>
Public Function QuesParse_BBX(Qd As StructQuesQd) As StructQuesQd
    Dim Tubo As EnumQuesTubo = -1
    Dim Kind As EnumQuesKindBBX = -1
    Select Case True
        Case Qd.Header.Contains("TOSS-UP")
            Tubo = EnumQuesTubo.Tossup
        Case Qd.Header.Contains("BONUS")
            Tubo = EnumQuesTubo.Bonus
            Kind = EnumQuesKindBBX.BoContext
        Case Else
            Qd.Kind = EnumQuesKindBBX.Jeopardy
            Kind = EnumQuesKindBBX.Jeopardy
    End Select
    If Kind = EnumQuesKindBBX.Jeopardy Then Return Qd
    '
    Dim Map As StructQuesMap = QuesMap(Qd)
    Qd.Category = 0
    If Qd.Question <> "" Then
        Dim FirstSentence As String = String.Empty
        Dim SentenceEnd As Integer = Qd.Question.IndexOfAny(New Char() {"."c, "?"c, "!"c}, 0)
        If SentenceEnd >= 0 Then FirstSentence = Qd.Question.Substring(0, SentenceEnd).ToUpper
        Select Case Tubo
            ' Toss-ups keep their existing Kind here.
            Case EnumQuesTubo.Tossup
            Case EnumQuesTubo.Bonus
                Select Case True
                    Case Map.Leadin.ToUpper.Contains("FROM THE SECTION")
                        Qd.Kind = EnumQuesKindBBX.BoContext
                    Case Map.Leadin.ToUpper.Contains("MEMORY VERSE")
                        Qd.Kind = EnumQuesKindBBX.BoMemoryVerse
                    Case Map.Leadin.ToUpper.Contains("COMMON PHRASE")
                        Qd.Kind = EnumQuesKindBBX.Name_Phrase
                        Qd.Category = EnumQuestionCategory.CommonPhrase
                    Case Map.Leadin.ToUpper.Contains("NON-SENSE PHRASE") Or Map.Leadin.ToUpper.Contains("NONSENSE PHRASE")
                        Qd.Kind = EnumQuesKindBBX.Name_Phrase
                        Qd.Category = EnumQuestionCategory.NonsensePhrase
                    ' Chapter or book ID lead-ins, and "For 5 points each:" questions that ask
                    ' which chapter(s), become locate-the-verse.
                    Case StringContainsAny(Map.Leadin.ToUpper, {
                                                                  "IN WHICH CHAPTER",
                                                                  "CHAPTER ID",
                                                                  "CHAPTER I.D.",
                                                                  "BOOK ID",
                                                                  "BOOK I.D."}) Or (Qd.Question.ToUpper.StartsWith(QuesPhraseFor5Points.ToUpper) And (Qd.Question.ToUpper.Contains("CHAPTERS WOULD YOU FIND") Or Qd.Question.ToUpper.Contains("CHAPTER WOULD YOU FIND")))
                        Qd.Kind = EnumQuesKindBBX.BoLocateTheVerse
                        Qd.Category = QuesCategoryFromQd(Qd)
                    Case Map.Leadin.ToUpper.Contains("ABOUT THE WORD")
                        Qd.Kind = EnumQuesKindBBX.BoOddOneOut
                    ' As a fallback, a category lookup marks the question as a phrase. When no
                    ' category is found, it becomes a Sequence with no category.
                    Case Else
                        Qd.Kind = EnumQuesKindBBX.Name_Phrase
                        Qd.Category = QuesCategoryFromQd(Qd)
                        If Qd.Category = EnumQuestionCategory.None Then
                            Qd.Kind = EnumQuesKindBBX.Sequence
                            Qd.Category = 0
                        End If
                End Select
        End Select
        '
        Qd.Question = StringReplaceAll(Qd.Question, "----", "--")
        ' Fills a still-empty category from the kind that was just chosen.
        If Qd.Category = EnumQuestionCategory.None Then Qd.Category = QuesKindCategory(Qd)
        '
        Select Case Tubo
            Case EnumQuesTubo.Tossup
                Qd.Parts = EnumQuesParts.OnePart
                ' The " AND, " check is case-sensitive and uses the mapped question text, not
                ' Qd.Question.
                If (Map.Question <> "") AndAlso Map.Question.Contains(" AND, ") Then Qd.Parts = EnumQuesParts.TwoPart
            Case EnumQuesTubo.Bonus
                Qd.Parts = EnumQuesParts.None
        End Select
    End If
    '
    Qd = QuesHeaderParse_BBX(Qd)
    Return Qd
End Function
''' <summary>
''' Reads the question number, points and kind from the header, then runs QuesHeaderParse_AG for the
''' part counts.
''' </summary>
Public Function QuesParse_AG(Qd As StructQuesQd) As StructQuesQd
    Qd.Header = (Qd.Header & " ").Trim & " "
    Dim TagPos As Integer = Qd.Header.ToUpper.IndexOf("NUMBER ")
    If TagPos >= 0 Then
        ' Val stops at the first non-digit, so "Number 12 ..." gives 12. A zero keeps the existing
        ' Nbr.
        Dim HeaderNbr As Integer = Val(Qd.Header.Substring(TagPos + "NUMBER ".Length))
        If HeaderNbr > 0 Then Qd.Nbr = HeaderNbr
    End If
    '
    For Each Points As EnumQuesPointsAG In [Enum].GetValues(GetType(EnumQuesPointsAG))
        ' Each points member's name, without its first character, plus " POINTS" is searched. The
        ' first match in enum order wins and cuts the header to start there, so earlier text is
        ' dropped from the kind and part matching.
        TagPos = Qd.Header.ToUpper.IndexOf(Points.ToString.Substring(1) & " POINTS")
        If TagPos >= 0 Then
            Qd.Points = Points
            Qd.Header = Qd.Header.Substring(TagPos)
            Exit For
        End If
    Next
    '
    Qd.Kind = 0
    ' Kind is the first member, in enum order, whose title plus " QUESTION" appears in the header.
    ' Otherwise it stays 0.
    For Each Kind As EnumQuesKindAG In [Enum].GetValues(GetType(EnumQuesKindAG))
        Dim KindTitle As String = QuesKindTitle(Kind).ToUpper
        If Qd.Header.ToUpper.Contains(KindTitle & " QUESTION") Then
            Qd.Kind = Kind
            Exit For
        End If
    Next
    '
    Qd = QuesHeaderParse_AG(Qd)
    '
    Return Qd
End Function
Public Function QuesParse_UPCI(Qd As StructQuesQd) As StructQuesQd
    Qd = QuesHeaderParse_UPCI(Qd)
    Return Qd
End Function
Public Function QuesParse_AACS(Qd As StructQuesQd) As StructQuesQd
    For Each Kind As EnumQuesKindAACS In [Enum].GetValues(GetType(EnumQuesKindAACS))
        ' The header must equal a kind's code exactly. With no match, Kind is left as it was.
        If Qd.Header = QuesKindToCode(Kind) Then
            Qd.Kind = Kind
            Exit For
        End If
    Next
    Return Qd
End Function
''' <summary>
''' The default is 8. BBT memory-verse questions get X40, and all BBB kinds get 6. The global
''' Orgcodex decides which applies.
''' </summary>
Public Function QuesPointsSegsMaxAllowed(Kind As EnumQuesKindBBX) As EnumQuesPointsBBX
    QuesPointsSegsMaxAllowed = 8
    Select Case ModInfo.Orgcodex
        Case EnumOrgcodex.BBT
            Select Case Kind
                Case EnumQuesKindBBX.BoMemoryVerse
                    QuesPointsSegsMaxAllowed = EnumQuesPointsBBX.X40
                Case Else
            End Select
        Case EnumOrgcodex.BBB
            QuesPointsSegsMaxAllowed = 6
        Case Else
    End Select
End Function
Public Function QuesPointsMaxAllowed() As EnumQuesPointsBBX
    ' X40 applies unless the global Orgcodex is BBB, which gets X30.
    QuesPointsMaxAllowed = EnumQuesPointsBBX.X40
    Select Case True
        Case ModInfo.Orgcodex = EnumOrgcodex.BBB
            QuesPointsMaxAllowed = EnumQuesPointsBBX.X30
        Case Else
    End Select
End Function
Public Function QuesPointsGet(Qd As StructQuesQd, Map As StructQuesMap) As EnumQuesPointsBBX
    ' Sums Points × Nans over every Map.Questions entry, index 0 included. For example, entries
    ' 10×1 and 5×2 give 20.
    Dim N As Integer = Map.Questions.GetUpperBound(0)
    For M = 0 To N
        QuesPointsGet += (Map.Questions(M).Points * Map.Questions(M).Nans)
    Next
End Function
End Module
