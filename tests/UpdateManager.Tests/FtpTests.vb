''' <summary>
''' Find Files to Update, its download and Test Internet against the local FTP server that
''' tests/servers/ftp.sh serves from tests/data/ftp. The program's own connect stops at the
''' component's unlock, so the jobs run behind it on a connection the test makes as Ftp2Connect
''' would, with the host pointed at this machine.
''' </summary>
Public Class FtpTests
    Implements IDisposable

    Private ReadOnly VersionsBefore As String
    Private ReadOnly LocalFiles As String()

    Public Sub New()
        TestEnv.Init()
        VersionsBefore = If(File.Exists(FileVersions), File.ReadAllText(FileVersions), Nothing)
        ' The install holds QuizPro (whose manifest is fetched) at versions 0, 4 and 1 of three of its files.
        LocalFiles = {Path.Combine(PathProgFiles, "QuizPro.exe"), Path.Combine(PathProgFiles, "Questions BQF.txt"),
                      Path.Combine(PathProgFiles, "Org Kids.datadb"), Path.Combine(PathProgFiles, "Read Me.txt"),
                      Path.Combine(PathAppDataDatabases, "Sample BQF.qdata"), Path.Combine(PathAppDataManifests, "QuizPro.manifest")}
        For Each Name In LocalFiles
            File.Delete(Name)
        Next
        For Each Name In LocalFiles.Take(3)
            File.WriteAllText(Name, "old")
        Next
        File.WriteAllText(FileVersions, "Questions BQF.txt=4" & vbCrLf & "Org Kids.datadb=1" & vbCrLf)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each Name In LocalFiles
            File.Delete(Name)
        Next
        If VersionsBefore Is Nothing Then File.Delete(FileVersions) Else File.WriteAllText(FileVersions, VersionsBefore)
    End Sub

    Private Shared Function Connect() As Chilkat.Ftp2
        Dim Ftp As New Chilkat.Ftp2 With {.Hostname = "localhost", .Username = "YOUR_FTP_USERNAME", .Password = "YOUR_FTP_PASSWORD",
                                          .Account = "/client", .Passive = True, .AutoGetSizeForProgress = True}
        Assert.True(Ftp.Connect(), Ftp.LastErrorText)
        Assert.True(Ftp.SetTypeBinary())
        Return Ftp
    End Function

    ' What FrmStart's "Find Files to Update" hands FrmFtp; the driver as FrmStart_Load takes it from "Org Kids.datadb".
    Private Shared Function Find() As List(Of ModFtp2.Ftp2File)
        Dim Ftp As Chilkat.Ftp2 = Connect()
        Dim Found = Ftp2UpdatesFind(Ftp, New List(Of String) From {"Kids"}, EnumUpdateCheckFolder.UpdateManager, "", "",
                                    PathProgFiles, PathAppDataDatabases, True, True, False)
        Ftp2Disconnect(Ftp)
        Return Found
    End Function

    <Fact> Public Sub FindFilesToUpdate()
        Dim Found = Find()
        Assert.Equal(EnumFtpResult.NeedsUpdating, FtpResult)
        ' Exactly what the manifest names (*ORGCODE* BQF, *ORGCODEDRIVER* Kids) and the ~ file, under their
        ' local names, with the version from name.ext.N and the one recorded here.
        Assert.Equal({"Org Kids.datadb 2 1", "Questions BQF.txt 4 4", "QuizPro.exe 5 0", "Read Me.txt 0 0", "Sample BQF.qdata 2 0"},
                     Found.Select(Function(F) F.LocalFi.Name & " " & F.Version & " " & F.LocalVersion).OrderBy(Function(S) S).ToArray)
        Assert.Equal(New DirectoryInfo(PathAppDataDatabases).FullName, Found.Single(Function(F) F.Name = "Sample BQF.qdata.2").LocalFi.DirectoryName)
        Assert.Equal(New DirectoryInfo(PathProgFiles).FullName, Found.Single(Function(F) F.Name = "~Read Me.txt").LocalFi.DirectoryName)
        Assert.Equal("QuizPro.exe", File.ReadAllLines(Path.Combine(PathAppDataManifests, "QuizPro.manifest"))(0))
        Assert.Equal(3, FileGetVersionFromSettings("QuizPro.manifest"))
    End Sub

    <Fact> Public Sub DownloadTickedFiles()
        Dim Ftp As Chilkat.Ftp2 = Connect()
        ' The rows FrmFtp ticks: no local file or an older one.
        Dim Ticked = Ftp2UpdatesFind(Ftp, New List(Of String) From {"Kids"}, EnumUpdateCheckFolder.UpdateManager, "", "",
                                     PathProgFiles, PathAppDataDatabases, True, True, False).
            Where(Function(F) Not F.LocalFi.Exists OrElse F.LocalVersion < F.Version).ToArray
        Assert.True(Ftp2Download(Ftp, Ticked, True, False))
        Ftp2Disconnect(Ftp)
        Assert.All(Ticked, Sub(F) Assert.True(F.Success))
        Assert.Equal("QuizPro 2025fall.5", File.ReadAllText(Path.Combine(PathProgFiles, "QuizPro.exe")).Trim)
        Assert.Equal("Org Kids 2025fall.2", File.ReadAllText(Path.Combine(PathProgFiles, "Org Kids.datadb")).Trim)
        Assert.Equal("Read me 2025fall", File.ReadAllText(Path.Combine(PathProgFiles, "Read Me.txt")).Trim)
        Assert.Equal("Sample BQF 2025fall.2", File.ReadAllText(Path.Combine(PathAppDataDatabases, "Sample BQF.qdata")).Trim)
        Assert.Equal("old", File.ReadAllText(Path.Combine(PathProgFiles, "Questions BQF.txt")))
    End Sub

    ' ButTest_Click's steps: list <Account>/UpdateManager/, then upload, download and delete a file there.
    <Fact> Public Sub TestInternetRoundTrip()
        Dim FiTemp As New FileInfo(Path.Combine(PathDocs, OrgCodex.ToString & RandomGet(0, -1).ToString("0000000000").Substring(0, 10) & ExtWithDot(EnumExt.txt)))
        File.WriteAllText(FiTemp.FullName, "Test")
        Dim Ftp As Chilkat.Ftp2 = Connect()
        Dim RemoteDir As String = Ftp.Account & "/UpdateManager/"
        Assert.True(Ftp2GetDirectoryListing(Ftp, RemoteDir, "", "", False, False).Exists)
        Dim FtpFiles(0) As ModFtp2.Ftp2File
        FtpFiles(0).Name = RemoteDir & FiTemp.Name
        FtpFiles(0).LocalFi = FiTemp
        FtpFiles(0).DateTime = FiTemp.CreationTime
        Assert.True(Ftp2Upload(Ftp, FtpFiles, False, False))
        Assert.Equal(4L, Ftp2GetDirectoryListing(Ftp, RemoteDir, "", FiTemp.Name, False, False).Files.Single.Size)
        Assert.True(Ftp2Download(Ftp, FtpFiles, False, False))
        Assert.Equal("Test", File.ReadAllText(FiTemp.FullName))
        Assert.True(Ftp2Delete(Ftp, FtpFiles, False))
        Assert.False(Ftp2FileExists(Ftp, RemoteDir, FiTemp.Name, False))
        Ftp2Disconnect(Ftp)
        FiTemp.Delete()
    End Sub

    <Fact> Public Sub FindReportsUpToDateWhenEveryVersionIsRecorded()
        File.WriteAllText(FileVersions, String.Join(vbCrLf, "Questions BQF.txt=4", "Org Kids.datadb=2", "QuizPro.exe=5", "Sample BQF.qdata=2", ""))
        Assert.Equal(5, Find().Count)
        Assert.Equal(EnumFtpResult.UpToDate, FtpResult)
    End Sub

    <Fact> Public Sub FindReportsMissingSeasonFolder()
        Season -= 1
        Try
            Assert.Empty(Find())
            Assert.Equal(EnumFtpResult.FolderDoesNotExist, FtpResult)
        Finally
            Season += 1
        End Try
    End Sub

    <Fact> Public Sub FindListsTheSeasonFolderWithAFileWithoutADot()
        Dim Ftp As Chilkat.Ftp2 = Connect()
        Dim Remote As String = Ftp.Account & "/UpdateManager/2025fall/LICENSE"
        File.WriteAllText(Path.Combine(PathDocs, "LICENSE"), "Licence")
        Assert.True(Ftp.PutFile(Path.Combine(PathDocs, "LICENSE"), Remote))
        Try
            Assert.Equal(5, Find().Count)
            Assert.Equal(EnumFtpResult.NeedsUpdating, FtpResult)
        Finally
            Ftp.DeleteRemoteFile(Remote)
            Ftp2Disconnect(Ftp)
        End Try
    End Sub

    <Fact> Public Sub CreateAndChangeDirectoryReportSuccess()
        Dim Ftp As Chilkat.Ftp2 = Connect()
        Dim RemoteDir As String = Ftp.Account & "/UpdateManager/" & Guid.NewGuid.ToString("N")
        Assert.True(Ftp2CreateDirectory(Ftp, RemoteDir, False))
        Assert.True(Ftp2ChangeDirectory(Ftp, RemoteDir, False))
        Assert.False(Ftp2ChangeDirectory(Ftp, RemoteDir & "/Missing", False))
        Ftp2Disconnect(Ftp)
    End Sub

    ' The versions file as the download saves it, from an array of two rows: only row 0 is written.
    <Fact> Public Sub VersionsSaveWritesOnlyItsRow()
        Dim Settings(1, 0) As ModSettingsFile.StructSettings
        Settings(0, 0).Key = "QuizPro.exe"
        Settings(0, 0).Int = 5
        Settings(1, 0).Key = "Read Me.txt"
        SettingsSave(0, FileVersions, Settings)
        SettingsSave(0, FileVersions, Settings)
        Assert.Equal({"Questions BQF.txt=4", "Org Kids.datadb=1", "QuizPro.exe=5"}, File.ReadAllText(FileVersions).Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries))
    End Sub

    <Fact> Public Sub FindFetchesNoManifestForAProgramNotInstalled()
        File.Delete(LocalFiles(0))
        Assert.Empty(Find())
        Assert.Equal(EnumFtpResult.NoManifest, FtpResult)
        Assert.False(File.Exists(LocalFiles(5)))
    End Sub

    ' FrmFtp opened as FrmStart's "Find Files to Update" opens it: its own connect shows the unlock error
    ' and goes no further.
    <Fact> Public Sub FindFilesToUpdateStopsAtTheUnlock()
        Using Frm As New FrmFtp With {.PublicFolder = EnumUpdateCheckFolder.UpdateManager, .PublicPathTo = PathProgFiles,
                                      .PublicPathToUpdateables = PathAppDataDatabases, .PublicPattern = "", .PublicStartsWithFilter = "",
                                      .PublicUseVersions = True, .PublicShowAll = True}
            Dim Shown As List(Of String) = MessagesShown(Sub() Frm.Show())
            Assert.Contains("not unlocked", Assert.Single(Shown))
            Assert.Empty(Frm.LsvExFile.Items)
            Assert.False(Frm.ButExOk.Enabled)
        End Using
    End Sub

    <Fact> Public Sub FtpListRefusesATickOnARowWithAnError()
        Using Frm As New FrmFtp With {.PublicUseVersions = True}
            MessagesShown(Sub() Frm.Show())
            ' A row as FrmFtp_Load fills it for a program that is running.
            Dim Item As ListViewItem = LsvItemAdd(Frm.LsvExFile, False, "")
            For Each Col As ColumnHeader In Frm.LsvExFile.Columns
                LsvSubitem(Item, Col.Index, If(Col.Name = "Error", "RUNNING", "QuizPro.exe"), If(Col.Name = "Error", "Error", "Blank"))
            Next
            Assert.Equal("You cannot download a file with an error.", Assert.Single(MessagesShown(Sub() Item.Checked = True)))
            Assert.False(Item.Checked)
        End Using
    End Sub

    ' Runs Action, closing each message box it shows; returns their texts (Mono keeps one in msgbox_text).
    Private Shared Function MessagesShown(Action As Action) As List(Of String)
        Dim Shown As New List(Of String)
        Using Tmr As New Timer With {.Interval = 50}
            AddHandler Tmr.Tick, Sub()
                                     For Each Box As Form In Application.OpenForms.Cast(Of Form).Where(Function(F) F.GetType.Name = "MessageBoxForm").ToArray
                                         Shown.Add(Box.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Box))
                                         Box.Close()
                                     Next
                                 End Sub
            Tmr.Start()
            Action()
        End Using
        Return Shown
    End Function
End Class
