Option Explicit On

Imports System.ComponentModel
Imports System.Data.SQLite
Imports QuizPro.ModCommon

Partial Module ModQues
Public Const QuesPhraseFor5Points As String = "For 5 points each:"

Public Function QuesHeaderParse_AG(Qd As StructQuesQd) As StructQuesQd
    Dim Ts As String = (Qd.Header & " ").Trim & " "
    Ts = Ts.Replace(" -", "-")
    Ts = Ts.Replace("  ", " ")
    Ts = Ts.Trim
    Dim Pas() As StructParse
    If Qd.Header <> "" Then
        Pas = ParseText(Ts, False, 0, False, "")
        If Pas IsNot Nothing Then
            For S = 1 To Pas.GetUpperBound(0)
                If Pas(S).Word.ToLower.Contains("-part") Then
                    Dim So() As String = Pas(S).Word.Split("-")
                    ' The word before the hyphen is converted and written back in digits followed
                    ' by "-Part". Only entries after index 0 are checked.
                    Dim Si As Integer = EnglishTextToValue(So(0), True, Nothing)
                    Pas(S).Word = Si.ToString & "-Part"
                End If
            Next
            Qd.Header = ParsesJoin(Pas, -1, -1, False, False)
        End If
    End If
    Ts = Ts.ToUpper
    Qd.Modds = ""
    For Each E As EnumQuesModd In [Enum].GetValues(GetType(EnumQuesModd))
        ' Only modifiers whose enum name starts with the current organization code and an
        ' underscore are tested, so tags of other organizations are ignored.
        If E.ToString.StartsWith(ModInfo.Orgcodex.ToString & "_") Then
            If Ts.Contains(QuesModdTag(E)) Then Qd.ModdsAddRemove(E, True)
        End If
    Next
    Dim Ss() As String = {"ANSWER", "CHAPTER ANALYSIS ANSWER"}
    Dim Sx As Integer = -1
    Do
        Sx = Ts.IndexOf("-PART ", Sx + 1)
        If Sx >= 0 Then
            Dim Sy As String = StringWordBefore(Ts, Sx)
            Dim Sz As Boolean = False
            For Each Sa In Ss
                ' A -PART followed by ANSWER or CHAPTER ANALYSIS ANSWER counts answer parts, and
                ' any other -PART counts question parts. A later occurrence overwrites an earlier
                ' one.
                If Ts.Substring(Sx + "-PART ".Length).StartsWith(Sa) Then
                    Sz = True
                    Exit For
                End If
            Next
            If Sz Then
                Qd.XPartsA = Val(Sy)
            Else
                Qd.XPartsQ = Val(Sy)
            End If
        End If
    Loop Until Sx = -1
    '
    Sx = Ts.IndexOf(QuesModdTag(EnumQuesModd.AG_Complete))
    If Sx >= 0 Then
        Dim Sy As String = StringWordBefore(Ts, Sx - 1)
        Dim Si As Integer = EnglishTextToValue(Sy, True, Nothing)
        ' This runs after the -PART loop, so a count before the complete tag overrides any
        ' answer-part count found there.
        Qd.XPartsA = Si
    End If
    ' A count that is still 0 here, because no -PART was found or Val read the word as 0, defaults
    ' to one part.
    If Qd.XPartsQ = 0 Then Qd.XPartsQ = 1
    If Qd.XPartsA = 0 Then Qd.XPartsA = 1
    ' Stays 0 when neither keyword appears or no positive number precedes it.
    Qd.XPartsV = 0
    Dim Sw() As String = {"CONSECUTIVE", "SEPARATE"}
    For Each Sv As String In Sw
        Dim Nc As Integer = Qd.Header.ToUpper.IndexOf(Sv)
        If Nc >= 0 Then
            ' Takes the word before the keyword; for example, "3 CONSECUTIVE" gives 3. Only the
            ' first keyword found is used, CONSECUTIVE before SEPARATE, even when no number
            ' precedes it.
            Dim Sd As String = Qd.Header.Substring(0, Math.Max(Nc - 1, 0))
            Dim Ly As Integer = Sd.LastIndexOf(" ")
            Dim Sn As String = Sd.Substring(Ly + 1)
            If Val(Sn) > 0 Then Qd.XPartsV = Val(Sn)
            Exit For
        End If
    Next
    '
    Return Qd
