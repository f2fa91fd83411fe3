' Reads and writes question records in the Ques table and quiz coverage ranges in the Coverage
' table of a SQLite question file. QuesQdSave writes an array of StructQuesQd inside one
' transaction, using one parameterized command whose column set depends on the program id and
' organization code; it can first number new records upward from the table's current maximum key.
' QuesQdMap turns the current reader row into a StructQuesQd, filling in fallback values and
' applying organization-specific text cleanup and header parsing. The file-level readers open
' their own connection, hand it to QuesConnToQd or a reader loop, and close it before returning.
' Coverage rows map a range of quiz numbers to a range of references, and QuesCoverageFromSetx
' looks one up by quiz number.
Imports System.Data.SQLite

Partial Module ModQues

#Region "Constants"

    ''' <summary>
    ''' Table name passed to SQLiteKeyMax and SQLiteParm; the SQL strings further down spell the
    ''' table as the literal Ques, so a rename must change both.
    ''' </summary>
    Public Const ColNameQuesQues As String = "Ques"

#End Region

#Region "Enumerations"

#End Region

#Region "Structures - Ques"

#End Region

#Region "Functions - Ques"

    Public Sub QuesQdSave(ByVal File As String, ByRef Qds() As StructQuesQd, ByVal Init As Boolean, ByVal ShowProgress As Boolean)
        ' called only from FormAdd when adding ques
        ' called only from FormImportBatch when importing ques

        If Qds Is Nothing Then Exit Sub

        Dim FileIsQx As Boolean = ExtFromFile(File) = EnumExt.qx
        Dim Conn As SQLiteConnection = SQLiteConn(File)
        ' if Init, then add new record with key
        If Init Then
            ' Keys continue from the highest existing key, e.g. a max of 40 and three records give
            ' 41, 42 and 43. They are written into the array elements themselves, so the caller
            ' sees the new keys.
            Dim Key As Integer = SQLiteKeyMax(Conn, ColNameQuesQues, "")
            For I As Integer = 0 To Qds.GetUpperBound(0)
                Key += 1
                Qds(I).Key = Key
            Next I
        End If

        ' The transaction is begun once for the whole batch and committed at the end of whichever
        ' column-set branch runs.
        SQLiteCmdBegin(Conn)

        ' There are three column sets. Pririlor adds QuesId, PH adds QuesCategoryName, and the
        ' rest have neither. Each name in Values must have a matching "@" parameter set in the
        ' loop below, and the names must match the columns of the Ques table.
        Select Case ProgInfo.Id
            Case EnumProgId.Pririlor
                Dim Values() As String = {"QuesKey", "QuesGuid", "QuesGuids",
                                          "QuesId", "QuesDateTimeCreated", "QuesDateTimeModified",
                                          "QuesAuthor", "QuesSet", "QuesNbr",
                                          "QuesKeywordx", "QuesRefxLow", "QuesRefxHigh",
                                          "QuesListid", "QuesListid2", "QuesListids", "QuesKind", "QuesCategory", "QuesCategoryName",
                                          "QuesPoints", "QuesLevel", "QuesRating", "QuesSpeed", "QuesError",
                                          "QuesHeader", "QuesQuestion", "QuesAnswer", "QuesAutoTags", "QuesTags", "QuesStatus", "QuesUsedCount",
                                          "QuesBatchKey", "QuesTournKey"}
                ' The command is built once with one "@" parameter per name in Values; only the
                ' parameter values change from row to row.
                Dim Cmd As SQLiteCommand = SQLiteParm(Conn, ColNameQuesQues, Values, "QuesKey=@QuesKey", Init)
                Dim I As Integer = 0
                For Each Qd As StructQuesQd In Qds
                    I += 1
                    ' Progress counts every element, including ones skipped by the test below, so
                    ' the bar reaches Qds.Length in every case.
                    UpdateProgress(ShowProgress, I, Qds.Length, "")
                    ' Example: three records with only the second marked SaveMe and Init False
                    ' produce a single ExecuteNonQuery; a one-element array is written even when
                    ' SaveMe is False.
                    If Qd.SaveMe Or Qds.Length = 1 Or Init Then
                        ' Qd is the loop's copy of the array element, so these defaults for a
                        ' missing creation time or Guid go into this row's parameters.
                        If Qd.DateTimeCreated = DateTimeNull Then Qd.DateTimeCreated = Date.Now
                        If Qd.Guid = GuidNull Then Qd.Guid = Guid.NewGuid
                        ' The Guid list is stored as one string with "~" between entries.
                        ' QuesQdMap splits it on "~" to rebuild the list, so the delimiter must
                        ' stay the same in both places.
                        Dim GuidListString As String = String.Empty
                        If Qd.Guids IsNot Nothing AndAlso Qd.Guids.Count > 0 Then
                            For Each Guid As Guid In Qd.Guids
                                StringAddDelim(GuidListString, "~")
                                GuidListString &= Guid.ToString
                            Next
                        End If
                        With Cmd
                            .Parameters("@QuesKey").Value = Qd.Key
                            .Parameters("@QuesGuid").Value = Qd.Guid.ToString
                            .Parameters("@QuesGuids").Value = GuidListString
                            .Parameters("@QuesId").Value = Qd.Id
                            ' Dates are stored as the 64-bit value from ToBinary, and QuesQdMap
                            ' rebuilds them with Date.FromBinary.
                            .Parameters("@QuesDateTimeCreated").Value = Qd.DateTimeCreated.ToBinary
                            ' The modified time is stamped with the current time on every save,
                            ' whatever Qd.DateTimeModified holds.
                            .Parameters("@QuesDateTimeModified").Value = Date.Now.ToBinary
                            .Parameters("@QuesAuthor").Value = Qd.Author
                            .Parameters("@QuesSet").Value = Qd.Setx
                            .Parameters("@QuesNbr").Value = Qd.Nbr
                            .Parameters("@QuesKeywordx").Value = Qd.Keywordx
                            .Parameters("@QuesRefxLow").Value = Qd.RefxLow
                            .Parameters("@QuesRefxHigh").Value = Qd.RefxHigh
                            .Parameters("@QuesListid").Value = Qd.Listid
                            .Parameters("@QuesListid2").Value = Qd.Listid2
                            ' If(x, "") turns a Nothing string field into an empty string, so the
                            ' column receives text rather than a null.
                            .Parameters("@QuesListids").Value = If(Qd.Listids, "")
                            .Parameters("@QuesKind").Value = Qd.Kind
                            .Parameters("@QuesCategory").Value = Qd.Category
                            .Parameters("@QuesCategoryName").Value = Qd.CategoryName
                            .Parameters("@QuesPoints").Value = Qd.Points
                            .Parameters("@QuesLevel").Value = Qd.Level
                            .Parameters("@QuesRating").Value = Qd.Rating
                            .Parameters("@QuesSpeed").Value = Qd.Speed
                            .Parameters("@QuesError").Value = Qd.ErrorLevel
                            .Parameters("@QuesHeader").Value = If(Qd.Header, "")
                            .Parameters("@QuesQuestion").Value = If(Qd.Question, "")
                            .Parameters("@QuesAnswer").Value = If(Qd.Answer, "")
                            .Parameters("@QuesAutoTags").Value = If(Qd.AutoTags, "")
                            .Parameters("@QuesTags").Value = If(Qd.Tags, "")
                            .Parameters("@QuesStatus").Value = Qd.Status
                            .Parameters("@QuesUsedCount").Value = Qd.UsedCount
                            .Parameters("@QuesBatchKey").Value = Qd.BatchKey
                            .Parameters("@QuesTournKey").Value = Qd.TournKey
                            .ExecuteNonQuery()
                        End With
                    End If
                Next Qd
                ' Commit happens only after the loop has run over every element of the array.
                SQLiteCmdCommit(Conn)
                Cmd.Dispose()
            Case Else
                Select Case ModInfo.Orgcodex
                    Case EnumOrgcodex.PH
                        ' Same as the Pririlor branch, minus QuesId; the parameter assignments
                        ' below must leave out @QuesId to match.
                        Dim Values() As String = {"QuesKey", "QuesGuid", "QuesGuids",
                                                  "QuesDateTimeCreated", "QuesDateTimeModified",
                                                  "QuesAuthor", "QuesSet", "QuesNbr",
                                                  "QuesKeywordx", "QuesRefxLow", "QuesRefxHigh",
                                                  "QuesListid", "QuesListid2", "QuesListids", "QuesKind", "QuesCategory", "QuesCategoryName",
                                                  "QuesPoints", "QuesLevel", "QuesRating", "QuesSpeed", "QuesError",
                                                  "QuesHeader", "QuesQuestion", "QuesAnswer", "QuesAutoTags", "QuesTags", "QuesStatus", "QuesUsedCount",
                                                  "QuesBatchKey", "QuesTournKey"}
                        Dim Cmd As SQLiteCommand = SQLiteParm(Conn, ColNameQuesQues, Values, "QuesKey=@QuesKey", Init)
                        Dim I As Integer = 0
                        For Each Qd As StructQuesQd In Qds
                            I += 1
                            UpdateProgress(ShowProgress, I, Qds.Length, "")
                            If Qd.SaveMe Or Qds.Length = 1 Or Init Then
                                If Qd.DateTimeCreated = DateTimeNull Then Qd.DateTimeCreated = Date.Now
                                If Qd.Guid = GuidNull Then Qd.Guid = Guid.NewGuid
                                Dim GuidListString As String = String.Empty
                                If Qd.Guids IsNot Nothing AndAlso Qd.Guids.Count > 0 Then
                                    For Each Guid As Guid In Qd.Guids
                                        StringAddDelim(GuidListString, "~")
                                        GuidListString &= Guid.ToString
                                    Next
                                End If
                                With Cmd
                                    .Parameters("@QuesKey").Value = Qd.Key
                                    .Parameters("@QuesGuid").Value = Qd.Guid.ToString
                                    .Parameters("@QuesGuids").Value = GuidListString
                                    ' No @QuesId assignment here, because Values for this branch
                                    ' has no QuesId column.
                                    .Parameters("@QuesDateTimeCreated").Value = Qd.DateTimeCreated.ToBinary
                                    .Parameters("@QuesDateTimeModified").Value = Date.Now.ToBinary
                                    .Parameters("@QuesAuthor").Value = Qd.Author
                                    .Parameters("@QuesSet").Value = Qd.Setx
                                    .Parameters("@QuesNbr").Value = Qd.Nbr
                                    .Parameters("@QuesKeywordx").Value = Qd.Keywordx
                                    .Parameters("@QuesRefxLow").Value = Qd.RefxLow
                                    .Parameters("@QuesRefxHigh").Value = Qd.RefxHigh
                                    .Parameters("@QuesListid").Value = Qd.Listid
                                    .Parameters("@QuesListid2").Value = Qd.Listid2
                                    .Parameters("@QuesListids").Value = If(Qd.Listids, "")
                                    .Parameters("@QuesKind").Value = Qd.Kind
                                    .Parameters("@QuesCategory").Value = Qd.Category
                                    .Parameters("@QuesCategoryName").Value = Qd.CategoryName
                                    .Parameters("@QuesPoints").Value = Qd.Points
                                    .Parameters("@QuesLevel").Value = Qd.Level
                                    .Parameters("@QuesRating").Value = Qd.Rating
                                    .Parameters("@QuesSpeed").Value = Qd.Speed
                                    .Parameters("@QuesError").Value = Qd.ErrorLevel
                                    .Parameters("@QuesHeader").Value = If(Qd.Header, "")
                                    .Parameters("@QuesQuestion").Value = If(Qd.Question, "")
                                    .Parameters("@QuesAnswer").Value = If(Qd.Answer, "")
                                    .Parameters("@QuesAutoTags").Value = If(Qd.AutoTags, "")
                                    .Parameters("@QuesTags").Value = If(Qd.Tags, "")
                                    .Parameters("@QuesStatus").Value = Qd.Status
                                    .Parameters("@QuesUsedCount").Value = Qd.UsedCount
                                    .Parameters("@QuesBatchKey").Value = Qd.BatchKey
                                    .Parameters("@QuesTournKey").Value = Qd.TournKey
                                    .ExecuteNonQuery()
                                End With
                            End If
                        Next Qd
                        SQLiteCmdCommit(Conn)
                        Cmd.Dispose()
                    Case Else
                        ' This set drops QuesCategoryName as well, so Qd.CategoryName is not
                        ' written for these organizations.
                        Dim Values() As String = {"QuesKey", "QuesGuid", "QuesGuids",
                                                  "QuesDateTimeCreated", "QuesDateTimeModified",
                                                  "QuesAuthor", "QuesSet", "QuesNbr",
                                                  "QuesKeywordx", "QuesRefxLow", "QuesRefxHigh",
                                                  "QuesListid", "QuesListid2", "QuesListids", "QuesKind", "QuesCategory",
                                                  "QuesPoints", "QuesLevel", "QuesRating", "QuesSpeed", "QuesError",
                                                  "QuesHeader", "QuesQuestion", "QuesAnswer", "QuesAutoTags", "QuesTags", "QuesStatus", "QuesUsedCount",
                                                  "QuesBatchKey", "QuesTournKey"}
                        Dim Cmd As SQLiteCommand = SQLiteParm(Conn, ColNameQuesQues, Values, "QuesKey=@QuesKey", Init)
                        Dim I As Integer = 0
                        For Each Qd As StructQuesQd In Qds
                            I += 1
                            UpdateProgress(ShowProgress, I, Qds.Length, "")
                            If Qd.SaveMe Or Qds.Length = 1 Or Init Then
                                If Qd.DateTimeCreated = DateTimeNull Then Qd.DateTimeCreated = Date.Now
                                If Qd.Guid = GuidNull Then Qd.Guid = Guid.NewGuid
                                Dim GuidListString As String = String.Empty
                                If Qd.Guids IsNot Nothing AndAlso Qd.Guids.Count > 0 Then
                                    For Each Guid As Guid In Qd.Guids
                                        StringAddDelim(GuidListString, "~")
                                        GuidListString &= Guid.ToString
                                    Next
                                End If
                                With Cmd
                                    .Parameters("@QuesKey").Value = Qd.Key
                                    .Parameters("@QuesGuid").Value = Qd.Guid.ToString
                                    .Parameters("@QuesGuids").Value = GuidListString
                                    .Parameters("@QuesDateTimeCreated").Value = Qd.DateTimeCreated.ToBinary
                                    .Parameters("@QuesDateTimeModified").Value = Date.Now.ToBinary
                                    .Parameters("@QuesAuthor").Value = Qd.Author
                                    .Parameters("@QuesSet").Value = Qd.Setx
                                    .Parameters("@QuesNbr").Value = Qd.Nbr
                                    .Parameters("@QuesKeywordx").Value = Qd.Keywordx
                                    .Parameters("@QuesRefxLow").Value = Qd.RefxLow
                                    .Parameters("@QuesRefxHigh").Value = Qd.RefxHigh
                                    .Parameters("@QuesListid").Value = Qd.Listid
                                    .Parameters("@QuesListid2").Value = Qd.Listid2
                                    .Parameters("@QuesListids").Value = If(Qd.Listids, "")
                                    .Parameters("@QuesKind").Value = Qd.Kind
                                    .Parameters("@QuesCategory").Value = Qd.Category
                                    ' No @QuesCategoryName assignment, matching its absence from
                                    ' Values above.
                                    .Parameters("@QuesPoints").Value = Qd.Points
                                    .Parameters("@QuesLevel").Value = Qd.Level
                                    .Parameters("@QuesRating").Value = Qd.Rating
                                    .Parameters("@QuesSpeed").Value = Qd.Speed
                                    .Parameters("@QuesError").Value = Qd.ErrorLevel
                                    .Parameters("@QuesHeader").Value = If(Qd.Header, "")
                                    .Parameters("@QuesQuestion").Value = If(Qd.Question, "")
                                    .Parameters("@QuesAnswer").Value = If(Qd.Answer, "")
                                    .Parameters("@QuesAutoTags").Value = If(Qd.AutoTags, "")
                                    .Parameters("@QuesTags").Value = If(Qd.Tags, "")
                                    .Parameters("@QuesStatus").Value = Qd.Status
                                    .Parameters("@QuesUsedCount").Value = Qd.UsedCount
                                    .Parameters("@QuesBatchKey").Value = Qd.BatchKey
                                    .Parameters("@QuesTournKey").Value = Qd.TournKey
                                    .ExecuteNonQuery()
                                End With
                            End If
                        Next Qd
                        SQLiteCmdCommit(Conn)
                        Cmd.Dispose()
                End Select
        End Select
        ' The connection is closed only after the branch has committed and disposed its command.
        Conn.Close()
        Conn.Dispose()
        ' Called with zero counts once all rows are done.
        UpdateProgress(ShowProgress, 0, 0, "")
    End Sub

    ''' <summary>
    ''' Wraps one record in a one-element array. The Length = 1 test in the main overload then
    ''' writes it whatever SaveMe holds, with no progress display.
    ''' </summary>
    Public Sub QuesQdSave(ByVal File As String, ByRef Qd As StructQuesQd, ByVal Init As Boolean)
        ' called only from customization
        Dim Qds() As StructQuesQd = {Qd}
        QuesQdSave(File, Qds, Init, False)
        ' Copies the element back to the caller, carrying the key assigned when Init is set.
        Qd = Qds(0)
    End Sub

    ''' <summary>
    ''' Builds a StructQuesQd from the reader's current row. Qi supplies fallback author text, the
    ''' organization code decides text cleanup and header parsing, and BatchFlag lets PH take its
    ''' set and number from the QxSet and QxNbr columns.
    ''' </summary>
    Private Function QuesQdMap(ByVal Qi As StructQuesQi, ByVal Dr As SQLiteDataReader, ByVal BatchFlag As Boolean) As StructQuesQd
        Dim Qd As New StructQuesQd

        Qd.Key = SqlGetValueInt(Dr, "QuesKey")
        ' The QuesGuid column must hold a parseable Guid string; New Guid throws a FormatException
        ' otherwise, including on an empty string.
        Qd.Guid = New Guid(SqlGetValueStr(Dr, "QuesGuid"))
        Qd.Guids = New List(Of Guid)
        Qd.Id = SqlGetValueInt(Dr, "QuesId")
        Qd.DateTimeCreated = Date.FromBinary(SqlGetValueInt(Dr, "QuesDateTimeCreated"))
        Qd.DateTimeModified = Date.FromBinary(SqlGetValueInt(Dr, "QuesDateTimeModified"))
        Qd.Author = SqlGetValueStr(Dr, "QuesAuthor")
        If Qd.Author = "" Then
            'use first book author (since question author was not provided)
            Qd.Author = Qi.Author
            If Qd.Author = "" Then
                'if first book author was not provided, use copyright instead
                Qd.Author = Qi.Copyright
            End If
        End If
        Qd.Setx = SqlGetValueInt(Dr, "QuesSet")
        Qd.Nbr = 0 : If Qd.Setx > 0 Then Qd.Nbr = SqlGetValueInt(Dr, "QuesNbr") 'account for question not yet assigned to a quiz (thus original second value read from database will equal zero)
        Qd.Keywordx = SqlGetValueInt(Dr, "QuesKeywordx")
        Qd.RefxLow = SqlGetValueInt(Dr, "QuesRefxLow")
        Qd.RefxHigh = SqlGetValueInt(Dr, "QuesRefxHigh")
        ' Example: RefxLow 1205 with RefxHigh 0 reads back as the range 1205 to 1205, a single
        ' reference.
        If Qd.RefxHigh = 0 Then Qd.RefxHigh = Qd.RefxLow 'backward compatibility/flexibility, also for importing PH questions
        Qd.Listid = SqlGetValueInt(Dr, "QuesListid")
        Qd.Listid2 = SqlGetValueInt(Dr, "QuesListid2")
        Qd.Listids = SqlGetValueStr(Dr, "QuesListids").Trim
        Qd.Kind = SqlGetValueInt(Dr, "QuesKind")
        Qd.Category = SqlGetValueInt(Dr, "QuesCategory")
        ' Only PH reads this column, so for other organizations CategoryName keeps the structure's
        ' default.
        If ModInfo.Orgcodex = EnumOrgcodex.PH Then Qd.CategoryName = SqlGetValueStr(Dr, "QuesCategoryName")
        Qd.Points = SqlGetValueInt(Dr, "QuesPoints")
        Qd.Level = SqlGetValueInt(Dr, "QuesLevel")
        Qd.Rating = SqlGetValueInt(Dr, "QuesRating")
        Qd.Speed = SqlGetValueInt(Dr, "QuesSpeed")
        Qd.ErrorLevel = SqlGetValueInt(Dr, "QuesError")
        Qd.Header = SqlGetValueStr(Dr, "QuesHeader").Trim
        Qd.Question = SqlGetValueStr(Dr, "QuesQuestion").Trim
        ' Carriage returns are removed from every question, leaving line breaks as LF only.
        Qd.Question = Qd.Question.Replace(vbCr, "")
        Qd.Answer = SqlGetValueStr(Dr, "QuesAnswer").Trim
        Qd.AutoTags = SqlGetValueStr(Dr, "QuesAutoTags").Trim
        Qd.Tags = SqlGetValueStr(Dr, "QuesTags").Trim
        Qd.Guids = New List(Of Guid)
        ' An empty column gives an empty list. Each "~"-separated piece must parse as a Guid, so
        ' an empty piece such as the middle of "a~~b" throws.
        Dim QdGuidListString As String = SqlGetValueStr(Dr, "QuesGuids")
        If QdGuidListString <> "" Then
            Dim QdGuids() As String = QdGuidListString.Split("~"c)
            For Each QdGuid As String In QdGuids
                Qd.Guids.Add(New Guid(QdGuid))
            Next
        End If

        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB
                ' For BBT and BBB a header beginning with EXTRA, in any case, marks the question
                ' as an extra.
                If Qd.Header.ToUpper.StartsWith("EXTRA") Then Qd.Extra = True
            Case EnumOrgcodex.AG
                Qd.ShowVersesCount = False : Qd.ShowVersesFrom = False 'default
                ' Example: the header "3 consecutive verses", with the phrase found at position 2,
                ' sets ShowVersesFrom, and the character at position 0 is "3", so ShowVersesCount
                ' is set too. The Indx > 1 test keeps Indx - 2 from going below zero.
                Dim Indx As Integer = IndexOfAny(Qd.Header.ToUpper, {"CONSECUTIVE VERSES", "SEPARATE VERSES"}, 0)
                If Indx >= 0 Then
                    Qd.ShowVersesFrom = True
                    If Indx > 1 Then
                        Dim CountChar As String = Qd.Header.Substring(Indx - 2, 1)
                        If IsNumeric(CountChar) Then Qd.ShowVersesCount = True
                    End If
                End If
        End Select

        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.JBQ 'JBQ must keep the CR in order to properly compute the question total points
            Case Else
                ' Every organization except JBQ loses the CRs in its answers.
                Qd.Answer = Qd.Answer.Replace(vbCr, "") 'CR in TF questions will mess up the quiz grading
        End Select

        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.AG
                'remove straight single quotes and convert to appropriate curly single quotes
                Qd.Answer = QuesApostropheFix(Qd.Answer)
        End Select
        ' Status and UsedCount are read as stored, with no organization-specific handling.
        Qd.Status = SqlGetValueInt(Dr, "QuesStatus")
        Qd.UsedCount = SqlGetValueInt(Dr, "QuesUsedCount")

        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB
                ' Both branches make the same call; organizations not listed skip header parsing
                ' entirely.
                Qd = QuesHeaderParse(ModInfo.Orgcodex, Qd)
            Case EnumOrgcodex.AG, EnumOrgcodex.PH, EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR, EnumOrgcodex.FM 'add more as needed
                Qd = QuesHeaderParse(ModInfo.Orgcodex, Qd)
        End Select

        Qd.BatchKey = SqlGetValueInt(Dr, "QuesBatchKey")
        Qd.TournKey = SqlGetValueInt(Dr, "QuesTournKey")

        ' For PH a batch read overwrites Setx and Nbr, so the query must supply QxSet and QxNbr
        ' columns, e.g. through a join. Every other organization keeps the Ques values.
        If BatchFlag Then
            Select Case ModInfo.Orgcodex
                Case EnumOrgcodex.BBB, EnumOrgcodex.BBT
                    'do nothing...
                Case EnumOrgcodex.PH
                    Qd.Setx = SqlGetValueInt(Dr, "QxSet")
                    Qd.Nbr = SqlGetValueInt(Dr, "QxNbr")
            End Select
        End If

        ' In demo mode, questions that reach past the last allowed chapter keep their row but lose
        ' their header, and their question text is replaced by a notice. The answer is left as it
        ' was.
        If DemoMode Then
            If DemoChapterMax > 0 Then
                If Qd.RefxHigh > TextData.Chapters(DemoChapterMax).RefxHigh Then
                    Qd.Header = ""
                    Qd.Question = "QUESTION EXCEEDS DEMO MAX"
                End If
            End If
        End If

        Return Qd

    End Function

    ''' <summary>
    ''' Counts Ques rows after appending whatever SqlWhere makes of Sql to the statement.
    ''' </summary>
    Public Function QuesFileToCount(ByVal File As String, ByVal Sql As String) As Integer
        Return SQLiteScalar(File, "SELECT COUNT(*) AS Total FROM Ques " & SqlWhere(Sql))
    End Function

    ''' <summary>
    ''' Returns the highest QuesKey among the rows selected by the same kind of where clause.
    ''' </summary>
    Public Function QuesFileToMax(ByVal File As String, ByVal Sql As String) As Integer
        Return SQLiteScalar(File, "SELECT MAX(QuesKey) AS Total FROM Ques " & SqlWhere(Sql))
    End Function

    ''' <summary>
    ''' Returns the questions whose whole reference range lies inside the chapter named by Arg, in
    ''' chronological order. A question spanning two chapters is left out. When the chapter is not
    ''' resolved (Chapterx of 0 or less) the result is Nothing, not an empty array.
    ''' </summary>
    Public Function QuesFileToQdFromChapter(ByVal File As String, ByVal Arg As String) As StructQuesQd()
        Dim Qds() As StructQuesQd = Nothing
        Dim Chapterx As Integer = ChapterChapterx(Arg)
        If Chapterx > 0 Then Qds = QuesFileToQd(File, "SELECT * FROM Ques WHERE QuesRefxLow>=" & CStr(TextData.Chapters(Chapterx).RefxLow) & " AND QuesRefxHigh<=" & CStr(TextData.Chapters(Chapterx).RefxHigh), EnumSortOrder.Chrono, False)
        Return Qds
    End Function

    ''' <summary>
    ''' Loads every question selected by Sql, keeps those matching the work/answer setting in
    ''' Filters, and passes the rest to QuizlikeFromQds.
    ''' </summary>
    Private Function QuesQuizlikeFromQuesFile(ByVal File As String, ByVal Sql As String, ByVal Filters As StructFilters) As List(Of StructQuizlike)
        'called only from FormFilters BuildQuizzes

        Dim Conn As SQLiteConnection = SQLiteConn(File)
        ' The connection is closed before filtering, since the filtering works only on the loaded
        ' array.
        Dim QdsAll() As StructQuesQd = QuesConnToQd(Conn, Sql, EnumSortOrder.Chrono, False)
        Conn.Close()
        Conn.Dispose()

        Dim QdsKept As List(Of StructQuesQd)
        Select Case Filters.WorkXanswerzx
            Case EnumWorkXanswerz.AnswerOnly
                Select Case ModInfo.Orgcodex
                    Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR 'case where AnswerOnly was saved by the user for Setx=3 OR if this was imported from a file
                        ' Example for UPC: a set 1 question with a blank answer is kept, a set 3
                        ' question with a blank answer is dropped, and any question with an answer
                        ' is kept.
                        QdsKept = (From X As StructQuesQd In QdsAll Select X Where X.Setx <= 2 OrElse X.Answer <> "").ToList 'exclude where Setx>2 AND answer is blank
                    Case Else
                        QdsKept = (From X As StructQuesQd In QdsAll Select X Where X.Answer <> "").ToList
                        '                                            exclude where answer is blank
                End Select
            Case EnumWorkXanswerz.WorkOnly
                Select Case ModInfo.Orgcodex
                    Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR 'case where AnswerOnly was saved by the user for Setx=3 OR if this was imported from a file
                        ' For UPC this keeps only set 3, whether or not the answer is blank; sets
                        ' 1 and 2, and sets above 3, are dropped.
                        QdsKept = (From X As StructQuesQd In QdsAll Select X Where X.Setx = 3).ToList 'exclude where Setx <= 2
                    Case Else
                        QdsKept = (From X As StructQuesQd In QdsAll Select X Where X.Answer = "").ToList
                        '                                            exclude where answer is not blank
                End Select
            Case Else
                ' Any other setting keeps every loaded question.
                QdsKept = QdsAll.ToList
        End Select

        Return QuizlikeFromQds(QdsKept, Filters)

    End Function

    ''' <summary>
    ''' Writes every coverage in the list, with no per-item flag, in one transaction using one
    ''' reused command. Keys come from the caller; unlike QuesQdSave, nothing here assigns them.
    ''' </summary>
    Public Sub QuesCoverageSave(ByVal File As String, ByVal Coverages As List(Of StructQuesCoverage), Optional ByVal Init As Boolean = False)
        Dim Conn As SQLiteConnection = SQLiteConn(File)
        SQLiteCmdBegin(Conn)
        Dim Columns() As String = {"CoverageKey", "CoverageQuizLow", "CoverageQuizHigh", "CoverageRefxLow", "CoverageRefxHigh", "CoverageNewVerses"}
        Dim Cmd As SQLiteCommand = SQLiteParm(Conn, "Coverage", Columns, "CoverageKey=@CoverageKey", Init)
        For Each Coverage As StructQuesCoverage In Coverages
            With Cmd
                .Parameters("@CoverageKey").Value = Coverage.Key
                .Parameters("@CoverageQuizLow").Value = Coverage.QuizLow
                .Parameters("@CoverageQuizHigh").Value = Coverage.QuizHigh
                .Parameters("@CoverageRefxLow").Value = Coverage.RefxLow
                .Parameters("@CoverageRefxHigh").Value = Coverage.RefxHigh
                .Parameters("@CoverageNewVerses").Value = Coverage.NewVerses
                .ExecuteNonQuery()
            End With
        Next Coverage
        SQLiteCmdCommit(Conn)
        Cmd.Dispose()
        Conn.Close()
        Conn.Dispose()
    End Sub

    ''' <summary>
    ''' Reads all coverage rows in key order. In forced breakdown mode the stored NewVerses is
    ''' replaced by a count computed from verse locators.
    ''' </summary>
    Public Function QuesFileToCoverages(ByVal File As String) As List(Of StructQuesCoverage)
        Dim Coverages As New List(Of StructQuesCoverage)
        Dim Conn As SQLiteConnection = SQLiteConn(File)
        Dim Sql As String = "SELECT * FROM Coverage ORDER BY CoverageKey"
        Dim RecordCount As Integer = 0
        Dim DrA As SQLiteDataReader = SQLiteDr(Conn, Sql, RecordCount)
        If DrA.HasRows Then
            Do While DrA.Read
                Dim Coverage As New StructQuesCoverage
                Coverage.Key = SqlGetValueInt(DrA, "CoverageKey")
                Coverage.QuizLow = SqlGetValueInt(DrA, "CoverageQuizLow")
                Coverage.QuizHigh = SqlGetValueInt(DrA, "CoverageQuizHigh")
                Coverage.RefxLow = SqlGetValueInt(DrA, "CoverageRefxLow")
                Coverage.RefxHigh = SqlGetValueInt(DrA, "CoverageRefxHigh")
                Coverage.NewVerses = SqlGetValueInt(DrA, "CoverageNewVerses")
                ' Example: locators of 10 at RefxLow and 14 at RefxHigh give NewVerses = 14 - 10 +
                ' 1 = 5, counting both ends.
                If ForceBreakdownMode Then '20220906 - Bible Bowl- for WorkAreas IndividualBySplitqx under BreakdownMode
                    Dim LocatorHigh As Integer = TextData.Verses(Coverage.RefxHigh)._Locator
                    Dim LocatorLow As Integer = TextData.Verses(Coverage.RefxLow)._Locator
                    Coverage.NewVerses = LocatorHigh - LocatorLow + 1
                End If
                Coverages.Add(Coverage)
            Loop
        End If
        DrA.Close()
        DrA.Dispose()
        Conn.Close()
        Conn.Dispose()
        Return Coverages
    End Function

    ''' <summary>
    ''' Returns the first coverage whose quiz range contains Setx, so list order decides overlaps.
    ''' The list from QuesFileToCoverages is ordered by CoverageKey.
    ''' </summary>
    Public Function QuesCoverageFromSetx(ByVal Coverages As List(Of StructQuesCoverage),
                                         ByVal Setx As Integer) As StructQuesCoverage
        Dim Coverage As New StructQuesCoverage
        For Each Cov As StructQuesCoverage In Coverages
            ' Both bounds are inclusive. Example: ranges 1-5 and 6-10 with Setx 7 pick the second.
            If Setx >= Cov.QuizLow And Setx <= Cov.QuizHigh Then
                Coverage = Cov
                Exit For
            End If
        Next Cov
        ' The warning appears whenever the result has RefxLow 0. That covers no match, where an
        ' empty structure is returned, and also a matched row stored with RefxLow 0.
        If Coverage.RefxLow = 0 Then MessageBox.Show("Coverage not found for quiz " & Setx.ToString, ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Return Coverage
    End Function

    ''' <summary>
    ''' Opens a connection to File, lets QuesConnToQd run Sql and sort the rows, then closes the
    ''' connection before returning the array.
    ''' </summary>
    Public Function QuesFileToQd(ByVal File As String,
                                 ByVal Sql As String,
                                 ByVal SortOrder As EnumSortOrder,
                                 ByVal ShowProgressFlag As Boolean) As StructQuesQd()
        Dim Conn As SQLiteConnection = SQLiteConn(File)
        Dim Qds() As StructQuesQd = QuesConnToQd(Conn, Sql, SortOrder, ShowProgressFlag)
        Conn.Close()
        Conn.Dispose()
        Return Qds
    End Function

#End Region

End Module
