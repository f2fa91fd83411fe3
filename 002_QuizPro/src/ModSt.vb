''' <summary>
''' The text data: verses, chapters, breakdowns (ranges), the word list with keyword levels and
''' list ids, memory verses and study questions, read from the org's "St ORG.datadb" in the program
''' folder. Verses and chapters are indexed from 1 (a Refx is a verse index); index 0 is empty.
''' </summary>
Module ModSt

#Region " === Structures === "

    Public Structure StructPassage
        Public Heading As String
        Public HeadingFull As String
        Public Memory As Integer
        ''' <summary>
        ''' RefxLow and RefxHigh index TextData.Verses, like every Refx in this module, and a range
        ''' includes both ends.
        ''' </summary>
        Public RefxLow As Integer
        Public RefxHigh As Integer
        ''' <summary>Random key, used to shuffle passages (IComparerSortPassage).</summary>
        Public Sort As Integer
        Public Text As String
    End Structure

    ''' <summary>
    ''' Chapters is a list of chapter indexes each followed by "~", e.g. "1~3~".
    ''' </summary>
    Public Structure StructRange
        ''' <summary>
        ''' Type decides which other field RangeRefxs and RangeDescrip read. Breakdown reads
        ''' Breakdownx, Chapters reads Chapters, and Custom or Undefined read the two custom bounds.
        ''' None yields no verses and an empty description.
        ''' </summary>
        Public Type As EnumRangeType
        ''' <summary>
        ''' This is a zero-based position in TextData.Breakdowns (load order by BreakdownKey), not
        ''' the database key. RangeRefxs and RangeDescrip treat a position outside the array as an
        ''' empty range.
        ''' </summary>
        Public Breakdownx As Integer
        Public Chapters As String
        ''' <summary>
        ''' RangeRefxs clamps the custom bounds to the first and last verse. A low of 0 acts as 1,
        ''' and a high past the end acts as the last verse. A low above the high gives no verses.
        ''' </summary>
        Public CustomRefxLow As Integer
        Public CustomRefxHigh As Integer
    End Structure

    Public Structure StructEntry
        Public Text As String
    End Structure

    ''' <summary>
    ''' A chapter breakdown has Chapterx, a unit Unitx, a block Blockx; the others are from-to ranges.
    ''' </summary>
    Public Structure StructBreakdown
        ''' <summary>
        ''' Code is the short name RangeDescrip shows with UseCode, and BreakdownsFilter compares it
        ''' as text when sorting by code.
        ''' </summary>
        Public Code As String
        Public Description As String
        ''' <summary>
        ''' BreakdownsFilter tests Chapterx, then Unitx, then Blockx, so a breakdown with several of
        ''' these set counts only as the first nonzero one. TextStart also adds a StructBlock for
        ''' each Blockx above 0.
        ''' </summary>
        Public Blockx As Integer
        Public Chapterx As Integer
        Public Unitx As Integer
        ''' <summary>
        ''' TextStart fills this with every index from BreakdownRefxLow to BreakdownRefxHigh, so it
        ''' is ascending and has no gaps. When the high bound is below the low one, the list stays
        ''' empty and WithVersesOnly drops the breakdown.
        ''' </summary>
        Public Refxs As List(Of Integer)
    End Structure

    Public Structure StructHiliteMode
        Public Mode As ModRtz.EnumHiliteMode
        ''' <summary>
        ''' HiliteFormat uses these verses only in mode KeywordsVerse, where their words limit which
        ''' keywords get marked. Other modes ignore them.
        ''' </summary>
        Public Refxs() As Integer
        Public Scheme As ModRtz.EnumMarkupScheme
        Public Style As ModRtz.EnumHiliteStyle
        Public FontBypass As Boolean
        ''' <summary>
        ''' A verse index above 0 adds that verse's words to the allowed set in any mode. 0 sets no
        ''' limit.
        ''' </summary>
        Public OnlyInRefx As Integer
    End Structure

    Public Structure StructRef
        ''' <summary>
        ''' Posi is the index in the searched text where the match starts, and Ref is the text
        ''' matched as written. RefxLow and RefxHigh are the verses it resolves to; they are equal
        ''' for a single verse.
        ''' </summary>
        Public Posi As Integer
        Public Ref As String
        Public RefxLow As Integer
        Public RefxHigh As Integer
    End Structure

    Public Structure StructSq
        Public Question As String
        Public Answer As String
        ''' <summary>
        ''' SqDbread keeps a question when this verse is in the range.
        ''' </summary>
        Public Refx As Integer
    End Structure

    Public Structure StructBlock
        Public Blockx As Integer
    End Structure

    Public Structure StructLocation
        Public Refx As Integer
        Public Wpos As Integer
        Public Wlen As Integer
        Public Ref As String
    End Structure

    Public Structure StructPhrase
        ''' <summary>
        ''' OldVersionRestrictedWordsCheck fills this with the restricted word and the index of its
        ''' first whole-word match.
        ''' </summary>
        Public Text As String
        Public Posi As Integer
    End Structure

    Public Structure StructTextData
        ''' <summary>
        ''' TextStart sizes this to MAX(VerseKey)+1 so the VerseKey is the index. Element 0 and any
        ''' key missing from the table stay empty.
        ''' </summary>
        Public Verses() As StructVerse
        ''' <summary>
        ''' Indexed by ChapterKey the same way. A chapter that no verse names keeps RefxLow and
        ''' RefxHigh at 0.
        ''' </summary>
        Public Chapters() As StructChapter
        ''' <summary>
        ''' Zero-based, in BreakdownKey order. StructRange.Breakdownx and StructVerse._Breakdownxs
        ''' hold positions in this array.
        ''' </summary>
        Public Breakdowns() As StructBreakdown
        ''' <summary>Index = WordxKey; 0 stands for words not in the list.</summary>
        Public Wordxs() As StructWordx
        ''' <summary>
        ''' One entry per breakdown with Blockx above 0, in breakdown order. Two breakdowns with the
        ''' same Blockx give two entries.
        ''' </summary>
        Public Blocks() As StructBlock

        Public Structure StructMemory
            Public Heading As String
            Public HeadingFull As String
            Public Prompt As String
            ''' <summary>
            ''' MemoryDbRead keeps a passage only when both of these verses are in the range.
            ''' </summary>
            Public RefxLow As Integer
            Public RefxHigh As Integer
            ''' <summary>List(Of String): the passage's text segments.</summary>
            Public Segs As Object
            ''' <summary>
            ''' MemoryDbRead compares this integer directly with the EnumRangeFilter values Memory
            ''' and Club300.
            ''' </summary>
            Public Type As Integer
        End Structure

        Public Structure StructVerse
            ''' <summary>
            ''' TextStart adds, while reading breakdowns, the position in TextData.Breakdowns of
            ''' every breakdown that contains this verse.
            ''' </summary>
            Public _Breakdownxs As List(Of Integer)
            ''' <summary>
            ''' 0 means the verse has no locator, and UpciLocatorGet then returns "".
            ''' </summary>
            Public _Locator As Integer
            ''' <summary>
            ''' RangeRefxs with MemoryOnly drops verses where this is None.
            ''' </summary>
            Public _Memory As EnumRangeFilter
            ''' <summary>
            ''' When not None, RangeFilterImageIndex uses this instead of _Memory to pick the
            ''' verse's image.
            ''' </summary>
            Public _MemoryConsec As EnumRangeFilter
            Public _SectionId As String
            Public ChapterKey As Integer
            ''' <summary>
            ''' The verse number within its chapter; RefxFormat prints it and VerseRefx searches for
            ''' it.
            ''' </summary>
            Public Nbr As Integer
            ''' <summary>
            ''' TextStart fills this only after the whole text is published, because RefxFormat
            ''' reads TextData rather than the data being built.
            ''' </summary>
            Public Ref As String
            Public Text As String
        End Structure

        Public Structure StructChapter
            Public Full As String
            Public Maxi As String
            Public Mini As String
            ''' <summary>
            ''' These come from the verses read in VerseKey order. VerseRefx and RangeRefxs walk
            ''' every index between them, so a chapter's verses are taken to lie in one unbroken
            ''' run.
            ''' </summary>
            Public RefxLow As Integer
            Public RefxHigh As Integer
        End Structure

        Public Structure StructWordx
            ''' <summary>
            ''' 0 means the word is not a keyword. HiliteFormat marks levels 1 to
            ''' KeywordOccursHiliteLimit and uses the level itself as the colour slot, Keyword1 to
            ''' Keyword3.
            ''' </summary>
            Public Keyword As Integer
            ''' <summary>
            ''' For MultiBoth the real lists are in Listids, which WordxListids reads instead of
            ''' this field.
            ''' </summary>
            Public Listid As EnumListid
            ''' <summary>"~code~code~" for a MultiBoth word.</summary>
            Public Listids As String
            Public Word As String
        End Structure
    End Structure

    Public Class IComparerSortPassage
        Implements IComparer
        Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
            ' Orders two StructPassage values ascending by Sort, so equal keys compare as equal.
            ' Each element handed in must be a StructPassage, or the cast fails.
            Return CType(x, StructPassage).Sort.CompareTo(CType(y, StructPassage).Sort)
        End Function
    End Class