End Function
Public Function QuesHeaderParse_UPCI(Qd As StructQuesQd) As StructQuesQd
    Qd.ModdUPCI_CrossReference = (Qd.Header <> "") AndAlso (Qd.Header.IndexOf(QuesModdTag(EnumQuesModd.UPCI_CrossReference)) >= 0)
    Qd.XPartsQ = 1
    Dim Div As EnumDivision = DivisionFromString(SettingsGlobal(0, 0).Str)
    Select Case True
        ' QUOTATION COMPLETION must be tested before QUOTATION, and TWO-PART before -PART, because
        ' the shorter text is found inside the longer one. These matches are case-sensitive.
        Case (Qd.Header <> "") AndAlso (Qd.Header.IndexOf("QUOTATION COMPLETION") >= 0)
            Qd.Kind = 2
        Case (Qd.Header <> "") AndAlso (Qd.Header.IndexOf("QUOTATION") >= 0)
            Qd.Kind = 1
        Case (Qd.Header <> "") AndAlso (Qd.Header.IndexOf("TWO-PART") >= 0)
            Qd.Kind = 3
        Case (Qd.Header <> "") AndAlso (Qd.Header.IndexOf("-PART") >= 0)
            Qd.Kind = 4
        ' A locate-verse question is recognised only in the Junior and Beginner divisions, and
        ' only when no header rule above matched.
        Case (Qd.Question <> "") AndAlso Qd.Question.ToUpper.StartsWith("LOCATE THIS VERSE:") And (Div = EnumDivision.UPCJR_Junior Or Div = EnumDivision.UPCJR_Beginner)
            Qd.Kind = 5
        Case Else
            Qd.Kind = 0
    End Select
    '
    If Qd.Header <> "" Then
        Dim TextWord As String
        Dim TextPart As Integer
        Dim Sx As Integer = -1
        Do
            Sx = Qd.Header.IndexOf("-PART", Sx + 1)
            If Sx >= 0 Then
                TextWord = StringWordBefore(Qd.Header, Sx)
                TextPart = EnglishTextToValue(TextWord, True, Nothing)
                Qd.XPartsQ = TextPart
            End If
        Loop Until Sx = -1
        '
        For V = 0 To 2
            ' Headers starting with 10P, 20P or 30P give Points 0, 1 or 2; for example, V = 1
            ' builds "20P". If nothing matches, Points keeps its value.
            If Qd.Header.StartsWith(((V + 1) * QuesJeopardyBonusMax).ToString & "P") Then
                Qd.Points = V
            End If
        Next
    End If
    '
    Return Qd
End Function
Public Function QuesHeaderParse_FM(Qd As StructQuesQd) As StructQuesQd
    Dim Ts As String = Qd.Header.ToUpper
    '
    Select Case True
        Case Ts.IndexOf("QUOTE") >= 0
            Qd.Kind = 1
        Case Ts.IndexOf("X-CH") >= 0
            Qd.Kind = 2
        Case Ts.IndexOf("X-BK") >= 0
            Qd.Kind = 3
        Case Else
            Qd.Kind = 0
    End Select
    '
    Dim Ge As Integer = Ts.IndexOf("-PT")
    Dim Xc As Integer
    If Ge >= 0 Then
        ' Reads only the one character before -PT; for example, "3-PT" gives 3. A header without
        ' -PT means one part.
        Xc = Val(Ts.Substring(Ge - 1, 1))
    Else
        Xc = 1
    End If
    Qd.XPartsQ = Xc
    '
    Return Qd
