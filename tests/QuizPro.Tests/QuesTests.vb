''' <summary>
''' ModQues's question file and query layer over the BQF sample, behind the key check (QpEnv).
''' </summary>
Public Class QuesTests
    Private Shared ReadOnly QuesFile As String = Path.Combine(QpEnv.ProgFolder, "Questions BQF.qofficial")

    Shared Sub New()
        QpEnv.Init()
    End Sub

    Private Shared Function Custom(Low As Integer, High As Integer) As QuizPro.ModSt.StructRange
        Return New QuizPro.ModSt.StructRange With {.Type = QuizPro.ModSt.EnumRangeType.Custom, .CustomRefxLow = Low, .CustomRefxHigh = High}
    End Function

    Private Shared Function Keys(Qds() As QuizPro.ModQues.StructQuesQd) As Integer()
        Return Qds.Select(Function(Qd) Qd.Key).ToArray
    End Function

    <Fact> Public Sub QuesStartOpensTheOfficialFile()
        ' QpEnv.Init ran QuesStart as the program's start does.
        Dim Message As String = String.Empty
        Assert.True(QuizPro.ModSql.SQLiteDbControlCheck("", "", QuesFile, True, False, False, Nothing, "", Message), Message)
        Assert.Equal(QuesFile, QuizPro.ModQues.QuesFileOfficial)
        Dim Qi As QuizPro.ModQues.StructQuesQi = QuizPro.ModQues.QuesFileToQi(QuizPro.ModQues.QuesFileOfficial, False)
        Assert.Equal("BQF sample questions", Qi.Descrip)
        Assert.Equal(14, Qi.QuesMax)
    End Sub

    ''' <summary>
    ''' As FrmStart.StartSelectQues: the false answers take the filters alone, the questions the
    ''' filters and the range (tested on QuesRefxLow).
    ''' </summary>
    <Fact> Public Sub RangeAndFiltersSelectTheirQuestionsOnly()
        Dim Sql As String = QuizPro.ModSql.SqlAnd(QuizPro.ModSql.SqlParen("QuesKind=0 OR QuesKind=6"), QuizPro.ModSql.SqlParen(""))
        Dim FromSql As String = QuizPro.ModQues.QuesSql(Nothing, Nothing, False, False, Sql, True)
        Dim Qds() As QuizPro.ModQues.StructQuesQd = QuizPro.ModQues.QuesRangeToQd({QuesFile}, FromSql, False, QuizPro.ModCommon.EnumSortOrder.Chrono)
        Assert.Equal({1, 13, 2, 14}, Keys(Qds))

        FromSql = QuizPro.ModSql.SqlAnd(QuizPro.ModQues.QuesSql(Custom(1, 6), Nothing, False, False, Sql, True), Sql)
        Qds = QuizPro.ModQues.QuesRangeToQd({QuesFile}, FromSql, False, QuizPro.ModCommon.EnumSortOrder.Chrono)
        Assert.Equal({1, 13}, Keys(Qds))
        Assert.Equal("Who carried a basket of bread and cheese?", Qds(0).Question)
        Assert.Equal("Tobin [her brother]", Qds(0).Answer)
        Assert.Equal(3, Qds(0).RefxLow)
        Assert.Equal(CInt(QuizPro.ModQues.EnumQuesKindBQF.Q_Quote), Qds(1).Kind)

        FromSql = QuizPro.ModQues.QuesSql(Custom(13, 17), Nothing, False, False, Sql, True)
        Assert.Null(QuizPro.ModQues.QuesRangeToQd({QuesFile}, FromSql, False, QuizPro.ModCommon.EnumSortOrder.Chrono))
    End Sub

    <Fact> Public Sub OnlyTheLowVerseMustBeInTheRangeWithGetRefxOnly()
        ' Question 11 covers verses 5-6.
        Dim Qds() As QuizPro.ModQues.StructQuesQd = QuizPro.ModQues.QuesRangeToQd({QuesFile}, QuizPro.ModQues.QuesSql(Custom(1, 5), Nothing, False, False, "", True), False, QuizPro.ModCommon.EnumSortOrder.Key)
        Assert.Contains(11, Keys(Qds))
        Qds = QuizPro.ModQues.QuesRangeToQd({QuesFile}, QuizPro.ModQues.QuesSql(Custom(1, 5), Nothing, False, False, "", False), False, QuizPro.ModCommon.EnumSortOrder.Key)
        Assert.Equal({1, 3, 5, 7, 9, 13}, Keys(Qds))
    End Sub

    ''' <summary>
    ''' As FrmStart.Load and StartSelectQues for BQF: the kind list with its counts for the range,
    ''' then two kinds checked instead of All.
    ''' </summary>
    <Fact> Public Sub KindListFiltersAndCountsAsFrmStartSetsIt()
        Dim Lsv0 As New QuizPro.ListViewEx With {.CheckBoxes = True, .Width = 200}
        Dim Lsv1 As New QuizPro.ListViewEx With {.CheckBoxes = True}
        QuizPro.ModQues.QuesSellistCols(Lsv0, True, True, True, , True, True)
        QuizPro.ModQues.QuesSellistKind(Lsv0, QuizPro.ModQues.EnumQuesTubo.Tossup, False, True, True)
        QuizPro.ModQues.QuesSellistCounts({QuesFile}, Lsv0, 0, QuizPro.ModQues.QuesSql(Custom(7, 12), Nothing, False, False))
        Assert.Equal(8, Lsv0.Items.Count)
        Assert.True(Lsv0.Items(0).Checked)
        Assert.Equal("7", Lsv0.Items(0).SubItems("Total").Text)
        Assert.Equal("Who/Whom/Whose", Lsv0.Items("Kind0").SubItems("Title").Text)
        Assert.Equal("1", Lsv0.Items("Kind0").SubItems("Total").Text)

        Lsv0.Items("Kind1").Checked = True
        Lsv0.Items("Kind5").Checked = True
        Lsv0.Items(0).Checked = False
        Dim Sql As String = QuizPro.ModSql.SqlAnd(QuizPro.ModSql.SqlParen(QuizPro.ModSql.SqlLsv(Lsv0)), QuizPro.ModSql.SqlParen(QuizPro.ModSql.SqlLsv(Lsv1)))
        Dim FromSql As String = QuizPro.ModSql.SqlAnd(QuizPro.ModQues.QuesSql(Custom(7, 12), Nothing, False, False, Sql, True), Sql)
        Assert.Equal({4, 12}, Keys(QuizPro.ModQues.QuesRangeToQd({QuesFile}, FromSql, False, QuizPro.ModCommon.EnumSortOrder.Chrono)))
    End Sub

    <Fact> Public Sub QdComparerOrdersAsItsCallersSort()
        Dim Qds() As QuizPro.ModQues.StructQuesQd = {
            New QuizPro.ModQues.StructQuesQd With {.Key = 1, .RefxLow = 9, .RefxHigh = 9, .Question = "where", .Answer = "A longer answer"},
            New QuizPro.ModQues.StructQuesQd With {.Key = 2, .RefxLow = 4, .RefxHigh = 6, .Question = "What", .Answer = "Short"},
            New QuizPro.ModQues.StructQuesQd With {.Key = 3, .RefxLow = 4, .RefxHigh = 5, .Question = "when", .Answer = "Mid answer"},
            New QuizPro.ModQues.StructQuesQd With {.Key = 4, .RefxLow = 4, .RefxHigh = 5, .Question = "Who", .Answer = "Short"}}
        Array.Sort(Qds, New QuizPro.ModQues.IComparerSortQuesQd(QuizPro.ModCommon.EnumSortOrder.Chrono))
        Assert.Equal({3, 4, 2, 1}, Keys(Qds))
        Array.Sort(Qds, New QuizPro.ModQues.IComparerSortQuesQd(QuizPro.ModCommon.EnumSortOrder.Alpha))
        Assert.Equal({2, 3, 1, 4}, Keys(Qds))
        Array.Sort(Qds, New QuizPro.ModQues.IComparerSortQuesQd(QuizPro.ModCommon.EnumSortOrder.Length))
        Assert.Equal({2, 4, 3, 1}, Keys(Qds))
    End Sub

    ''' <summary>
    ''' As FrmQuesList fills a row, for a question with no header in a Jeopardy file (the list
    ''' shows the header in place of the question): the row holds empty text, not a failure.
    ''' </summary>
    <Fact> Public Sub ListRowOfAQuestionWithoutHeader()
        Dim Lsv As ListView = New QuizPro.ListViewEx
        QuizPro.ModCommon.LsvColAdd(Lsv, QuizPro.ModQues.ColNameQuesPartsSortX, "", 40, HorizontalAlignment.Left, "", False)
        QuizPro.ModCommon.LsvColAdd(Lsv, QuizPro.ModQues.ColNameQuesQues, "Question", 400, HorizontalAlignment.Left, "", False)
        Dim Item As ListViewItem = QuizPro.ModCommon.LsvItemAdd(Lsv)
        Dim Qi As New QuizPro.ModQues.StructQuesQi With {.Segs = QuizPro.ModQues.EnumQuesSegs.Jeopardy}
        QuizPro.ModQues.QuesIndexData(Item, New QuizPro.ModQues.StructQuesQd With {.Question = "Who?"}, Qi, False)
        Assert.Equal({"2", ""}, Item.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(S) S.Text).ToArray)
    End Sub

    ''' <summary>
    ''' The filter lists, built as FrmStart builds its lists: the rating list's ALL row takes rating
    ''' 0 too, a list with no rows for the organization gets no row checked, each type of the
    ''' all-types list carries its own kinds, and a kind's code gives back that kind.
    ''' </summary>
    <Fact> Public Sub FilterListsSelectAndGroupTheirRows()
        Dim Lsv As New QuizPro.ListViewEx With {.CheckBoxes = True}
        Try
            QuizPro.ModCommon.OrgCodex = QuizPro.ModCommon.EnumOrgcodex.FM
            QuizPro.ModQues.QuesSellistCols(Lsv, True, True, True)
            QuizPro.ModQues.QuesSellistRating(Lsv, True)
            Dim Sql As String = QuizPro.ModSql.SqlParen(QuizPro.ModSql.SqlLsv(Lsv))
            QuizPro.ModCommon.OrgCodex = QuizPro.ModCommon.EnumOrgcodex.BQF
            Assert.Equal(14, QuizPro.ModQues.QuesRangeToQd({QuesFile}, QuizPro.ModQues.QuesSql(Nothing, Nothing, False, False, Sql, True), False, QuizPro.ModCommon.EnumSortOrder.Key).Length)

            For Each Org As QuizPro.ModCommon.EnumOrgcodex In {QuizPro.ModCommon.EnumOrgcodex.JBQ, QuizPro.ModCommon.EnumOrgcodex.BQF}
                QuizPro.ModCommon.OrgCodex = Org
                QuizPro.ModQues.QuesSellistCols(Lsv, True, True, True)
                QuizPro.ModQues.QuesSellistPoints(Lsv)
                QuizPro.ModQues.QuesSellistRating(Lsv, True)
                QuizPro.ModQues.QuesSellistLevel(Lsv, True)
                QuizPro.ModQues.QuesSellistDifficulty(Lsv, True)
                Assert.Equal(0, Lsv.Items.Count)
            Next

            QuizPro.ModCommon.OrgCodex = QuizPro.ModCommon.EnumOrgcodex.BBT
            QuizPro.ModQues.QuesSellistCols(Lsv, True, True, True, , True)
            QuizPro.ModQues.QuesSellistTubo(Lsv, -1, False, True, True, False, True)
            Dim KindTags = Lsv.Items.Cast(Of ListViewItem).Select(Function(Item) CStr(Item.Tag)).Where(Function(Tag) Tag IsNot Nothing AndAlso Tag.StartsWith("QuesKind=")).ToArray
            Assert.Equal({"QuesKind=0", "QuesKind=1", "QuesKind=2", "QuesKind=3", "QuesKind=4", "QuesKind=5", "QuesKind=6"}, KindTags)

            QuizPro.ModCommon.OrgCodex = QuizPro.ModCommon.EnumOrgcodex.UPCJR
            Assert.Equal(3, QuizPro.ModQues.QuesKindFromCode(QuizPro.ModQues.QuesKindToCode(3)))
        Finally
            QuizPro.ModCommon.OrgCodex = QuizPro.ModCommon.EnumOrgcodex.BQF
        End Try
    End Sub

    ''' <summary>
    ''' A BBT header that is neither toss-up nor bonus makes a Jeopardy question and parsing stops
    ''' there; an AG header may begin with CONSECUTIVE, with no count before it.
    ''' </summary>
    <Fact> Public Sub HeadersParseAsTheirOrganizationReadsThem()
        Try
            QuizPro.ModCommon.OrgCodex = QuizPro.ModCommon.EnumOrgcodex.BBT
            Dim Qd As New QuizPro.ModQues.StructQuesQd With {.Header = "FINISH THE VERSE", .Question = "Who carried a basket of bread and cheese?", .Answer = "Tobin", .Category = 3}
            Qd = QuizPro.ModQues.QuesParse(QuizPro.ModCommon.EnumOrgcodex.BBT, Qd)
            Assert.Equal(CInt(QuizPro.ModQues.EnumQuesKindBBX.Jeopardy), Qd.Kind)
            Assert.Equal(3, Qd.Category)

            QuizPro.ModCommon.OrgCodex = QuizPro.ModCommon.EnumOrgcodex.AG
            Qd = New QuizPro.ModQues.StructQuesQd With {.Header = "Consecutive verses", .Question = "Quote Harvest 1:1-2.", .Answer = "Tobin"}
            Qd = QuizPro.ModQues.QuesParse(QuizPro.ModCommon.EnumOrgcodex.AG, Qd)
            Assert.Equal(0, Qd.XPartsV)
        Finally
            QuizPro.ModCommon.OrgCodex = QuizPro.ModCommon.EnumOrgcodex.BQF
        End Try
    End Sub

    ''' <summary>
    ''' What ModQues counts: a tag met once counts 1, a one-word answer is rated no slower than a
    ''' four-word one, and a middle fragment counts once for each word that holds it.
    ''' </summary>
    <Fact> Public Sub TagsAnswersAndWordFragmentsCountOncePerUse()
        Dim TagInfos() As QuizPro.ModQues.StructQuesTagInfo = Nothing
        QuizPro.ModQues.QuesTagInfosFromQd(New QuizPro.ModQues.StructQuesQd With {.Tags = "harvest"}, TagInfos)
        Assert.Equal(1, TagInfos(0).Count)

        Dim Qd As New QuizPro.ModQues.StructQuesQd With {.Question = "Who carried a basket of bread and cheese?" & vbLf & "--Tobin"}
        Assert.Equal(1, QuizPro.ModQues.QuesSpeedCalc(Qd))

        Dim Wordxs = QuizPro.ModSt.TextData.Wordxs
        Dim Naughtys = QuizPro.ModQues.QuesNaughtys
        Try
            ' Each word holds AR once: two words, fewer than the four a fragment needs.
            QuizPro.ModSt.TextData.Wordxs = {Nothing, New QuizPro.ModSt.StructTextData.StructWordx With {.Word = "MARSH"}, New QuizPro.ModSt.StructTextData.StructWordx With {.Word = "PARKS"}}
            QuizPro.ModQues.QuesNaughtys = {}
            GetType(QuizPro.ModQues).GetMethod("QuesWordSubjectCreate", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, Nothing)
            Assert.DoesNotContain("AR", QuizPro.ModQues.QuesWordSubjectMids)
        Finally
            QuizPro.ModSt.TextData.Wordxs = Wordxs
            QuizPro.ModQues.QuesNaughtys = Naughtys
        End Try
    End Sub
End Class
