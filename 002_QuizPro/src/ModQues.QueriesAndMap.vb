Partial Module ModQues

#Region "Start"

    ''' <summary>
    ''' Names the organization's question files in the program folder and checks that the official
    ''' one is there and belongs to this season and organization (a message tells the user
    ''' otherwise). Segment files are kept only by BBT and BBB.
    ''' </summary>
    Public Sub QuesStart()
        QuesFileOfficial = IO.Path.Combine(PathProgFiles, FileWithOrgcode("Questions") & ExtWithDot(EnumExt.qofficial))
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB
                QuesFileSegs = IO.Path.Combine(PathProgFiles, FileWithOrgcode("Segs") & ExtWithDot(EnumExt.qdata))
        End Select
        Dim Control As New StructSqlControl
        Dim ErrorCode As String = String.Empty
        Dim ErrorMessage As String = String.Empty
        SQLiteDbControlCheck("", "", QuesFileOfficial, True, False, True, Control, ErrorCode, ErrorMessage)
    End Sub

#End Region

#Region "Query"

    ''' <summary>
    ''' Returns the condition for the questions of a range (by QuesRefxLow only with GetRefxOnly,
    ''' else by both ends), ANDed with Sql. A range of type None adds no condition. The result goes
    ''' into SqlAnd/SqlWhere or straight into QuesRangeToQd.
    ''' </summary>
    Public Function QuesSql(Range As ModSt.StructRange, Qi As Object, Replacement As Boolean, Extra As Boolean,
                            Optional Sql As String = "", Optional GetRefxOnly As Boolean = False) As String
        Dim RangeCondition As String = String.Empty
        If Range.Type <> EnumRangeType.None Then
            If GetRefxOnly Then
                RangeCondition = RangeSql(Range, "QuesRefxLow", False, False, False)
            Else
                RangeCondition = RangeSql(Range, "QuesRefx", True, False, False)
            End If
        End If
        Return SqlAnd(SqlParen(RangeCondition), SqlParen(Sql))
    End Function

    ''' <summary>
    ''' Reads the questions that Sql selects from every file, one after another, and sorts them
    ''' together. Nothing when none is found.
    ''' </summary>
    Public Function QuesRangeToQd(Files() As String, Sql As String, ShowProgress As Boolean, SortOrder As EnumSortOrder) As StructQuesQd()
        Dim Qds As New List(Of StructQuesQd)
        For Each File As String In Files
            Dim FileQds() As StructQuesQd = QuesFileToQd(File, Sql, SortOrder, ShowProgress)
            If FileQds IsNot Nothing Then Qds.AddRange(FileQds)
        Next
        If Qds.Count = 0 Then Return Nothing
        Dim Result() As StructQuesQd = Qds.ToArray
        If Files.Length > 1 AndAlso SortOrder <> EnumSortOrder.None Then Array.Sort(Result, New IComparerSortQuesQd(SortOrder))
        Return Result
    End Function

    ''' <summary>
    ''' Sql is a whole SELECT on Ques, or only its condition ("" reads every question). Rows are
    ''' mapped by QuesQdMap with the file's Info; the PH batch columns are read when the SELECT
    ''' returns QxSet. Nothing when no row is found.
    ''' </summary>
    Public Function QuesConnToQd(Conn As SQLite.SQLiteConnection, Sql As String, SortOrder As EnumSortOrder, ShowProgress As Boolean) As StructQuesQd()
        Sql = If(Sql, "")
        If Not Sql.TrimStart.ToUpper.StartsWith("SELECT") Then Sql = "SELECT * FROM " & ColNameQuesQues & SqlWhere(Sql)
        Dim Qi As StructQuesQi = QuesConnToQi(Conn, False)
        Dim RecordCount As Integer = If(ShowProgress, -1, 0)
        Dim Dr As SQLite.SQLiteDataReader = SQLiteDr(Conn, Sql, RecordCount)
        Dim BatchFlag As Boolean = Dr.GetOrdinal("QxSet") >= 0
        Dim Qds As New List(Of StructQuesQd)
        Do While Dr.Read
            Qds.Add(QuesQdMap(Qi, Dr, BatchFlag))
            UpdateProgress(ShowProgress, Qds.Count, RecordCount, "")
        Loop
        Dr.Close()
        Dr.Dispose()
        UpdateProgress(ShowProgress, 0, 0, "")
        If Qds.Count = 0 Then Return Nothing
        Dim Result() As StructQuesQd = Qds.ToArray
        If SortOrder <> EnumSortOrder.None Then Array.Sort(Result, New IComparerSortQuesQd(SortOrder))
        Return Result
    End Function

    ''' <summary>
    ''' The kinds of an organization. BBT and BBB have seven, split into toss-ups and bonuses
    ''' (Tubo -1 gives both); the others take every value of their kind enumeration.
    ''' </summary>
    Public Function QuesKinds(Orgcodex As EnumOrgcodex, Tubo As EnumQuesTubo) As Integer()
        Dim Kinds As New List(Of Integer)
        Dim KindType As Type = Nothing
        Select Case Orgcodex
            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB
                For Kind As Integer = EnumQuesKindBBX.Seg To EnumQuesKindBBX.BoChapterId
                    If Tubo = -1 OrElse QuesKindTubo(Kind) = Tubo Then Kinds.Add(Kind)
                Next
            Case EnumOrgcodex.AG, EnumOrgcodex.PH : KindType = GetType(EnumQuesKindAG)
            Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR : KindType = GetType(EnumQuesKindUPCI)
            Case EnumOrgcodex.AACS : KindType = GetType(EnumQuesKindAACS)
            Case EnumOrgcodex.FM : KindType = GetType(EnumQuesKindFM)
            Case EnumOrgcodex.BQF : KindType = GetType(EnumQuesKindBQF)
            Case EnumOrgcodex.CMA : KindType = GetType(EnumQuesKindCMA)
            Case EnumOrgcodex.NAZ : KindType = GetType(EnumQuesKindNZ)
        End Select
        If KindType IsNot Nothing Then
            For Each Kind As Object In [Enum].GetValues(KindType)
                Kinds.Add(CInt(Kind))
            Next
        End If
        Return Kinds.ToArray
    End Function

    ''' <summary>
    ''' Makes the columns the selection-list fillers look for by name: Image, Image2, Title, Total
    ''' (QuesSellistCounts), and the hidden Index and Sort. The list is emptied first.
    ''' </summary>
    Public Sub QuesSellistCols(Lsv As ListViewEx, ImageFlag As Boolean, TitleFlag As Boolean, IndexFlag As Boolean,
                               Optional Image2Flag As Boolean = False, Optional SortFlag As Boolean = False, Optional TotalFlag As Boolean = False)
        Lsv.Clear()
        If ImageFlag Or Image2Flag Then Lsv.SmallImageList = FrmBitmaps.ImlQues
        If ImageFlag Then LsvColAdd(Lsv, ColNameSellistImage, "", 20, HorizontalAlignment.Left, "", True)
        If Image2Flag Then LsvColAdd(Lsv, ColNameSellistImage2, "", 20, HorizontalAlignment.Left, "", True)
        If TitleFlag Then LsvColAdd(Lsv, "Title", "", 100, HorizontalAlignment.Left, "", False)
        If TotalFlag Then LsvColAdd(Lsv, "Total", "", 40, HorizontalAlignment.Right, "", False)
        If IndexFlag Then LsvColAdd(Lsv, "Index", "", 0, HorizontalAlignment.Left, "", False)
        If SortFlag Then LsvColAdd(Lsv, "Sort", "", 0, HorizontalAlignment.Left, "", False)
        If TitleFlag Then LsvColWidth(Lsv, "Title", True)
    End Sub

#End Region

#Region "Map"

    ''' <summary>
    ''' Splits the question text into paragraphs, one per non-empty line. A line starting "--" is
    ''' an answer, "=&lt;" a comment at the left margin, "=" (or "=&gt;") a comment under the
    ''' answers, any other line question text. A question line followed by answer lines is a
    ''' question of the map; the text lines before the first one are the lead-in. Each answer is
    ''' placed on the verse words it gives (QuesMapLocation). Map.Question is
    ''' the first question's text (all the text when there is no answer line) and Map.Answer the
    ''' answer field, or else the answer lines.
    ''' </summary>
    Public Function QuesMap(Qd As StructQuesQd) As StructQuesMap
        Dim Map As New StructQuesMap
        Dim Pars As New List(Of StructQuesMap.StructMapPar)
        Dim Answers As New List(Of StructQuesMap.StructMapAnswer)
        Dim Questions As New List(Of StructQuesMap.StructMapQuestion)
        Dim Leadin As String = String.Empty
        Dim Text As String = String.Empty
        Dim AnswerLines As String = String.Empty

        For Each Line As String In If(Qd.Question, "").Replace(vbCr, "").Split(CChar(vbLf))
            Line = Line.Trim
            If Line = "" Then Continue For
            Dim Par As New StructQuesMap.StructMapPar With {.Text = Line, .Zone = EnumQuesZone.Question}
            Select Case True
                Case Line.StartsWith("--")
                    Par.Zone = EnumQuesZone.Answer
                    Par.Text = Line.Substring(2).Trim
                Case Line.StartsWith("=<")
                    Par.Zone = EnumQuesZone.CommentLeft
                Case Line.StartsWith("=")
                    Par.Zone = EnumQuesZone.CommentAnswer
            End Select
            Pars.Add(Par)
        Next

        For ParX As Integer = 0 To Pars.Count - 1
            Dim Par As StructQuesMap.StructMapPar = Pars(ParX)
            Select Case Par.Zone
                Case EnumQuesZone.Question
                    StringAddDelim(Text, " ")
                    Text &= Par.Text
                    Dim NextX As Integer = ParX + 1
                    Do While NextX < Pars.Count AndAlso (Pars(NextX).Zone = EnumQuesZone.CommentLeft Or Pars(NextX).Zone = EnumQuesZone.CommentAnswer)
                        NextX += 1
                    Loop
                    If NextX < Pars.Count AndAlso Pars(NextX).Zone = EnumQuesZone.Answer Then
                        Questions.Add(New StructQuesMap.StructMapQuestion With {.ParX = ParX, .AnswerX = -1, .Points = QuesMapPoints(Par.Text, Leadin)})
                    ElseIf Questions.Count = 0 Then
                        StringAddDelim(Leadin, " ")
                        Leadin &= Par.Text
                    End If
                Case EnumQuesZone.Answer
                    ' Answer lines above any question line belong to a question made of the first
                    ' paragraph.
                    If Questions.Count = 0 Then Questions.Add(New StructQuesMap.StructMapQuestion With {.ParX = 0, .AnswerX = -1})
                    Dim QuestionX As Integer = Questions.Count - 1
                    Dim Answer As New StructQuesMap.StructMapAnswer With {.ParX = ParX, .QuestionX = QuestionX}
                    Answer.Edit = BracketsDelete("[]", Par.Text).Trim
                    Dim RefxLow As Integer = Qd.RefxLow
                    Dim RefxHigh As Integer = Qd.RefxHigh
                    If Par.Text.Contains("[") Then
                        Dim Refs() As ModSt.StructRef = ModSt.RefGet(Par.Text, True, False, False)
                        If Refs IsNot Nothing AndAlso Refs.Length > 0 Then
                            RefxLow = Refs(0).RefxLow
                            RefxHigh = Refs(0).RefxHigh
                        End If
                    End If
                    Answer.Location = QuesMapLocation(Answer.Edit, RefxLow, RefxHigh)
                    Dim Question As StructQuesMap.StructMapQuestion = Questions(QuestionX)
                    If Question.AnswerX = -1 Then Question.AnswerX = Answers.Count
                    Question.Nans += 1
                    Questions(QuestionX) = Question
                    Answers.Add(Answer)
                    StringAddDelim(AnswerLines, vbLf)
                    AnswerLines &= Par.Text
            End Select
        Next

        Map.Pars = Pars.ToArray
        Map.Questions = Questions.ToArray
        If Answers.Count > 0 Then Map.Answers = Answers.ToArray
        Map.Leadin = If(Questions.Count > 0, Leadin, "")
        Map.Question = If(Questions.Count > 0, Pars(Questions(0).ParX).Text, Text)
        Map.Answer = If(Qd.Answer <> "", Qd.Answer, AnswerLines)
        Return Map
    End Function

    ''' <summary>
    ''' Where the answer's words stand in the verses RefxLow to RefxHigh: the first verse and word
    ''' position (from 1) at which they all appear in order, ignoring case. An answer not found in
    ''' the text keeps RefxLow and position 0. Wlen is the answer's word count.
    ''' </summary>
    Private Function QuesMapLocation(Edit As String, RefxLow As Integer, RefxHigh As Integer) As ModSt.StructLocation
        Dim Location As New ModSt.StructLocation With {.Refx = RefxLow}
        Dim Words() As StructParse = ModSt.ParseText(Edit, False, 0, False)
        Location.Wlen = Words.Length - 1
        For Refx As Integer = NotLessThan(RefxLow, 1) To NotGreaterThan(NotLessThan(RefxHigh, RefxLow), ModSt.TextData.Verses.GetUpperBound(0))
            Dim Verse() As StructParse = ModSt.ParseText(ModSt.TextData.Verses(Refx).Text, False, 0, False)
            For Wpos As Integer = 1 To Verse.Length - Location.Wlen
                Dim Matched As Boolean = Location.Wlen > 0
                For W As Integer = 1 To Location.Wlen
                    If Not String.Equals(Verse(Wpos + W - 1).Word, Words(W).Word, StringComparison.OrdinalIgnoreCase) Then
                        Matched = False
                        Exit For
                    End If
                Next
                If Matched Then
                    Location.Refx = Refx
                    Location.Wpos = Wpos
                    Exit For
                End If
            Next
            If Location.Wpos > 0 Then Exit For
        Next
        If Location.Refx >= 1 And Location.Refx <= ModSt.TextData.Verses.GetUpperBound(0) Then Location.Ref = ModSt.TextData.Verses(Location.Refx).Ref
        Return Location
    End Function

    ''' <summary>
    ''' The points a question names ("For 10 points"), or its lead-in names ("For 5 points each:").
    ''' </summary>
    Private Function QuesMapPoints(ParText As String, Leadin As String) As Integer
        For Each Arg As String In {ParText, Leadin}
            Dim Found As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(Arg, "\bFOR (\d+) POINTS?\b", Text.RegularExpressions.RegexOptions.IgnoreCase)
            If Found.Success Then Return CInt(Found.Groups(1).Value)
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Only the answers are printed from the map; the question paragraphs stay so that their
    ''' indexes hold. RemoveNumbers drops a leading "1.", "2)" or "(3)" from each answer.
    ''' </summary>
    Public Sub QuesMapAnsverses(ByRef Map As StructQuesMap, RemoveNumbers As Boolean)
        If Not RemoveNumbers OrElse Map.Answers Is Nothing Then Exit Sub
        For X As Integer = 0 To Map.Answers.Length - 1
            Map.Answers(X).Edit = Text.RegularExpressions.Regex.Replace(Map.Answers(X).Edit, "^\(?\d+[\.\)]\s*", "")
        Next
    End Sub

    ''' <summary>
    ''' The JBQ answer with its lines joined by QuesLineFeedDelimiter. Alternates in {} and ids in
    ''' &lt;&gt; are kept only when asked for.
    ''' </summary>
    Public Function QuesMapAnswerJb(Qd As StructQuesQd, ShowAlternate As Boolean, ShowId As Boolean) As StructQuesMapAnswerJBQ
        Dim Answer As String = If(Qd.Answer, "")
        If Not ShowAlternate Then Answer = BracketsDelete("{}", Answer)
        If Not ShowId Then Answer = BracketsDelete("<>", Answer)
        Dim Lines As New List(Of String)
        For Each Line As String In Answer.Replace(vbCr, "").Split(CChar(vbLf))
            If Line.Trim <> "" Then Lines.Add(Line.Trim)
        Next
        Return New StructQuesMapAnswerJBQ With {.AnswerEdited = Join(Lines.ToArray, QuesLineFeedDelimiter)}
    End Function

    ''' <summary>
    ''' One verse under the answers: its reference (bold on a card) and text, with the question's
    ''' keyword in bold.
    ''' </summary>
    Public Function QuesAnsversesFormatVerse(Scheme As ModRtz.EnumMarkupScheme, FormatSettings As StructQuesFormatSettings, Qd As StructQuesQd, Map As StructQuesMap,
                                             Refx As Integer, Keywordx As Integer, Card As Boolean) As String
        Dim Ref As String = ModSt.TextData.Verses(Refx).Ref
        Dim Verse As String = ModSt.TextData.Verses(Refx).Text
        Select Case Scheme
            Case ModRtz.EnumMarkupScheme.Html
                Return "<br><i>" & Ref & " " & Verse & "</i>"
            Case Else
                If Keywordx > 0 Then
                    Dim Word As String = ModSt.TextData.Wordxs(Keywordx).Word
                    Verse = Verse.Replace(Word, "├\b1┤" & Word & "├\b0┤")
                End If
                If Card Then Ref = "├\b1┤" & Ref & "├\b0┤"
                Return "├Li" & FormatSettings.Tabs(2).ToString & "┤" & ModRtz.RtzFontx(FormatSettings.Fontx, FormatSettings.FontSize * 0.8, 0, 0, 0) & Ref & " " & Verse
        End Select
    End Function

