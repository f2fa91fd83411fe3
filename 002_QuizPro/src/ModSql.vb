Imports System.Data.SQLite
Imports System.IO
Imports QuizPro.ModCommon

Module ModSql

  Public ReadOnly SqlDbPassword As String = Configuration.ConfigurationManager.AppSettings("SqlDbPassword")
  ''' <summary>The databases are not encrypted (design), so no password is added.</summary>
  Public SqlAllowPassword As Boolean = False

  ''' <summary>
  ''' Doubling each tick keeps a quote inside the value from ending the literal, so O'Neil becomes
  ''' 'O''Neil'. An empty argument gives ''.
  ''' </summary>
  Function SqlTicks(ByVal Arg As String) As String
    'surrounds a string in ticks and replaces single ticks with double-ticks

    If Arg <> "" Then
      Arg = Arg.Replace("'", "''")
    End If

    Return "'" & Arg & "'"

  End Function

  ''' <summary>
  ''' OR is added only when both sides are non-empty, so an empty Arg returns Sql unchanged. Nothing
  ''' is parenthesized, and AND binds tighter than OR, so wrap the result with SqlParen before
  ''' ANDing it with anything.
  ''' </summary>
  Function SqlOr(ByVal Sql As String, ByVal Arg As String) As String

    Dim Temp As String = Sql
    If Arg <> "" Then
      If Sql <> String.Empty Then
        Temp &= " OR "
      End If
      Temp &= Arg
    End If

    Return Temp

  End Function

  Function SqlAnd(ByVal Sql As String, ByVal Arg As String) As String

    Dim Temp As String = Sql
    If Arg <> "" Then
      If Sql <> "" Then
        Temp &= " AND "
      End If
      Temp &= Arg
    End If

    Return Temp

  End Function

  ''' <summary>
  ''' The check matches only an uppercase WHERE at the start, after trimming. Any other text gets
  ''' the prefix, and empty text stays empty.
  ''' </summary>
  Function SqlWhere(ByVal Arg As String) As String

    Dim Temp As String = Arg
    If Arg <> "" Then
      If Not Arg.Trim.StartsWith("WHERE") Then
        Temp = " WHERE " & Temp
      End If
    End If
    Return Temp

  End Function

  ''' <summary>
  ''' The first item gets WHERE and the rest are joined by AND, so {"A=1","B=2"} gives " WHERE A=1
  ''' AND B=2". An empty list gives "". An item holding OR needs SqlParen first.
  ''' </summary>
  Function SqlWhere(ByVal Args As List(Of String)) As String

    Dim Temp As String = String.Empty
    If Args.Count > 0 Then
      For Each Arg As String In Args
        If Temp = "" Then
          Temp &= " WHERE "
        Else
          Temp &= " AND "
        End If
        Temp &= Arg
      Next
    End If

    Return Temp

  End Function

  Function SqlOrderBy(ByVal Arg As String) As String

    Dim Temp As String = Arg
    If Arg <> "" Then
      If Not Arg.Trim.StartsWith("ORDER BY") Then
        Temp = " ORDER BY " & Temp
      End If
    End If
    Return Temp

  End Function

  ''' <summary>
  ''' Empty input stays empty rather than becoming "()", so the result can go straight into SqlAnd
  ''' or SqlOr, which skip empty arguments.
  ''' </summary>
  Function SqlParen(ByVal Arg As String) As String

    Dim Temp As String = String.Empty
    If Arg <> "" Then
      Temp = "(" & Arg & ")"
    End If

    Return Temp

  End Function

  ''' <summary>
  ''' This is a substring match: ("Name","ab") gives Name LIKE '%ab%'. Ticks in Arg are escaped, but
  ''' % and _ in Arg still act as wildcards.
  ''' </summary>
  Function SqlLike(ByVal Field As String, ByVal Arg As String) As String

    Return Field & " LIKE " & SqlTicks("%" & Arg & "%")

  End Function

  Function SqlNotLike(ByVal Field As String, ByVal Arg As String) As String

    Return Field & " NOT LIKE " & SqlTicks("%" & Arg & "%")

  End Function

  ''' <summary>
  ''' Each checked item's Tag must hold a complete condition. The conditions are ORed, and no
  ''' checked items gives "".
  ''' </summary>
  Function SqlLsv(ByVal Lsv As ListView) As String
    'Input: Lsv    - listview object
    'Output:       - Sql statement to select checked items

    Dim Sql As String = String.Empty
    For Each LsvItem As ListViewItem In Lsv.Items
      If LsvItem.Checked Then
        If Sql <> "" Then Sql &= " OR "
        Sql &= LsvItem.Tag
      End If
    Next

    Return Sql

  End Function

