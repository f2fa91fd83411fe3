Partial Module ModQues

    ''' <summary>
    ''' This separator is kept in lower case even when the answers around it are set in capitals.
    ''' </summary>
    Public Const QuesOr As String = " |or| "

#Region "Windows form & report generation"

#Region "Misc/Temp"

    ''' <summary>
    ''' Writes the header line, with kind code and optional number, followed by the question text.
    ''' The answers and verses are left to QuesAnsverses, with answers printed, references and
    ''' numbers kept, and the separate outputs discarded. Only Rtf and Rtz get a question line; any
    ''' other scheme gets just the header.
    ''' </summary>
    Private Function QuesFormat_NZ(MarkupScheme As ModRtz.EnumMarkupScheme, Qd As ModQues.StructQuesQd, QuesNbr As String, FormatSettings As ModQues.StructQuesFormatSettings) As String

        '─────────────────────────────────────────────────────────────────────────────────────────────────
        'PURPOSE: Format entirely one question for the NZ board.
        'ASSUMES: Questions not broken into lines (returning all Qd content on one line).
        '─────────────────────────────────────────────────────────────────────────────────────────────────
        ' NOTE: QuesNbr has followoing values:
        '       - "", tubo are on different levels
        '       - (* , for questions in Part I or Part II, and no tubo
        '       - Counter increasing sequentially (case probably obsolete)
        '─────────────────────────────────────────────────────────────────────────────────────────────────

        Dim QuesMapd As New ModQues.StructQuesMap
        ' Tabs is an array, so a copy of the settings still points at the caller's tab stops.
        ' Without the clone below, the shift in the Rtz branch would write into the caller's
        ' array. The original reference is kept here so it can be put back at the end.
        Dim TabsSave() As Integer = FormatSettings.Tabs
        Dim LineIndent As String

        'Tab stops are shifted below on a private copy
        If TabsSave IsNot Nothing Then FormatSettings.Tabs = CType(TabsSave.Clone, Integer())

        'Question line 1: Write line header entirely in this standard format:
        '^---------------------------------------------------------------------------
        '├\b1┤1. ├\b0┤Missing text example
        '├HeadLine┤├WIIVE A├Pid14┤

        QuesFormat_NZ = RtzColorx(ModSettings.EnumSettingsColors.QuesHeader, FormatSettings.ColorFlag) &
            "├\b1┤" & ModQues.QuesKindToCode(Qd.Kind) & "├\b0┤"
        Select Case MarkupScheme
            Case ModRtz.EnumMarkupScheme.Rtf
                ' RTF \fi and \li are measured in twips. A negative first-line indent equal to the
                ' left indent gives a hanging paragraph: the first line starts at the margin and
                ' reaches the text through \tab, and wrapped lines align under the text. Example:
                ' Tabs(2) = 40 gives \fi-600\li600.
                LineIndent = CStr(FormatSettings.Tabs(2) * -15) & "\li" & CStr(FormatSettings.Tabs(2) * 15)
                QuesFormat_NZ = QuesFormat_NZ & "\fi" & LineIndent & "\tab "
                If QuesNbr <> "" Then QuesFormat_NZ = QuesFormat_NZ & QuesNbr.Trim
                QuesFormat_NZ = QuesFormat_NZ & "\tab " & RtzColorx(ModSettings.EnumSettingsColors.Used0, FormatSettings.ColorFlag) &
                    Qd.Question & vbLf
            Case ModRtz.EnumMarkupScheme.Rtz
                ' With no question number, the tab stops move one level to the left so the text
                ' starts at the margin. Example: Tabs {0, 20, 40, 60} becomes {0, 0, 20, 40}. Tabs
                ' needs at least four entries.
                If QuesNbr = String.Empty Then
                    FormatSettings.Tabs(3) = FormatSettings.Tabs(2)
                    FormatSettings.Tabs(2) = FormatSettings.Tabs(1)
                    FormatSettings.Tabs(1) = 0
                End If

                QuesFormat_NZ = QuesFormat_NZ & "├ZTab" & FormatSettings.Tabs(1).ToString & "┤" & QuesNbr
                QuesFormat_NZ = QuesFormat_NZ & "├Li" & FormatSettings.Tabs(2).ToString & "┤" &
                    RtzColorx(ModSettings.EnumSettingsColors.Used0, FormatSettings.ColorFlag) &
                    Qd.Question & vbLf
            Case Else
                'Not handled
        End Select

        '════════════════════════════════════════════════════════════════════════════
        'Get markup from question
        'Remarks:
        '- Zone properties are 0-based.
        '- Zone reference 0 does not exists. Lowlight, highlight and note zones are ignored
        '  at this point.
        QuesMapd = ModQues.QuesMap(Qd)

        'Answers
        QuesFormat_NZ = QuesFormat_NZ & QuesAnsverses(Nothing,
                                                       MarkupScheme,
                                                       FormatSettings,
                                                       Qd,
                                                       QuesMapd,
                                                       True,
                                                       False, False,
                                                       "", "")

        'Restore original formatting profile
        FormatSettings.Tabs = TabsSave

    End Function

    ''' <summary>
    ''' Writes the header and question like the NZ layout. The answer is added on a single "A." line
    ''' with a mini reference instead of the full answer list. Nothing beyond the question is
    ''' written when Qd.Answer is empty.
    ''' </summary>
    Private Function QuesFormat_EFC(MarkupScheme As ModRtz.EnumMarkupScheme, Qd As ModQues.StructQuesQd, QuesNbr As String, FormatSettings As ModQues.StructQuesFormatSettings) As String

        '─────────────────────────────────────────────────────────────────────────────────────────────────
        'PURPOSE: Format entirely one question for the English Fill-Very-Carefully board.
        'ASSUMES: Questions not broken into lines (returning all Qd content on one line).
        '─────────────────────────────────────────────────────────────────────────────────────────────────
        ' NOTE: QuesNbr has followoing values:
        '       - "", tubo are on different levels
        '       - (* , for questions in Part I or Part II, and no tubo
        '       - Counter increasing sequentially (case probably obsolete)
        '─────────────────────────────────────────────────────────────────────────────────────────────────

        Dim LineIndent As String
        ' Stays 0 when a number is printed. With no number it takes the value of Tabs(1), so the
        ' answer line below moves left by one level. Example: Tabs(1) = 20 and Tabs(2) = 40 give
        ' ├ZTab0┤A.├Li20┤.
        Dim QuesPixels As Integer

        'Question line 1: Write line header entirely in this standard format:
        '^---------------------------------------------------------------------------
        '├\b1┤1. ├\b0┤Missing text example
        '├HeadLine┤├WIIVE A├Pid14┤
        '               ^----------- No progressive question numbers

        '════════════════════════════════════════════════════════════════════════════

        'Question

        If QuesNbr = String.Empty Then
            'Avoid numbers for stuff located at question level 0, or sublevel of tubo
            QuesPixels = FormatSettings.Tabs(1)
        End If
        QuesFormat_EFC = RtzColorx(ModSettings.EnumSettingsColors.QuesHeader, FormatSettings.ColorFlag) &
            "├\b1┤" & ModQues.QuesKindToCode(Qd.Kind) & "├\b0┤"
        Select Case MarkupScheme
            Case ModRtz.EnumMarkupScheme.Rtf
                LineIndent = CStr(FormatSettings.Tabs(2) * -15) & "\li" & CStr(FormatSettings.Tabs(2) * 15)
                QuesFormat_EFC = QuesFormat_EFC & "\fi" & LineIndent & "\tab "
                If QuesNbr <> "" Then QuesFormat_EFC = QuesFormat_EFC & QuesNbr.Trim
                QuesFormat_EFC = QuesFormat_EFC & "\tab " & RtzColorx(ModSettings.EnumSettingsColors.Used0, FormatSettings.ColorFlag) &
                    Qd.Question & vbLf
            Case ModRtz.EnumMarkupScheme.Rtz
                QuesFormat_EFC = QuesFormat_EFC & "├ZTab" & FormatSettings.Tabs(1).ToString & "┤" & QuesNbr
                QuesFormat_EFC = QuesFormat_EFC & "├Li" & FormatSettings.Tabs(2).ToString & "┤" &
                    RtzColorx(ModSettings.EnumSettingsColors.Used0, FormatSettings.ColorFlag) &
                    Qd.Question & vbLf
            Case Else
                'Not handled
        End Select

        'Answer
        If Qd.Answer <> "" Then
            ' Bracketed text is removed from the answer. The reference is then appended from
            ' RefxLow/RefxHigh in the mini style.
            Qd.Answer = ModCommon.BracketsDelete("[]", Qd.Answer, "", 0, -1, False).Trim
            QuesFormat_EFC = QuesFormat_EFC & vbLf
            If FormatSettings.SkipLineBetweenQuesAns Then QuesFormat_EFC = QuesFormat_EFC & "├Halfline┤"
            ' Line feeds are removed, so the answer always stays on a single "A." line.
            QuesFormat_EFC = QuesFormat_EFC & "├ZTab" & (FormatSettings.Tabs(1) - QuesPixels).ToString & "┤A." &
                "├Li" & (FormatSettings.Tabs(2) - QuesPixels).ToString & "┤" &
                Qd.Answer.Replace(vbLf, "") & " " &
                ModSt.RefxFormat(Qd.RefxLow, Qd.RefxHigh, ModSt.EnumRefStyle.Mini)
        End If

    End Function

