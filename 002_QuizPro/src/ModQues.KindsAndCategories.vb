' Maps question kinds, point values, modes and categories to image file names and short codes, and
' infers a question's category from its wording. Each result depends on the shared
' ModInfo.Orgcodex setting, and QuesCategoryList also reads AdminMode. The image-name builders
' call QuesKindToCode, which QuesKindFromCode reverses by walking the kind indexes counted by
' QuesKindLength. Category detection runs from QuesKindCategory to QuesCategoryFromQd, which
' chooses the text to test, and then to QuesCategoryFromArg. That last step tries each category
' from QuesCategoryList in order and stops at the first tag match.
Option Strict On
Option Explicit On

Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports System.ComponentModel


Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls

Partial Module ModQues

    ''' <summary>
    ''' Prefix for the point-value image names built by QuesImagePoints.
    ''' </summary>
    Public Const ColNameQuesPoints As String = "Points"

#Region "Ques Images"

    ''' <summary>
    ''' Builds the kind image name as "Kind" plus a format-specific part plus the png extension. For
    ''' example, BBT with the Jeopardy kind gives "KindBBX_Jeopardy" before the extension, and PH
    ''' shares the AG prefix and enum.
    ''' </summary>
    Public Function QuesImageKind(Kind As Integer) As String

        Dim ImgKind As String = "Kind"

        Select Case ModInfo.Orgcodex

            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB

                Dim vKind As EnumQuesKindBBX = CType(Kind, EnumQuesKindBBX)
                ImgKind &= "BBX" & "_" & vKind.ToString

            Case EnumOrgcodex.AG, EnumOrgcodex.PH

                Dim vKind As EnumQuesKindAG = CType(Kind, EnumQuesKindAG)
                ImgKind &= EnumOrgcodex.AG.ToString & "_" & vKind.ToString

            Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR, EnumOrgcodex.AACS, EnumOrgcodex.BQF, EnumOrgcodex.FM, EnumOrgcodex.CMA, EnumOrgcodex.NAZ
                ' These formats take their suffix from QuesKindToCode. UPCJR and UPCSR therefore
                ' use the full UPCI enum name, NAZ uses the text before the first underscore, and
                ' the rest use one letter.
                ImgKind &= ModInfo.Orgcodex.ToString & "_" & QuesKindToCode(Kind)

        End Select

        ' A format not listed above, such as JBQ, gets the bare "Kind" plus the extension.
        ImgKind &= ExtWithDot(EnumExt.png)

        Return ImgKind

    End Function

    ''' <summary>
    ''' Builds the category image name, starting from the ColNameQuesCategory prefix. For formats
    ''' other than BBT, BBB and CMA, the result is that prefix plus the png extension.
    ''' </summary>
    Public Function QuesImageCategory(Kind As Integer, Category As Integer) As String

        Dim ImgCategory As String = ColNameQuesCategory
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB
                ImgCategory &= "BBX" & "_"
                Dim vKind As String = String.Empty
                ' Only the Jeopardy and Seg kinds put their kind name between "BBX_" and the
                ' category name. Every other kind gives "BBX_" followed directly by the category.
                Select Case Kind
                    Case EnumQuesKindBBX.Jeopardy, EnumQuesKindBBX.Seg
                        vKind = CType(Kind, EnumQuesKindBBX).ToString
                End Select
                Dim vCategory As EnumQuesCategoryBBX = CType(Category, EnumQuesCategoryBBX)
                ImgCategory &= vKind & vCategory.ToString
            Case EnumOrgcodex.CMA
                ' CMA discards the prefix and wraps the full kind image name, which already
                ' carries an extension.
                ImgCategory = ModInfo.Orgcodex.ToString & "_" & QuesImageKind(Kind)
        End Select
        ' The dot test keeps a second extension off names such as the CMA one, which already end
        ' in one.
        If ImgCategory.IndexOf(".") = -1 Then ImgCategory &= ExtWithDot(EnumExt.png)
        Return ImgCategory

    End Function

    ''' <summary>
    ''' Returns a points image name without any file extension, unlike the kind and category
    ''' builders.
    ''' </summary>
    Public Function QuesImagePoints(Points As Integer) As String

        Dim ImgPoints As String = ColNameQuesPoints

        Select Case ModInfo.Orgcodex

            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB

                Dim vPoints As EnumQuesPointsBBX = CType(Points, EnumQuesPointsBBX)
                ImgPoints &= "BBX_" & vPoints.ToString

            ' UPC and JBQ values are read through the AG points enum and get the AG prefix, so
            ' they share the AG images.
            Case EnumOrgcodex.AG, EnumOrgcodex.PH, EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR, EnumOrgcodex.JBQ

                Dim vPoints As EnumQuesPointsAG = CType(Points, EnumQuesPointsAG)
                ImgPoints &= EnumOrgcodex.AG.ToString & "_" & vPoints.ToString

        End Select

        ' For a format not listed above, the result is just "Points".
        Return ImgPoints

    End Function

    ''' <summary>
    ''' Returns a name with no extension, for example "Modd" followed by the enum member name.
    ''' </summary>
    Public Function QuesImageModd(Modd As EnumQuesModd) As String

        Return "Modd" & Modd.ToString

    End Function

    ''' <summary>
    ''' BBT and BBB collapse to "BBX", and any other format uses its own name. The kind is always
    ''' named through the BBX kind enum.
    ''' </summary>
    Public Function QuesImageBlank(Kind As EnumQuesKindBBX) As String
        Dim CapOrgcodex As String = ModInfo.Orgcodex.ToString
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB
                CapOrgcodex = "BBX"
        End Select
        Return "Kind" & CapOrgcodex & "_" & Kind.ToString & "Blank" & ExtWithDot(EnumExt.png)
    End Function

    '* KIND
    Public Function QuesQdTubo(Qd As StructQuesQd) As EnumQuesTubo
        ' -1 marks "no tossup/bonus split" for every format except BBT and BBB, so callers must
        ' expect this value.
        Dim Tubo As EnumQuesTubo = CType(-1, EnumQuesTubo)
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB
                Tubo = QuesKindTubo(CType(Qd.Kind, EnumQuesKindBBX))
        End Select
        Return Tubo
    End Function
    ''' <summary>
    ''' Keeps the questions whose Setx equals the requested set, in their original order. A Nothing
    ''' array yields an empty list rather than Nothing.
    ''' </summary>
    Public Function QuesQdsToSet(Qds() As StructQuesQd, Setx As Integer) As List(Of StructQuesQd)
        Dim SetQds As New List(Of StructQuesQd)
        If Qds Is Nothing = False Then
            For Each Qd As StructQuesQd In Qds
                If Qd.Setx = Setx Then
                    SetQds.Add(Qd)
                End If
            Next
        End If
        Return SetQds
    End Function

    ''' <summary>
    ''' Reverses QuesKindToCode. It compares Code with exact, case-sensitive string equality.
    ''' </summary>
    Public Function QuesKindFromCode(Code As String) As Integer

        Dim Kind As Integer

        '* THERE ARE NO INT CODES FOR UPC OR AACS ... JUST GO THROUGH THE ROUND CODES TO FIND A MATCH
        Select Case ModInfo.Orgcodex

            Case EnumOrgcodex.CMA

                ' For CMA, -1 is the result when no code matches.
                Kind = -1

                Select Case Code
                    ' CMA codes can be category names. Several categories fold into one kind, for
                    ' example the four finish variants all give F_Finish.
                    Case "INT"
                        Kind = EnumQuesKindCMA.I_Interrogative
                    Case EnumQuesCategoryCMA.MA.ToString
                        Kind = EnumQuesKindCMA.M_Multiple_Answer
                    Case EnumQuesCategoryCMA.FTV.ToString, EnumQuesCategoryCMA.F2V.ToString, EnumQuesCategoryCMA.FT.ToString, EnumQuesCategoryCMA.FTN.ToString
                        Kind = EnumQuesKindCMA.F_Finish
                    Case EnumQuesCategoryCMA.Q.ToString, EnumQuesCategoryCMA.Q2V.ToString
                        Kind = EnumQuesKindCMA.Q_Quote
                    Case EnumQuesCategoryCMA.CR.ToString, EnumQuesCategoryCMA.CRMA.ToString, EnumQuesCategoryCMA.CVR.ToString, EnumQuesCategoryCMA.CVRMA.ToString
                        Kind = EnumQuesKindCMA.R_Reference
                    Case EnumQuesCategoryCMA.SIT.ToString
                        Kind = EnumQuesKindCMA.S_Situation
                End Select

            Case Else

                ' Tries each kind index from 0 up to the enum member count minus one and builds
                ' that kind's code the same way QuesKindToCode does. A format with length 0, such
                ' as JBQ, skips the loop.
                For k As Integer = 0 To QuesKindLength(ModInfo.Orgcodex) - 1
                    Dim vKind As String = String.Empty
                    Select Case ModInfo.Orgcodex
                        Case EnumOrgcodex.AACS
                            vKind = CType(k, EnumQuesKindAACS).ToString.Substring(0, 1)
                        Case EnumOrgcodex.NAZ
                            Dim vKindNZ As EnumQuesKindNZ = CType(k, EnumQuesKindNZ)
                            vKind = vKindNZ.ToString.Substring(0, vKindNZ.ToString.IndexOf("_"))
                        Case Else
                            vKind = QuesKindToCode(k)
                    End Select
                    ' Single-letter codes can collide, and the lowest matching index wins because
                    ' the loop exits at the first hit.
                    If vKind = Code Then
                        Kind = k
                        Exit For
                    End If
                Next

        End Select

        ' Outside CMA, an unmatched code leaves Kind at its default 0, which looks the same as a
        ' match on kind 0.
        Return Kind

    End Function

    ''' <summary>
    ''' Builds a kind's short code. AG, PH, UPCJR and UPCSR use the full enum name, and AACS, FM,
    ''' BQF and CMA use its first letter. BBT, BBB and any unlisted format return an empty string.
    ''' </summary>
    Public Function QuesKindToCode(Kind As Integer) As String

        Dim Code As String = string.Empty

        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.AG, EnumOrgcodex.PH
                Dim vKind As EnumQuesKindAG = CType(Kind, EnumQuesKindAG)
                Code = vKind.ToString
            Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR
                Dim vKind As EnumQuesKindUPCI = CType(Kind, EnumQuesKindUPCI)
                Code = vKind.ToString
            Case EnumOrgcodex.AACS
                Dim vKind As EnumQuesKindAACS = CType(Kind, EnumQuesKindAACS)
                Code = Code & vKind.ToString.Substring(0, 1)
            Case EnumOrgcodex.FM
                Dim vKind As EnumQuesKindFM = CType(Kind, EnumQuesKindFM)
                Code = Code & vKind.ToString.Substring(0, 1)
            Case EnumOrgcodex.BQF
                Dim vKind As EnumQuesKindBQF = CType(Kind, EnumQuesKindBQF)
                Code = Code & vKind.ToString.Substring(0, 1)
            Case EnumOrgcodex.CMA
                Dim vKind As EnumQuesKindCMA = CType(Kind, EnumQuesKindCMA)
                Code = Code & vKind.ToString.Substring(0, 1)
            Case EnumOrgcodex.NAZ
                Dim vKind As EnumQuesKindNZ = CType(Kind, EnumQuesKindNZ)
                ' NAZ codes are the enum name up to its first underscore; for example, a member
                ' named A_B gives "A".
                Code = Code & vKind.ToString.Substring(0, vKind.ToString.IndexOf("_"))
        End Select

        Return Code

    End Function

    ''' <summary>
    ''' Flags a lead-in as a category question when it contains any of the known phrases. Matching
    ''' is case-sensitive, so the text must already be uppercase to hit these patterns.
    ''' </summary>
    Public Function QuesIsCategory(ByVal Leadin As String) As Boolean

        Dim IsCategory As Boolean

        Dim vLeadin As String = Leadin
        ' The opening phrases count only within the first 50 characters, so "WHO AM I" appearing
        ' later does not flag the question.
        If Leadin.Length > 50 Then vLeadin = Leadin.Substring(0, 50)

        Dim CategoryPatterns() As String = {"WHO AM I", "I AM LOOKING FOR ", "I'M LOOKING FOR ", "ANSWER WITH ", _
                                           "YOUR ANSWER", "YOUR ANSWERS", "YOUR TWO ANSWERS", "YOUR THREE ANSWERS"}
        For Each vPattern As String In CategoryPatterns
            If vLeadin.Contains(vPattern) Then
                IsCategory = True
                Exit For
            End If
        Next

        Dim CategoryEndings() As String = {"GIVE ME", "WILL BE YOUR ANSWER", "PUT THE FIRST LETTER OF", _
                                           "PUT THESE WORDS TOGETHER", "PUT THESE TWO WORDS TOGETHER", "PUT THESE THREE WORDS TOGETHER", _
                                           "WILL ANSWER THIS", _
                                           "WORDS THAT START WITH", "WORDS THAT END WITH", "WORDS THAT CONTAIN"}
        For Each vEnding As String In CategoryEndings
            ' The ending phrases are searched in the whole lead-in, not the 50-character cut.
            If Leadin.Contains(vEnding) Then
                IsCategory = True
                Exit For
            End If
        Next

        Return IsCategory

    End Function

    ''' <summary>
    ''' Unlisted formats such as JBQ give 0.
    ''' </summary>
    Public Function QuesKindLength(Orgcodex As EnumOrgcodex) As Integer

        Dim Length As Integer

        Select Case Orgcodex
            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB
                ' Counts declared enum members. QuesKindFromCode uses this count as its loop bound
                ' over kind indexes.
                Length = [Enum].GetValues(GetType(EnumQuesKindBBX)).Length
            Case EnumOrgcodex.AG, EnumOrgcodex.PH
                Length = [Enum].GetValues(GetType(EnumQuesKindAG)).Length
            Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR
                Length = [Enum].GetValues(GetType(EnumQuesKindUPCI)).Length
            Case EnumOrgcodex.AACS
                Length = [Enum].GetValues(GetType(EnumQuesKindAACS)).Length
            Case EnumOrgcodex.FM
                Length = [Enum].GetValues(GetType(EnumQuesKindFM)).Length
            Case EnumOrgcodex.BQF
                Length = [Enum].GetValues(GetType(EnumQuesKindBQF)).Length
            Case EnumOrgcodex.CMA
                Length = [Enum].GetValues(GetType(EnumQuesKindCMA)).Length
            Case EnumOrgcodex.NAZ
                Length = [Enum].GetValues(GetType(EnumQuesKindNZ)).Length
        End Select

        Return Length

    End Function

    '* TUBO
    Public Function QuesTubos(TossupsOnly As Boolean) As EnumQuesTubo()
        ' Tossup always comes first, and Bonus is added only when TossupsOnly is False.
        Dim Tubos As New List(Of EnumQuesTubo)
        Tubos.Add(EnumQuesTubo.Tossup)
        If TossupsOnly = False Then
            Tubos.Add(EnumQuesTubo.Bonus)
        End If
        Return Tubos.ToArray
    End Function
    ''' <summary>
    ''' Seg and Jeopardy are the only tossup kinds. Every other BBX kind, including any value
    ''' without a name, counts as a bonus.
    ''' </summary>
    Public Function QuesKindTubo(Kind As EnumQuesKindBBX) As EnumQuesTubo
        Dim Tubo As EnumQuesTubo
        Select Case Kind
            Case EnumQuesKindBBX.Seg, EnumQuesKindBBX.Jeopardy
                Tubo = EnumQuesTubo.Tossup
            Case Else
                Tubo = EnumQuesTubo.Bonus
        End Select
        Return Tubo
    End Function

    '* CATEGORY
    Public Function QuesKindCategory(Qd As StructQuesQd) As Integer
        ' Only BoCategory and BoChapterId questions get a category from their text; all other
        ' kinds give 0.
        Dim Category As Integer
        Select Case CType(Qd.Kind, EnumQuesKindBBX)
            Case EnumQuesKindBBX.BoCategory, EnumQuesKindBBX.BoChapterId
                Category = QuesCategoryFromQd(Qd)
            Case Else
                Category = 0
        End Select
        Return Category
    End Function
    ''' <summary>
    ''' Counts the BBX category members when the current ModInfo.Orgcodex is BBT or BBB, and returns
    ''' 0 for anything else.
    ''' </summary>
    Public Function QuesCategoryLength(Orgcodex As EnumOrgcodex) As Integer
        Dim Length As Integer
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB
                Length = [Enum].GetValues(GetType(EnumQuesCategoryBBX)).Length
        End Select
        Return Length
    End Function
    ''' <summary>
    ''' Builds the ordered list of categories a question of this kind may have. The list has three
    ''' groups: Pats is always included, Bklt only when IncludeWordsInCategory is True, and Script
    ''' only in AdminMode. Any member of ExcludeCats is then removed.
    ''' </summary>
    Public Function QuesCategoryList(Orgcodex As EnumOrgcodex, Kind As EnumQuesKindBBX, IncludeWordsInCategory As Boolean, ExcludeCats() As EnumQuesCategoryBBX) As EnumQuesCategoryBBX()
        Dim AllCats As New List(Of Integer)
        Dim Pats() As EnumQuesCategoryBBX = Nothing
        Dim Bklt() As EnumQuesCategoryBBX = Nothing
        Dim Script() As EnumQuesCategoryBBX = Nothing
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBT
                Select Case Kind
                    Case EnumQuesKindBBX.Seg, EnumQuesKindBBX.Jeopardy
                        ' Group order matters, because QuesCategoryFromArg takes the first
                        ' category in this list whose tags match.
                        Pats = {EnumQuesCategoryBBX.None, EnumQuesCategoryBBX.BackToBack, EnumQuesCategoryBBX.OnceUsed, EnumQuesCategoryBBX.TwiceUsed, _
                                EnumQuesCategoryBBX.People, EnumQuesCategoryBBX.Places, EnumQuesCategoryBBX.Nationalities, EnumQuesCategoryBBX.BodyParts, EnumQuesCategoryBBX.Animals, EnumQuesCategoryBBX.Foods, _
                                EnumQuesCategoryBBX.Alliteration, EnumQuesCategoryBBX.Numbers, EnumQuesCategoryBBX.Possessives, EnumQuesCategoryBBX.AndOrPairs}
                        Bklt = {EnumQuesCategoryBBX.BeginWith, EnumQuesCategoryBBX.EndWith, EnumQuesCategoryBBX.Contain, EnumQuesCategoryBBX.WordWithinWord, EnumQuesCategoryBBX.WordsOneLetterDifferent, _
                                EnumQuesCategoryBBX.PutTogetherCommonPhrase, EnumQuesCategoryBBX.PutTogetherNonsensePhrase}
                    Case EnumQuesKindBBX.BoContext
                        ' ReDim gives a one-element array holding 0, so these kinds offer just the
                        ' enum value 0.
                        ReDim Pats(0)
                    Case EnumQuesKindBBX.BoMemoryVerse
                        ReDim Pats(0)
                    Case EnumQuesKindBBX.BoCategory
                        Pats = {EnumQuesCategoryBBX.BackToBack, EnumQuesCategoryBBX.OnceUsed, EnumQuesCategoryBBX.TwiceUsed, _
                                EnumQuesCategoryBBX.People, EnumQuesCategoryBBX.Places, EnumQuesCategoryBBX.Nationalities, EnumQuesCategoryBBX.BodyParts, EnumQuesCategoryBBX.Animals, EnumQuesCategoryBBX.Foods, _
                                EnumQuesCategoryBBX.Alliteration, EnumQuesCategoryBBX.Numbers, EnumQuesCategoryBBX.Possessives}
                        Bklt = {EnumQuesCategoryBBX.BeginWith, EnumQuesCategoryBBX.EndWith, EnumQuesCategoryBBX.Contain, EnumQuesCategoryBBX.WordWithinWord, EnumQuesCategoryBBX.WordsOneLetterDifferent, _
                                EnumQuesCategoryBBX.Anagrams, EnumQuesCategoryBBX.Acrostic, EnumQuesCategoryBBX.Abc, EnumQuesCategoryBBX.ChainLink}
                        Script = {EnumQuesCategoryBBX.WordLadder, EnumQuesCategoryBBX.BuildA, EnumQuesCategoryBBX.PutTogetherCommonPhrase, EnumQuesCategoryBBX.PutTogetherNonsensePhrase, EnumQuesCategoryBBX.AndOrPairs}
                    Case EnumQuesKindBBX.BoConcordance
                        ReDim Pats(0)
                    Case EnumQuesKindBBX.BoChapterId
                        Pats = {EnumQuesCategoryBBX.Verse, EnumQuesCategoryBBX.OnceUsed, EnumQuesCategoryBBX.TwiceUsed, _
                                EnumQuesCategoryBBX.AllWords, EnumQuesCategoryBBX.WordInChapters, EnumQuesCategoryBBX.PhraseInChapters}
                End Select
            Case EnumOrgcodex.BBB
                Select Case Kind
                    Case EnumQuesKindBBX.Seg, EnumQuesKindBBX.Jeopardy
                        Pats = {EnumQuesCategoryBBX.OnceUsed, _
                                EnumQuesCategoryBBX.People, EnumQuesCategoryBBX.Places, EnumQuesCategoryBBX.BodyParts, EnumQuesCategoryBBX.Animals, EnumQuesCategoryBBX.Foods, _
                                EnumQuesCategoryBBX.Numbers, EnumQuesCategoryBBX.AndOrPairs}
                        Bklt = {EnumQuesCategoryBBX.BeginWith, EnumQuesCategoryBBX.EndWith, EnumQuesCategoryBBX.Contain}
                    Case EnumQuesKindBBX.BoContext
                        ReDim Pats(0)
                    Case EnumQuesKindBBX.BoMemoryVerse
                        ReDim Pats(0)
                    Case EnumQuesKindBBX.BoCategory
                        Pats = {EnumQuesCategoryBBX.OnceUsed, _
                                EnumQuesCategoryBBX.People, EnumQuesCategoryBBX.Places, EnumQuesCategoryBBX.Nationalities, EnumQuesCategoryBBX.BodyParts, _
                                EnumQuesCategoryBBX.Animals, EnumQuesCategoryBBX.Foods, EnumQuesCategoryBBX.Numbers}
                        Bklt = {EnumQuesCategoryBBX.BeginWith, EnumQuesCategoryBBX.EndWith, EnumQuesCategoryBBX.Contain, _
                                EnumQuesCategoryBBX.Acrostic, EnumQuesCategoryBBX.Abc}
                    Case EnumQuesKindBBX.BoConcordance
                        ReDim Pats(0)
                End Select
            ' PH leaves every group as Nothing, so the result is an empty array.
            Case EnumOrgcodex.PH
            Case Else
                ' Here QuesCategoryLength sees a format other than BBT or BBB and returns 0.
                Dim vCategoryLength As Integer = QuesCategoryLength(ModInfo.Orgcodex)
                ReDim Pats(vCategoryLength - 1)   'THIS WILL INIT TO 0
                Pats = CType(IntegerInit(vCategoryLength - 1, -99), EnumQuesCategoryBBX())  'REINIT TO -99
        End Select
        ' The groups are stored as integers so they can share one list; the casts rely on the BBX
        ' category enum being Integer-based.
        If Pats Is Nothing = False Then AllCats.AddRange(CType(Pats, Integer()))
        If IncludeWordsInCategory = True Then
            If Bklt Is Nothing = False Then AllCats.AddRange(CType(Bklt, Integer()))
        End If
        If AdminMode = True Then
            If Script Is Nothing = False Then AllCats.AddRange(CType(Script, Integer()))
        End If
        Dim OutCats As New List(Of Integer)
        ' When ExcludeCats is Nothing, everything is kept. Order is preserved and duplicates are
        ' not removed.
        For Each category As EnumQuesCategoryBBX In AllCats
            If ExcludeCats Is Nothing OrElse Array.IndexOf(ExcludeCats, category) = -1 Then OutCats.Add(category)
        Next
        Return CType(OutCats.ToArray, EnumQuesCategoryBBX())
    End Function
    ''' <summary>
    ''' Tests membership in a fixed set of 13 BBX categories, independent of format or kind.
    ''' </summary>
    Public Function QuesCategoryIsOfficialList(Category As EnumQuesCategoryBBX) As Boolean
        Dim OfficialCats() As EnumQuesCategoryBBX = {EnumQuesCategoryBBX.OnceUsed, EnumQuesCategoryBBX.TwiceUsed, EnumQuesCategoryBBX.BackToBack, EnumQuesCategoryBBX.Alliteration, EnumQuesCategoryBBX.Numbers, EnumQuesCategoryBBX.Possessives, _
                                                 EnumQuesCategoryBBX.People, EnumQuesCategoryBBX.Places, EnumQuesCategoryBBX.Nationalities, EnumQuesCategoryBBX.BodyParts, EnumQuesCategoryBBX.Animals, EnumQuesCategoryBBX.Foods, _
                                                 EnumQuesCategoryBBX.AndOrPairs}
        Return Array.IndexOf(OfficialCats, Category) >= 0
    End Function
    ''' <summary>
    ''' Reads how many answers a lead-in asks for and defaults to 1 when no phrase matches. For
    ''' example, "I'M LOOKING FOR THREE NAMES. ..." is cut at the period, and "THREE" matches "I'M
    ''' LOOKING FOR THREE".
    ''' </summary>
    Public Function QuesGetNumberOfAnswersSpecified(Arg As String) As Integer
        Dim Answers As Integer = 1
        Dim PeriodIndex As Integer = Arg.IndexOf(".")
        Dim AnswersPhrase As String = Arg
        ' The text is cut and uppercased only when a period appears after the first character.
        ' Otherwise the whole argument is tested in its original case.
        If PeriodIndex > 0 Then AnswersPhrase = Arg.Substring(0, PeriodIndex).ToUpper
        AnswersPhrase = AnswersPhrase.Replace("HARVESTED", "").Trim
        'TEST THE NAME ... *VERY* SPECIALIZED FOR CERTAIN QUESTIONS
        Dim Numbers() As String = New String() {"ONE", "TWO", "THREE", "FOUR", _
                                                "1", "2", "3", "4"}
        ' Words are tried before digits, and the first number that fits any phrase wins. These are
        ' substring tests, so a longer word beginning with a listed number also matches.
        For vNumber As Integer = 0 To Numbers.Length - 1
            If AnswersPhrase.Contains("PUT THESE " & Numbers(vNumber) & " WORDS TOGETHER") Or _
               AnswersPhrase.Contains("I'M LOOKING FOR " & Numbers(vNumber)) Or _
               AnswersPhrase.Contains("I AM LOOKING FOR " & Numbers(vNumber)) Or _
               AnswersPhrase.Contains("YOUR ANSWERS WILL BE " & Numbers(vNumber)) Or _
               AnswersPhrase.Contains("YOUR ANSWER WILL BE " & Numbers(vNumber)) Or _
               AnswersPhrase.Contains("YOUR " & Numbers(vNumber) & " ANSWERS WILL ") Or _
               AnswersPhrase.Contains("ANSWER WITH " & Numbers(vNumber)) Or _
               AnswersPhrase.Contains(Numbers(vNumber) & " PEOPLE") Or _
               AnswersPhrase.Contains(" FOR " & Numbers(vNumber) & " ") Or AnswersPhrase.Contains(" FOR ONLY " & Numbers(vNumber) & " ") Or _
               AnswersPhrase.StartsWith(Numbers(vNumber) & " ") Then
                ' Val turns digit strings such as "2" into 2 but gives 0 for words, so word
                ' numbers are converted through EnglishTextToValue instead.
                Answers = CType(Val(Numbers(vNumber)), Integer)
                If Answers = 0 Then
                    Answers = CType(EnglishTextToValue(Numbers(vNumber), False, Nothing), Integer)
                End If
                Exit For
            End If
        Next
        Return Answers
    End Function
    ''' <summary>
    ''' Chooses the text to classify and returns 0 when that text is empty. QuesMap supplies the
    ''' mapped question text.
    ''' </summary>
    Public Function QuesCategoryFromQd(Qd As StructQuesQd) As Integer
        Dim Category As Integer
        Dim Map As StructQuesMap = QuesMap(Qd)
        Dim Arg As String = Map.Question
        Select Case Qd.Kind
            Case EnumQuesKindBBX.BoChapterId
                ' Chapter identification questions are classified from the raw question text
                ' instead of the mapped text.
                Arg = Qd.Question
            Case Else
                If Arg = "" Then
                    ' For a bonus kind with empty mapped text, the first Pars entry serves as the
                    ' text to classify.
                    If QuesKindTubo(CType(Qd.Kind, EnumQuesKindBBX)) = EnumQuesTubo.Bonus And Map.Pars IsNot Nothing AndAlso Map.Pars.Length > 0 Then Arg = Map.Pars(0).Text
                End If
        End Select
        If Arg <> "" Then
            Arg = Arg.ToUpper
            Category = QuesCategoryFromArg(CType(Qd.Kind, EnumQuesKindBBX), Arg)
        End If
        Return Category
    End Function
    ''' <summary>
    ''' Normalises the text, then checks each category from QuesCategoryList in list order and
    ''' returns the first one whose tags QuesCategoryTagsCheck accepts. It returns None when nothing
    ''' matches.
    ''' </summary>
    Public Function QuesCategoryFromArg(Kind As EnumQuesKindBBX, Arg As String) As EnumQuesCategoryBBX
        Dim Category As EnumQuesCategoryBBX = EnumQuesCategoryBBX.None
        ' Uppercasing first lets the literal phrase removal and the tag checks match regardless of
        ' the input's case. Trim strips only parentheses at the two ends.
        Arg = Arg.ToUpper.Trim("("c, ")"c)
        Arg = Arg.Replace("POSSESSIVE FORM", "")
        Dim xTag As Integer = -1
        ' Word-in-category groups are always requested here, while Script categories take part
        ' only in AdminMode.
        Dim Categories() As EnumQuesCategoryBBX = QuesCategoryList(ModInfo.Orgcodex, Kind, True, Nothing)
        For Each vCategory As EnumQuesCategoryBBX In Categories
            Dim IsNegated As Boolean = False
            Select Case vCategory
                ' This range is numeric, so it covers whatever enum members lie between Places and
                ' Foods. Padding with spaces lets a leading or trailing NOT count as a whole word
                ' and rule these categories out.
                Case EnumQuesCategoryBBX.Places To EnumQuesCategoryBBX.Foods, EnumQuesCategoryBBX.Colors
                    If (" " & Arg & " ").ToUpper.Contains(" NOT ") Then IsNegated = True
            End Select
            If IsNegated = False Then
                Dim Tags As List(Of String) = QuesTagsFromCategory(Kind, vCategory)
                If Tags Is Nothing = False Then
                    ' The same xTag variable is passed to every QuesCategoryTagsCheck call across
                    ' the loop.
                    Category = QuesCategoryTagsCheck(Arg, vCategory, Tags.ToArray, xTag)
                    If Category <> EnumQuesCategoryBBX.None Then
                        Exit For
                    End If
                End If
            End If
        Next
        Return Category
    End Function

#End Region

End Module
