<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' QuizPro's start behind the security key check: sets what CommonStart sets after the check (season
''' 2025 fall, org BQF, theme Quiz, paths under a temporary install folder holding the sample data
''' built from 002_QuizPro/src/Data/*.sql), then runs the rest of My.Application's start-up as the
''' program does (settings, TextStart, QuesStart, QuizProRangesPop). Splash, user check and ad are left out.
''' </summary>
Friend Module QpEnv
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "QuizProTests")
    Public ReadOnly ProgFolder As String = Path.Combine(Root, "2025fall BQF Quiz")
    Private Started As Boolean

    Public Sub Init()
        If Started Then Return
        Started = True
        If Directory.Exists(Root) Then Directory.Delete(Root, True)
        Directory.CreateDirectory(ProgFolder)
        For Each Sql As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data"), "*.sql")
            Dim Db As String = Path.Combine(ProgFolder, Path.GetFileNameWithoutExtension(Sql))
            If Not Path.HasExtension(Db) Then Db &= ".datadb"
            Using Conn As New System.Data.SQLite.SQLiteConnection("Data Source=" & Db)
                Conn.Open()
                Using Cmd = Conn.CreateCommand()
                    Cmd.CommandText = File.ReadAllText(Sql)
                    Cmd.ExecuteNonQuery()
                End Using
            End Using
        Next
        For Each Wav As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "*.wav")
            File.Copy(Wav, Path.Combine(ProgFolder, Path.GetFileName(Wav)))
        Next

        ProgInfo.Id = EnumProgId.QuizPro
        ProgInfo.Orgcodes = "/BBT/BBB/AG/PH/UPCJR/UPCSR/AACS/MACSA/OVBQ/FM/BQF/CMA/NAZ/"
        ModCommon.Season = 2025
        ModCommon.SeasonSub = "fall"
        ModCommon.OrgCodex = EnumOrgcodex.BQF
        ModCommon.Theme = "Quiz"
        FontnameDefault = "Tahoma"
        PathProgFiles = ProgFolder
        PathProgFilesCommonInstallFiles = ProgFolder
        PathProgFilesCommonInstallFilesSound = ProgFolder
        PathDocs = Path.Combine(Root, "Documents")
        PathCurrent = PathDocs
        PathAppData = Path.Combine(Root, "AppData")
        PathAppDataBackups = PathAppData & "\Backups"
        PathAppDataDatabases = PathAppData & "\Databases"
        PathAppDataDownloads = PathAppData & "\Downloads"
        PathAppDataLogs = PathAppData & "\Logs"
        PathAppDataManifests = PathAppData & "\Manifests"
        PathAppDataSettings = PathAppData & "\Settings"
        PathAppDataTemp = PathAppData & "\TempFiles"
        PathAppDataUndo = PathAppData & "\Undo"
        For Each Folder As String In {PathDocs, PathAppDataBackups, PathAppDataDatabases, PathAppDataDownloads, PathAppDataLogs, PathAppDataManifests, PathAppDataSettings, PathAppDataTemp, PathAppDataUndo}
            My.Computer.FileSystem.CreateDirectory(Folder)
        Next
        FileLog = PathAppDataLogs & "\QuizProTests.txt"
        FileVersions = Path.Combine(Root, "Versions.txt")

        SettingsExceptionInit()
        SettingsRead(0, SettingsExceptionFile, SettingsException)
        SettingsQuesInit()
        SettingsRead(0, SettingsQuesFile, SettingsQues)
        SettingsLocalInit()
        SettingsRead(0, SettingsLocalFile, SettingsLocal)
        SettingsSave(0, SettingsLocalFile, SettingsLocal)
        SettingsStart()
        PathQuizPro = PathAppData & "\Quiz-Pro"
        My.Computer.FileSystem.CreateDirectory(PathQuizPro)
        TextStart()
        QuesStart()
        QuizProRangesPop()
    End Sub
    ''' <summary>
    ''' Runs Act while a timer, ticking in the message loop of each dialog Act opens, hands every
    ''' other visible form to Handle and answers each message box with Yes or OK. Returns the boxes'
    ''' texts (Mono keeps one in msgbox_text). An exception in a form's event, which My.Application
    ''' reports in FrmException, fails the caller.
    ''' </summary>
    Public Function Drive(Act As Action, Optional Handle As Action(Of Form) = Nothing) As List(Of String)
        Dim Shown As New List(Of String), Err As Exception = Nothing
        Dim OnError As Threading.ThreadExceptionEventHandler = Sub(S, E) If Err Is Nothing Then Err = E.Exception
        AddHandler Application.ThreadException, OnError
        Using Tmr As New Timer With {.Interval = 50}
            AddHandler Tmr.Tick, Sub()
                                     For Each Frm As Form In Application.OpenForms.Cast(Of Form).ToArray
                                         If Frm.GetType.Name = "MessageBoxForm" Then
                                             Shown.Add(Frm.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Frm))
                                             Frm.Controls.OfType(Of Button).First(Function(B) B.Text = "Yes" Or B.Text = "OK").PerformClick()
                                         ElseIf TypeOf Frm Is FrmException Then
                                             Err = If(Err, DirectCast(Frm, FrmException).PublicException)
                                             Frm.Close()
                                         ElseIf Frm.Visible And Handle IsNot Nothing Then
                                             Handle(Frm)
                                         End If
                                     Next
                                 End Sub
            Tmr.Start()
            Act()
        End Using
        RemoveHandler Application.ThreadException, OnError
        If Err IsNot Nothing Then Throw New InvalidOperationException("Form event failed", Err)
        Return Shown
    End Function
    ''' <summary>Runs the message loop until Done, for at most 20 seconds.</summary>
    Public Sub Pump(Done As Func(Of Boolean))
        Dim Until As Date = Date.Now.AddSeconds(20)
        Do Until Done() Or Date.Now > Until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub
End Module