#End Region
#Region " === Enums === "

    ''' <summary>
    ''' Word lists. The values are stored in the data (WordxListid, QuesListid): add at the end.
    ''' </summary>
    Public Enum EnumListid
        ''' <summary>
        ''' None must stay 0. ListidFromCode falls back to it for unknown codes, and WordxListids
        ''' treats it as no list unless IncludeNone is set.
        ''' </summary>
        None
        ''' <summary>
        ''' A word in several lists. Its lists are named in StructWordx.Listids, not in Listid.
        ''' </summary>
        MultiBoth
        ProperPeople
        ProperPlaces
        ProperGroups
        Abc
        Acrostic
        AcrosticFinal
        Alliterations
        Anagrams
        AndOrPairs
        Animals
        BackToBacks
        BeginWith
        BodyParts
        ChainLink
        Colors
        ''' <summary>
        ''' ListidsForOrgcodex gives Concordance, Verse and Mystery each its own flag. Every value
        ''' without its own Case there counts as a word category.
        ''' </summary>
        Concordance
        Contain
        EndWith
        Foods
        Keywords1
        Keywords2
        Mystery
        Numbers
        Possessives
        PutTogether
        PutTogetherCommonPhrase
        PutTogetherNonsensePhrase
        Verse
        WordLadder
        WordsOneLetterDifferent
        WordWithinWord
    End Enum

    ''' <summary>
    ''' A verse's memory kind (None, Memory, Club300) and the range filter choices. Stored in the
    ''' data (VerseMemory, MemoryType).
    ''' </summary>
    Public Enum EnumRangeFilter
        None
        All
        Verses
        ''' <summary>
        ''' MemoryDbRead compares Memory (3) and Club300 (4) with the stored MemoryType integer, so
        ''' these values must match the data.
        ''' </summary>
        Memory
        Club300
    End Enum

    Public Enum EnumRangeType
        ''' <summary>
        ''' None gives no verses from RangeRefxs and no type prefix in RangeDescrip.
        ''' </summary>
        None
        ''' <summary>
        ''' RangeRefxs and RangeDescrip read Undefined exactly as Custom.
        ''' </summary>
        Undefined
        Breakdown
        Chapters
        Custom
    End Enum

    ''' <summary>Mini "Hv 1:2", Maxi "Har 1:2", Full "Harvest 1:2" (the chapter names in the data).</summary>
    Public Enum EnumRefStyle
        ''' <summary>
        ''' ChapterName falls back to Mini for any value other than Full and Maxi.
        ''' </summary>
        Mini
        Full
        Maxi
    End Enum

    Public Enum EnumSettingsRangeFileType
        ''' <summary>
        ''' The member name becomes part of the file name, so Main gives "RangeMain.txt" in the
        ''' settings folder.
        ''' </summary>
        Main
    End Enum

    Private Enum EnumSettingsRange
        ''' <summary>
        ''' These are the slot numbers of the range settings file. SettingsRangeFile sizes the array
        ''' from the count of names, so each new member adds a slot.
        ''' </summary>
        RangeType
        Breakdownx
        Chapters
        CustomRefxLow
        CustomRefxHigh
    End Enum

