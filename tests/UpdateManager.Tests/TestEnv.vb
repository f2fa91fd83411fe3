<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
''' <summary>
''' Sets what CommonStart sets after its checks (program, season, org, theme, paths), with every
''' folder under a temporary root, as if the program had started from "2025fall BQF Quiz".
''' Call Init at the start of a test: it sets them again and makes any folder a test deleted.
''' The tests share these globals and forms, so they run one at a time.
''' </summary>
Module TestEnv
    Public Root As String

    Public Sub Init()
        If Root Is Nothing Then Root = Path.Combine(Path.GetTempPath(), "UpdateManager.Tests " & Process.GetCurrentProcess.Id)
        ProgInfo.Id = EnumProgId.UpdateManager
        Season = 2025
        SeasonSub = "fall"
        OrgCodex = EnumOrgcodex.BQF
        Theme = "Quiz"
        ProgVersion = "2025fall.1"
        DebugMode = False
        CharSmartQuoteLeft = Chr(147)
        CharSmartQuoteRight = Chr(148)
        PathProgFiles = Root & "/2025fall BQF Quiz"
        PathDocs = Root & "/Documents"
        PathCurrent = PathDocs
        PathAppData = Root & "/AppData"
        PathAppDataBackups = PathAppData & "/Backups"
        PathAppDataDatabases = PathAppData & "/Databases"
        PathAppDataDownloads = PathAppData & "/Downloads"
        PathAppDataLogs = PathAppData & "/Logs"
        PathAppDataManifests = PathAppData & "/Manifests"
        PathAppDataSettings = PathAppData & "/Settings"
        PathAppDataTemp = PathAppData & "/TempFiles"
        PathAppDataUndo = PathAppData & "/Undo"
        For Each Folder In {PathProgFiles, PathDocs, PathAppDataBackups, PathAppDataDatabases, PathAppDataDownloads, PathAppDataLogs, PathAppDataManifests, PathAppDataSettings, PathAppDataTemp, PathAppDataUndo}
            Directory.CreateDirectory(Folder)
        Next
        FileLog = PathAppDataLogs & "/UpdateManager test.txt"
        FileVersions = Root & "/VersionsAlternate.txt"
    End Sub
End Module
