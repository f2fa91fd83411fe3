' Reads and writes a question file's header record (table Info) and its per-set records (table
' SetInfo) in SQLite, and rebuilds per-set question counts and error levels from table Ques.
' Saving goes through QuesQiSave, which writes Info in its own transaction and then hands the set
' records to QuesQiSaveSetInfo on a fresh connection. Loading goes through QuesConnToQi, which
' fills the header and optionally the set array via QuesConnToSetInfos. QuesFileToSetInfos later
' refreshes counts, totals and error distributions on an already loaded header. Arrays of set
' infos are indexed directly by set number, so index 0 exists alongside sets 1 to SetMax.
Partial Module ModQues
  ''' <summary>
  ''' Alias given to MAX(QuesError) in the grouped query of QuesConnToSetInfos and used to read that
  ''' value back per set.
  ''' </summary>
  Public Const ColNameQuesError As String = "Error"

#Region "File - Properties"

  ''' <summary>
  ''' Writes the header fields of Qi to the Info table and then, when SetInfos is present, the set
  ''' records; Init is passed through unchanged to SQLiteParm for both tables.
  ''' </summary>
  Public Sub QuesQiSave(File As String, Qi As StructQuesQi,
                        Optional Init As Boolean = False)

    With Qi
      ' An undefined range is saved as Custom, widened to whole chapters: the low reference moves
      ' to the first verse of its chapter and the high reference to the last verse of its chapter.
      If .Range.Type = EnumRangeType.Undefined Then
        With .Range
          .Type = EnumRangeType.Custom
          .CustomRefxLow = TextData.Chapters(TextData.Verses(.CustomRefxLow).ChapterKey).RefxLow
          .CustomRefxHigh = TextData.Chapters(TextData.Verses(.CustomRefxHigh).ChapterKey).RefxHigh
        End With
      End If
    End With

    Dim Conn As SQLite.SQLiteConnection = ModSql.SQLiteConn(File)
    ' The Info write runs inside a transaction that is committed before the command is disposed
    ' and the connection closed.
    SQLiteCmdBegin(Conn)

    ' From season 2028 on, Valcode has its own InfoValcode column; earlier seasons use a field
    ' list without it.
    If ModInfo.Season >= 2028 Then
      Dim Cmd As SQLite.SQLiteCommand = ModSql.SQLiteParm(Conn, "Info",
                                       {"InfoGuid", "InfoDateTimeCreated", "InfoDescrip", "InfoAuthor",
                                       "InfoCopyright", "InfoValcode",
                                       "InfoTheme", "InfoPackage", "InfoCodeValidThru",
                                       "InfoSetMax", "InfoSetQuesPer",
                                       "InfoSegs",
                                       "InfoRangeType",
                                       "InfoRangeBreakdownx", "InfoRangeChapters",
                                       "InfoRangeCustomRefxLow",
                                       "InfoRangeCustomRefxHigh"}, "", Init)

      With Cmd
        .Parameters("@InfoGuid").Value = Qi.Guid.ToString
        .Parameters("@InfoDateTimeCreated").Value = Qi.DateTimeCreated.ToBinary
        .Parameters("@InfoDescrip").Value = If(Qi.Descrip Is Nothing, "", Qi.Descrip)
        .Parameters("@InfoAuthor").Value = If(Qi.Author Is Nothing, "", Qi.Author)
        .Parameters("@InfoCopyright").Value = If(Qi.Copyright Is Nothing, "", Qi.Copyright)
        .Parameters("@InfoValcode").Value = If(Qi.Valcode Is Nothing, "", Qi.Valcode)
        .Parameters("@InfoTheme").Value = If(Qi.Theme Is Nothing, "", Qi.Theme)
        .Parameters("@InfoPackage").Value = If(Qi.Package Is Nothing, "", Qi.Package)
        .Parameters("@InfoCodeValidThru").Value = If(Qi.CodeValidThru Is Nothing, "", Qi.CodeValidThru)
        .Parameters("@InfoSetMax").Value = Qi.SetMax
        .Parameters("@InfoSetQuesPer").Value = Qi.SetQuesPer
        .Parameters("@InfoSegs").Value = Qi.Segs
        .Parameters("@InfoRangeType").Value = Qi.Range.Type
        .Parameters("@InfoRangeBreakdownx").Value = Qi.Range.Breakdownx
        .Parameters("@InfoRangeChapters").Value = Qi.Range.Chapters
        .Parameters("@InfoRangeCustomRefxLow").Value = Qi.Range.CustomRefxLow
        .Parameters("@InfoRangeCustomRefxHigh").Value = Qi.Range.CustomRefxHigh

        .ExecuteNonQuery()
      End With

      SQLiteCmdCommit(Conn)

      Cmd.Dispose()
    Else
      Dim Cmd As SQLite.SQLiteCommand = ModSql.SQLiteParm(Conn, "Info",
                                       {"InfoGuid", "InfoDateTimeCreated", "InfoDescrip", "InfoAuthor",
                                       "InfoCopyright",
                                       "InfoTheme", "InfoPackage", "InfoCodeValidThru",
                                       "InfoSetMax", "InfoSetQuesPer",
                                       "InfoSegs",
                                       "InfoRangeType",
                                       "InfoRangeBreakdownx", "InfoRangeChapters",
                                       "InfoRangeCustomRefxLow",
                                       "InfoRangeCustomRefxHigh"}, "", Init)
      With Cmd
        .Parameters("@InfoGuid").Value = Qi.Guid.ToString
        .Parameters("@InfoDateTimeCreated").Value = Qi.DateTimeCreated.ToBinary
        .Parameters("@InfoDescrip").Value = If(Qi.Descrip Is Nothing, "", Qi.Descrip)
        .Parameters("@InfoAuthor").Value = If(Qi.Author Is Nothing, "", Qi.Author)
        .Parameters("@InfoCopyright").Value = If(Qi.Copyright Is Nothing, "", Qi.Copyright)
        .Parameters("@InfoTheme").Value = If(Qi.Theme Is Nothing, "", Qi.Theme)
        ' In the older layout the AG organisation stores Valcode in the InfoPackage column and
        ' drops Package; QuesConnToQi reads it back the same way.
        If ModInfo.Orgcodex = EnumOrgcodex.AG Then
          .Parameters("@InfoPackage").Value = If(Qi.Valcode Is Nothing, "", Qi.Valcode)
        Else
          .Parameters("@InfoPackage").Value = If(Qi.Package Is Nothing, "", Qi.Package)
        End If
        .Parameters("@InfoCodeValidThru").Value = If(Qi.CodeValidThru Is Nothing, "", Qi.CodeValidThru)
        .Parameters("@InfoSetMax").Value = Qi.SetMax
        .Parameters("@InfoSetQuesPer").Value = Qi.SetQuesPer
        .Parameters("@InfoSegs").Value = Qi.Segs
        .Parameters("@InfoRangeType").Value = Qi.Range.Type
        .Parameters("@InfoRangeBreakdownx").Value = Qi.Range.Breakdownx
        .Parameters("@InfoRangeChapters").Value = Qi.Range.Chapters
        .Parameters("@InfoRangeCustomRefxLow").Value = Qi.Range.CustomRefxLow
        .Parameters("@InfoRangeCustomRefxHigh").Value = Qi.Range.CustomRefxHigh

        .ExecuteNonQuery()
      End With

      SQLiteCmdCommit(Conn)

      Cmd.Dispose()
    End If

    Conn.Close()
    Conn.Dispose()

    ' Set records are written only after the Info connection is closed, each on its own connection
    ' and transaction.
    If Qi.SetInfos IsNot Nothing Then QuesQiSaveSetInfo(File, Qi, Init)
  End Sub

  ''' <summary>
  ''' One command keyed by SetInfoKey is reused for every set, with its parameters overwritten per
  ''' set. All rows are committed together at the end of the loop.
  ''' </summary>
  Private Sub QuesQiSaveSetInfo(File As String, Qi As StructQuesQi,
                                Optional Init As Boolean = False)

    Dim Conn As SQLite.SQLiteConnection = ModSql.SQLiteConn(File)
    SQLiteCmdBegin(Conn)

    Dim Flds As String() = {"SetInfoKey", "SetInfoCode", "SetInfoAuthor", "SetInfoHeading", "SetInfoSubheading"}
    Dim Cmd As SQLite.SQLiteCommand = ModSql.SQLiteParm(Conn, "SetInfo", Flds, "SetInfoKey=@SetInfoKey", Init)

    For Each SetInfo As StructQuesSetInfo In Qi.SetInfos
      With Cmd
        .Parameters("@SetInfoKey").Value = SetInfo.Key
        .Parameters("@SetInfoCode").Value = If(SetInfo.Code Is Nothing, "", SetInfo.Code)
        .Parameters("@SetInfoAuthor").Value = If(SetInfo.Author Is Nothing, "", SetInfo.Author)
        .Parameters("@SetInfoHeading").Value = If(SetInfo.Heading Is Nothing, "", SetInfo.Heading)
        .Parameters("@SetInfoSubheading").Value = If(SetInfo.Subheading Is Nothing, "", SetInfo.Subheading)

        .ExecuteNonQuery()
      End With
    Next

    SQLiteCmdCommit(Conn)

    Cmd.Dispose()
    Conn.Close()
    Conn.Dispose()
  End Sub

  ''' <summary>
  ''' Opens the file, builds the header through QuesConnToQi and closes the connection once that
  ''' call returns.
  ''' </summary>
  Public Function QuesFileToQi(File As String, SetInfosFlag As Boolean) As StructQuesQi

    Dim Conn As SQLite.SQLiteConnection = ModSql.SQLiteConn(File)

    QuesFileToQi = QuesConnToQi(Conn, SetInfosFlag)

    Conn.Close()
    Conn.Dispose()
  End Function

  ''' <summary>
  ''' Builds a header from an open connection: extension from the path, Info fields, question
  ''' totals, and a SetInfos array sized from SetMax.
  ''' </summary>
  Public Function QuesConnToQi(Conn As SQLite.SQLiteConnection,
                               SetInfosFlag As Boolean) As StructQuesQi

    Dim Qi As New StructQuesQi

    ' The path is the text after the first "=" in the connection string, passed through Truncate
    ' on ";" and stripped of double quotes. For example, Data Source="C:\q.db";Version=3 should
    ' leave C:\q.db for ExtFromFile.
    Dim File As String = Conn.ConnectionString.Substring(Conn.ConnectionString.IndexOf("=") + 1)
    File = Truncate(File, ";", "")
    File = File.Trim(""""c)
    Qi.Ext = ExtFromFile(File)

    Dim Dr As SQLite.SQLiteDataReader = SQLiteDr(Conn, "SELECT * FROM Info", 0)
    ' Only the first Info row is read.
    Dr.Read()
    Qi.DateTimeCreated = Date.FromBinary(SqlGetValueInt(Dr, "InfoDateTimeCreated"))
    Qi.Guid = New System.Guid(SqlGetValueStr(Dr, "InfoGuid"))

    Qi.Descrip = SqlGetValueStr(Dr, "InfoDescrip")
    Qi.Author = SqlGetValueStr(Dr, "InfoAuthor")
    Qi.Copyright = SqlGetValueStr(Dr, "InfoCopyright")
    Qi.Theme = SqlGetValueStr(Dr, "InfoTheme")
    Qi.Valcode = SqlGetValueStr(Dr, "InfoValcode")
    ' For AG, Valcode from InfoValcode is replaced by the InfoPackage value and Package stays
    ' unset, matching the pre-2028 save.
    If ModInfo.Orgcodex = EnumOrgcodex.AG Then
      Qi.Valcode = SqlGetValueStr(Dr, "InfoPackage")
    Else
      Qi.Package = SqlGetValueStr(Dr, "InfoPackage")
    End If
    Qi.CodeValidThru = SqlGetValueStr(Dr, "InfoCodeValidThru")

    Qi.SetMax = SqlGetValueInt(Dr, "InfoSetMax")
    Qi.SetQuesPer = SqlGetValueInt(Dr, "InfoSetQuesPer")

    Qi.Segs = CType(SqlGetValueInt(Dr, "InfoSegs"), EnumQuesSegs)

    Qi.Range = New StructRange With {
      .Type = SqlGetValueInt(Dr, "InfoRangeType"),
      .Breakdownx = SqlGetValueInt(Dr, "InfoRangeBreakdownx"),
      .Chapters = SqlGetValueStr(Dr, "InfoRangeChapters"),
      .CustomRefxLow = SqlGetValueInt(Dr, "InfoRangeCustomRefxLow"),
      .CustomRefxHigh = SqlGetValueInt(Dr, "InfoRangeCustomRefxHigh")
    }

    Qi.QuesMax = QuesConnToQuesMax(Conn)

    ' SetsWithQues is the highest QuesSet value here, whereas QuesFileToSetInfos counts sets that
    ' hold questions.
    Qi.SetsWithQues = QuesConnToSetMax(Conn)

    ' ReDim to SetMax gives SetMax + 1 slots, so set numbers 0 to SetMax index directly; rows for
    ' higher set numbers are skipped later.
    ReDim Qi.SetInfos(Qi.SetMax)
    ' -1 asks QuesConnToSetInfos for every set rather than one.
    If SetInfosFlag Then QuesConnToSetInfos(Conn, Qi.SetInfos, -1)

    Dr.Close()
    Dr.Dispose()

    Return Qi
  End Function

  Private Function QuesConnToQuesMax(ByRef Conn As SQLite.SQLiteConnection) As Integer

    ' Counts every row of Ques, regardless of set.
    Dim Dr As SQLite.SQLiteDataReader = SQLiteDr(Conn, "SELECT COUNT(QuesKey) AS Total FROM Ques", 0)

    If Dr.HasRows Then
      Dr.Read()
      QuesConnToQuesMax = SqlGetValueInt(Dr, "Total")
    End If
    Dr.Close()
    Dr.Dispose()
  End Function

  Private Function QuesConnToSetMax(ByRef Conn As SQLite.SQLiteConnection) As Integer

    QuesConnToSetMax = 0

    Dim Dr = SQLiteDr(Conn, "SELECT MAX(QuesSet) AS Max FROM Ques", 0)

    If Dr.HasRows Then
      Dr.Read()
      QuesConnToSetMax = SqlGetValueInt(Dr, "Max")
    End If
    Dr.Close()
    Dr.Dispose()
  End Function

  ''' <summary>
  ''' Recomputes totals on the caller's Qi in place, replacing SetInfos with a fresh array of SetMax
  ''' + 1 slots before reloading it.
  ''' </summary>
  Public Sub QuesFileToSetInfos(File As String, ByRef Qi As StructQuesQi)

    Dim Conn As SQLite.SQLiteConnection = ModSql.SQLiteConn(File)

    Try
      Qi.QuesMax = 0
      Qi.SetsWithQues = 0

      ReDim Qi.SetInfos(Qi.SetMax)

      ' For a file ending in ".qx", nothing is loaded, so the caller gets empty set slots and zero
      ' totals.
      If Not File.EndsWith(".qx") Then
        QuesConnToSetInfos(Conn, Qi.SetInfos, -1)
        ' Set 0 adds to QuesMax but gets no error distribution and is not counted in SetsWithQues.
        ' For example, counts 2, 5, 0, 4 for sets 0 to 3 give QuesMax 11 and SetsWithQues 2.
        For Setx As Integer = 0 To Qi.SetInfos.GetUpperBound(0)
          If Setx > 0 Then
            If Qi.SetInfos(Setx).Count > 0 Then
              Qi.SetInfos(Setx).ErrorLevelDistribution = QuesErrorDistribution(Conn, Setx, Qi)
            End If
          End If

          Qi.QuesMax += Qi.SetInfos(Setx).Count
          If Setx > 0 Then If Qi.SetInfos(Setx).Count > 0 Then Qi.SetsWithQues += 1
        Next
      End If

    Catch ex As Exception
      ' Any exception is handed to ExceptionHandler, and the connection is still closed below.
      ExceptionHandler(ex)
    End Try

    Conn.Close()
    Conn.Dispose()

  End Sub

  ''' <summary>
  ''' Fills SetInfos from two queries: counts and highest error per set from Ques, then code, author
  ''' and headings from SetInfo.
  ''' </summary>
  Public Sub QuesConnToSetInfos(ByRef Conn As SQLite.SQLiteConnection,
                                ByRef SetInfos As StructQuesSetInfo(),
                                TargetSetx As Integer)

    Dim Where As String = String.Empty
    ' Any TargetSetx below 0 queries all sets; for example, 3 adds " WHERE QuesSet=3".
    If TargetSetx > -1 Then Where = " WHERE QuesSet=" & TargetSetx.ToString

    Dim Dr As SQLite.SQLiteDataReader = SQLiteDr(Conn,
                                     "SELECT QuesSet, COUNT(QuesKey) AS Total, MAX(QuesError) AS Error" &
                                     " FROM Ques" & Where & " GROUP BY QuesSet", 0)

    ' With no question rows, only a requested in-range target set is reset to zero and no error.
    ' With -1, the slots keep whatever values they already held.
    If Not Dr.HasRows Then
      If TargetSetx >= 0 And TargetSetx <= SetInfos.GetUpperBound(0) Then
        With SetInfos(TargetSetx)
          .Count = 0
          .ErrorLevel = EnumQuesErrorLevel.None
          .ErrorLevelDistribution = EnumQuesErrorLevel.None
        End With
      End If
    Else
      Do While Dr.Read
        Dim Setx As Integer = SqlGetValueInt(Dr, "QuesSet")
        ' Set numbers beyond the array bound are ignored, as are sets absent from Ques, which keep
        ' their prior values.
        If Setx <= SetInfos.GetUpperBound(0) Then
          With SetInfos(Setx)
            .Count = SqlGetValueInt(Dr, "Total")
            .ErrorLevel = SqlGetValueInt(Dr, ColNameQuesError)
            ' Author is cleared here so that sets without a SetInfo row end up with an empty
            ' author after the second pass.
            .Author = ""
          End With
        End If
      Loop

    End If
    Dr.Close()
    Dr.Dispose()

    ' The second pass overlays stored metadata, and it sets Key only for sets that have a SetInfo
    ' row.
    Dr = SQLiteDr(Conn, "SELECT * FROM SetInfo ORDER BY SetInfoKey", 0)

    Do While Dr.Read
      Dim Setx As Integer = SqlGetValueInt(Dr, "SetInfoKey")
      If Setx <= SetInfos.GetUpperBound(0) Then
        With SetInfos(Setx)
          .Key = Setx
          .Code = SqlGetValueStr(Dr, "SetInfoCode")
          .Author = SqlGetValueStr(Dr, "SetInfoAuthor")
          .Heading = SqlGetValueStr(Dr, "SetInfoHeading")
          .Subheading = SqlGetValueStr(Dr, "SetInfoSubheading")
        End With
      End If
    Loop

    Dr.Close()
    Dr.Dispose()
  End Sub

#End Region

  ''' <summary>
  ''' Saves a single Qd by wrapping it in a one-element array for the array overload, passing both
  ''' flags as False.
  ''' </summary>
  Public Sub QuesQdSave(File As String, ByRef Qd As StructQuesQd)

    QuesQdSave(File, {Qd}, False, False)
  End Sub
End Module