#End Region
#Region " === Variables === "

    ''' <summary>
    ''' TextStart replaces this as a whole. Lookups in this module index its arrays directly, so
    ''' they need TextStart to have run first.
    ''' </summary>
    Public TextData As StructTextData
    ''' <summary>
    ''' Read from InfoForceBreakdownMode in the Info table; any nonzero value means on.
    ''' </summary>
    Public ForceBreakdownMode As Boolean
    ''' <summary>Every verse as (Refx, Locator), filled in ForceBreakdownMode.</summary>
    Public ForceBreakdownModeAllVerses As List(Of KeyValuePair(Of Integer, Integer))
    ''' <summary>Keyword levels up to this one are drawn in their keyword colour.</summary>
    Public KeywordOccursHiliteLimit As Integer

    ''' <summary>
    ''' Maps an upper-cased word to its WordxKey and is rebuilt by TextStart. While it is Nothing,
    ''' WordWordx returns 0 for every word.
    ''' </summary>
    Private WordxKeys As Dictionary(Of String, Integer)

#End Region
#Region " === Data === "

    ''' <summary>
    ''' The org's text database in the program folder. Each reader below opens and closes its own
    ''' connection to it.
    ''' </summary>
    Private Function StFile() As String
        Return PathProgFiles & "\" & FileWithOrgcode("St") & ".datadb"
    End Function

    ''' <summary>
    ''' Loads in dependency order. Chapters come first so verses can set each chapter's RefxLow and
    ''' RefxHigh. Verses come before breakdowns so a breakdown can add itself to its verses. The
    ''' word list comes last. Everything is built in a local StructTextData and published at the
    ''' end.
    ''' </summary>
    Public Sub TextStart()
        Dim Conn As SQLite.SQLiteConnection = SQLiteConn(StFile)
        Dim Dr As SQLite.SQLiteDataReader
        Dim Data As New StructTextData

        ' Only the first Info row is read. With no row, both globals keep whatever they held.
        Dr = SQLiteDr(Conn, "SELECT * FROM Info")
        If Dr.Read Then
            ForceBreakdownMode = SqlGetValueInt(Dr, "InfoForceBreakdownMode") <> 0
            KeywordOccursHiliteLimit = SqlGetValueInt(Dr, "InfoKeywordOccursHiliteLimit")
        End If
        Dr.Close()

        ' The array's upper bound is the largest key, so keys index it directly and slot 0 stays
        ' empty.
        ReDim Data.Chapters(SQLiteScalar(Conn, "SELECT MAX(ChapterKey) FROM Chapter"))
        Dr = SQLiteDr(Conn, "SELECT * FROM Chapter")
        Do While Dr.Read
            With Data.Chapters(SqlGetValueInt(Dr, "ChapterKey"))
                .Full = SqlGetValueStr(Dr, "ChapterFull")
                .Maxi = SqlGetValueStr(Dr, "ChapterMaxi")
                .Mini = SqlGetValueStr(Dr, "ChapterMini")
            End With
        Loop
        Dr.Close()

        ReDim Data.Verses(SQLiteScalar(Conn, "SELECT MAX(VerseKey) FROM Verse"))
        ' Reading in key order makes the first verse of a chapter set its RefxLow and the last one
        ' its RefxHigh.
        Dr = SQLiteDr(Conn, "SELECT * FROM Verse ORDER BY VerseKey")
        Do While Dr.Read
            Dim Refx As Integer = SqlGetValueInt(Dr, "VerseKey")
            With Data.Verses(Refx)
                .ChapterKey = SqlGetValueInt(Dr, "VerseChapterKey")
                .Nbr = SqlGetValueInt(Dr, "VerseNbr")
                .Text = SqlGetValueStr(Dr, "VerseText")
                ._Memory = CType(SqlGetValueInt(Dr, "VerseMemory"), EnumRangeFilter)
                ._MemoryConsec = CType(SqlGetValueInt(Dr, "VerseMemoryConsec"), EnumRangeFilter)
                ._Locator = SqlGetValueInt(Dr, "VerseLocator")
                ._SectionId = SqlGetValueStr(Dr, "VerseSectionId")
                ._Breakdownxs = New List(Of Integer)
                With Data.Chapters(.ChapterKey)
                    ' Here 0 means unset, because no verse has index 0.
                    If .RefxLow = 0 Then .RefxLow = Refx
                    .RefxHigh = Refx
                End With
            End With
        Loop
        Dr.Close()

        Dim Breakdowns As New List(Of StructBreakdown)
        Dim Blocks As New List(Of StructBlock)
        ' Ordered by key because a breakdown's index is its place in this read. Breakdowns.Count,
        ' taken before the Add below, is that index.
        Dr = SQLiteDr(Conn, "SELECT * FROM Breakdown ORDER BY BreakdownKey")
        Do While Dr.Read
            Dim Breakdown As New StructBreakdown With {
                .Code = SqlGetValueStr(Dr, "BreakdownCode"),
                .Description = SqlGetValueStr(Dr, "BreakdownDescription"),
                .Chapterx = SqlGetValueInt(Dr, "BreakdownChapterx"),
                .Unitx = SqlGetValueInt(Dr, "BreakdownUnitx"),
                .Blockx = SqlGetValueInt(Dr, "BreakdownBlockx"),
                .Refxs = New List(Of Integer)}
            ' The loop is inclusive. For example, low 4 and high 6 add verses 4, 5 and 6, and each
            ' of those verses records this breakdown's index.
            For Refx As Integer = SqlGetValueInt(Dr, "BreakdownRefxLow") To SqlGetValueInt(Dr, "BreakdownRefxHigh")
                Breakdown.Refxs.Add(Refx)
                Data.Verses(Refx)._Breakdownxs.Add(Breakdowns.Count)
            Next
            If Breakdown.Blockx > 0 Then Blocks.Add(New StructBlock With {.Blockx = Breakdown.Blockx})
            Breakdowns.Add(Breakdown)
        Loop
        Dr.Close()
        Data.Breakdowns = Breakdowns.ToArray
        Data.Blocks = Blocks.ToArray

        WordxKeys = New Dictionary(Of String, Integer)
        ReDim Data.Wordxs(SQLiteScalar(Conn, "SELECT MAX(WordxKey) FROM Wordx"))
        Dr = SQLiteDr(Conn, "SELECT * FROM Wordx")
        Do While Dr.Read
            Dim Wordx As Integer = SqlGetValueInt(Dr, "WordxKey")
            With Data.Wordxs(Wordx)
                .Word = SqlGetValueStr(Dr, "WordxWord")
                .Keyword = SqlGetValueInt(Dr, "WordxKeyword")
                .Listid = CType(SqlGetValueInt(Dr, "WordxListid"), EnumListid)
                .Listids = SqlGetValueStr(Dr, "WordxListids")
                ' Key 0 stays out of the lookup so that it keeps meaning "not in the list". When
                ' two rows hold the same word in any case, the row read last wins.
                If Wordx > 0 Then WordxKeys(.Word.ToUpper) = Wordx
            End With
        Loop
        Dr.Close()
        Conn.Close()
        Conn.Dispose()

        ' Published before the loops below because RefxFormat reads TextData, not Data.
        TextData = Data
        For Refx As Integer = 1 To TextData.Verses.GetUpperBound(0)
            ' RefxHigh 0 makes RefxFormat return a single-verse reference.
            TextData.Verses(Refx).Ref = RefxFormat(Refx, 0, EnumRefStyle.Mini)
        Next
        ForceBreakdownModeAllVerses = New List(Of KeyValuePair(Of Integer, Integer))
        If ForceBreakdownMode Then
            For Refx As Integer = 1 To TextData.Verses.GetUpperBound(0)
                ForceBreakdownModeAllVerses.Add(New KeyValuePair(Of Integer, Integer)(Refx, TextData.Verses(Refx)._Locator))
            Next
        End If
    End Sub

    ''' <summary>
    ''' The memory passages lying wholly in the range, in verse order. Filter Memory or Club300
    ''' keeps that kind only, Verses keeps single verses only; None and All keep every passage.
    ''' Nothing when none.
    ''' </summary>
    Public Function MemoryDbRead(Range As StructRange, Filter As EnumRangeFilter) As StructTextData.StructMemory()
        Dim Result As New List(Of StructTextData.StructMemory)
        ' A range with no verses gives Nothing, which becomes an empty set here, so no passage is
        ' kept.
        Dim Refxs As New HashSet(Of Integer)(If(RangeRefxs(Range, False), New Integer() {}))
        Dim Conn As SQLite.SQLiteConnection = SQLiteConn(StFile)
        Dim Dr As SQLite.SQLiteDataReader = SQLiteDr(Conn, "SELECT * FROM Memory ORDER BY MemoryRefxLow, MemoryKey")
        Do While Dr.Read
            Dim Memory As New StructTextData.StructMemory With {
                .Type = SqlGetValueInt(Dr, "MemoryType"),
                .RefxLow = SqlGetValueInt(Dr, "MemoryRefxLow"),
                .RefxHigh = SqlGetValueInt(Dr, "MemoryRefxHigh"),
                .Prompt = SqlGetValueStr(Dr, "MemoryPrompt"),
                .Segs = New List(Of String)(SqlGetValueStr(Dr, "MemorySegs").Split("|"c))}
            Memory.Heading = RefxFormat(Memory.RefxLow, Memory.RefxHigh, EnumRefStyle.Mini)
            Memory.HeadingFull = RefxFormat(Memory.RefxLow, Memory.RefxHigh, EnumRefStyle.Full)
            ' Only the two ends are tested. For example, a custom range of 1 to 10 keeps a passage
            ' 3-5 and drops 9-12.
            Dim Keep As Boolean = Refxs.Contains(Memory.RefxLow) And Refxs.Contains(Memory.RefxHigh)
            Select Case Filter
                ' Type is an integer compared with the enum value: 3 for Memory, 4 for Club300.
                Case EnumRangeFilter.Memory, EnumRangeFilter.Club300 : Keep = Keep And Memory.Type = Filter
                ' The Verses filter keeps single-verse passages of any memory type.
                Case EnumRangeFilter.Verses : Keep = Keep And Memory.RefxLow = Memory.RefxHigh
            End Select
            If Keep Then Result.Add(Memory)
        Loop
        Dr.Close()
        Conn.Close()
        Conn.Dispose()
        Return If(Result.Count > 0, Result.ToArray, Nothing)
    End Function

    ''' <summary>
    ''' The study questions of the verses in the range, grouped by Refx in verse order. Nothing when
    ''' none.
    ''' </summary>
    Public Function SqDbread(Range As StructRange) As StructSq()
        Dim Result As New List(Of StructSq)
        Dim Refxs As New HashSet(Of Integer)(If(RangeRefxs(Range, False), New Integer() {}))
        Dim Conn As SQLite.SQLiteConnection = SQLiteConn(StFile)
        ' All rows are read, and the range test is done here rather than in SQL. Ordering by
        ' SqRefx and then SqKey produces the grouping.
        Dim Dr As SQLite.SQLiteDataReader = SQLiteDr(Conn, "SELECT * FROM Sq ORDER BY SqRefx, SqKey")
        Do While Dr.Read
            Dim Refx As Integer = SqlGetValueInt(Dr, "SqRefx")
            If Refxs.Contains(Refx) Then
                Result.Add(New StructSq With {.Refx = Refx, .Question = SqlGetValueStr(Dr, "SqQuestion"), .Answer = SqlGetValueStr(Dr, "SqAnswer")})
            End If
        Loop
        Dr.Close()
        Conn.Close()
        Conn.Dispose()
        Return If(Result.Count > 0, Result.ToArray, Nothing)
    End Function

    ''' <summary>
    ''' The entries of the given manual word lists. Conn Nothing opens the St file. Max 0 = all,
    ''' StartsWith "" = any. The last two flags are set by no caller and do nothing.
    ''' </summary>
    Public Function ManlistDbread(Conn As Object, Listids() As EnumListid, Sort As EnumSortOrder, RefxLow As Integer, RefxHigh As Integer, Max As Integer, StartsWith As String, ExcludeCommon As Boolean, Distinct As Boolean, Upper As Boolean, Reserved1 As Boolean, Reserved2 As Boolean) As StructEntry()
        Dim Result As New List(Of StructEntry)
        ' Uses the caller's connection when given, else opens one. Only a connection opened here
        ' is closed below, so the caller's stays open.
        Dim Connx As SQLite.SQLiteConnection = If(Conn, SQLiteConn(StFile))
        Dim Dr As SQLite.SQLiteDataReader = SQLiteDr(Connx, "SELECT * FROM Manlist ORDER BY ManlistKey")
        Do While Dr.Read
            Dim Text As String = SqlGetValueStr(Dr, "ManlistText")
            ' Upper applies before the tests. With both Distinct and Upper, "Lamb" and "LAMB"
            ' count as one entry; without Upper they stay apart.
            If Upper Then Text = Text.ToUpper
            ' An empty StartsWith matches every text, and the prefix test ignores case.
            If Array.IndexOf(Listids, CType(SqlGetValueInt(Dr, "ManlistListid"), EnumListid)) >= 0 _
             AndAlso Text.StartsWith(StartsWith, StringComparison.OrdinalIgnoreCase) _
             AndAlso Not (ExcludeCommon AndAlso IsCommonWord(Text)) _
             AndAlso Not (Distinct AndAlso Result.Exists(Function(E) E.Text = Text)) Then
                Result.Add(New StructEntry With {.Text = Text})
            End If
        Loop
        Dr.Close()
        If Conn Is Nothing Then Connx.Close() : Connx.Dispose()
        Select Case Sort
            ' String.Compare here is culture-sensitive, not ordinal.
            Case EnumSortOrder.Alpha : Result.Sort(Function(A, B) String.Compare(A.Text, B.Text))
            Case EnumSortOrder.Random
                Dim Keys As New Dictionary(Of String, Integer)
                For Each E As StructEntry In Result
                    ' Each distinct text gets one key from RandomGet. Equal texts share that key,
                    ' so they sort next to each other.
                    Keys(E.Text) = RandomGet(0, -1)
                Next
                Result.Sort(Function(A, B) Keys(A.Text).CompareTo(Keys(B.Text)))
        End Select
        ' Trimming happens after sorting. Alpha keeps the first Max alphabetically, and Random
        ' keeps a random subset. For example, 25 entries with Max 10 remove 15 entries from index
        ' 10 on.
        If Max > 0 AndAlso Result.Count > Max Then Result.RemoveRange(Max, Result.Count - Max)
        Return If(Result.Count > 0, Result.ToArray, Nothing)
    End Function

