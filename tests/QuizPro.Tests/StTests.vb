''' <summary>
''' ModSt and the Range control over the St BQF sample, behind the key check (QpEnv).
''' </summary>
Public Class StTests
    ''' <summary>
    ''' Shared Sub New runs once, before the first use of the class, so every test here reads the
    ''' same sample text that QpEnv.Init loads.
    ''' </summary>
    Shared Sub New()
        QpEnv.Init()
    End Sub

    ''' <summary>
    ''' The chapter list is each chapter number followed by "~", as in "2~" or "1~3~" below.
    ''' </summary>
    Private Shared Function Chapters(List As String) As QuizPro.ModSt.StructRange
        Return New QuizPro.ModSt.StructRange With {.Type = QuizPro.ModSt.EnumRangeType.Chapters, .Chapters = List}
    End Function

    ''' <summary>
    ''' Low and high are verse indexes (refxs); Custom(4, 4) is the single verse 4, as RangeRefxs
    ''' shows.
    ''' </summary>
    Private Shared Function Custom(Low As Integer, High As Integer) As QuizPro.ModSt.StructRange
        Return New QuizPro.ModSt.StructRange With {.Type = QuizPro.ModSt.EnumRangeType.Custom, .CustomRefxLow = Low, .CustomRefxHigh = High}
    End Function

    <Fact> Public Sub TextStartLoadsTheSample()
        With QuizPro.ModSt.TextData
            ' The upper bound 17 is the last refx that chapter 3 reaches in RangeRefxs below, and
            ' chapter 2 runs from refx 7 to 12, so these arrays are read from index 1.
            Assert.Equal(17, .Verses.GetUpperBound(0))
            Assert.Equal(3, .Chapters.GetUpperBound(0))
            Assert.Equal(7, .Chapters(2).RefxLow)
            Assert.Equal(12, .Chapters(2).RefxHigh)
            Assert.Equal("Har 2", .Chapters(2).Maxi)
            Assert.Equal(7, .Breakdowns.Length)
            Assert.Equal("Har2", .Breakdowns(1).Code)
            ' Breakdown 1 is Har2 and breakdown 3 is U1, which spans refxs 1 to 12; verse 8 is in
            ' chapter 2, so it falls in both.
            Assert.Equal({1, 3, 5, 6}, .Verses(8)._Breakdownxs.ToArray) ' Har2, U1, DRY, B1
            Assert.Equal(QuizPro.ModSt.EnumRangeFilter.Memory, .Verses(4)._Memory)
            Assert.Equal("Hv 2:2", .Verses(8).Ref)
            ' The lookup ignores case: "mara" finds the entry stored as "MARA", while a word not
            ' on the list, such as "pumpkin", gives 0.
            Dim Mara As Integer = QuizPro.ModSt.WordWordx("mara")
            Assert.Equal("MARA", .Wordxs(Mara).Word)
            Assert.Equal(QuizPro.ModSt.EnumListid.ProperPeople, .Wordxs(Mara).Listid)
            Assert.Equal(0, QuizPro.ModSt.WordWordx("pumpkin"))
            ' WordxListids returns every list the word is on, here two of them.
            Assert.Equal({QuizPro.ModSt.EnumListid.Foods, QuizPro.ModSt.EnumListid.Keywords1}, QuizPro.ModSt.WordxListids(QuizPro.ModSt.WordWordx("CIDER"), False).ToArray)
        End With
    End Sub

    <Fact> Public Sub ParseTextSplitsAVerseWithPunctuation()
        ' “We will plant ten new trees,” said Mara, “before the rain comes.”
        Dim Parses = QuizPro.ModSt.ParseText(QuizPro.ModSt.TextData.Verses(4).Text, True, 0, False, "")
        Assert.Equal(12, Parses.GetUpperBound(0))
        Assert.Equal(ChrW(&H201C), Parses(1).Bef)
        Assert.Equal("We", Parses(1).Word)
        Assert.Equal("trees", Parses(6).Word)
        Assert.Equal("," & ChrW(&H201D) & " ", Parses(6).Aft)
        Assert.Equal("Mara", Parses(8).Word)
        Assert.Equal(", ", Parses(8).Aft)
        Assert.Equal(ChrW(&H201C), Parses(9).Bef)
        Assert.Equal("." & ChrW(&H201D), Parses(12).Aft)
        Assert.Equal(QuizPro.ModSt.WordWordx("MARA"), Parses(8).WordxKey)
        Assert.Equal(QuizPro.ModSt.TextData.Verses(4).Text, String.Concat(Parses.Select(Function(P) P.Full)))
        ' Verse tags stay before the word; joined words stay whole; unknown words get key 0.
        Parses = QuizPro.ModSt.ParseText("[00] The Weavers' count: forty-two, 3:16-18 (3) pumpkins", True, 0, False)
        Assert.Equal("[00] ", Parses(1).Bef)
        Assert.Equal({"", "The", "Weavers'", "count", "forty-two", "3:16-18", "3", "pumpkins"}, Parses.Select(Function(P) P.Word).ToArray)
        Assert.Equal("(", Parses(6).Bef)
        Assert.Equal(") ", Parses(6).Aft)
        Assert.Equal(0, Parses(7).WordxKey)
        Assert.NotEqual(0, Parses(2).WordxKey)
    End Sub

    <Fact> Public Sub RefxFormatAndRangeRefxs()
        ' A second refx of 0 gives a single verse; 9 and 10 in one chapter give "2:3-4", and 5 to
        ' 9 crosses into chapter 2, giving "1:5-2:3"; the style only picks the book-name form.
        Assert.Equal("Har 1:4", QuizPro.ModSt.RefxFormat(4, 0, QuizPro.ModSt.EnumRefStyle.Maxi))
        Assert.Equal("Harvest 2:3-4", QuizPro.ModSt.RefxFormat(9, 10, QuizPro.ModSt.EnumRefStyle.Full))
        Assert.Equal("Hv 1:5-2:3", QuizPro.ModSt.RefxFormat(5, 9, QuizPro.ModSt.EnumRefStyle.Mini))
        Assert.Equal({4}, QuizPro.ModSt.RangeRefxs(Custom(4, 4), False))
        Assert.Equal({5, 6, 7}, QuizPro.ModSt.RangeRefxs(Custom(5, 7), False))
        Assert.Equal(Enumerable.Range(7, 6).ToArray, QuizPro.ModSt.RangeRefxs(Chapters("2~"), False))
        ' Chapters 1 and 3 give refxs 1 to 6 and 13 to 17, skipping chapter 2's refxs 7 to 12.
        Assert.Equal({1, 2, 3, 4, 5, 6, 13, 14, 15, 16, 17}, QuizPro.ModSt.RangeRefxs(Chapters("1~3~"), False))
        ' With True, chapter 2 gives only 9 and 10, the same verses as the memory passage
        ' MemoryDbRead returns for that chapter.
        Assert.Equal({9, 10}, QuizPro.ModSt.RangeRefxs(Chapters("2~"), True))
        Dim U1 As New QuizPro.ModSt.StructRange With {.Type = QuizPro.ModSt.EnumRangeType.Breakdown, .Breakdownx = 3}
        Assert.Equal(Enumerable.Range(1, 12).ToArray, QuizPro.ModSt.RangeRefxs(U1, False))
        Assert.Null(QuizPro.ModSt.RangeRefxs(New QuizPro.ModSt.StructRange, False))
        ' Each run of refxs becomes one low/high pair on the given field prefix, and the runs are
        ' joined with OR.
        Assert.Equal("((QuesRefxLow>=1 AND QuesRefxHigh<=6) OR (QuesRefxLow>=13 AND QuesRefxHigh<=17))", QuizPro.ModSt.RangeSql(Chapters("1~3~"), "QuesRefx", True, False, False))
        Dim Refs = QuizPro.ModSt.RefGet("See Har 1:5-2:3 and Harvest 3:4.", False, False, False)
        Assert.Equal(2, Refs.Length)
        Assert.Equal({5, 9, 16, 16}, {Refs(0).RefxLow, Refs(0).RefxHigh, Refs(1).RefxLow, Refs(1).RefxHigh})
        ' "Harvest 3:4" is refx 16 because chapter 3 starts at refx 13; Posi 4 is the zero-based
        ' position of "Har" after "See ".
        Assert.Equal(4, Refs(0).Posi)
    End Sub

    <Fact> Public Sub MemoryDbReadReturnsTheRangesMemoryVerses()
        ' Only passages lying wholly inside the range are returned, so Custom(9, 9) holds just
        ' half of 9 to 10 and gives Nothing.
        Dim Memorys = QuizPro.ModSt.MemoryDbRead(Chapters("2~"), QuizPro.ModSt.EnumRangeFilter.All)
        Assert.Single(Memorys)
        Assert.Equal({9, 10}, {Memorys(0).RefxLow, Memorys(0).RefxHigh})
        Assert.Equal("Harvest 2:3-4", Memorys(0).HeadingFull)
        Assert.Equal("Patience", Memorys(0).Prompt)
        Assert.StartsWith("[00] Each child", QuizPro.ModSt.MemorySegsFormatForParsing(Memorys(0).Segs, "[00] "))
        ' The tag is put before each segment, so it appears again before the quoted prompt.
        Assert.Contains(" [00] " & ChrW(&H201C) & "Patience", QuizPro.ModSt.MemorySegsFormatForParsing(Memorys(0).Segs, "[00] "))
        Assert.Null(QuizPro.ModSt.MemoryDbRead(Custom(1, 3), QuizPro.ModSt.EnumRangeFilter.All))
        Assert.Null(QuizPro.ModSt.MemoryDbRead(Custom(9, 9), QuizPro.ModSt.EnumRangeFilter.All)) ' passage only half in range
        Dim Club = QuizPro.ModSt.MemoryDbRead(Chapters("1~2~3~"), QuizPro.ModSt.EnumRangeFilter.Club300)
        Assert.Equal({16}, Club.Select(Function(M) M.RefxLow).ToArray)
        Assert.Equal(2, QuizPro.ModSt.MemoryDbRead(Chapters("1~2~3~"), QuizPro.ModSt.EnumRangeFilter.Verses).Length)
    End Sub

    <Fact> Public Sub SqDbreadReturnsTheRangesStudyQuestions()
        Dim Sqs = QuizPro.ModSt.SqDbread(Chapters("1~"))
        ' The study questions come in refx order, two of them on verse 1; a range holding none
        ' gives Nothing.
        Assert.Equal({1, 1, 3, 5}, Sqs.Select(Function(S) S.Refx).ToArray)
        Assert.Equal("=Riverton", Sqs(0).Answer)
        Assert.Null(QuizPro.ModSt.SqDbread(Custom(2, 2)))
        ' The study-question target turns them into one question per verse.
        Dim Qds = QuizPro.ModQues.QuesQdsFromSqs(Chapters("1~"))
        Assert.Equal({1, 3, 5}, Qds.Select(Function(Q) Q.RefxLow).ToArray)
        Assert.Contains("--In the spring", Qds(0).Question)
    End Sub

    <Fact> Public Sub CompeteRangesComeFromTheChapterBreakdowns()
        ' Only the chapter breakdowns become compete ranges, so U1, breakdown 3, is left out.
        QuizPro.ModMain.QuizProRangesPop()
        Assert.Equal({"Har1", "Har2", "Har3"}, QuizPro.ModMain.QuizProRanges.Select(Function(R) R.Code).ToArray)
        Dim Score As New QuizPro.ModQuizPro.StructQuizProScore With {.RangeCode = "Har2"}
        Assert.Equal("Harvest 2", QuizPro.ModMain.QuizProScoreRangeDescrip(Score, False))
        Assert.Equal("Unit 1 (Har 1:1-2:6)", QuizPro.ModSt.RangeDescrip(New QuizPro.ModSt.StructRange With {.Type = QuizPro.ModSt.EnumRangeType.Breakdown, .Breakdownx = 3}, QuizPro.ModSt.EnumRefStyle.Mini, False, False))
    End Sub

    <Fact> Public Sub RangeControlEditsTheRange()
        Using R As New QuizPro.Range
            R.ShowBreakdownChapters = True
            R.ShowBreakdownUnits = True
            ' The range is set before Initialize, which checks the radio button and the chapter
            ' box from it; box index 1 is chapter 2.
            R.ed = Chapters("2~")
            R.Initialize()
            Assert.True(R.RadChapters.Checked)
            Assert.True(R.ClbChapters.GetItemChecked(1))
            ' Checking a second chapter replaces the first, so only "3~" remains.
            R.ClbChapters.SetItemChecked(2, True) ' single choice: chapter 3 replaces chapter 2
            Assert.Equal("3~", R.ed.Chapters)
            ' The combo follows breakdown order, so index 3 is Breakdownx 3.
            R.CboBreakdown.SelectedIndex = 3 ' Har1, Har2, Har3, U1
            Assert.Equal(QuizPro.ModSt.EnumRangeType.Breakdown, R.ed.Type)
            Assert.Equal(3, R.ed.Breakdownx)
            R.RangeFilter = QuizPro.ModSt.EnumRangeFilter.Memory
            Assert.Equal("Memory verses", R.CbiFilter.Text)
            R.Save = True
            ' Setting Save writes the range, and RangeFromSettings(Main) reads it back.
            Assert.Equal(3, QuizPro.ModSt.RangeFromSettings(QuizPro.ModSt.EnumSettingsRangeFileType.Main).Breakdownx)
        End Using
    End Sub
End Class