End Function
Public Function QuesParse(TempOrgcodex As EnumOrgcodex, Qd As StructQuesQd) As StructQuesQd
    Dim Td As StructQuesQd = Qd
    '
    If Qd.Header <> "" Then
        Select Case TempOrgcodex
            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB
                Td = QuesParse_BBX(Qd)
            Case EnumOrgcodex.AG, EnumOrgcodex.PH
                Td = QuesParse_AG(Qd)
            Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR
                Td = QuesParse_UPCI(Qd)
            Case EnumOrgcodex.AACS
                Td = QuesParse_AACS(Qd)
        End Select
    End If
    '
    Return Td
End Function
Public Function QuesParse_BBX(Qd As StructQuesQd) As StructQuesQd
    Dim Bh As EnumQuesTubo = -1
    Dim Kx As EnumQuesKindBBX = -1
    Select Case True
        Case Qd.Header.Contains("TOSS-UP")
            Bh = EnumQuesTubo.Tossup
        Case Qd.Header.Contains("BONUS")
            Bh = EnumQuesTubo.Bonus
            Kx = EnumQuesKindBBX.BoContext
        Case Else
            Qd.Kind = EnumQuesKindBBX.Jeopardy
            Kx = EnumQuesKindBBX.Jeopardy
    End Select
    If Kx = EnumQuesKindBBX.Jeopardy Then Return Qd
    '
    Dim Qm As StructQuesMap = QuesMap(Qd)
    Qd.Category = 0
    If Qd.Question <> "" Then
        Dim Ts As String = String.Empty
        Dim Sx As Integer = Qd.Question.IndexOfAny(New Char() {"."c, "?"c, "!"c}, 0)
        If Sx >= 0 Then Ts = Qd.Question.Substring(0, Sx).ToUpper
        Select Case Bh
            Case EnumQuesTubo.Tossup
            Case EnumQuesTubo.Bonus
                Select Case True
                    Case Qm.Leadin.ToUpper.Contains("FROM THE SECTION")
                        Qd.Kind = EnumQuesKindBBX.BoContext
                    Case Qm.Leadin.ToUpper.Contains("MEMORY VERSE")
                        Qd.Kind = EnumQuesKindBBX.BoMemoryVerse
                    Case Qm.Leadin.ToUpper.Contains("COMMON PHRASE")
                        Qd.Kind = EnumQuesKindBBX.Name_Phrase
                        Qd.Category = EnumQuestionCategory.CommonPhrase
                    Case Qm.Leadin.ToUpper.Contains("NON-SENSE PHRASE") Or Qm.Leadin.ToUpper.Contains("NONSENSE PHRASE")
                        Qd.Kind = EnumQuesKindBBX.Name_Phrase
                        Qd.Category = EnumQuestionCategory.NonsensePhrase
                    ' The first lead-in phrase that matches decides the kind. A question that
                    ' opens with the 5-point phrase and asks which chapter also counts as chapter
                    ' location.
                    Case StringContainsAny(Qm.Leadin.ToUpper, {
                                                                  "IN WHICH CHAPTER",
                                                                  "CHAPTER ID",
                                                                  "CHAPTER I.D.",
                                                                  "BOOK ID",
                                                                  "BOOK I.D."}) Or (Qd.Question.ToUpper.StartsWith(QuesPhraseFor5Points.ToUpper) And (Qd.Question.ToUpper.Contains("CHAPTERS WOULD YOU FIND") Or Qd.Question.ToUpper.Contains("CHAPTER WOULD YOU FIND")))
                        Qd.Kind = EnumQuesKindBBX.BoLocateTheVerse
                        Qd.Category = QuesCategoryFromQd(Qd)
                    Case Qm.Leadin.ToUpper.Contains("ABOUT THE WORD")
                        Qd.Kind = EnumQuesKindBBX.BoOddOneOut
                    Case Else
                        Qd.Kind = EnumQuesKindBBX.Name_Phrase
                        Qd.Category = QuesCategoryFromQd(Qd)
                        ' When no category can be derived, the bonus becomes a sequence question
                        ' with category 0.
                        If Qd.Category = EnumQuestionCategory.None Then
                            Qd.Kind = EnumQuesKindBBX.Sequence
                            Qd.Category = 0
                        End If
                End Select
        End Select
        '
        Qd.Question = StringReplaceAll(Qd.Question, "----", "--")
        ' Fills the category only when the lead-in rules left it empty.
        If Qd.Category = EnumQuestionCategory.None Then Qd.Category = QuesKindCategory(Qd)
        '
        Select Case Bh
            Case EnumQuesTubo.Tossup
                Qd.Parts = EnumQuesParts.OnePart
                ' A toss-up is two-part only when its mapped question contains " AND, ", matched
                ' case-sensitively.
                If (Qm.Question <> "") AndAlso Qm.Question.Contains(" AND, ") Then Qd.Parts = EnumQuesParts.TwoPart
            Case EnumQuesTubo.Bonus
                Qd.Parts = EnumQuesParts.None
        End Select
    End If
    '
    Qd = QuesHeaderParse_BBX(Qd)
    Return Qd
