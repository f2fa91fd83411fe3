' Builds and filters the word-fragment lists used as question subjects, loads question segments
' from a SQLite file, posts question files by FTP with an email notice, collects tag counts, rates
' answer length and runs a background version check. QuesWordSubjectCreate cuts each text word
' into leading, trailing and inner pieces and keeps those shared by at least four words.
' QuesWordSubjectGet later picks one of those pieces at a random length. The version check has two
' halves: a worker half that stores found files in QuesVersionCheckFiles, and a completion half
' that reads that field and paints QuesVersionCheckLab, so the worker must finish first. Comparer
' classes order map answers, answers and question counts for Array.Sort.
Imports System.IO
Imports System.Data.SQLite

Partial Module ModQues

  ''' <summary>
  ''' Path of the SQLite file holding the Segs table read by QuesSegsDbLoad; a missing file makes
  ''' that load return Nothing.
  ''' </summary>
  Public QuesFileSegs As String
  ''' <summary>
  ''' Fragment lists filled by QuesWordSubjectCreate: leading pieces, trailing pieces, and inner
  ''' pieces plus the letters A to Z.
  ''' </summary>
  Public QuesWordSubjectBegs As List(Of String)
  Public QuesWordSubjectEnds As List(Of String)
  Public QuesWordSubjectMids As List(Of String)
  Public QuesVersionCheckLab As Label
  Public QuesHomographs As List(Of ModSt.StructEntry)
  Public QuesHomophones As List(Of ModSt.StructEntry)
  ''' <summary>
  ''' Pieces excluded both when the subject lists are built and when a subject is picked.
  ''' </summary>
  Public QuesNaughtys() As String
  ''' <summary>
  ''' Written by QuesVersionCheckDoWork and read by QuesVersionCheckRunWorkerCompleted.
  ''' </summary>
  Public QuesVersionCheckFiles As List(Of Ftp2File)

  ''' <summary>
  ''' Posts a copy of LocalFile rather than LocalFile itself: Qi and Control are written into the
  ''' copy, which is sent under the current season folder, and on success an email notice follows.
  ''' Returns False without emailing if the send fails.
  ''' </summary>
  Public Function QuesFilePost(Frm As Form, Control As StructSqlControl, Qi As StructQuesQi, LocalFile As String, RemoteFile As String, RemoteRoute As String, VersionFlag As Boolean, Author As String, ShowMessages As Boolean) As Boolean
    Dim bResult As Boolean

    Dim fiTempFile As New System.IO.FileInfo(PathAppDataTemp & "\Temp" & ExtWithDot(EnumExt.qwriter))

    Dim fiLocalFile As New FileInfo(LocalFile)
    ' The copy overwrites any earlier temp file, so each post starts from the current local file.
    fiLocalFile.CopyTo(fiTempFile.FullName, True)

    QuesQiSave(fiTempFile.FullName, Qi, False)

    SQLiteDbControlSave(fiTempFile.FullName, Control, False)

    ' For example RemoteRoute "/q" with SeasonAndSub "X" sends to "/q/X".
    Dim sRemoteRoute As String = RemoteRoute & "/" & ModInfo.SeasonAndSub
    bResult = FtpSend(Frm, EnumConnectToSite.BrideRexComFtp, fiTempFile.FullName, sRemoteRoute, RemoteFile, False, ShowMessages)

    If bResult Then
      Dim BodyLines As New System.Collections.Generic.List(Of String)
      BodyLines.Add("File posted:")
      BodyLines.Add("   From: " & Author)
      BodyLines.Add("   Season: " & CStr(ModInfo.Season))
      BodyLines.Add("   Org: " & ModInfo.Orgcodex.ToString)
      BodyLines.Add("   File: " & RemoteFile)

      Dim sEmailTo As String = String.Empty
      Dim sEmailFrom As String = String.Empty
      ' Recipient and sender of the notice depend on the current organization code.
      If OrgcodexIn({EnumOrgcodex.BBT, EnumOrgcodex.BBB}) Then
        sEmailTo = "office@league.example"
        sEmailFrom = "noreply@league.example"
      Else
        sEmailTo = "support@vendor.example"
        sEmailFrom = "noreply@vendor.example"
      End If
      ' Body lines are joined with <br>, so the notice is HTML.
      EmailSend(ProgInfo.Id.ToString, sEmailFrom, sEmailTo, "File Posted", Join(BodyLines.ToArray, "<br>"), False, True, False)

      Return True

    End If

    Return False

  End Function

  ''' <summary>
  ''' True only when Arg is in neither the homograph nor the homophone list and is not read as
  ''' possessive or plural; any failed test falls to the default False.
  ''' </summary>
  Public Function IsSafeWord(Arg As String) As Boolean

    If Not IsHomo(QuesHomographs, Arg) Then
      If Not IsHomo(QuesHomophones, Arg) Then
        If Not IsPossessiveOrPlural(Arg) Then
          Return True
        End If
      End If
    End If

  End Function

  ''' <summary>
  ''' The upper-cased Arg must equal Item.Text exactly, so entries match only if stored in upper
  ''' case. No match leaves the default False.
  ''' </summary>
  Public Function IsHomo(Homos As List(Of StructEntry), Arg As String) As Boolean

    Arg = Arg.ToUpper

    For Each Item As StructEntry In Homos
      If Arg = Item.Text Then
        Return True
      End If
    Next

  End Function

  ''' <summary>
  ''' Case-insensitive. Any "'S" or a trailing apostrophe counts at once. A word ending in S counts
  ''' only when WordWordx gives a positive value for the word with an apostrophe added, e.g. KINGS
  ''' is checked as KINGS'.
  ''' </summary>
  Public Function IsPossessiveOrPlural(Arg As String) As Boolean

    Arg = Arg.ToUpper
    If Arg.Contains("'S") Or Arg.EndsWith("'") Then
      Return True
    Else
      If Arg.EndsWith("S") Then
        Dim Wordx As Integer = WordWordx(Arg & "'")
        If Wordx > 0 Then
          Return True
        End If
      End If
    End If

  End Function

  ''' <summary>
  ''' Indexing starts at 1, so entry 0 of Wordxs is never read. Numeric words and common words are
  ''' skipped.
  ''' </summary>
  Private Sub QuesWordSubjectCreate()

    Dim wordBegs As New List(Of String)
    Dim wordEnds As New List(Of String)
    Dim wordMids As New List(Of String)

    For i As Integer = 1 To TextData.Wordxs.Length - 1
      If Val(TextData.Wordxs(i).Word) = 0 AndAlso Not IsCommonWord(TextData.Wordxs(i).Word) Then
        ' Pieces of 1 to 4 letters, each shorter than the word: BREAD gives B, BR, BRE, BREA and
        ' D, AD, EAD, READ. A one-letter word gives nothing.
        For j As Integer = 1 To 4
          If j < TextData.Wordxs(i).Word.Length Then
            wordBegs.Add(TextData.Wordxs(i).Word.Substring(0, j))
            wordEnds.Add(TextData.Wordxs(i).Word.Substring(TextData.Wordxs(i).Word.Length - j))
          End If
        Next
        ' Inner pieces never touch the first or last letter and are kept once per word, so the
        ' later run count is the number of words containing a piece. For BREAD this yields RE, EA
        ' and REA.
        Dim wordsInMids As New List(Of String)
        For j As Integer = 2 To 4 ' single letters are added below
          For k As Integer = 1 To TextData.Wordxs(i).Word.Length - j - 1
            Dim test As String = TextData.Wordxs(i).Word.Substring(k, j)
            If Not wordsInMids.IndexOf(test) > -1 Then
              wordsInMids.Add(test)
            End If
          Next
        Next
        wordMids.AddRange(wordsInMids)
      End If
    Next
    ' Each list is sorted, thinned to pieces seen at least four times, and stripped of apostrophe
    ' and excluded pieces.
    QuesWordSubjectBegs = QuesWordSubjectCreateSave(wordBegs, "Begs")
    QuesWordSubjectEnds = QuesWordSubjectCreateSave(wordEnds, "Ends")
    QuesWordSubjectMids = QuesWordSubjectCreateSave(wordMids, "Mids")

    ' Single letters A to Z (character codes 65 to 90) are added after thinning, so they skip the
    ' count and exclusion checks.
    For i As Integer = 65 To 90
      QuesWordSubjectMids.Add(Chr(i))
    Next


  End Sub

  ''' <summary>
  ''' Sorts Fragments in place, then walks one step past the end so the final run is also judged.
  ''' </summary>
  Private Function QuesWordSubjectCreateSave(Fragments As List(Of String), Tag As String) As List(Of String)

    Fragments.Sort()

    Dim KeptFragments As New List(Of String)
    Dim LastCount As Integer
    ' At i = Fragments.Count, Line stays empty and differs from the last fragment, which flushes
    ' the last run.
    For i = 0 To Fragments.Count
      Dim Line As String = String.Empty
      If Not i > Fragments.Count - 1 Then
        Line = Fragments(i)
      End If
      Dim LastLine As String = String.Empty
      If i > 0 Then
        LastLine = Fragments(i - 1)
      End If
      If i > 0 And Line <> LastLine Then
        ' Fragments is sorted, so equal fragments sit together and LastCount is the length of their
        ' run. For example, four "AB" followed by "AC" keeps "AB" when "AC" is reached, while
        ' three "AB" would drop it. QuesNaughtys must be set before this runs, since Array.IndexOf
        ' throws on Nothing.
        If LastCount >= 4 Then ' if Fragments were used in enough words
          If LastLine.IndexOf("'") = -1 And Array.IndexOf(QuesNaughtys, LastLine) = -1 Then ' naughty like SHAM
            KeptFragments.Add(LastLine)
          End If
        End If
        LastCount = 0
      End If
      LastCount += 1
    Next

    Return KeptFragments

  End Function

  ''' <summary>
  ''' Picks a random length from Lengths, then a random fragment of that length. If no fragment has
  ''' the chosen length, the list is empty and indexing it throws, so callers need at least one
  ''' fragment per listed length.
  ''' </summary>
  Public Function QuesWordSubjectGet(Args As List(Of String), Lengths As Integer()) As String

    Dim Size As Integer = Lengths(RandomGet(0, Lengths.Length - 1))
    Dim Lines As List(Of String) = QuesWordSubjectFilter(Args, Size)
    Return Lines(RandomGet(0, Lines.Count - 1))

  End Function

  Private Function QuesWordSubjectFilter(Args As List(Of String), Length As Integer) As List(Of String)

    Dim Words As New List(Of String)

    For Each Arg As String In Args
      ' Besides the excluded list, the two-letter piece named here is also dropped.
      If Arg.Length = Length And Array.IndexOf(QuesNaughtys, Arg) = -1 Then ' naughty like SHAM
        If Arg = "FU" Then Continue For
        Words.Add(Arg)
      End If
    Next

    Return Words

  End Function

  ''' <summary>
  ''' Returns Nothing when the file is missing or the query returns no rows; otherwise returns
  ''' segments ordered by Refx, then word position, then word length. Range and SqlOther become
  ''' AND-joined WHERE conditions, each added only when given.
  ''' </summary>
  Public Function QuesSegsDbLoad(Range As StructRange, SqlOther As String, ShowProgress As Boolean) As StructQuesSeg()

    Dim Result As StructQuesSeg() = Nothing

    Dim fiFile As New System.IO.FileInfo(QuesFileSegs)
    If Not fiFile.Exists Then Return Nothing

    Dim AndList As New List(Of String)
    If Range.Type <> EnumRangeType.none Then AndList.Add(RangeSql(Range, "SegsRefx", False, False, False))
    If SqlOther <> "" Then AndList.Add(SqlOther)
    Dim WhereSql As String = SqlWhere(AndList)

    Dim Results As New List(Of StructQuesSeg)
    Dim Conn As SQLiteConnection = SQLiteConn(QuesFileSegs)
    Dim RowCount As Integer
    Dim Sql As String = "SELECT * FROM Segs" & WhereSql & " ORDER BY SegsRefx, SegsWpos, SegsWlen"
    Dim Dr As SQLiteDataReader = SQLiteDr(Conn, Sql, RowCount)
    If Dr.HasRows Then
      Dim RowNum As Integer
      Do While Dr.Read
        UpdateProgress(ShowProgress, RowNum, RowCount, "")

        Dim SegsKey As Integer = SqlGetValueInt(Dr, "SegsKey")
        ' The Guid constructor throws on a stored value that is not a valid GUID string.
        Dim SegsGuid As Guid = New Guid(SqlGetValueStr(Dr, "SegsGuid"))
        Dim SegsSource As ModQues.EnumQuesSegsSource = CType(SqlGetValueInt(Dr, "SegsSource"), EnumQuesSegsSource)
        Dim SegsAnswer As String = SqlGetValueStr(Dr, "SegsAnswer")
        Dim SegsRefx As Integer = SqlGetValueInt(Dr, "SegsRefx")
        Dim SegsWpos As Integer = SqlGetValueInt(Dr, "SegsWpos")
        Dim SegsWlen As Integer = SqlGetValueInt(Dr, "SegsWlen")
        Dim SegsWordxKey As Integer = SqlGetValueInt(Dr, "SegsWordxKey")
        Dim SegsKeywordx As Integer = SqlGetValueInt(Dr, "SegsKeywordx")
        Dim SegsQuestion As String = SqlGetValueStr(Dr, "SegsQuestion")
        Dim SegsQuestionRaw As String = SqlGetValueStr(Dr, "SegsQuestionRaw")
        Dim SegsUsedCount As Integer = SqlGetValueInt(Dr, "SegsUsedCount")
        Dim SegsListids As List(Of EnumListid) = QuesSegsListidsGet(SqlGetValueStr(Dr, "SegsListids"))

        Dim Seg As New StructQuesSeg
        Seg.Key = SegsKey
        Seg.Guid = SegsGuid
        Seg.Source = SegsSource
        Seg.Location.Refx = SegsRefx
        Seg.Location.Wpos = SegsWpos
        Seg.Location.Wlen = SegsWlen
        Seg.WordxKey = SegsWordxKey
        Seg.Keywordx = SegsKeywordx
        Seg.Listids = SegsListids
        Seg.Answer = SegsAnswer
        Seg.Question = SegsQuestion
        Seg.QuestionRaw = SegsQuestionRaw
        Seg.UsedCount = SegsUsedCount
        Seg.Random = RandomGet(1, -1)

        Results.Add(Seg)

      Loop
      If Results.Count > 0 Then
        Result = Results.ToArray
      End If
      ' Clears the progress display once all rows are read.
      UpdateProgress(ShowProgress, 0, 0, "")
    End If
    Dr.Close()
    Dr.Dispose()
    Conn.Close()
    Conn.Dispose()

    Return Result

  End Function

  ''' <summary>
  ''' Splits a tilde-joined code string such as q1~q2~q3. Empty pieces and codes that map to None
  ''' are dropped, and an empty string gives an empty list.
  ''' </summary>
  Public Function QuesSegsListidsGet(ListidCodes As String) As List(Of ModSt.EnumListid)

    Dim Result As New List(Of ModSt.EnumListid)

    ' q1~q2~q3
    If ListidCodes <> "" Then
      Dim codes() As String = ListidCodes.Split({"~"}, StringSplitOptions.RemoveEmptyEntries)
      For Each Code As String In codes
        Dim Listid As EnumListid = ModSt.ListidFromCode(Code)
        If Listid <> EnumListid.None Then
          Result.Add(Listid)
        End If
      Next
    End If

    Return Result

  End Function

  ''' <summary>
  ''' Sorts through an array copy and refills the same list object, so any caller holding that list
  ''' sees the new order.
  ''' </summary>
  Public Sub QuesSegsSortFromList(Sortorder As EnumSortOrder, ByRef Segs As List(Of StructQuesSeg))

    Dim Items As StructQuesSeg() = Segs.ToArray

    Array.Sort(Items, New IComparerSortQuesSeg(Sortorder))

    Segs.Clear()
    Segs.AddRange(Items)

  End Sub

  Public Sub QuesFileOpenFixes(File As String)

    Dim Info As FileInfo = New System.IO.FileInfo(File)
    If Not Info.Exists Then Exit Sub

  End Sub

  ''' <summary>
  ''' Each set index in 0..SetMax gets one bucket, and a Qd whose Setx is outside that range throws.
  ''' Headers are stored once per set with a {CATEGORY} prefix, and BucketCounts counts the distinct
  ''' ones.
  ''' </summary>
  Public Sub QuesCatboardPost(File As String, Qds As ModQues.StructQuesQd(), SetMax As Integer, ByRef Qi As StructQuesQi)

    Dim Buckets(SetMax) As List(Of String)
    Dim BucketCounts(SetMax) As Integer
    For i As Integer = 0 To SetMax
      Buckets(i) = New List(Of String)
    Next

    For Each Qd As ModQues.StructQuesQd In Qds
      If Not Buckets(Qd.Setx).Contains("{CATEGORY}" & Qd.Header) Then
        Buckets(Qd.Setx).Add("{CATEGORY}" & Qd.Header)
        BucketCounts(Qd.Setx) += 1
      End If
    Next

    Dim sTitleBottom As String = FilenameEdit(File, True)

  End Sub

  ''' <summary>
  ''' Merges consecutive Sq rows with the same Refx into one SquizRefx Qd whose Question holds
  ''' question and answer lines joined by line feeds. Example: Refx 5, 5, 7 gives two Qds, the first
  ''' holding two pairs. Returns Nothing when SqDbread returns Nothing.
  ''' </summary>
  Public Function QuesQdsFromSqs(Range As ModSt.StructRange) As ModQues.StructQuesQd()

    Dim Result As ModQues.StructQuesQd() = Nothing

    Dim Sqs As ModSt.StructSq() = ModSt.SqDbread(Range)
    If Sqs IsNot Nothing Then
      Dim QuesIndex As Integer
      Dim RefxLast As Integer
      For Each Sq As ModSt.StructSq In Sqs
        ' RefxLast starts at 0, so the first row with a nonzero Refx opens a new Qd.
        If RefxLast <> Sq.Refx Then
          ReDim Preserve Result(QuesIndex)
          Result(QuesIndex).Kind = EnumQuesKind.SquizRefx
          Result(QuesIndex).RefxLow = Sq.Refx
          QuesIndex += 1
        End If
        StringAddDelim(Result(QuesIndex - 1).Question, vbLf)
        ' Equals signs in answers become "--" in the stored text.
        Result(QuesIndex - 1).Question &= Sq.Question & vbLf & Sq.Answer.Replace("=", "--")
        Result(QuesIndex - 1).RefxHigh = Sq.Refx
        RefxLast = Sq.Refx
      Next
    End If

    Return Result

  End Function

  ''' <summary>
  ''' Fills the coverage list from File and builds one heading per set plus a total heading.
  ''' Coverages(0) is read at once, so File must yield at least one coverage.
  ''' </summary>
  Public Function QuesCoveragesPop(File As String, FormatSettings As StructQuesFormatSettings, Setxs() As Integer) As StructQuesFormatSettings

    Dim Result As StructQuesFormatSettings = FormatSettings
    Result.Coverages = QuesFileToCoverages(File)

    Dim LastRefx As Integer
    ' Converts set numbers to quiz numbers: if the first coverage starts at quiz 11, set 1 looks
    ' up quiz 11.
    Dim Offset As Integer = Result.Coverages(0).QuizLow - 1
    ' Indexed by Setx, so each Setx must be within 0 to 99.
    ReDim Result.CoverageHeadingByQuiz(99) ' max num 100 quizzes for now
    For Each Setx As Integer In Setxs
      Dim Coverage As StructQuesCoverage = ModQues.QuesCoverageFromSetx(Result.Coverages, Setx + Offset)
      Dim FirstRefx As Integer = 1
      If ForceBreakdownMode Then FirstRefx = ForceBreakdownModeAllVerses(0).Key
      Result.CoverageHeadingByQuiz(Setx) = "(" & RefxFormat(FirstRefx, Coverage.RefxHigh, EnumRefStyle.Maxi) & " New Coverage " & RefxFormat(Coverage.RefxLow, Coverage.RefxHigh, EnumRefStyle.Maxi) & " (" & Coverage.NewVerses.ToString & " verses))"
    Next

    ' LastRefx ends as the RefxHigh of the last coverage with a positive RefxHigh.
    For Each Cove As StructQuesCoverage In Result.Coverages
      If Cove.RefxHigh > 0 Then LastRefx = Cove.RefxHigh
    Next

    Dim RefxString As String = String.Empty
    Dim VerseCount As Integer
    If ForceBreakdownMode Then
      RefxString = RefxFormat(LastRefx, 0, ModSt.EnumRefStyle.Maxi)
      VerseCount = TextData.Verses(LastRefx)._Locator
    Else
      RefxString = RefxFormat(LastRefx, 0, ModSt.EnumRefStyle.Full)
      ' Outside breakdown mode the Refx value itself is shown as the verse count, so Refx 120
      ' reads "120 verses".
      VerseCount = LastRefx
    End If
    Result.CoverageHeadingTotal = FormatSettings.Qi.Package & " (Thru " & RefxString & " – " & VerseCount.ToString & " verses)"

    Return Result

  End Function

  ''' <summary>
  ''' Only the AG organization gets auto tags: quote kinds give #QUOTE, and accident and gap kinds
  ''' give #ESSENCE. Any other case gives an empty string.
  ''' </summary>
  Public Function QuesAutoTagsGet(Qd As ModQues.StructQuesQd) As String

    Dim Result As String = String.Empty

    ' add #QUOTE or #ESSENCE
    Select Case ModInfo.Orgcodex
      Case EnumOrgcodex.AG
        Select Case Qd.Kind
          Case EnumQuesKind.SquizQuote, EnumQuesKind.SquizQuoteBook
            Result = "#" & EnumQuesAutoTags.QUOTE.ToString
          Case EnumQuesKind.SquizAccident, EnumQuesKind.SquizRefxGap
            Result = "#" & EnumQuesAutoTags.ESSENCE.ToString
        End Select
    End Select

    Return Result

  End Function

  ''' <summary>
  ''' TagInfos is shared across all Qds, so each use of a tag is counted there, but the returned
  ''' list holds a tag only at its first appearance. A Qds of Nothing gives an empty list.
  ''' </summary>
  Public Function QuesTagInfosFromQds(Qds As ModQues.StructQuesQd(), ByRef TagInfos As StructQuesTagInfo()) As List(Of StructQuesTagInfo)

    Dim Result As New List(Of StructQuesTagInfo)

    If Qds IsNot Nothing Then
      For Each Qd As ModQues.StructQuesQd In Qds
        Result.AddRange(QuesTagInfosFromQd(Qd, TagInfos))
      Next
    End If

    Return Result

  End Function

  ''' <summary>
  ''' Tags are split on spaces from AutoTags (Type 0) and Tags (Type 1). Unseen tags are appended to
  ''' TagInfos with Count 1 and also returned; seen tags only raise their Count. Text matching is
  ''' exact and case-sensitive.
  ''' </summary>
  Public Function QuesTagInfosFromQd(Qd As ModQues.StructQuesQd, ByRef TagInfos As StructQuesTagInfo()) As List(Of StructQuesTagInfo)

    Dim Result As New List(Of StructQuesTagInfo)

    Dim MaxTagInfo As Integer = ArrayMax(TagInfos)

    Dim Lines As String() = {Qd.AutoTags, Qd.Tags}
    For i As Integer = 0 To Lines.Length - 1
      If Lines(i) <> "" Then
        Dim Tags() As String = Lines(i).Trim.Split(" "c)
        For Each Tag As String In Tags
          Dim TagStr As String = Tag
          Dim index As Integer = -1
          If TagInfos IsNot Nothing Then
            index = Array.FindIndex(TagInfos, Function(p) p.Text = TagStr)
          End If
          If index = -1 Then
            Dim TagInfo As New StructQuesTagInfo
            TagInfo.Type = i
            TagInfo.Text = TagStr
            TagInfo.Count = 0
            TagInfo.Min = -1
            TagInfo.Max = -1
            Result.Add(TagInfo)
            TagInfo.Count = 1
            ' Grows TagInfos by one at MaxTagInfo, which then advances so the next new tag goes
            ' after it.
            ReDim Preserve TagInfos(MaxTagInfo)
            TagInfos(MaxTagInfo) = TagInfo
            index = MaxTagInfo
            MaxTagInfo += 1
          Else
            TagInfos(index).Count += 1
          End If
        Next
      End If
    Next

    Return Result

  End Function

  Public Sub QuesVersionCheckDoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs)

    ' This runs on the worker thread and touches no controls. The label is updated in the
    ' completion handler. Files in /Question-Pro/<SeasonAndSub> that start with the org prefix are
    ' compared, prefix and version cut off, with the versions recorded for PathAppDataDownloads.
    QuesVersionCheckFiles = ModFtp2.Ftp2UpdatesFind(ModInfo.Drivers, EnumUpdateCheckFolder.QuestionPro, FtpStartsWithSeasonAndOrgcode(), "*", PathAppDataDownloads, "", True, False, False)

  End Sub

  ''' <summary>
  ''' Relies on QuesVersionCheckDoWork having set QuesVersionCheckFiles. The entry whose edited name
  ''' matches the official file name, ignoring case, supplies the server and local versions, and the
  ''' last such match wins.
  ''' </summary>
  Public Sub QuesVersionCheckRunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs)

    Dim UpToDateVersion As Integer
    Dim LocalVersion As Integer

    If QuesVersionCheckFiles.Count > 0 Then

      Dim fiFileOfficial As New System.IO.FileInfo(QuesFileOfficial)
      Dim sFilenameOnly As String = fiFileOfficial.Name

      For Each File As Ftp2File In QuesVersionCheckFiles
        If File.NameEdited.ToLower = sFilenameOnly.ToLower Then
          UpToDateVersion = File.Version
          LocalVersion = File.LocalVersion
        End If
      Next

    End If

    ' Connection failures paint the label yellow. Otherwise it turns red when the server version
    ' is positive and differs from the local one, green otherwise, and is moved to the right edge
    ' of its parent.
    Select Case FtpResult
      Case EnumFtpResult.NotConnected
        QuesVersionCheckLab.BackColor = Color.Yellow
        QuesVersionCheckLab.Text = "Cannot connect to internet."
      Case EnumFtpResult.InternetError
        QuesVersionCheckLab.BackColor = Color.Yellow
        QuesVersionCheckLab.Text = "Internet error."
      Case Else
        QuesVersionCheckLab.ForeColor = Color.White
        If UpToDateVersion > 0 AndAlso LocalVersion <> UpToDateVersion Then
          QuesVersionCheckLab.BackColor = Color.Red
          QuesVersionCheckLab.Text = "Click here to update: " & QuesVersionCheckLab.Tag
        Else
          QuesVersionCheckLab.BackColor = Color.Green
          QuesVersionCheckLab.Text = "Up to date: " & QuesVersionCheckLab.Tag
        End If
        QuesVersionCheckLab.Left = QuesVersionCheckLab.Parent.ClientSize.Width - QuesVersionCheckLab.Width
    End Select


  End Sub

  ''' <summary>
  ''' Rates answer length by counting non-common words over all map answers and dividing by 4. Zero
  ''' words gives 0, 1 to 4 give 1, and 5 or more give 2; 6 words is 1.5 and gives 2. No answers
  ''' gives the default 0.
  ''' </summary>
  Public Function QuesSpeedCalc(Qd As ModQues.StructQuesQd) As Integer

    Const FasterConstant As Integer = 4

    Dim Map As ModQues.StructQuesMap = QuesMap(Qd)

    If Not Map.Answers Is Nothing AndAlso Map.Answers.Length > 0 Then
      Dim Counted As Integer
      For Each MapAnswer As ModQues.StructQuesMap.StructMapAnswer In Map.Answers
        Dim Parses() As ModCommon.StructParse = ModCommon.ParseGeneric(MapAnswer.Edit, 0, True, "")
        ' Index 0 of each parse result is skipped.
        For j As Integer = 1 To Parses.Length - 1
          If Not IsCommonWord(Parses(j).Word) Then
            Counted += 1
          End If
        Next
      Next
      Dim SecondsRelative As Single = CSng(Counted / FasterConstant)
      Select Case SecondsRelative
        Case 0 : Return 0
        Case Is <= 1 : Return 1
        Case Else : Return 2
      End Select
    End If

  End Function


  ''' <summary>
  ''' Orders map answers by edited length, shortest or longest first, then by word position
  ''' ascending. Answers equal on both, or any other sort order, compare as 0.
  ''' </summary>
  Friend Class IComparerSortMapAnswer
    Implements IComparer

    Private SortOrder As EnumSortOrder
    Public Sub New(InSortOrder As EnumSortOrder)
      Me.SortOrder = InSortOrder
    End Sub

    Private Function Compare(ByVal InX As Object, ByVal InY As Object) As Integer Implements IComparer.Compare

      Dim X As ModQues.StructQuesMap.StructMapAnswer = CType(InX, ModQues.StructQuesMap.StructMapAnswer)
      Dim Y As ModQues.StructQuesMap.StructMapAnswer = CType(InY, ModQues.StructQuesMap.StructMapAnswer)

      Select Case SortOrder
        Case EnumSortOrder.ShortestToLongest
          Dim TestReversed As Boolean = True
          ' TestReversed is True, so each test reads "if the values differ".
          If TestReversed = (X.Edit.Length <> Y.Edit.Length) Then
            Return X.Edit.Length.CompareTo(Y.Edit.Length)
          ElseIf TestReversed = (X.Location.Wpos <> Y.Location.Wpos) Then
            Return X.Location.Wpos.CompareTo(Y.Location.Wpos)
          End If
        Case EnumSortOrder.LongestToShortest
          Dim TestReversed As Boolean = True
          If TestReversed = (X.Edit.Length <> Y.Edit.Length) Then
            ' Subtracting from 99999 reverses the order: lengths 3 and 5 become 99996 and 99994,
            ' so the length-5 answer comes first.
            Return (99999 - X.Edit.Length).CompareTo((99999 - Y.Edit.Length))
          ElseIf TestReversed = (X.Location.Wpos <> Y.Location.Wpos) Then
            Return X.Location.Wpos.CompareTo(Y.Location.Wpos)
          End If
      End Select

    End Function

  End Class

  ''' <summary>
  ''' Only the Random order is handled: random key, then Refx, then text. Other orders compare
  ''' everything as equal.
  ''' </summary>
  Friend Class IComparerSortAnswer
    Implements IComparer

    Private SortOrder As EnumSortOrder
    Public Sub New(InSortOrder As EnumSortOrder)
      Me.SortOrder = InSortOrder
    End Sub

    Private Function Compare(ByVal InX As Object, ByVal InY As Object) As Integer Implements IComparer.Compare

      Dim X As ModQues.StructQuesAnswer = CType(InX, ModQues.StructQuesAnswer)
      Dim Y As ModQues.StructQuesAnswer = CType(InY, ModQues.StructQuesAnswer)

      Select Case SortOrder
        Case EnumSortOrder.Random
          Dim TestReversed As Boolean = True
          If TestReversed = (X.Random <> Y.Random) Then
            Return X.Random.CompareTo(Y.Random)
          ElseIf TestReversed = (X.Refx <> Y.Refx) Then
            Return X.Refx.CompareTo(Y.Refx)
          ElseIf TestReversed = (X.Text <> Y.Text) Then
            Return X.Text.CompareTo(Y.Text)
          End If
      End Select

    End Function

  End Class

  ''' <summary>
  ''' Orders by Count from highest to lowest, since 999 minus Count reverses it, then by question
  ''' text. Ties and other orders give 0.
  ''' </summary>
  Friend Class IComparerSortQuesCount
    Implements IComparer

    Private SortOrder As EnumSortOrder
    Public Sub New(InSortOrder As EnumSortOrder)
      Me.SortOrder = InSortOrder
    End Sub

    Private Function Compare(ByVal InX As Object, ByVal InY As Object) As Integer Implements IComparer.Compare

      Dim X As ModQues.StructQuesCount = CType(InX, ModQues.StructQuesCount)
      Dim Y As ModQues.StructQuesCount = CType(InY, ModQues.StructQuesCount)

      Select Case SortOrder
        Case EnumSortOrder.Value
          Dim TestReversed As Boolean = True
          If TestReversed = (X.Count <> Y.Count) Then
            Return (999 - X.Count).CompareTo(999 - Y.Count)
          ElseIf TestReversed = (X.Question <> Y.Question) Then
            Return X.Question.CompareTo(Y.Question)
          End If
      End Select

    End Function

  End Class

  Partial Friend Class IComparerSortQuesQd
    Implements IComparer

    Private SortOrder As EnumSortOrder
    Public Sub New(InSortOrder As EnumSortOrder)
      Me.SortOrder = InSortOrder
    End Sub

  End Class

End Module