#Region "SQLite"

  '=============================== SQLite ========================

  Function SQLiteConnString(ByVal File As String, ByVal Password As Boolean) As String
    'Input: File     - database file name
    '       Password - True to add a password; FALSE to not (for error test)
    'Output:         - configured connection string

    ' The native SQLite library takes no backslash paths outside Windows (MONO_IOMAP covers managed file calls only).
    Dim ConnString As String = "Data Source=" & Quotes(File.Replace("\"c, IO.Path.DirectorySeparatorChar))

    ' A password is added only when the global switch and the argument both allow it.
    If SqlAllowPassword And Password Then
      ConnString &= ";Password=" & SqlDbPassword
    End If

    'open certain files in read-only mode
    Dim IsReadOnly As Boolean = Not DevelopmentMode And
                                File.ToUpper.IndexOf("PROGRAM FILES") >= 0 And
                                ProgInfo.Id <> EnumProgId.Pririlor

    ' Read-only applies outside development mode, to any path containing PROGRAM FILES in any
    ' case, except in the Pririlor program.
    If IsReadOnly Then
      ConnString &= ";Read Only=True;"
    End If

    Return ConnString

  End Function

  ''' <summary>
  ''' A missing file shows a message and returns a connection that was never opened, not Nothing.
  ''' </summary>
  Function SQLiteConn(ByVal File As String) As SQLiteConnection
    'Purpose: Open an SQLite database
    'Input:   File - database file
    'Output:       - connection object

    'preserve last name for error handling
    ExceptionFileLast = File

    Dim Conn As New SQLiteConnection
    Dim FI As New FileInfo(File)

    If FI.Exists Then
      'if the file is "read only", turn it to "not read only" so it can be opened
      If (FI.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
        ' Clearing the attribute changes the file on disk, so the file stays writable after this
        ' call.
        FI.Attributes = FI.Attributes And Not FileAttributes.ReadOnly
      End If

      'file exists; open it
      Dim ConnectionString As String = SQLiteConnString(File, True)
      Conn = New SQLiteConnection(ConnectionString)
      Conn.Open()
    Else
      'file does not exist
      MessageBox.Show("File not found:" & vbCrLf & FI.FullName, ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)

    End If

    Return Conn

  End Function

  ''' <summary>
  ''' An existing file is deleted first, so the new file holds only the Control table and its single
  ''' row.
  ''' </summary>
  Sub SQLiteCreate(ByVal Driver As String, ByVal File As String, ByVal Ext As EnumExt, ByVal Password As String)
    'Purpose: Create a database file and add the global Control record
    'Input: File      - database file to create
    '       Ext       - database extension; see ModType
    '       Password  - password to use; "" = no password

    Dim FI As New FileInfo(File)

    If FI.Exists Then FI.Delete()

    'create the file; credentials are not checked since the file doesn't exist yet
    Dim UsePassword As Boolean = Password <> ""
    Dim Conn As New SQLiteConnection(SQLiteConnString(File, UsePassword))

    ' Opening and closing the connection creates the empty database file before the table is
    ' added.
    Conn.Open()
    Conn.Close()

    ' These column names must match the ones used in SQLiteDbControlSave and SQLiteDbControlRead.
    Dim Sql As String = "CREATE TABLE Control " &
                        "(ControlSeason INTEGER, " &
                        "ControlSeasonSub TEXT NULL, " &
                        "ControlOrgcode TEXT, " &
                        "ControlExtension TEXT NULL, " &
                        "ControlPassword TEXT NULL, " &
                        "ControlDriver TEXT NULL )"

    SQLiteCmd(File, Sql)

    Dim SqlControl As New StructSqlControl
    With SqlControl
      .Season = ModInfo.Season
      .SeasonSub = ModInfo.SeasonSub
      .Orgcode = ModInfo.Orgcodex.ToString
      .Extension = Ext.ToString
      .Password = Password
      ' A driver is stored only for GF, GM and FM. Other organizations store "", which
      ' SQLiteDbControlCheck treats as no division.
      Select Case ModInfo.Orgcodex
        Case EnumOrgcodex.GF, EnumOrgcodex.GM, EnumOrgcodex.FM
          .Driver = Driver
        Case Else
          .Driver = ""
      End Select
    End With

    ' Init=True makes this an INSERT; later saves UPDATE that same row.
    SQLiteDbControlSave(File, SqlControl, True)

    ' All three timestamps get one identical moment.
    Dim Stamp As Date = Date.Now
    FI.CreationTime = Stamp
    FI.LastWriteTime = Stamp
    FI.LastAccessTime = Stamp

  End Sub

  Sub SQLiteCmd(ByVal File As String, ByVal Sql As String)

    Dim Sqls As New List(Of String)
    Sqls.Add(Sql)

    SQLiteCmd(File, Sqls)

  End Sub

  Sub SQLiteCmd(ByVal File As String, ByVal Sqls As List(Of String))

    ' An empty list opens no connection. Otherwise all statements run on one connection, inside
    ' one transaction, which is closed afterwards.
    If Sqls.Count > 0 Then
      Dim Conn As SQLiteConnection = SQLiteConn(File)
      Try
        SQLiteCmd(Conn, Sqls, True)
      Finally
        Conn.Close()
        Conn.Dispose()
      End Try
    End If

  End Sub

  Sub SQLiteCmd(ByVal Conn As SQLiteConnection, ByVal Sql As String, ByVal TransactionProcessing As Boolean)

    Dim Sqls As New List(Of String)
    Sqls.Add(Sql)
    SQLiteCmd(Conn, Sqls, TransactionProcessing)

  End Sub

  ''' <summary>
  ''' With TransactionProcessing the caller's list itself gains BEGIN at the front and COMMIT at the
  ''' end. Passing the same list again wraps it twice. If a statement throws, COMMIT is never
  ''' reached.
  ''' </summary>
  Sub SQLiteCmd(ByVal Conn As SQLiteConnection, ByVal Sqls As List(Of String), ByVal TransactionProcessing As Boolean)
    'Input: Conn                 - connection
    '       Sqls                 - List of SQL statements
    '       TransactionProcessing
    '                            Include begin and end transaction handling?

    If TransactionProcessing Then
      Sqls.Insert(0, "BEGIN TRANSACTION")
      Sqls.Add("COMMIT")
    End If

    Dim Cmd As New SQLiteCommand(Conn)
    For Each Sql As String In Sqls
      If Sql <> "" Then
        ' The statement is recorded before it runs, so error handling can report the one that
        ' failed.
        ExceptionSqlLast = Sql
        Cmd.CommandText = Sql
        Cmd.ExecuteNonQuery()
      End If
    Next
    Cmd.Dispose()

  End Sub

  Sub SQLiteCmdCommit(ByVal Conn As SQLiteConnection)

    SQLiteCmd(Conn, "COMMIT", False)

  End Sub

  ''' <summary>
  ''' The caller owns the returned reader and must close it before closing Conn. Pass RecordCount =
  ''' -1 to also get the row count.
  ''' </summary>
  Function SQLiteDr(ByRef Conn As SQLiteConnection, ByVal Sql As String, Optional ByRef RecordCount As Integer = 0) As SQLiteDataReader

    'SQL statement is captured in case of an error
    ExceptionSqlLast = Sql

    Dim Cmd As SQLiteCommand = Conn.CreateCommand

    'if -1 is passed to RecordCount, return the number of records
    If RecordCount = -1 Then

      'create a SELECT COUNT(*) version for this SELECT statement
      Dim SqlCount As String
      ' The second space-separated word is replaced, so "SELECT Name FROM T WHERE x" becomes
      ' "SELECT COUNT(*) FROM T WHERE x". The select list must be one word, separated by a single
      ' space.
      Dim Words() As String = Truncate(Sql, " ORDER BY").Split(New Char() {" "c})
      Words(1) = "COUNT(*)" 'change DISTINCT... or whatever in the SELECT field list
      SqlCount = Join(Words, " ")

      RecordCount = SQLiteScalar(Conn, SqlCount)

    End If

    'define the record set
    Cmd.CommandText = Sql
    Dim Dr As SQLiteDataReader = Cmd.ExecuteReader
    Cmd.Dispose()

    Return Dr

  End Function

  Function SQLiteDbControlCheck(ByVal Driver As String, ByVal DriverAlternate As String, ByVal File As String, ByVal MustExist As Boolean,
                                ByVal EndOnError As Boolean, ByVal ShowMessage As Boolean, ByRef Control As StructSqlControl, ByRef ErrorCode As String, ByRef ErrorMessage As String) As Boolean
    'Purpose: To determine if a db file is of the correct type and can be opened. If not, exit
    'Input:   Driver            - database product
    '         DriverAlternate   - database product to accept if Driver is not accepted (if one is)
    '         File              - database file
    '         MustExist         - True = add error message if database doesn't exist; False = just exit without message
    '         EndOnError        - flag if the program is to end on an error
    '         ShowMessage       - show the message; if false, then the calling program handles it, with the
    '                             returned error message/error code.
    'Output:  Control           - Control record with the file's control record values
    '         ErrorCode         - error code id
    '         ErrorMessage      - error message
    '         [function result] - True if control record if found; FALSE if not or is invalid

    'global data at CMA is shared across products
    Dim DriverCheck As String = Driver
    ' At CMA the division check is skipped, because global data there is shared across products.
    Select Case ModInfo.Orgcodex
      Case EnumOrgcodex.CMA
        DriverCheck = ""
    End Select

    ErrorMessage = ""

    'When opening the db, the file extension determines everything else
    Dim FI As New FileInfo(File)

    If FI.Exists Then

      ' Any failure to read the Control record is reported as an error instead of being thrown.
      Try 'see if the control record can be read

        'open the database to read the Control record
        Control = SQLiteDbControlRead(File)

        With Control

          ' Checks run in order and only the first mismatch is reported. The division passes when
          ' the record matches either Driver or DriverAlternate.
          If .Season <> ModInfo.Season Or .SeasonSub <> ModInfo.SeasonSub Then
            ErrorCode = "X"
            ErrorMessage = "Wrong season. Looking for " & ModInfo.SeasonAndSub & " but found " & .Season & .SeasonSub & "."

          ElseIf .Orgcode <> ModInfo.Orgcodex.ToString Then
            ErrorCode = "X"
            ErrorMessage = "Wrong organization code. Looking for " & ModInfo.Orgcodex.ToString & " but found " & .Orgcode & "."

          ' An empty stored extension skips this check. Dots are dropped on both sides, but only
          ' the file's extension is lowercased, so ".QDB" on disk matches a stored "qdb".
          ElseIf .Extension <> "" AndAlso .Extension.Replace(".", "") <> FI.Extension.ToLower.Replace(".", "") Then
            ErrorCode = "X"
            ErrorMessage = "Extension mis-match. Looking for " & FI.Extension & " but found ." & .Extension.Replace(".", "")

          ElseIf DriverCheck <> "" AndAlso .Driver <> DriverCheck And .Driver <> DriverAlternate Then
            ErrorCode = "X"
            ErrorMessage = "Wrong Division. This database is for the " & .Driver & " division."

          End If

        End With

      Catch EX As Exception
        ErrorCode = "X"
        ErrorMessage = "Control record error for file:" & vbCrLf & FI.Name & vbCrLf &
                       "From SQLite engine:" & vbCrLf & EX.Message
      End Try

    Else
      ' A missing file is an error only when MustExist is set and the program is not Pririlor.
      ' Otherwise the result is True and Control is left as passed in.
      If ProgInfo.Id <> EnumProgId.Pririlor And MustExist Then
        ErrorCode = "X"
        ErrorMessage = "File does not exist:" & vbCrLf & FI.Name
      End If

    End If

    If Not ErrorMessage = "" And ShowMessage Then
      MessageBox.Show("Error opening file:" & vbCrLf & FI.Name & vbCrLf & vbCrLf &
                      ErrorMessage, ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End If

    ' End stops the whole process at once.
    If EndOnError And Not ErrorMessage = "" Then
      'there was a database error
      End
    End If

    ' ErrorCode is set only on failure and never cleared, so rely on this result.
    Return ErrorMessage = ""

  End Function

  ''' <summary>
  ''' Without Init, the UPDATE has no WHERE and so rewrites every row. That is acceptable because
  ''' Control holds one row.
  ''' </summary>
  Sub SQLiteDbControlSave(ByVal File As String, ByVal Control As StructSqlControl, Optional ByVal Init As Boolean = False)
    'Purpose: Update the Control record in a database file
    'Input:   File    - database file
    '         Control - control values
    '         Init    - "INSERT" instead of "UPDATE"? Used to create a database file

    Dim Conn As SQLiteConnection = SQLiteConn(File)
    SQLiteCmdBegin(Conn)

    Dim Cmd As SQLiteCommand = SQLiteParm(Conn, "Control",
                                          {"ControlSeason",
                                           "ControlSeasonSub",
                                           "ControlOrgcode",
                                           "ControlExtension",
                                           "ControlPassword",
                                           "ControlDriver"},
                                          "", Init)

    With Cmd
      .Parameters("@ControlSeason").Value = Control.Season
      .Parameters("@ControlSeasonSub").Value = Control.SeasonSub
      .Parameters("@ControlOrgcode").Value = Control.Orgcode
      .Parameters("@ControlExtension").Value = Control.Extension
      .Parameters("@ControlPassword").Value = Control.Password
      .Parameters("@ControlDriver").Value = Control.Driver
      .ExecuteNonQuery()
      .Dispose()
    End With

    SQLiteCmdCommit(Conn)
    Conn.Close()
    Conn.Dispose()

  End Sub

  ''' <summary>
  ''' Only the first row is read.
  ''' </summary>
  Function SQLiteDbControlRead(ByVal File As String) As StructSqlControl
    'Purpose: Read the control record from a database
    'Input:   File     - database file
    'Output:           - control values; "" initial value = "couldn't read the control record".
    '                    This routine doesn't have a fail-safe check.

    Dim Control As New StructSqlControl

    Dim Conn As SQLiteConnection = SQLiteConn(File)
    Dim Dr As SQLiteDataReader = Nothing

    Try
      Dr = SQLiteDr(Conn, "SELECT * FROM Control")

      Dr.Read()
      ' A NULL season reads as 0. CInt fails for values outside the Integer range.
      Control.Season = CInt(SqlGetValueInt(Dr, "ControlSeason"))
      Control.SeasonSub = SqlGetValueStr(Dr, "ControlSeasonSub")
      Control.Orgcode = SqlGetValueStr(Dr, "ControlOrgcode")
      Control.Extension = SqlGetValueStr(Dr, "ControlExtension")
      Control.Password = SqlGetValueStr(Dr, "ControlPassword")
      Control.Driver = SqlGetValueStr(Dr, "ControlDriver")

    Finally
      If Dr IsNot Nothing Then
        Dr.Close()
        Dr.Dispose()
      End If
      Conn.Close()
      Conn.Dispose()
    End Try

    Return Control

  End Function

  Function SQLiteScalar(ByVal File As String, ByVal Sql As String) As Integer

    Dim Conn As SQLiteConnection = SQLiteConn(File)
    SQLiteScalar = SQLiteScalar(Conn, Sql)
    Conn.Close()
    Conn.Dispose()

  End Function

  ''' <summary>
  ''' A NULL result, such as MAX over an empty table, leaves the default 0.
  ''' </summary>
  Function SQLiteScalar(ByVal Conn As SQLiteConnection, ByVal Sql As String) As Integer

    Dim Cmd As SQLiteCommand = Conn.CreateCommand
    Cmd.CommandText = Sql
    Cmd.CommandType = CommandType.Text

    Dim Value As Object = Cmd.ExecuteScalar
    If TypeOf Value Is DBNull Then
    Else
      SQLiteScalar = Convert.ToInt32(Value)
    End If

    Cmd.Dispose()

  End Function

  ''' <summary>
  ''' The column name is the table name without brackets plus a suffix. Table "[Quiz]" reads
  ''' MAX(QuizKEY), and with Field "Id" it reads MAX(QuizId). An empty table gives 0, so the first
  ''' new key is 1.
  ''' </summary>
  Function SQLiteKeyMax(ByVal File As String, ByVal Table As String, Optional ByVal Field As String = "") As Integer
    'Purpose: Get the max value of a table's key
    'Input:   Table  - table to get key from; replaces brackets with nothing
    '         Field  - if field isn't [Table]Key, then override otherwise
    'Output:          - Maximum key value of a table

    Dim Conn As SQLiteConnection = SQLiteConn(File)
    SQLiteKeyMax = SQLiteKeyMax(Conn, Table, Field)
    Conn.Close()
    Conn.Dispose()

  End Function

  Function SQLiteKeyMax(ByVal Conn As SQLiteConnection, ByVal Table As String, Optional ByVal Field As String = "") As Integer
    'Purpose: Get the max value of a table's key
    'Input:   Table  - table to get key from; replaces brackets with nothing
    '         Field  - if field isn't [Table]Key, then override otherwise
    'Output:          - Maximum key value of a table

    Dim SqlField As String = "KEY"
    If Field <> "" Then
      SqlField = Field
    End If

    Return SQLiteScalar(Conn, "SELECT MAX(" & Table.Replace("[", "").Replace("]", "") & SqlField & ") FROM " & Table)

  End Function

  ''' <summary>
  ''' When Key &gt; 0 and found, the result is True and Key is unchanged. Otherwise Key becomes the
  ''' maximum plus 1 and the result is False, including for any Key of 0 or less.
  ''' </summary>
  Function SQLiteExists(ByVal Conn As SQLiteConnection, ByVal Table As String, ByRef Key As Integer) As Boolean
    'Purpose: Does a record exist in a given table, using the key as a selector?
    'Input:         Conn   - connection to db file
    '               Table  - table name
    '       (ByRef) Key    - key value to check; if the record doesn't exist, a new unique one is returned
    'Output:                - exists flag

    Dim RecCnt As Integer

    'look to see if the key is found via a count statement
    If Key > 0 Then
      RecCnt = SQLiteScalar(Conn, "SELECT COUNT(" & Table & "Key) FROM " & Table & " WHERE " & Table & "Key=" & Key.ToString)
      If RecCnt > 0 Then Return True
    End If

    'if not found, then find a brand new one for the new record
    If RecCnt = 0 Then
      Key = SQLiteKeyMax(Conn, Table) + 1
    End If

  End Function

  Function SQLiteParm(ByVal Conn As SQLiteConnection, ByVal Table As String, ByVal Fields As String(), ByVal SqlWhere As String, ByVal Init As Boolean) As SQLiteCommand
    'Purpose: Create an Insert or Update parameterized sql statement wrapper
    'Input: Conn                - connection
    '       Table               - table/file name
    '       Field               - field name to create parameters and variables for
    '       SqlWhere            - if NOT init, then record match selector
    '       Init                - False = update; True = insert
    'Output:                    - parameterized sql object with field variables created

    Dim Cmd As New SQLiteCommand(Conn)
    Dim FieldList As String = String.Empty
    Dim ValueList As String = String.Empty
    Dim UpdateSql As String = "UPDATE " & Table & " SET "

    For FieldX As Integer = 0 To Fields.Length - 1

      Dim FieldCopy() As String = Fields(FieldX).Split("="c)

      If FieldX > 0 Then
        FieldList &= ", "
        ValueList &= ", "
        UpdateSql &= ", "
      End If

      'insert
      FieldList &= Fields(FieldX)
      ValueList &= "@" & Fields(FieldX)

      'update
      UpdateSql &= Fields(FieldX) & "=@" & Fields(FieldX)

      Cmd.Parameters.Add(New SQLiteParameter("@" & Fields(FieldX)))

    Next

    If Not SqlWhere = "" Then
      UpdateSql &= " WHERE " & SqlWhere
    End If

    If Init Then
      Cmd.CommandText = "INSERT INTO " & Table & " (" & FieldList & ") VALUES (" & ValueList & ")"
    Else
      Cmd.CommandText = UpdateSql
    End If

    'return instance
    Return Cmd

  End Function

  Sub SQLiteCmdBegin(ByVal Conn As SQLiteConnection)

    SQLiteCmd(Conn, "BEGIN TRANSACTION", False)

  End Sub

  ''' <summary>
  ''' A NULL value returns 0.
  ''' </summary>
  Function SqlGetValueInt(ByVal Dr As SQLiteDataReader, ByVal Field As String) As Long

    Dim Ordinal As Integer = Dr.GetOrdinal(Field)
    If Ordinal >= 0 Then
      If Not IsDBNull(Dr.GetValue(Ordinal)) Then
        Return CLng(Dr.GetValue(Ordinal))
      End If
    End If

  End Function

  Function SqlGetValueSingle(ByVal Dr As SQLiteDataReader, ByVal Field As String) As Single

    Dim Ordinal As Integer = Dr.GetOrdinal(Field)
    If Ordinal >= 0 Then
      If Not IsDBNull(Dr.GetValue(Ordinal)) Then
        Return CSng(Dr.GetValue(Ordinal))
      End If
    End If

  End Function

  Function SqlGetValueStr(ByVal Dr As SQLiteDataReader, ByVal Field As String) As String

    Dim Ordinal As Integer = Dr.GetOrdinal(Field)
    If Ordinal >= 0 Then
      ' Appending "" turns a NULL into an empty string.
      Return Dr.GetValue(Ordinal) & ""
    Else
      Return String.Empty
    End If

  End Function

#End Region

  ''' <summary>
  ''' These fields mirror the columns of the Control table.
  ''' </summary>
  Public Structure StructSqlControl
    Public Season As Integer
    Public SeasonSub As String
    Public Orgcode As String
    Public Extension As String
    Public Password As String
    Public Driver As String
  End Structure

End Module