#End Region

#Region "Products"

    ''' <summary>
    ''' Returns an empty string when the map has no answers. Map is taken ByRef, so the caller keeps
    ''' any change QuesMapAnsverses makes to it.
    ''' </summary>
    Public Function QuesAnsverses(g As Graphics,
                                  MarkupScheme As ModRtz.EnumMarkupScheme,
                                  FormatSettings As ModQues.StructQuesFormatSettings,
                                  Qd As ModQues.StructQuesQd,
                                  ByRef Map As ModQues.StructQuesMap,
                                  PrintAnswersFlag As Boolean,
                                  RemoveRefsFlag As Boolean,
                                  RemoveNumbersFlag As Boolean,
                                  ByRef OutAnswers As String,
                                  ByRef OutSubs As String) As String

        ' Purpose: Format all answerses of one question, with their verses.
        ' Assume: Question and answer are marked up properly.
        ' Return: Answers and verses

        Dim Card As Boolean
        Dim EmptyLineFlag As Boolean
        Dim AnswersText, Subs As String
        Dim TempStr As String
        Dim VerseRefs() As ModSt.StructRef

        'Answers
        AnswersText = String.Empty
        Subs = String.Empty

        'Mark
        If Map.Answers IsNot Nothing Then

            Select Case ModCommon.ModInfo.Orgcodex
                ' Bonus answers get no half-line gap, because the text that follows continues on
                ' the same line. Only toss-ups use the gap setting.
                Case ModCommon.EnumOrgcodex.BBT, ModCommon.EnumOrgcodex.BBB
                    'Bonus: left off as following text will be on same line ("Bonus part 1:")
                    If QuesKindTubo(Qd.Kind) = ModQues.EnumQuesTubo.Tossup Then EmptyLineFlag = FormatSettings.SkipLineBetweenQuesAns
                Case Else
                    EmptyLineFlag = FormatSettings.SkipLineBetweenQuesAns
            End Select
            If EmptyLineFlag Then AnswersText = "├Halfline┤"

            'Keep ansverses and associated zones but delete question and note zones
            QuesMapAnsverses(Map, RemoveNumbersFlag)

            'Format in user's columns method
            TempStr = String.Empty
            ' Only BBT/BBB Rtz output of ID questions in the ChapterId or AuthorId category uses
            ' the column layout. Every other case leaves TempStr empty and falls back to the
            ' default layout below.
            If FormatSettings.CompetitionFormat Then
                Select Case ModCommon.ModInfo.Orgcodex
                    Case ModCommon.EnumOrgcodex.BBT, ModCommon.EnumOrgcodex.BBB
                        Select Case MarkupScheme

                            Case ModRtz.EnumMarkupScheme.Rtz

                                Select Case Qd.Kind

                                    Case EnumQuesKindBBX.ID
                                        Select Case Qd.Category

                                            Case EnumQuesType.ChapterId, EnumQuesType.AuthorId

                                                TempStr = QuesAnswersFormatColumnsChapterId(g, Qd, Map, RemoveRefsFlag, FormatSettings)

                                        End Select
                                    Case EnumQuesKindBBX.FCV
                                End Select
                        End Select
                End Select
            End If

            'Format in default method.
            If TempStr = String.Empty Then TempStr = QuesAnsversesAnswers(MarkupScheme, Qd, Map, RemoveRefsFlag, FormatSettings)
            AnswersText = AnswersText & TempStr

            'Verses
            If FormatSettings.ShowVerse Then
                Select Case ModCommon.ModInfo.Orgcodex
                    Case ModCommon.EnumOrgcodex.CMA, ModCommon.EnumOrgcodex.NAZ
                        Subs = Subs & vbLf
                End Select

                'Verse exists?
                VerseRefs = ModSt.RefGet(Map.Answer, True, False, False)
                ' When no verse is found, nothing is added to Subs beyond the CMA/NAZ line feed.
                If VerseRefs IsNot Nothing Then
                    'Get format context
                    Select Case ModCommon.ModInfo.Orgcodex
                        ' Card stays False for every organisation except BBT.
                        Case ModCommon.EnumOrgcodex.BBT
                            Card = True
                        Case ModCommon.EnumOrgcodex.NAZ, ModCommon.EnumOrgcodex.PH
                            Card = False
                    End Select

                    'Format verses with lines
                    For Each RefItem As ModSt.StructRef In VerseRefs
                        TempStr = QuesAnsversesFormatVerse(MarkupScheme, FormatSettings, Qd, Map, RefItem.RefxLow, Qd.Keywordx, Card)
                        StringAddDelim(Subs, vbLf)
                        Subs = Subs & TempStr
                    Next
                End If
            End If
        End If

        'Output
        OutAnswers = AnswersText
        OutSubs = Subs
        ' The ByRef outputs give answers and verses separately. The return value joins them,
        ' answers first.
        Return AnswersText & Subs

    End Function

    ''' <summary>
    ''' Lays out two cards per row, each in its own half of the width. For every card the question
    ''' comes first, followed by its ansverses in bold with the verse reference in brackets.
    ''' </summary>
    Private Function QuesAnswersFormatColumnsChapterId(g As Graphics, Qd As ModQues.StructQuesQd, Map As StructQuesMap, RemoveRefs As Boolean, FormatSettings As ModQues.StructQuesFormatSettings) As String
        ' Purpose: For chapter/author id, format one question's ansverses in two columns.
        ' Note: This cannot be used through RtzBoxCreate()/RtzLines*() because those functions could not
        '       reuse the supplied map.
        '       If chapter/author id would become part of official settings and exposed to formatting code in
        '       user's interface, then this code should migrate into dedicated function lines, and
        '       would have to include RtzFontx() to apply the same font as provided by funciton parameters.
        Dim OutStr As String = String.Empty
        Dim Lines As New List(Of String)

        ' The questions fill the left column first, then the right one. Example: 5 questions give
        ' Items = 3, so the rows pair indices (0,3), (1,4) and (2, none).
        Dim Items As Integer = Math.Ceiling(Map.Questions.Length / 2)
        For I As Integer = 0 To Items - 1

            ' Slot 0 holds the question text of both columns on one row. Slot K+1 holds the K-th
            ' ansverse of both columns, so there is a slot for as many ansverses as the map has.
            Dim LineParts(Map.Answers.Length) As String  'Question row, then one row per ansverse
            For J As Integer = 0 To 1
                Dim Index As Integer = I + Items * J
                If Index > Map.Questions.Length - 1 Then Exit For

                'Left margin
                Dim Offset As Integer = 0
                Select Case J
                    Case 0
                    Case 1
                        ' The right column starts halfway across. The Double result is rounded
                        ' when it is stored in the Integer.
                        Offset = FormatSettings.Width / 2
                End Select

                'Question
                LineParts(0) = LineParts(0) & "├X" & Offset.ToString & "┤" & Map.Pars(Map.Questions(Index).ParX).Text

                'Ansverses
                If Map.Questions(Index).AnswerX >= 0 Then   'Was added a question map item for each card

                    'Ansverses
                    For K As Integer = 0 To Map.Questions(Index).Nans - 1

                        'Ansverse
                        Dim Ansverse As String
                        Dim AnsverseIndex As Integer = Map.Questions(Index).AnswerX + K
                        Ansverse = ModRtz.RtzFontx(FormatSettings.Fontx, FormatSettings.FontSize, -1, 0, 0) &
                            "├\b1┤" & Map.Answers(AnsverseIndex).Edit & "├\b0┤ " &
                            ModCommon.Brackets(ModSt.TextData.Verses(Map.Answers(AnsverseIndex).Location.Refx).Ref)

                        LineParts(K + 1) = LineParts(K + 1) & "├X" & (Offset + FormatSettings.Tabs(1)).ToString & "┤--├X" & (Offset + FormatSettings.Tabs(2)).ToString & Ansverse

                    Next
                End If
            Next
            For J As Integer = 0 To LineParts.Length - 1
                ' Empty slots are skipped, so a question without ansverses adds no blank row.
                If LineParts(J) <> "" Then Lines.Add(LineParts(J))
            Next
        Next

        'Append lines
        OutStr = RtzFontx(FormatSettings.Fontx, FormatSettings.FontSize, 0, 0, 0)
        OutStr &= Join(Lines.ToArray, vbLf)

        Return OutStr

    End Function

    ''' <summary>
    ''' Puts each question on its own wrapped lines. Its ansverses go in two columns when every
    ''' ansverse fits on one line at 40 % width; otherwise they go one per line.
    ''' </summary>
    Private Function QuesAnswersFormatColumnsAnswers(g As Graphics, Qd As ModQues.StructQuesQd, Map As StructQuesMap, RemoveRefs As Boolean, FormatSettings As ModQues.StructQuesFormatSettings) As String
        ' Purpose: This formats all the ansverses (not zone A/B/C, but all the list) in nested columns.
        ' Assumes: This is an ID question. So at this time it's possible that all ansverses have been
        '          placed in a left column at first lines, and then need to be reformatted into two right columns.
        Dim OutStr As String = String.Empty
        Dim Lines As New List(Of String)

        For I As Integer = 0 To Map.Questions.Length - 1

            'Question  ,------------------------------------------------------------------
            Lines.AddRange(ModRtz.RtzParse(g, True, Map.Pars(Map.Questions(I).ParX).Text, FormatSettings.Width, 0, 0, False, False))

            'Continue with next question if no ansverses for this question
            If Map.Questions(I).AnswerX >= 0 Then

                'Ansverses ,------------------------------------------------------------------
                Dim ForceOnePerLine As Boolean = False
                Dim ColumnContent As New List(Of String) 'Each three or four ansverses of THIS ansverses set
                For J As Integer = 0 To Map.Questions(I).Nans - 1

                    'Edited text, with brackets.
                    Dim AnsverseIndex As Integer = Map.Questions(I).AnswerX + J
                    Dim Ansverse As String = ModRtz.RtzFontx(FormatSettings.Fontx, FormatSettings.FontSize, -1, 0, 0) _
                        & "├\b1┤" & Map.Answers(AnsverseIndex).Edit & "├\b0┤ " _
                        & ModCommon.Brackets(ModSt.TextData.Verses(Map.Answers(AnsverseIndex).Location.Refx).Ref)

                    'Do not format with two columns currently (cumulative function for all answerses). If any answer
                    'needs two lines, the-all left margin text will be repeated for each column of two columns
                    'everything (text header + ansverses)
                    ColumnContent.Add(Ansverse)
                    ' Each ansverse is test-wrapped at 40 % of the width. If even one needs more
                    ' than a single line, the two-column layout is dropped and every ansverse goes
                    ' on its own line.
                    Dim WrappedLines() As String = ModRtz.RtzParse(g, True, Ansverse, FormatSettings.Width * 0.4, 0, 0, False, False)
                    If WrappedLines.Length > 1 Then ForceOnePerLine = True
                Next

                'Force one answer on one line - Or there were too many ansverses
                'to be displayed on two lines
                If ForceOnePerLine Then

                    'Adding every ansverses one after another
                    For Each Item As String In ColumnContent
                        Lines.Add("├X" & FormatSettings.Tabs(1).ToString & "┤--├X" & FormatSettings.Tabs(2).ToString & Item)
                    Next
                Else

                    'Try adding ansverses when resulting in groups of 2 (instead
                    'of initial groups of 3 or 4)
                    Dim RowCount As Integer = CInt(Int(Map.Questions(I).Nans / 2 + 0.9))
                    For J As Integer = 0 To RowCount - 1
                        Dim LineParts As String = String.Empty
                        For K As Integer = 0 To 1

                            'Absolute (question ansverses) X index of this ansverse
                            Dim AnsverseX As Integer = K * RowCount + J
                            Dim AnsverseIndex As Integer = Map.Questions(I).AnswerX + AnsverseX

                            'Add to line
                            If AnsverseX < Map.Questions(I).Nans Then

                                'If the ansverse cannot be displayed on two lines, then this
                                'will cause the new created two columns (answerses K=0/1) to share
                                'left margin text with the first ansverse.
                                Dim Offset As Integer = 0
                                Select Case K
                                    Case 0
                                    Case 1          'Multiple choice types formatted in two columns
                                        Offset = FormatSettings.Width / 2
                                End Select
                                LineParts = LineParts & "├X" & (Offset + FormatSettings.Tabs(1)).ToString &
                                    "┤--├X" & (Offset + FormatSettings.Tabs(2)).ToString & ColumnContent.Item(AnsverseX)

                            End If
                        Next
                        Lines.Add(LineParts)
                    Next
                End If
            End If
        Next

        'Append lines
        OutStr = RtzFontx(FormatSettings.Fontx, FormatSettings.FontSize, 0, 0, 0)
        OutStr &= Join(Lines.ToArray, vbLf)

        Return OutStr

    End Function

    ''' <summary>
    ''' Puts each question on the left and its ansverses on the right, row by row. Either side may
    ''' run longer than the other.
    ''' </summary>
    Private Function QuesAnswersFormatColumnsLeftRight(g As Graphics, Qd As ModQues.StructQuesQd, Map As StructQuesMap, RemoveRefs As Boolean, FormatSettings As ModQues.StructQuesFormatSettings) As String
        ' Purpose: This formats questions and ansverses in left/right columns.
        '          So questions and answerses do not have quite the same font or font size.

        Dim OutStr As String = String.Empty

        For I As Integer = 0 To Map.Questions.Length - 1

            'Question ,------------------------------------------------------------------
            Dim LinesLeft As New List(Of String)
            ' The question wraps at 60 % of the width and the ansverses at 35 %. This leaves room
            ' for the "--" marker between the two columns.
            LinesLeft.AddRange(ModRtz.RtzParse(g, True, Map.Pars(Map.Questions(I).ParX).Text, FormatSettings.Width * 0.6, 0, 0, False, False))

            'Ansverses ,------------------------------------------------------------------
            Dim LinesRight As New List(Of String)
            If Map.Questions(I).AnswerX >= 0 Then   'Was added a question map item for each card

                'Ansverses
                For J As Integer = 0 To Map.Questions(I).Nans - 1

                    'Ansverse text with brackets.
                    Dim AnsverseIndex As Integer = Map.Questions(I).AnswerX + J
                    Dim Ansverse As String = ModRtz.RtzFontx(FormatSettings.Fontx, FormatSettings.FontSize, -1, 0, 0) _
                        & "├\b1┤" & Map.Answers(AnsverseIndex).Edit & "├\b0┤ " _
                        & ModCommon.Brackets(ModSt.TextData.Verses(Map.Answers(AnsverseIndex).Location.Refx).Ref)

                    'Fit parse into remaining columns
                    Dim Parts() As String = ModRtz.RtzParse(g, True, Ansverse, FormatSettings.Width * 0.35, 0, 0, False, False)
                    For K As Integer = 0 To Parts.Length - 1
                        Dim Line As String = String.Empty
                        ' Only the first wrapped line of an ansverse gets the "--" marker at
                        ' Tabs(3). Continuation lines restate the font and are aligned at Tabs(4).
                        ' This layout needs at least five tab stops.
                        If K = 0 Then Line = "├ZTab" & FormatSettings.Tabs(3).ToString & "┤--" Else Line = ModRtz.RtzFontx(FormatSettings.Fontx, FormatSettings.FontSize, -1, 0, 0)
                        Line = Line & "├ZTab" & FormatSettings.Tabs(4).ToString & "┤" & Parts(K)
                        LinesRight.Add(Line)
                    Next
                Next
            End If

            'Make both columns match , --------------------------------------------------
            Dim Rows As Integer = IntegerGetMax({LinesLeft.Count, LinesRight.Count})
            For J As Integer = 0 To Rows - 1
                StringAddDelim(OutStr, vbLf)
                ' The font is restated on every left line, because the preceding right-column text
                ' may have changed it.
                If J < LinesLeft.Count Then OutStr = OutStr & RtzFontx(FormatSettings.Fontx, FormatSettings.FontSize, 0, 0, 0) & LinesLeft(J)
                If J < LinesRight.Count Then OutStr = OutStr & LinesRight(J)
            Next
        Next

        Return OutStr

    End Function

    ''' <summary>
    ''' Walks the paragraphs in order and formats only answer and comment zones. Each organisation
    ''' code has its own layout; an organisation not listed writes nothing for its answers.
    ''' </summary>
    Private Function QuesAnsversesAnswers(MarkupScheme As ModRtz.EnumMarkupScheme, Qd As ModQues.StructQuesQd, Map As StructQuesMap, RemoveRefs As Boolean, FormatSettings As ModQues.StructQuesFormatSettings) As String

        ' Purpose: This formats all the ansverses (not zone A/B/C, but all the list).
        Dim LastQuestionLine As Integer = -1
        ' AnswerX counts the Answer paragraphs seen so far and indexes Map.Answers with that count.
        ' Map.Answers must therefore hold one entry per Answer paragraph, in the same order as
        ' Map.Pars.
        Dim CommentTabX, AnswerX As Integer
        Dim OutStr As String = String.Empty
        Dim LineIndent As String

        'Question Id
        For Each Par As ModQues.StructQuesMap.StructMapPar In Map.Pars

            Select Case Par.Zone
                Case ModQues.EnumQuesZone.Answer, ModQues.EnumQuesZone.CommentLeft, ModQues.EnumQuesZone.CommentAnswer

                    'Add a line except for first line
                    If OutStr <> "" Then
                        ' Paragraphs are separated by line feeds only in Rtf and Rtz, and only
                        ' when the answers are not set on one line. Html output relies on its own
                        ' <br> and span blocks.
                        If Not FormatSettings.SameLineAns Then
                            Select Case MarkupScheme
                                Case ModRtz.EnumMarkupScheme.Rtf, ModRtz.EnumMarkupScheme.Rtz
                                    OutStr = OutStr & vbLf
                            End Select
                        End If
                    End If

                    Select Case Par.Zone
                        Case ModQues.EnumQuesZone.Answer
                            'Format answers
                            Dim Ans As ModQues.StructQuesMap.StructMapAnswer = Map.Answers(AnswerX)
                            Dim AnsText As String = Ans.Edit

                            Select Case ModCommon.ModInfo.Orgcodex
                                Case ModCommon.EnumOrgcodex.BBT, ModCommon.EnumOrgcodex.BBB

                                    'Question text, once per question
                                    If Ans.QuestionX <> LastQuestionLine Then
                                        Select Case MarkupScheme
                                            Case ModRtz.EnumMarkupScheme.Rtf, ModRtz.EnumMarkupScheme.Rtz
                                                If QuesQdTubo(Qd) = ModQues.EnumQuesTubo.Bonus Then
                                                    Dim QuesText As String = Map.Pars(Map.Questions(Ans.QuestionX).ParX).Text
                                                    If FormatSettings.ShowHiliteKeywordsInQuestion Then
                                                        Dim QuesHilite As New ModSt.StructHiliteMode
                                                        QuesHilite.Mode = ModRtz.EnumHiliteMode.Keywords
                                                        QuesHilite.Style = ModRtz.EnumHiliteStyle.KeywordsRoundInverse
                                                        QuesHilite.OnlyInRefx = Ans.Location.Refx
                                                        QuesHilite.FontBypass = True
                                                        QuesText = ModSt.HiliteFormat(QuesText, QuesHilite, Nothing, False, Nothing, 0, FormatSettings.Fontx, FormatSettings.FontSize, "")
                                                    End If
                                                    ' This resets the hanging indent left by the
                                                    ' previous answer, so the bonus question text starts
                                                    ' at the margin.
                                                    If MarkupScheme = ModRtz.EnumMarkupScheme.Rtf Then OutStr = OutStr & "\fi0\li0 "
                                                    OutStr = OutStr & QuesText
                                                    Select Case MarkupScheme
                                                        Case ModRtz.EnumMarkupScheme.Rtf, ModRtz.EnumMarkupScheme.Rtz
                                                            OutStr = OutStr & vbLf
                                                    End Select
                                                End If
                                            Case ModRtz.EnumMarkupScheme.Html
                                                Dim QuesParX As Integer = Map.Questions(Ans.QuestionX).ParX
                                                ' The span opened here is closed below after the
                                                ' last answer of the same question.
                                                If QuesQdTubo(Qd) = ModQues.EnumQuesTubo.Bonus Then OutStr = OutStr & Map.Pars(QuesParX).Text.Trim
                                                OutStr = OutStr & "<span style='padding-left:20px; display:block'>"
                                        End Select
                                    End If

                                    'Capitals, except for identification
                                    If Qd.Kind <> EnumQuesKindBBX.ID Then
                                        AnsText = AnsText.ToUpper
                                        ' QuesOr is uppercased along with the answer. This puts
                                        ' the separator back in its original case.
                                        AnsText = AnsText.Replace(QuesOr.ToUpper, QuesOr)
                                    End If

                                    'Drop trailing punctuation
                                    Do While AnsText <> ""
                                        Dim LastChar As String = AnsText.Substring(AnsText.Length - 1)
                                        If LastChar <> "," AndAlso LastChar <> ";" AndAlso LastChar <> ":" AndAlso LastChar <> "(" AndAlso LastChar <> "—" Then Exit Do
                                        AnsText = AnsText.Substring(0, AnsText.Length - 1)
                                    Loop

                                    'References
                                    Dim Refs As String = String.Empty
                                    ' Only paragraphs that contain "[" are searched for
                                    ' references. The leading space keeps the reference apart from
                                    ' the bold answer.
                                    If Not RemoveRefs And Map.Pars(Ans.ParX).Text.Contains("[") Then
                                        ModCommon.BracketsDelete("[]", Map.Pars(Ans.ParX).Text, Refs, 0, -1, False)
                                        Refs = " " & Refs
                                    End If

                                    If FormatSettings.ShowHiliteKeywordsInAnswer Then
                                        Dim AnsHilite As New ModSt.StructHiliteMode
                                        AnsHilite.Mode = ModRtz.EnumHiliteMode.Keywords
                                        AnsHilite.Style = ModRtz.EnumHiliteStyle.KeywordsRoundInverse
                                        AnsHilite.FontBypass = True
                                        AnsText = ModSt.HiliteFormat(AnsText, AnsHilite, Nothing, False, Nothing, 0, FormatSettings.Fontx, FormatSettings.FontSize, "")
                                    End If

                                    Select Case MarkupScheme
                                        Case ModRtz.EnumMarkupScheme.Rtf
                                            LineIndent = CStr(FormatSettings.Tabs(2) * -15) & "\li" & CStr(FormatSettings.Tabs(2) * 15)
                                            OutStr = OutStr & "\fi" & LineIndent & "\tab --\tab \b1 " & AnsText & "\b0 " & Refs
                                        Case ModRtz.EnumMarkupScheme.Rtz
                                            OutStr = OutStr & "├ZTab" & FormatSettings.Tabs(1).ToString & "┤--├Li" & FormatSettings.Tabs(2).ToString & "┤├\b1┤" & AnsText & "├\b0┤" & Refs
                                        Case ModRtz.EnumMarkupScheme.Html
                                            ' <br> is added only between answers of the same
                                            ' question. The first answer of a question directly
                                            ' follows the opening span.
                                            If LastQuestionLine = Ans.QuestionX Then OutStr = OutStr & "<br>"
                                            OutStr = OutStr & "--<b>" & AnsText & "</b>" & Refs
                                            ' The span is closed after the last answer of the
                                            ' whole list, or when the next answer belongs to
                                            ' another question.
                                            Dim LastOfQuestion As Boolean = (AnswerX = Map.Answers.GetUpperBound(0))
                                            If AnswerX < Map.Answers.GetUpperBound(0) AndAlso Ans.QuestionX <> Map.Answers(AnswerX + 1).QuestionX Then LastOfQuestion = True
                                            If LastOfQuestion Then OutStr = OutStr & "</span>"
                                    End Select

                                Case ModCommon.EnumOrgcodex.AG
                                    Select Case MarkupScheme
                                        Case ModRtz.EnumMarkupScheme.Rtf
                                            LineIndent = CStr(FormatSettings.Tabs(2) * -15) & "\li" & CStr(FormatSettings.Tabs(2) * 15)
                                            OutStr = OutStr & "\fi" & LineIndent & "\tab "
                                            OutStr = OutStr & ModCommon.Brackets(ModSt.TextData.Verses(Ans.Location.Refx).Ref) & "\tab " & AnsText
                                        Case ModRtz.EnumMarkupScheme.Rtz
                                            OutStr = OutStr & "├ZTab" & FormatSettings.Tabs(1).ToString & "┤"
                                            OutStr = OutStr & ModCommon.Brackets(ModSt.TextData.Verses(Ans.Location.Refx).Ref) & "├Li" & FormatSettings.Tabs(2).ToString & "┤" & AnsText
                                    End Select

                                Case ModCommon.EnumOrgcodex.PH
                                    ' The "Answer:" label appears only once, before the first
                                    ' answer.
                                    If AnswerX = 0 Then OutStr = OutStr & "├\b1┤Answer:├\b0┤"
                                    Select Case MarkupScheme
                                        Case ModRtz.EnumMarkupScheme.Rtf
                                            LineIndent = CStr(FormatSettings.Tabs(2) * -15) & "\li" & CStr(FormatSettings.Tabs(2) * 15)
                                            OutStr = OutStr & "\fi" & LineIndent & "\tab "
                                            ' When there is no reference, the Rtf output still
                                            ' writes the \tab so the answer column stays aligned.
                                            ' The Rtz output instead moves the answer to the first
                                            ' tab stop.
                                            If Ans.Location.Refx > 0 Then
                                                OutStr = OutStr & ModSt.RefxRefBracket(Ans.Location.Refx) & "\tab "
                                            Else
                                                OutStr = OutStr & "\tab "
                                            End If
                                            OutStr = OutStr & AnsText
                                        Case ModRtz.EnumMarkupScheme.Rtz
                                            Dim AnsIndent As Integer
                                            If Ans.Location.Refx > 0 Then
                                                OutStr = OutStr & "├ZTab" & FormatSettings.Tabs(1).ToString & "┤" & ModSt.RefxRefBracket(Ans.Location.Refx)
                                                AnsIndent = FormatSettings.Tabs(2)
                                            Else
                                                AnsIndent = FormatSettings.Tabs(1)
                                            End If
                                            OutStr = OutStr & "├Li" & AnsIndent.ToString & "┤" & AnsText
                                    End Select

                                Case ModCommon.EnumOrgcodex.AACS
                                    Select Case MarkupScheme
                                        Case ModRtz.EnumMarkupScheme.Rtf
                                            LineIndent = CStr(FormatSettings.Tabs(3) * -15) & "\li" & CStr(FormatSettings.Tabs(3) * 15)
                                            OutStr = OutStr & "\fi" & LineIndent & "\tab \tab "
                                            ' The "A:" label appears only before the first answer.
                                            ' Later answers continue in the same column.
                                            If AnswerX = 0 Then OutStr = OutStr & "A:"
                                            OutStr = OutStr & "\tab " & ModCommon.Brackets(ModSt.TextData.Verses(Ans.Location.Refx).Ref) & " " & AnsText
                                        Case ModRtz.EnumMarkupScheme.Rtz
                                            If AnswerX = 0 Then OutStr = OutStr & "├ZTab" & FormatSettings.Tabs(2).ToString & "┤A:"
                                            OutStr = OutStr & "├Li" & FormatSettings.Tabs(3).ToString & "┤" & ModCommon.Brackets(ModSt.TextData.Verses(Ans.Location.Refx).Ref) & " " & AnsText
                                    End Select

                                Case ModCommon.EnumOrgcodex.FM
                                    ' The opening parenthesis is written only once, before the
                                    ' first answer. The closing one comes after the last entry of
                                    ' Map.Answers.
                                    If AnswerX = 0 Then
                                        OutStr = OutStr & vbLf
                                        OutStr = OutStr & "├ZTab" & FormatSettings.Tabs(1).ToString & "┤("
                                    End If
                                    ' When answers share a line, only the first one sets the left
                                    ' indent. Later answers are joined with a space.
                                    If AnswerX = 0 Or Not FormatSettings.SameLineAns Then
                                        OutStr = OutStr & "├Li" & FormatSettings.Tabs(2).ToString & "┤"
                                    Else
                                        OutStr = OutStr & " "
                                    End If
                                    Dim RefText As String = Ans.Location.Ref
                                    RefText = ModCommon.StringReplaceAll(RefText, "[", "")
                                    RefText = ModCommon.StringReplaceAll(RefText, "]", "")
                                    OutStr = OutStr & "├\b1┤" & RefText & "├\b0┤  " & AnsText
                                    ' ChrW(160) is a non-breaking space, so the closing
                                    ' parenthesis cannot wrap onto a line of its own.
                                    If AnswerX = Map.Answers.GetUpperBound(0) Then OutStr = OutStr & ChrW(160) & ")"

                                Case ModCommon.EnumOrgcodex.CMA, ModCommon.EnumOrgcodex.NAZ
                                    Select Case MarkupScheme
                                        Case ModRtz.EnumMarkupScheme.Rtf
                                            LineIndent = CStr(FormatSettings.Tabs(3) * -15) & "\li" & CStr(FormatSettings.Tabs(3) * 15)
                                            OutStr = OutStr & "\fi" & LineIndent & "\tab \tab "
                                            If AnswerX = 0 Then OutStr = OutStr & "A:"
                                            OutStr = OutStr & "\tab " & AnsText
                                            If Not RemoveRefs Then OutStr = OutStr & " " & ModCommon.Brackets(ModSt.TextData.Verses(Ans.Location.Refx).Ref)
                                        Case ModRtz.EnumMarkupScheme.Rtz
                                            If AnswerX = 0 Then OutStr = OutStr & "├ZTab" & FormatSettings.Tabs(2).ToString & "┤A:"
                                            OutStr = OutStr & "├Li" & FormatSettings.Tabs(3).ToString & "┤" & AnsText
                                            If Not RemoveRefs Then OutStr = OutStr & " " & ModCommon.Brackets(ModSt.TextData.Verses(Ans.Location.Refx).Ref)
                                    End Select
                            End Select

                            LastQuestionLine = Ans.QuestionX
                            AnswerX = AnswerX + 1

                        Case ModQues.EnumQuesZone.CommentLeft, ModQues.EnumQuesZone.CommentAnswer
                            'Format comments
                            Par.Text = Par.Text.Replace("=<", "").Trim
                            Par.Text = Par.Text.Replace("=>", "").Trim
                            Par.Text = Par.Text.Replace("=", "").Trim
                            Dim WordCount As Integer = ModCommon.StringWordCount(Par.Text)
                            ' CommentLeft is indented at Tabs(0) and CommentAnswer at Tabs(2).
                            Select Case Par.Zone
                                Case ModQues.EnumQuesZone.CommentLeft
                                    CommentTabX = 0
                                Case ModQues.EnumQuesZone.CommentAnswer
                                    CommentTabX = 2
                            End Select
                            Select Case MarkupScheme
                                Case ModRtz.EnumMarkupScheme.Rtf
                                    LineIndent = CStr(FormatSettings.Tabs(CommentTabX) * -15) & "\li" & CStr(FormatSettings.Tabs(CommentTabX) * 15)
                                    OutStr = OutStr & "\fi" & LineIndent & "\tab \tab \i1 " & Par.Text & "\i0 "
                                Case ModRtz.EnumMarkupScheme.Rtz
                                    OutStr = OutStr & "├ZTab" & FormatSettings.Tabs(CommentTabX).ToString & "┤" & "├\i1┤" & Par.Text & "├\i0┤"
                                Case ModRtz.EnumMarkupScheme.Html
                                    OutStr = OutStr & "<br><span style='padding-left:20px; display:block; font-style:italic'>" & Par.Text & "</span>"
                            End Select
                    End Select

            End Select
        Next
        Return OutStr

    End Function

#End Region

#End Region

End Module