End Function
Public Function QuesParse_AG(Qd As StructQuesQd) As StructQuesQd
    ' After this the header is never Nothing and ends in one space.
    Qd.Header = (Qd.Header & " ").Trim & " "
    Dim Sx As Integer = Qd.Header.ToUpper.IndexOf("NUMBER ")
    If Sx >= 0 Then
        ' Val reads the leading digits after "NUMBER "; for example, "NUMBER 12 " gives 12. Zero
        ' or no number keeps the existing Nbr.
        Dim Lq As Integer = Val(Qd.Header.Substring(Sx + "NUMBER ".Length))
        If Lq > 0 Then Qd.Nbr = Lq
    End If
    '
    For Each E As EnumQuesPointsAG In [Enum].GetValues(GetType(EnumQuesPointsAG))
        ' Looks for the enum member name without its first character, followed by " POINTS".
        ' Members are tried in ascending value order, and the first match wins.
        Sx = Qd.Header.ToUpper.IndexOf(E.ToString.Substring(1) & " POINTS")
        If Sx >= 0 Then
            Qd.Points = E
            ' Nbr is read above, before this cut. From here on, only the text from the points
            ' phrase onward is searched for the kind and passed to QuesHeaderParse_AG.
            Qd.Header = Qd.Header.Substring(Sx)
            Exit For
        End If
    Next
    '
    Qd.Kind = 0
    For Each E As EnumQuesKindAG In [Enum].GetValues(GetType(EnumQuesKindAG))
        Dim Ss As String = QuesKindTitle(E).ToUpper
        If Qd.Header.ToUpper.Contains(Ss & " QUESTION") Then
            Qd.Kind = E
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
    For Each E As EnumQuesKindAACS In [Enum].GetValues(GetType(EnumQuesKindAACS))
        ' The code must match exactly, including case; no match leaves Kind unchanged.
        If Qd.Header = QuesKindToCode(E) Then
            Qd.Kind = E
            Exit For
        End If
    Next
    Return Qd
End Function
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
    QuesPointsMaxAllowed = 40
    Select Case True
        Case ModInfo.Orgcodex = EnumOrgcodex.BBB
            QuesPointsMaxAllowed = EnumQuesPointsBBX.X30
        Case Else
    End Select
End Function
Public Function QuesPointsGet(Qd As StructQuesQd, Map As StructQuesMap) As EnumQuesPointsBBX
    Dim N As Integer = Map.Questions.GetUpperBound(0)
    For M = 0 To N
        ' The total is each entry's points times its Nans; for example, 10 x 2 plus 5 x 1 gives
        ' 25.
        QuesPointsGet += (Map.Questions(M).Points * Map.Questions(M).Nans)
    Next
End Function
End Module