#End Region

#Region "References"

    ''' <summary>
    ''' Every verse the text refers to, each once, in order.
    ''' </summary>
    Public Function QuesRefxsGet(Arg As String) As List(Of Integer)
        Dim Refxs As New List(Of Integer)
        Dim Refs() As ModSt.StructRef = ModSt.RefGet(Arg, True, False, False)
        If Refs IsNot Nothing Then
            For Each Ref As ModSt.StructRef In Refs
                For Refx As Integer = Ref.RefxLow To NotLessThan(Ref.RefxHigh, Ref.RefxLow)
                    If Not Refxs.Contains(Refx) Then Refxs.Add(Refx)
                Next
            Next
        End If
        Refxs.Sort()
        Return Refxs
    End Function

    ''' <summary>
    ''' The longest run of consecutive verses the answer refers to (0 with none).
    ''' </summary>
    Public Function QuesConsecutiveCount(Answer As String) As Integer
        Dim Longest, Run As Integer
        Dim Last As Integer = -1
        For Each Refx As Integer In QuesRefxsGet(Answer)
            If Refx = Last + 1 Then Run += 1 Else Run = 1
            If Run > Longest Then Longest = Run
            Last = Refx
        Next
        Return Longest
    End Function

    ''' <summary>
    ''' Sets RefxLow and RefxHigh to the first and last verse the text refers to; without a
    ''' reference they keep their values.
    ''' </summary>
    Public Sub RefHighLow(Arg As Object, Text As String, ByRef RefxLow As Integer, ByRef RefxHigh As Integer)
        Dim Refxs As List(Of Integer) = QuesRefxsGet(Text)
        If Refxs.Count > 0 Then
            RefxLow = Refxs(0)
            RefxHigh = Refxs(Refxs.Count - 1)
        End If
    End Sub

    ''' <summary>
    ''' A question is review when its verse comes before the file's range.
    ''' </summary>
    Public Function QuesReview(Range As ModSt.StructRange, Refx As Integer) As Boolean
        If Range.Type = EnumRangeType.None Then Return False
        Dim Refxs() As Integer = ModSt.RangeRefxs(Range, False)
        Return Refxs IsNot Nothing AndAlso Refxs.Length > 0 AndAlso Refx < Refxs.Min
    End Function

#End Region

#Region "Format"

    ''' <summary>
    ''' Formats one question in the layout of the current organization.
    ''' </summary>
    Public Function QuesFormat(Scheme As ModRtz.EnumMarkupScheme, g As Graphics, Qi As StructQuesQi, Qd As StructQuesQd, NbrText As String, FormatSettings As StructQuesFormatSettings) As String
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.JBQ, EnumOrgcodex.JBQX : Return QuesFormat_JBQ(Scheme, Qd, NbrText, FormatSettings)
            Case EnumOrgcodex.PH : Return QuesFormat_PH(Scheme, Qd, NbrText, FormatSettings)
            Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR : Return QuesFormat_UPCI(Scheme, g, Qd, Qi, NbrText, FormatSettings)
            Case EnumOrgcodex.AACS : Return QuesFormat_AACS(Scheme, Qd, NbrText, FormatSettings)
            Case EnumOrgcodex.FM : Return QuesFormat_FM(Scheme, Qd, NbrText, FormatSettings)
            Case EnumOrgcodex.BQF : Return QuesFormat_BQF(Scheme, Qd, NbrText, FormatSettings)
            Case EnumOrgcodex.MLQ : Return QuesFormat_MLQ(Scheme, Qd, NbrText, FormatSettings)
            Case EnumOrgcodex.CMA : Return QuesFormat_CMA(Scheme, Qd, NbrText, FormatSettings)
            Case EnumOrgcodex.NAZ : Return QuesFormat_NZ(Scheme, Qd, NbrText, FormatSettings)
            Case EnumOrgcodex.MACSA : Return QuesFormat_MC(Scheme, Qd, NbrText, FormatSettings)
            Case Else : Return QuesFormat_EFC(Scheme, Qd, NbrText, FormatSettings)
        End Select
    End Function

    ''' <summary>
    ''' Tab stops from Indent: number, question, answer, second answer column (halfway across the
    ''' rest) and the right edge. A step is the width of "000." in the font.
    ''' </summary>
    Public Function QuesFormatTabs(g As Graphics, Font As Font, Indent As Integer, Width As Integer) As Integer()
        Dim Stepx As Integer = CInt(g.MeasureString("000.", Font).Width)
        Dim Answers As Integer = Indent + 3 * Stepx
        Return {Indent, Indent + Stepx, Indent + 2 * Stepx, Answers, Answers + (Width - Answers) \ 2, Width}
    End Function

    ''' <summary>
    ''' The number shown for a question: its number in the set with sets, else the number passed
    ''' (a list passes its row index, which counts from 0). Printed numbers end in a period.
    ''' </summary>
    Public Function QuesNbrDisplay(Qi As StructQuesQi, Qd As StructQuesQd, Nbr As Integer, SetFlag As Boolean, Printed As Boolean) As String
        Dim Number As Integer = If(SetFlag, Qd.Nbr, If(Printed, Nbr, Nbr + 1))
        Return Number.ToString & If(Printed, ".", "")
    End Function

    ''' <summary>
    ''' Draws the formatted question, wrapped to the panel's width, into the picture box, which
    ''' takes the height of the text: ModRtz lays it out once to measure (PrintY ends below it) and
    ''' once to draw. With ScrollToBottom the end of a question taller than the panel is shown.
    ''' </summary>
    Public Sub QuesPic(Pan As Panel, Pic As PictureBox, Qi As StructQuesQi, Qd As StructQuesQd, NbrText As String, FormatSettings As StructQuesFormatSettings, ScrollToBottom As Boolean)
        Dim Width As Integer = NotLessThan(Pan.ClientSize.Width - 5, 1)
        ModRtz.PrintFont = New Font(SettingsFonts(0, FormatSettings.Fontx).Font.Name, FormatSettings.FontSize)
        ModRtz.PrintMarginLeft = 0
        ModRtz.PrintY = 0
        Dim Bmp As New Bitmap(Width, 1)
        Dim g As Graphics = Graphics.FromImage(Bmp)
        FormatSettings.Width = Width
        If FormatSettings.Tabs Is Nothing Then FormatSettings.Tabs = QuesFormatTabs(g, ModRtz.PrintFont, 0, Width)
        Dim Text As String = QuesFormat(ModRtz.EnumMarkupScheme.Rtz, g, Qi, Qd, NbrText, FormatSettings)
        ModRtz.RtzParse(g, True, Text, Width, 0, 0, False, True)
        Dim Height As Integer = NotLessThan(CInt(ModRtz.PrintY) + 1, 1)
        g.Dispose()
        Bmp.Dispose()

        Bmp = New Bitmap(Width, Height)
        g = Graphics.FromImage(Bmp)
        g.Clear(Color.White)
        ModRtz.PrintY = 0
        ModRtz.RtzParse(g, True, Text, Width, 0, 0, True, False)
        g.Dispose()

        Pic.Image = Bmp
        Pic.Width = Width
        Pic.Height = Height
        Pic.Top = 0
        If ScrollToBottom AndAlso Pic.Height > Pan.Height Then Pic.Top = Pan.Height - Pic.Height
    End Sub

#End Region

#Region "Sets"

    ''' <summary>
    ''' The division a file was made for (its Control record), or with no file the division chosen
    ''' in the settings.
    ''' </summary>
    Public Function FileDriver(File As String, Alternate As Boolean) As String
        If File <> "" Then Return SQLiteDbControlRead(File).Driver
        Return SettingsGlobal(0, EnumSettingsGlobal.Division).Str
    End Function

    ''' <summary>
    ''' Numbers the set's toss-ups 1, 2, 3… and its bonuses 1, 2, 3… in their present order, so each
    ''' toss-up shares its number with its bonus.
    ''' </summary>
    Public Sub QuesSetRenumber(File As String, Qi As StructQuesQi, Setx As Integer, SetQuesPer As Integer)
        Dim Conn As SQLite.SQLiteConnection = SQLiteConn(File)
        Dim Keys As New List(Of Integer)
        Dim Nbrs As New List(Of Integer)
        Dim Counts(1) As Integer
        Dim Cmd As New SQLite.SQLiteCommand("SELECT QuesKey, QuesKind FROM Ques WHERE QuesSet=@QuesSet ORDER BY QuesNbr, QuesKey", Conn)
        Cmd.Parameters.AddWithValue("@QuesSet", Setx)
        Dim Dr As SQLite.SQLiteDataReader = Cmd.ExecuteReader
        Do While Dr.Read
            Dim Tubo As EnumQuesTubo = QuesKindTubo(SqlGetValueInt(Dr, "QuesKind"))
            Counts(Tubo) += 1
            Keys.Add(SqlGetValueInt(Dr, "QuesKey"))
            Nbrs.Add(Counts(Tubo))
        Loop
        Dr.Close()
        Cmd.Dispose()

        SQLiteCmdBegin(Conn)
        Cmd = SQLiteParm(Conn, ColNameQuesQues, {"QuesNbr"}, "QuesKey=@QuesKey", False)
        Cmd.Parameters.Add(New SQLite.SQLiteParameter("@QuesKey"))
        For X As Integer = 0 To Keys.Count - 1
            Cmd.Parameters("@QuesNbr").Value = Nbrs(X)
            Cmd.Parameters("@QuesKey").Value = Keys(X)
            Cmd.ExecuteNonQuery()
        Next
        SQLiteCmdCommit(Conn)
        Cmd.Dispose()
        Conn.Close()
        Conn.Dispose()
    End Sub

    ''' <summary>
    ''' Moves the questions selected in the index list (keys in their Tags) to the end of ToSet.
    ''' </summary>
    Public Sub QuesMove(File As String, Qi As StructQuesQi, LsvSet As ListViewEx, LsvIndex As ListViewEx, FromSet As Integer, ToSet As Integer)
        Dim Conn As SQLite.SQLiteConnection = SQLiteConn(File)
        Dim Cmd As New SQLite.SQLiteCommand("SELECT MAX(QuesNbr) FROM Ques WHERE QuesSet=@QuesSet", Conn)
        Cmd.Parameters.AddWithValue("@QuesSet", ToSet)
        Dim Max As Object = Cmd.ExecuteScalar
        Dim Nbr As Integer = If(IsDBNull(Max), 0, CInt(Max))
        Cmd.Dispose()

        SQLiteCmdBegin(Conn)
        Cmd = SQLiteParm(Conn, ColNameQuesQues, {"QuesSet", "QuesNbr"}, "QuesKey=@QuesKey", False)
        Cmd.Parameters.Add(New SQLite.SQLiteParameter("@QuesKey"))
        For Each Item As ListViewItem In LsvIndex.SelectedItems
            Nbr += 1
            Cmd.Parameters("@QuesSet").Value = ToSet
            Cmd.Parameters("@QuesNbr").Value = Nbr
            Cmd.Parameters("@QuesKey").Value = CInt(Val(Item.Tag))
            Cmd.ExecuteNonQuery()
        Next
        SQLiteCmdCommit(Conn)
        Cmd.Dispose()
        Conn.Close()
        Conn.Dispose()
    End Sub

    ''' <summary>
    ''' Finds the dragged item and the item it is dropped on in the list that raised the event.
    ''' False when either is missing or they are the same item.
    ''' </summary>
    Public Function QuesDragDropInit(sender As Object, e As DragEventArgs, ByRef dragItem As ListViewItem, ByRef dropItem As ListViewItem, ByRef dragIndex As Integer, ByRef dropIndex As Integer) As Boolean
        Dim Lsv As ListView = CType(sender, ListView)
        dragItem = CType(e.Data.GetData(GetType(ListViewItem)), ListViewItem)
        Dim Posi As Point = Lsv.PointToClient(New Point(e.X, e.Y))
        dropItem = Lsv.GetItemAt(Posi.X, Posi.Y)
        If dragItem Is Nothing OrElse dropItem Is Nothing OrElse dragItem Is dropItem Then Return False
        dragIndex = dragItem.Index
        dropIndex = dropItem.Index
        Return True
    End Function

    ''' <summary>
    ''' A set whose question count differs from the file's questions per set is flagged Medium.
    ''' </summary>
    Public Function QuesErrorDistribution(Conn As SQLite.SQLiteConnection, Setx As Integer, Qi As StructQuesQi) As EnumQuesErrorLevel
        Dim Cmd As New SQLite.SQLiteCommand("SELECT COUNT(*) FROM Ques WHERE QuesSet=@QuesSet", Conn)
        Cmd.Parameters.AddWithValue("@QuesSet", Setx)
        Dim Count As Integer = Convert.ToInt32(Cmd.ExecuteScalar)
        Cmd.Dispose()
        If Qi.SetQuesPer > 0 AndAlso Count <> Qi.SetQuesPer Then Return EnumQuesErrorLevel.Medium
        Return EnumQuesErrorLevel.None
    End Function

    ''' <summary>
    ''' Groups the questions by set, in the order the sets first appear.
    ''' </summary>
    Public Function QuizlikeFromQds(Qds As List(Of StructQuesQd), Filters As StructFilters) As List(Of StructQuizlike)
        Dim Quizlikes As New List(Of StructQuizlike)
        For Each Qd As StructQuesQd In Qds
            Dim Setx As Integer = Qd.Setx
            Dim Index As Integer = Quizlikes.FindIndex(Function(Quizlike) Quizlike.Setx = Setx)
            If Index = -1 Then
                Quizlikes.Add(New StructQuizlike With {.Setx = Setx, .Qds = New List(Of StructQuesQd)})
                Index = Quizlikes.Count - 1
            End If
            Quizlikes(Index).Qds.Add(Qd)
        Next
        Return Quizlikes
    End Function

#End Region

End Module