#End Region
#Region " === Words === "

    ''' <summary>
    ''' Splits text into words, from index 1 (index 0 stays empty). Bef holds what precedes a word
    ''' (spaces, opening marks, verse tags such as "[12] "), Aft the marks that close it and the
    ''' spaces after them. Letters and digits make words; ' - + and no-break spaces join them, and
    ''' : , . join digits ("3:16,18"). Extra lists more characters to count as letters. KeysGet
    ''' looks up each word's WordxKey (0 when not in the list); CommonFlag sets Common.
    ''' </summary>
    Public Function ParseText(Arg As String, KeysGet As Boolean, Start As Integer, CommonFlag As Boolean, Optional Extra As String = "") As StructParse()
        Dim Result As New List(Of StructParse)
        ' The placeholder makes real words start at index 1. Callers that walk every entry see it
        ' with empty text and WordxKey 0.
        Result.Add(New StructParse With {.Full = "", .Word = "", .Bef = "", .Aft = ""})
        Dim IsWordChar As Func(Of Char, Boolean) = Function(C As Char) Char.IsLetterOrDigit(C) Or Extra.IndexOf(C) >= 0
        ' Characters before Start are skipped and appear in no entry.
        Dim I As Integer = Start
        Dim BefStart As Integer = Start
        Do While I < Arg.Length
            Dim C As Char = Arg(I)
            ' A tag needs "[", a "]" at least two characters later, and a number between them. In
            ' "[12] Then", the tag is jumped without moving BefStart, so "[12] " becomes the Bef
            ' of "Then". "[a]" is not a tag: "[" is passed alone and "a" becomes a word.
            If C = "["c AndAlso Arg.IndexOf("]"c, I) > I + 1 AndAlso IsNumeric(Arg.Substring(I + 1, Arg.IndexOf("]"c, I) - I - 1)) Then
                I = Arg.IndexOf("]"c, I) + 1 ' a verse tag stays in Bef
            ElseIf IsWordChar(C) Then
                Dim WordStart As Integer = I
                Do
                    I += 1
                    If I >= Arg.Length Then Exit Do
                    C = Arg(I)
                    If IsWordChar(C) Then Continue Do
                    ' Joiners count only when a word character follows. "don't" is one word, but
                    ' in "well- " the word ends before the hyphen.
                    If I + 1 < Arg.Length AndAlso IsWordChar(Arg(I + 1)) Then
                        If C = "'"c Or C = ChrW(&H2019) Or C = "-"c Or C = "+"c Or C = ChrW(160) Then Continue Do
                        ' Digits join across these marks, so "3:16,18" is one word. A final period
                        ' as in "1:2." stays out, because nothing follows it.
                        If ":,.".IndexOf(C) >= 0 AndAlso Char.IsDigit(Arg(I - 1)) AndAlso Char.IsDigit(Arg(I + 1)) Then Continue Do
                    End If
                    ' A plural possessive keeps its apostrophe: "farmers'".
                    If (C = "'"c Or C = ChrW(&H2019)) AndAlso Char.ToUpper(Arg(I - 1)) = "S"c Then I += 1
                    Exit Do
                Loop
                Dim AftStart As Integer = I
                ' Aft takes closing marks up to whitespace, a word character or an opening mark ([
                ' ( " “ ‘). "word)." gives ")." while "word(" leaves "(" for the next word's Bef.
                Do While I < Arg.Length AndAlso Not Char.IsWhiteSpace(Arg(I)) AndAlso Not IsWordChar(Arg(I)) AndAlso ("[(""" & ChrW(&H201C) & ChrW(&H2018)).IndexOf(Arg(I)) < 0
                    I += 1
                Loop
                ' The spaces come next, so "Hello, world" gives Hello an Aft of ", ".
                Do While I < Arg.Length AndAlso Char.IsWhiteSpace(Arg(I))
                    I += 1
                Loop
                ' Posi is where the word starts in Arg, and PosiRaw is where its Bef starts.
                Dim Parse As New StructParse With {
                    .Bef = Arg.Substring(BefStart, WordStart - BefStart),
                    .Word = Arg.Substring(WordStart, AftStart - WordStart),
                    .Aft = Arg.Substring(AftStart, I - AftStart),
                    .Posi = WordStart,
                    .PosiRaw = BefStart}
                ' Bef, Word and Aft are adjacent slices, and the next Bef starts where this Aft
                ' ends. So joining Full from index 1 on rebuilds Arg from Start, which
                ' HiliteFormat relies on.
                Parse.Full = Parse.Bef & Parse.Word & Parse.Aft
                If KeysGet Then Parse.WordxKey = WordWordx(Parse.Word)
                If CommonFlag Then Parse.Common = IsCommonWord(Parse.Word)
                Result.Add(Parse)
                BefStart = I
            Else
                ' Characters not taken by a word or an Aft, such as leading spaces or opening
                ' marks, are left for the next word's Bef.
                I += 1
            End If
        Loop
        Dim Parses() As StructParse = Result.ToArray
        ' Text after the last Aft, such as an opening mark or a verse tag at the end, goes to the
        ' last word. With no word at all, only the placeholder is returned and that text appears
        ' nowhere.
        If Parses.Length > 1 AndAlso BefStart < Arg.Length Then
            Parses(Parses.Length - 1).Aft &= Arg.Substring(BefStart)
            Parses(Parses.Length - 1).Full &= Arg.Substring(BefStart)
        End If
        Return Parses
    End Function

    ''' <summary>The word's WordxKey, ignoring case; 0 when not in the list.</summary>
    Public Function WordWordx(Word As String) As Integer
        Dim Wordx As Integer
        ' Turns a curly apostrophe into a straight one and upper-cases, so "Don’t" looks up
        ' "DON'T".
        If WordxKeys IsNot Nothing Then WordxKeys.TryGetValue(Word.Replace(ChrW(&H2019), "'").ToUpper, Wordx)
        Return Wordx
    End Function

    ''' <summary>
    ''' The lists of a word: its Listid, or for MultiBoth the lists in its Listids. A word in no
    ''' list gives an empty list, or {None} with IncludeNone.
    ''' </summary>
    Public Function WordxListids(Wordx As Integer, IncludeNone As Boolean) As List(Of EnumListid)
        Dim Result As New List(Of EnumListid)
        With TextData.Wordxs(Wordx)
            If .Listid = EnumListid.MultiBoth Then
                ' "~Animals~Foods~" gives Animals and Foods. Empty parts are skipped, and a code
                ' that names no list becomes None.
                For Each Code As String In .Listids.Split({"~"c}, StringSplitOptions.RemoveEmptyEntries)
                    Result.Add(ListidFromCode(Code))
                Next
            ' A word in no list adds None only with IncludeNone.
            ElseIf .Listid <> EnumListid.None Or IncludeNone Then
                Result.Add(.Listid)
            End If
        End With
        Return Result
    End Function

    ''' <summary>
    ''' Keywords in the text marked for the markup scheme. Mode Keywords marks every keyword (level
    ''' 1 to KeywordOccursHiliteLimit), KeywordsVerse only those found in the verses Refxs;
    ''' OnlyInRefx limits the marks to words of that verse. Style KeywordsRoundInverse also gives
    ''' the keyword its colour. The other arguments are set by callers for no effect here.
    ''' </summary>
    Public Function HiliteFormat(Arg As String, Mode As StructHiliteMode, Reserved1 As Object, Reserved2 As Boolean, Reserved3 As Object, Reserved4 As Integer, Fontx As Integer, FontSize As Single, Reserved5 As String) As String
        If Mode.Mode = ModRtz.EnumHiliteMode.None Or Arg = "" Then Return Arg
        Dim InVerses As HashSet(Of Integer) = Nothing
        Dim Refxs As New List(Of Integer)
        If Mode.OnlyInRefx > 0 Then Refxs.Add(Mode.OnlyInRefx)
        If Mode.Mode = ModRtz.EnumHiliteMode.KeywordsVerse And Mode.Refxs IsNot Nothing Then Refxs.AddRange(Mode.Refxs)
        ' Refxs collects OnlyInRefx and, in KeywordsVerse mode, Mode.Refxs. When it is empty,
        ' InVerses stays Nothing and every keyword within the limit is marked.
        If Refxs.Count > 0 Then
            InVerses = New HashSet(Of Integer)
            For Each Refx As Integer In Refxs
                For Each P As StructParse In ParseText(TextData.Verses(Refx).Text, True, 0, False)
                    ' The key 0 of unlisted words also enters the set, but the test below requires
                    ' a key above 0.
                    InVerses.Add(P.WordxKey)
                Next
            Next
        End If
        Dim BoldOn, BoldOff As String
        Select Case Mode.Scheme
            Case ModRtz.EnumMarkupScheme.Rtf : BoldOn = "\b " : BoldOff = "\b0 "
            Case ModRtz.EnumMarkupScheme.Html : BoldOn = "<b>" : BoldOff = "</b>"
            ' Schemes other than Rtf and Html get the ├\b1┤ and ├\b0┤ markers in place of bold
            ' codes.
            Case Else : BoldOn = "├\b1┤" : BoldOff = "├\b0┤"
        End Select
        Dim Result As String = String.Empty
        ' Every entry, the empty placeholder included, goes back into Result, so unmarked words
        ' reappear exactly as written.
        For Each P As StructParse In ParseText(Arg, True, 0, False)
            ' Wordxs has an element 0, so this read also works for unlisted words. With a limit of
            ' 2, levels 1 and 2 are marked and level 3 is left plain.
            Dim Keyword As Integer = TextData.Wordxs(P.WordxKey).Keyword
            If P.WordxKey > 0 AndAlso Keyword > 0 AndAlso Keyword <= KeywordOccursHiliteLimit AndAlso (InVerses Is Nothing OrElse InVerses.Contains(P.WordxKey)) Then
                Dim Word As String = BoldOn & P.Word & BoldOff
                If Mode.Style = ModRtz.EnumHiliteStyle.KeywordsRoundInverse Then
                    ' Keyword1 is 1, so level 1 picks Keyword1 and level 3 picks Keyword3. The
                    ' colour is set back to Text after the word.
                    Word = ModRtz.RtzColorx(ModSettings.EnumSettingsColors.Keyword1 + Keyword - 1, True) & Word & ModRtz.RtzColorx(ModSettings.EnumSettingsColors.Text, True)
                End If
                ' Bef and Aft stay outside the bold, so spaces and punctuation stay unmarked.
                Result &= P.Bef & Word & P.Aft
            Else
                Result &= P.Full
            End If
        Next
        Return Result
    End Function

#End Region
#Region " === References === "

    ''' <summary>
    ''' "Har 1:2", "Har 1:2-4", "Har 1:5-2:3" in the style's chapter names. RefxHigh 0 (or equal)
    ''' is a single verse; RefxLow 0 gives "".
    ''' </summary>
    Public Function RefxFormat(RefxLow As Integer, RefxHigh As Integer, Style As EnumRefStyle) As String
        If RefxLow <= 0 Then Return String.Empty
        If RefxHigh <= 0 Then RefxHigh = RefxLow
        Dim Low As StructTextData.StructVerse = TextData.Verses(RefxLow)
        Dim High As StructTextData.StructVerse = TextData.Verses(RefxHigh)
        Dim Result As String = ChapterName(Low.ChapterKey, Style) & ":" & Low.Nbr
        If RefxHigh <> RefxLow Then
            If High.ChapterKey = Low.ChapterKey Then
                Result &= "-" & High.Nbr
            Else
                Dim NameLow As String = ChapterName(Low.ChapterKey, Style)
                Dim NameHigh As String = ChapterName(High.ChapterKey, Style)
                ' The book part is the name up to and including its last space. "Har 1" and "Har
                ' 2" share "Har ", so the end becomes "2", giving "Har 1:5-2:3". A name with no
                ' space has an empty prefix, and Substring then keeps it whole.
                If NameLow.Substring(0, NameLow.LastIndexOf(" ") + 1) = NameHigh.Substring(0, NameHigh.LastIndexOf(" ") + 1) Then
                    NameHigh = NameHigh.Substring(NameHigh.LastIndexOf(" ") + 1) ' same book
                End If
                Result &= "-" & NameHigh & ":" & High.Nbr
            End If
        End If
        Return Result
    End Function

    Private Function ChapterName(Chapterx As Integer, Style As EnumRefStyle) As String
        With TextData.Chapters(Chapterx)
            Select Case Style
                Case EnumRefStyle.Full : Return .Full
                Case EnumRefStyle.Maxi : Return .Maxi
                Case Else : Return .Mini
            End Select
        End With
    End Function

    ''' <summary>A chapter name in any style ("Har 1", "Harvest 1", "Har1"), ignoring case; 0 when unknown.</summary>
    Public Function ChapterChapterx(Arg As String) As Integer
        ' "Har 1", "har1" and "HARVEST 1" all reach the same comparison form. The first matching
        ' chapter from 1 upward wins.
        Dim Find As String = Arg.Replace(" ", "").ToUpper
        For Chapterx As Integer = 1 To TextData.Chapters.GetUpperBound(0)
            With TextData.Chapters(Chapterx)
                If Find = .Maxi.Replace(" ", "").ToUpper Or Find = .Full.Replace(" ", "").ToUpper Or Find = .Mini.Replace(" ", "").ToUpper Then Return Chapterx
            End With
        Next
        Return 0
    End Function

    ''' <summary>Joins a reference's name and numbers with a no-break space ("Har 1:2").</summary>
    Public Function RefNonBreak(Arg As String) As String
        ' Replaces only a space between a letter or period and chapter:verse digits. "Har 1:2"
        ' gets a no-break space, while "see 3 times" is unchanged.
        Return Global.System.Text.RegularExpressions.Regex.Replace(Arg, "([\p{L}.]) (\d+:\d)", "$1" & ChrW(160) & "$2")
    End Function

    Public Function RefxRefBracket(Refx As Integer) As String
        ' Wraps the stored Mini reference, e.g. "[Hv 1:2]", with the no-break space so the bracket
        ' cannot split across lines.
        Return "[" & RefNonBreak(TextData.Verses(Refx).Ref) & "]"
    End Function

    ''' <summary>
    ''' The references found in the text ("Har 1:2", "Harvest 1:2-4", "Har 1:5-2:3"; with
    ''' AllowNoBook also "1:2", taken in the first chapter's book). Nothing when none.
    ''' </summary>
    Public Function RefGet(Arg As String, AllowNoBook As Boolean, FirstOnly As Boolean, Unique As Boolean) As StructRef()
        Dim Result As New List(Of StructRef)
        ' The first chapter's Maxi up to its last space, e.g. "Har " from "Har 1". It stands in
        ' when AllowNoBook lets a match start at the chapter number.
        Dim Book As String = TextData.Chapters(1).Maxi.Substring(0, TextData.Chapters(1).Maxi.LastIndexOf(" ") + 1)
        ' The book is a letter, then letters or periods, then a space or no-break space. Then come
        ' c1:v1 and optionally "-v2" or "-c2:v2".
        Dim Pattern As String = "(?<book>\p{L}[\p{L}.]*[ \u00a0])" & If(AllowNoBook, "?", "") & "(?<c1>\d+):(?<v1>\d+)(-((?<c2>\d+):)?(?<v2>\d+))?"
        For Each M As Global.System.Text.RegularExpressions.Match In Global.System.Text.RegularExpressions.Regex.Matches(Arg, Pattern)
            Dim BookText As String = If(M.Groups("book").Success, M.Groups("book").Value, Book)
            Dim Chapterx As Integer = ChapterChapterx(BookText & M.Groups("c1").Value)
            ' A word before numbers, as in "at 3:16", is taken as the book. When it names no
            ' chapter, the whole match is dropped and not retried without the book, even with
            ' AllowNoBook.
            If Chapterx = 0 Then Continue For
            Dim Ref As New StructRef With {.Posi = M.Index, .Ref = M.Value}
            Ref.RefxLow = VerseRefx(Chapterx, CInt(M.Groups("v1").Value))
            Ref.RefxHigh = Ref.RefxLow
            If M.Groups("v2").Success Then
                ' The end chapter is looked up with the same book text as the start.
                Dim Chapterx2 As Integer = If(M.Groups("c2").Success, ChapterChapterx(BookText & M.Groups("c2").Value), Chapterx)
                If Chapterx2 > 0 Then Ref.RefxHigh = VerseRefx(Chapterx2, CInt(M.Groups("v2").Value))
            End If
            ' A verse number its chapter lacks, such as 1:99, drops the reference.
            If Ref.RefxLow = 0 Or Ref.RefxHigh = 0 Then Continue For
            ' Both ends are compared, so "Har 1:2" and "Har 1:2-3" are both kept.
            If Unique AndAlso Result.Exists(Function(R) R.RefxLow = Ref.RefxLow And R.RefxHigh = Ref.RefxHigh) Then Continue For
            Result.Add(Ref)
            ' FirstOnly stops at the first reference kept, not at the first match.
            If FirstOnly Then Exit For
        Next
        Return If(Result.Count > 0, Result.ToArray, Nothing)
    End Function

    Private Function VerseRefx(Chapterx As Integer, Nbr As Integer) As Integer
        ' Scans the chapter's run of verses, returning 0 when none has that number.
        For Refx As Integer = TextData.Chapters(Chapterx).RefxLow To TextData.Chapters(Chapterx).RefxHigh
            If TextData.Verses(Refx).Nbr = Nbr Then Return Refx
        Next
        Return 0
    End Function

    ''' <summary>"12-A", or " (12-A)" with Parens; "" for a verse without a locator.</summary>
    Public Function UpciLocatorGet(Refx As Integer, Parens As Boolean) As String
        With TextData.Verses(Refx)
            If ._Locator = 0 Then Return String.Empty
            ' For example, locator 12 and section "A" give "12-A".
            Dim Locator As String = ._Locator.ToString & "-" & ._SectionId
            Return If(Parens, " (" & Locator & ")", Locator)
        End With
    End Function

    ''' <summary>The verses' texts joined; VerseTags puts "[n] " (the verse number) before each.</summary>
    Public Function PassageFromRefx(RefxLow As Integer, RefxHigh As Integer, VerseTags As Boolean) As String
        Dim Texts As New List(Of String)
        ' Inclusive; RefxLow above RefxHigh gives "". The "[n] " tags are the form ParseText keeps
        ' in a word's Bef.
        For Refx As Integer = RefxLow To RefxHigh
            Texts.Add(If(VerseTags, "[" & TextData.Verses(Refx).Nbr & "] ", "") & TextData.Verses(Refx).Text)
        Next
        Return String.Join(" ", Texts)
    End Function

    ''' <summary>The memory segments joined, each after the Prefix (a tag such as "[00] ").</summary>
    Public Function MemorySegsFormatForParsing(Segs As Object, Prefix As String) As String
        Dim Texts As New List(Of String)
        ' Segs must hold a List(Of String), as MemoryDbRead builds it. Prefix "[00] " with
        ' segments "a" and "b" gives "[00] a [00] b", and ParseText puts each tag in the Bef of
        ' its segment's first word.
        For Each Seg As String In CType(Segs, List(Of String))
            Texts.Add(Prefix & Seg)
        Next
        Return String.Join(" ", Texts)
    End Function

#End Region
#Region " === Ranges === "

    ''' <summary>
    ''' The verses of the range in order: the breakdown's verses, the chapters' verses or the custom
    ''' verses. MemoryOnly keeps memory verses. Nothing when none.
    ''' </summary>
    Public Function RangeRefxs(Range As StructRange, MemoryOnly As Boolean) As Integer()
        Dim Result As New List(Of Integer)
        Select Case Range.Type
            Case EnumRangeType.Breakdown
                ' The breakdown's verse list is copied into Result, so removing memory verses
                ' below leaves TextData unchanged.
                If Range.Breakdownx >= 0 And Range.Breakdownx <= TextData.Breakdowns.GetUpperBound(0) Then Result.AddRange(TextData.Breakdowns(Range.Breakdownx).Refxs)
            Case EnumRangeType.Chapters
                ' Chapters come in their listed order, so "3~1~" gives chapter 3's verses before
                ' chapter 1's.
                For Each Chapterx As Integer In RangeChapterxs(Range)
                    For Refx As Integer = TextData.Chapters(Chapterx).RefxLow To TextData.Chapters(Chapterx).RefxHigh
                        Result.Add(Refx)
                    Next
                Next
            Case EnumRangeType.Custom, EnumRangeType.Undefined
                For Refx As Integer = Math.Max(Range.CustomRefxLow, 1) To Math.Min(Range.CustomRefxHigh, TextData.Verses.GetUpperBound(0))
                    Result.Add(Refx)
                Next
        End Select
        ' Keeps only verses whose memory kind is not None.
        If MemoryOnly Then Result.RemoveAll(Function(Refx) TextData.Verses(Refx)._Memory = EnumRangeFilter.None)
        ' Returns Nothing rather than an empty array; callers in this module wrap the call with
        ' If(..., {}).
        Return If(Result.Count > 0, Result.ToArray, Nothing)
    End Function

    Friend Function RangeChapterxs(Range As StructRange) As List(Of Integer)
        Dim Result As New List(Of Integer)
        ' Val reads each part's leading number, so "1~3~" gives 1 and 3. Parts outside 1 to the
        ' last chapter are skipped, and repeats are kept.
        For Each Part As String In If(Range.Chapters, "").Split({"~"c}, StringSplitOptions.RemoveEmptyEntries)
            If Val(Part) >= 1 And Val(Part) <= TextData.Chapters.GetUpperBound(0) Then Result.Add(CInt(Val(Part)))
        Next
        Return Result
    End Function

    ''' <summary>
    ''' A condition on the verse column Col for the range, e.g. "(SegsRefx>=1 AND SegsRefx<=6)".
    ''' LowHigh: Col is a prefix with Low and High columns (QuesRefx gives QuesRefxLow/QuesRefxHigh).
    ''' </summary>
    Public Function RangeSql(Range As StructRange, Col As String, LowHigh As Boolean, Negate As Boolean, WhereFlag As Boolean) As String
        Dim ColLow As String = If(LowHigh, Col & "Low", Col)
        Dim ColHigh As String = If(LowHigh, Col & "High", Col)
        Dim Spans As New List(Of String)
        Dim Refxs() As Integer = RangeRefxs(Range, False)
        If Refxs IsNot Nothing Then
            ' Consecutive verses collapse into one span. Refxs 1, 2, 3, 7, 8 give "((Col>=1 AND
            ' Col<=3) OR (Col>=7 AND Col<=8))". With LowHigh, a row must have its low and high
            ' inside one span.
            Dim First As Integer = Refxs(0)
            For I As Integer = 0 To Refxs.Length - 1
                If I = Refxs.Length - 1 OrElse Refxs(I + 1) <> Refxs(I) + 1 Then
                    Spans.Add("(" & ColLow & ">=" & First & " AND " & ColHigh & "<=" & Refxs(I) & ")")
                    ' The next run starts at the verse after the break.
                    If I < Refxs.Length - 1 Then First = Refxs(I + 1)
                End If
            Next
        Else
            ' With no verses, the condition holds only for a negative column, so no row with
            ' non-negative values matches. With Negate, every such row matches.
            Spans.Add("(" & ColLow & "<0)")
        End If
        Dim Result As String = "(" & String.Join(" OR ", Spans) & ")"
        If Negate Then Result = "NOT " & Result
        If WhereFlag Then Result = " WHERE " & Result
        Return Result
    End Function

    ''' <summary>
    ''' The range as text: the breakdown's description (its code with UseCode), the chapters' names,
    ''' or the custom verses; ShowType puts the kind of range first.
    ''' </summary>
    Public Function RangeDescrip(Range As StructRange, Style As EnumRefStyle, UseCode As Boolean, ShowType As Boolean) As String
        Dim Result As String = String.Empty
        Select Case Range.Type
            Case EnumRangeType.Breakdown
                If Range.Breakdownx >= 0 And Range.Breakdownx <= TextData.Breakdowns.GetUpperBound(0) Then
                    With TextData.Breakdowns(Range.Breakdownx)
                        ' A doubled "||" is turned into one "|" before splitting, so "Unit 1 ||
                        ' Har 1:1" also becomes "Unit 1 (Har 1:1)".
                        Result = If(UseCode, .Code, BreakdownDescripEdit(.Description.Replace("||", "|")))
                    End With
                End If
            Case EnumRangeType.Chapters
                Dim Names As New List(Of String)
                For Each Chapterx As Integer In RangeChapterxs(Range)
                    Names.Add(ChapterName(Chapterx, Style))
                Next
                Result = String.Join(", ", Names)
            Case EnumRangeType.Custom, EnumRangeType.Undefined
                Result = RefxFormat(Range.CustomRefxLow, Range.CustomRefxHigh, Style)
        End Select
        ' For example "Chapters: Har 1, Har 3". None returns "" with no prefix.
        If ShowType And Range.Type <> EnumRangeType.None Then Result = Range.Type.ToString & ": " & Result
        Return Result
    End Function

    Private Function SettingsRangeFile(FileType As EnumSettingsRangeFileType, ByRef Settings(,) As ModSettingsFile.StructSettings) As String
        ' The upper bound is the count minus one, so there is one slot per EnumSettingsRange
        ' member.
        ReDim Settings(0, [Enum].GetNames(GetType(EnumSettingsRange)).Length - 1)
        ' The defaults describe a Chapters range holding chapter 1.
        ModSettingsFile.SettingsField(0, Settings, EnumSettingsRange.RangeType, ModSettingsFile.EnumSettingsType.Int, EnumRangeType.Chapters)
        ModSettingsFile.SettingsField(0, Settings, EnumSettingsRange.Breakdownx, ModSettingsFile.EnumSettingsType.Int, 0)
        ModSettingsFile.SettingsField(0, Settings, EnumSettingsRange.Chapters, ModSettingsFile.EnumSettingsType.Str, "1~")
        ModSettingsFile.SettingsField(0, Settings, EnumSettingsRange.CustomRefxLow, ModSettingsFile.EnumSettingsType.Int, 1)
        ModSettingsFile.SettingsField(0, Settings, EnumSettingsRange.CustomRefxHigh, ModSettingsFile.EnumSettingsType.Int, 1)
        ' Settings is filled by reference, so the caller gets the defaults along with the path.
        Return PathAppDataSettings & "\Range" & FileType.ToString & ".txt"
    End Function

    ''' <summary>The saved range; the first chapter when none is saved.</summary>
    Public Function RangeFromSettings(FileType As EnumSettingsRangeFileType) As StructRange
        Dim Settings(,) As ModSettingsFile.StructSettings = Nothing
        ' SettingsRead reads the file over the defaults that SettingsRangeFile just put in
        ' Settings.
        ModSettingsFile.SettingsRead(0, SettingsRangeFile(FileType, Settings), Settings)
        Return New StructRange With {
            .Type = CType(Settings(0, EnumSettingsRange.RangeType).Int, EnumRangeType),
            .Breakdownx = Settings(0, EnumSettingsRange.Breakdownx).Int,
            .Chapters = Settings(0, EnumSettingsRange.Chapters).Str,
            .CustomRefxLow = Settings(0, EnumSettingsRange.CustomRefxLow).Int,
            .CustomRefxHigh = Settings(0, EnumSettingsRange.CustomRefxHigh).Int}
    End Function

    Public Sub RangeToSettings(FileType As EnumSettingsRangeFileType, Range As StructRange)
        Dim Settings(,) As ModSettingsFile.StructSettings = Nothing
        Dim File As String = SettingsRangeFile(FileType, Settings)
        ' All five slots are overwritten, so the saved file describes exactly this range. A
        ' Chapters value of Nothing is saved as "".
        Settings(0, EnumSettingsRange.RangeType).Int = Range.Type
        Settings(0, EnumSettingsRange.Breakdownx).Int = Range.Breakdownx
        Settings(0, EnumSettingsRange.Chapters).Str = If(Range.Chapters, "")
        Settings(0, EnumSettingsRange.CustomRefxLow).Int = Range.CustomRefxLow
        Settings(0, EnumSettingsRange.CustomRefxHigh).Int = Range.CustomRefxHigh
        ModSettingsFile.SettingsSave(0, File, Settings)
    End Sub

#End Region
#Region " === Breakdowns and blocks === "

    ''' <summary>
    ''' The breakdowns of the kinds asked for (chapter, unit, block, other), optionally only those
    ''' with verses, in data order or by code. The last flag is set by no caller and does nothing.
    ''' </summary>
    Public Function BreakdownsFilter(Chapters As Boolean, Units As Boolean, Blocks As Boolean, Others As Boolean, WithVersesOnly As Boolean, SortByCode As Boolean, Reserved As Boolean) As List(Of StructBreakdown)
        Dim Result As New List(Of StructBreakdown)
        For Each Breakdown As StructBreakdown In TextData.Breakdowns
            With Breakdown
                Dim Keep As Boolean
                ' A breakdown's kind is its first nonzero field in the order chapter, unit, block;
                ' a breakdown with none of them counts as other.
                If .Chapterx > 0 Then
                    Keep = Chapters
                ElseIf .Unitx > 0 Then
                    Keep = Units
                ElseIf .Blockx > 0 Then
                    Keep = Blocks
                Else
                    Keep = Others
                End If
                ' WithVersesOnly drops breakdowns whose Refxs is empty. The structures added are
                ' copies that share their Refxs lists with TextData.
                If Keep And Not (WithVersesOnly And .Refxs.Count = 0) Then Result.Add(Breakdown)
            End With
        Next
        ' Codes compare as text, so "10" sorts before "2".
        If SortByCode Then Result.Sort(Function(A, B) String.Compare(A.Code, B.Code))
        Return Result
    End Function

    ''' <summary>"Unit 1 | Har 1:1-2:6" becomes "Unit 1 (Har 1:1-2:6)".</summary>
    Public Function BreakdownDescripEdit(Arg As String) As String
        Dim Parts() As String = Arg.Split("|"c)
        If Parts.Length < 2 Then Return Arg
        ' "Unit 1 | Har 1:1 | Har 2:3" gives "Unit 1 (Har 1:1, Har 2:3)". Text without "|" comes
        ' back unchanged.
        Return Parts(0).Trim & " (" & String.Join(", ", Parts.Skip(1).Select(Function(P) P.Trim)) & ")"
    End Function

    ''' <summary>The block of the verse; 0 when in none.</summary>
    Public Function BlockxFromRefx(Refx As Integer) As Integer
        For Each Breakdown As StructBreakdown In TextData.Breakdowns
            ' Returns the first block breakdown in data order whose verses hold Refx. Contains
            ' scans the list.
            If Breakdown.Blockx > 0 AndAlso Breakdown.Refxs.Contains(Refx) Then Return Breakdown.Blockx
        Next
        Return 0
    End Function

#End Region
#Region " === Range filters === "

    ''' <summary>The filters an org offers, All first.</summary>
    Public Function RangeFiltersForOrgcodex(Orgcodex As EnumOrgcodex) As List(Of EnumRangeFilter)
        Dim Result As New List(Of EnumRangeFilter) From {EnumRangeFilter.All, EnumRangeFilter.Verses, EnumRangeFilter.Memory}
        Select Case Orgcodex
            ' Only these three orgs add Club300, after All, Verses and Memory.
            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB, EnumOrgcodex.CMA : Result.Add(EnumRangeFilter.Club300)
        End Select
        Return Result
    End Function

    ''' <summary>
    ''' The index in FrmBitmaps.Iml16x16 of "Memory[ORG]" with _Non (None, Verses), _All or
    ''' _Memory2 (Club300); -1 when the org has no such image.
    ''' </summary>
    Public Function RangeFilterImageIndex(Orgcodex As EnumOrgcodex, Memory As EnumRangeFilter, MemoryConsec As EnumRangeFilter) As Integer
        Dim Key As String = "Memory" & Orgcodex.ToString
        ' _MemoryConsec wins when it is not None. Memory and other values get no suffix, so with
        ' org BBT a Memory verse gives "MemoryBBT.png".
        Select Case If(MemoryConsec <> EnumRangeFilter.None, MemoryConsec, Memory)
            Case EnumRangeFilter.None, EnumRangeFilter.Verses : Key &= "_Non"
            Case EnumRangeFilter.All : Key &= "_All"
            Case EnumRangeFilter.Club300 : Key &= "_Memory2"
        End Select
        ' IndexOfKey returns -1 when no image has the key.
        Return FrmBitmaps.Iml16x16.Images.IndexOfKey(Key & ".png")
    End Function

    Public Function RangeFilterSelectDescrip(Orgcodex As EnumOrgcodex, Filter As EnumRangeFilter) As String
        Select Case Filter
            Case EnumRangeFilter.All : Return "All verses"
            Case EnumRangeFilter.Verses : Return "Single verses"
            ' CMA calls its Memory filter "Club 150".
            Case EnumRangeFilter.Memory : Return If(Orgcodex = EnumOrgcodex.CMA, "Club 150", "Memory verses")
            Case EnumRangeFilter.Club300 : Return "Club 300"
            Case Else : Return "None"
        End Select
    End Function

#End Region
#Region " === List ids === "

    ''' <summary>The code stored for a list in the data ("~code~code~"): its name.</summary>
    Public Function ListidGetCode(Listid As EnumListid) As String
        Return Listid.ToString
    End Function

    Public Function ListidFromCode(Code As String) As EnumListid
        Dim Result As EnumListid
        ' The match ignores case, and an unknown name gives None. A numeric string also parses as
        ' its value, so "5" gives Abc.
        If Not [Enum].TryParse(Code, True, Result) Then Result = EnumListid.None
        Return Result
    End Function

    ''' <summary>"People", "Back To Backs"; the singular drops the final "s".</summary>
    Public Function ListidTitle(Listid As EnumListid, Plural As Boolean) As String
        Dim Result As String
        Select Case Listid
            Case EnumListid.ProperPeople : Result = "People"
            Case EnumListid.ProperPlaces : Result = "Places"
            Case EnumListid.ProperGroups : Result = "Groups"
            Case EnumListid.Keywords1 : Result = "Once-used words"
            Case EnumListid.Keywords2 : Result = "Twice-used words"
            Case EnumListid.MultiBoth : Result = "Several lists"
            ' Puts a space before a capital or digit that follows a lower-case letter.
            ' "BackToBacks" becomes "Back To Backs" and "AndOrPairs" becomes "And Or Pairs".
            Case Else : Result = Global.System.Text.RegularExpressions.Regex.Replace(Listid.ToString, "(\p{Ll})(\p{Lu}|\d)", "$1 $2")
        End Select
        ' The plural adds "s" except for People, so "Abc" becomes "Abcs".
        If Plural And Not Result.EndsWith("s") And Listid <> EnumListid.ProperPeople Then Result &= "s"
        ' The singular drops a final "s": "Animals" becomes "Animal" and "Once-used words" becomes
        ' "Once-used word". "People" is unchanged.
        If Not Plural And Result.EndsWith("s") Then Result = Result.Substring(0, Result.Length - 1)
        Return Result
    End Function

    Public Function ListidDescrip(Listid As EnumListid, Plural As Boolean) As String
        ' None is handled here because ListidTitle would make it "Nones" in the plural.
        Return If(Listid = EnumListid.None, "None", ListidTitle(Listid, Plural))
    End Function

    Public Function ListidImageKey(Listid As EnumListid) As String
        ' For example "ListidAnimals".
        Return "Listid" & Listid.ToString
    End Function

    ''' <summary>
    ''' The lists an org's questions draw on: names and keywords for all, the word categories for
    ''' Bible Bowl (BBT, BBB), each kind when asked for.
    ''' </summary>
    Public Function ListidsForOrgcodex(Orgcodex As EnumOrgcodex, IncludeNone As Boolean, IncludeMulti As Boolean, IncludePropers As Boolean, IncludeKeywords As Boolean, IncludeCategories As Boolean, IncludeConcordance As Boolean, IncludeVerse As Boolean, IncludeMystery As Boolean) As List(Of EnumListid)
        Dim Result As New List(Of EnumListid)
        Dim Bowl As Boolean = Orgcodex = EnumOrgcodex.BBT Or Orgcodex = EnumOrgcodex.BBB
        ' Lists are produced in enum order.
        For Each Listid As EnumListid In [Enum].GetValues(GetType(EnumListid))
            Select Case Listid
                Case EnumListid.None : If IncludeNone Then Result.Add(Listid)
                Case EnumListid.MultiBoth : If IncludeMulti Then Result.Add(Listid)
                Case EnumListid.ProperPeople, EnumListid.ProperPlaces, EnumListid.ProperGroups : If IncludePropers Then Result.Add(Listid)
                Case EnumListid.Keywords1, EnumListid.Keywords2 : If IncludeKeywords Then Result.Add(Listid)
                Case EnumListid.Concordance : If IncludeConcordance And Bowl Then Result.Add(Listid)
                Case EnumListid.Verse : If IncludeVerse And Bowl Then Result.Add(Listid)
                Case EnumListid.Mystery : If IncludeMystery And Bowl Then Result.Add(Listid)
                ' For orgs other than BBT and BBB, even with every flag set, only None, MultiBoth,
                ' the three proper lists and the two keyword lists are returned.
                Case Else : If IncludeCategories And Bowl Then Result.Add(Listid)
            End Select
        Next
        Return Result
    End Function

#End Region
#Region " === Restricted words (old version) === "

    ''' <summary>
    ''' Each list is "RefxLow~RefxHigh~WORD~WORD…"; gives the words of the lists whose verses hold
    ''' the Refx.
    ''' </summary>
    Public Function OldVersionGetRestrictedWordsForRefx(Lists() As String, Refx As Integer) As List(Of String)
        Dim Result As New List(Of String)
        ' A Lists of Nothing counts as no lists.
        For Each List As String In If(Lists, {})
            Dim Parts() As String = List.Split("~"c)
            ' "3~7~LAMB~~SHEEP" with Refx 5 gives LAMB and SHEEP, and empty parts are skipped. Val
            ' of a non-number is 0.
            If Parts.Length > 2 AndAlso Refx >= Val(Parts(0)) AndAlso Refx <= Val(Parts(1)) Then
                Result.AddRange(Parts.Skip(2).Where(Function(W) W <> ""))
            End If
        Next
        Return Result
    End Function

    ''' <summary>The restricted words (or phrases) found as whole words in the text.</summary>
    Public Function OldVersionRestrictedWordsCheck(Words As List(Of String), Text As String) As List(Of StructPhrase)
        Dim Result As New List(Of StructPhrase)
        For Each Word As String In Words
            ' Escape makes punctuation in a phrase literal. The lookarounds forbid a letter or
            ' digit on either side, so "LAMB" is not found in "LAMBS". Case counts, only the first
            ' occurrence is recorded, and results follow the order of Words.
            Dim M As Global.System.Text.RegularExpressions.Match = Global.System.Text.RegularExpressions.Regex.Match(Text, "(?<![\p{L}\d])" & Global.System.Text.RegularExpressions.Regex.Escape(Word) & "(?![\p{L}\d])")
            If M.Success Then Result.Add(New StructPhrase With {.Text = Word, .Posi = M.Index})
        Next
        Return Result
    End Function

#End Region

End Module
