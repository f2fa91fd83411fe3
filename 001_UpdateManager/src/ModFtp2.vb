''' <summary>
''' Wraps the Chilkat.Ftp2 client to connect to a fixed set of FTP sites and to turn remote
''' directory listings into Ftp2File records. It uses those records to download, upload and delete
''' files, and to run an update check that compares a numeric suffix on each server file name with
''' the version recorded locally for that file. Most public routines come in pairs: the
''' EnumConnectToSite overload calls Ftp2Connect, hands the open client to the ByRef Ftp overload,
''' then calls Ftp2Disconnect. Module-wide state links the routines. FtpResult holds the status of
''' the last connect, listing or update check, and callers read it afterwards; FtpBusy marks an open
''' session; FtpUseProgressDialog and Ftp2ProgressMessage feed the percent-done handler.
''' SettingsProxyInit has to have filled SettingsProxy before Ftp2Connect runs, or no proxy is
''' applied.
''' </summary>
Module ModFtp2
    ''' <summary>
    ''' Passed to UnlockComponent on each new Chilkat.Ftp2 in Ftp2Connect; if the library rejects
    ''' it, Ftp2Connect reports the error and returns Nothing before any connection is tried.
    ''' </summary>
    Public Const Ftp2UnlockCode As String = "YOUR_CHILKAT_UNLOCK_CODE"
    Public FtpDrivers As New List(Of String)
    ''' <summary>
    ''' Overwritten by every Ftp2Connect call from its UseProgressDialog argument and read by
    ''' Ftp2_OnPercentDone to choose between FrmProgress and UpdateProgress; every Ftp2Connect call
    ''' in this module passes False.
    ''' </summary>
    Public FtpUseProgressDialog As Boolean
    ''' <summary>
    ''' Set to True once the component unlocks in Ftp2Connect and set back to False only in
    ''' Ftp2Disconnect.
    ''' </summary>
    Public FtpBusy As Boolean
    ''' <summary>
    ''' Status of the most recent operation, shared by all routines here: Ftp2Connect sets
    ''' Connecting, a failed directory change sets FolderDoesNotExist, and the update search sets
    ''' UpToDate, NeedsUpdating, NoManifest or InternetError. Callers read it after the call
    ''' returns, for example FtpVersionCheckResultDescrip.
    ''' </summary>
    Public FtpResult As EnumFtpResult
    Public SettingsProxyFile As String
    ''' <summary>
    ''' First index runs 0 to 0 and the second is bounded by the count of EnumSettingsProxy names,
    ''' so every proxy field has a slot; Ftp2Connect reads it with EnumSettingsArray.Ftp as the
    ''' first index and an EnumSettingsProxy value as the second.
    ''' </summary>
    Public SettingsProxy(,) As ModSettingsFile.StructSettings = _
        New ModSettingsFile.StructSettings(0, System.Enum.GetNames(GetType(EnumSettingsProxy)).Length) {}
    ''' <summary>
    ''' Name shown next to the percentage while a transfer runs; Ftp2Download and Ftp2Upload set it
    ''' before each file, and Ftp2_OnPercentDone passes it to UpdateProgress.
    ''' </summary>
    Private Ftp2ProgressMessage As String
    Public UserVersionCheckFiles As New List(Of Ftp2File)

    ''' <summary>
    ''' Picks the remote subfolder in Ftp2UpdatesFindGetFiles; only UpdateManager also gets the
    ''' manifest filtering in Ftp2UpdatesFind.
    ''' </summary>
    Public Enum EnumUpdateCheckFolder
        UpdateManager
        QuestionPro
        QuestionProBasic5
    End Enum

    ''' <summary>
    ''' Exists is False when the remote directory could not be entered; Files stays Nothing when no
    ''' entry was kept.
    ''' </summary>
    Public Structure Ftp2Directory
        Dim Exists As Boolean
        Dim Files() As Ftp2File
    End Structure

    ''' <summary>
    ''' Name is the exact server name and is used to build remote paths; NameEdited is the
    ''' local-facing name, with any version suffix, season/org prefix or tilde fields removed, and
    ''' is used to match manifests and build local paths. LocalFi and LocalVersion are filled only
    ''' by the update search or by the caller; Success is written per file by the transfer routines.
    ''' </summary>
    Public Structure Ftp2File
        Dim Path As String
        Dim Name, NameEdited As String
        Dim Size As Long
        Dim DateTime As DateTime
        Dim IsDirectory As Boolean
        Dim Version As Integer
        Dim LocalVersion As Integer
        Dim LocalFi As IO.FileInfo
        Dim Success As Boolean
        Dim Author As String
        Dim Questions As Integer
    End Structure

    ''' <summary>
    ''' Indexes the second dimension of SettingsProxy; a Method value above 0 turns the proxy on in
    ''' Ftp2Connect.
    ''' </summary>
    Public Enum EnumSettingsProxy
        Method
        Port
        Hostname
        Username
        Password
    End Enum

    Public Enum EnumFtpResult
        NoManifest
        Connecting
        NotConnected
        InternetError
        FolderDoesNotExist
        NeedsUpdating
        UpToDate
    End Enum

    ''' <summary>
    ''' Selects host, account folder and credentials in Ftp2Connect; only BrideRexComFtp also
    ''' honours the FtpOverride.txt file.
    ''' </summary>
    Public Enum EnumConnectToSite
        BrideRexComAnonymous
        BrideRexComFtp
        BrideRexNetFtp
        AlteViaOrgFtp
    End Enum

    ''' <summary>
    ''' Registers the five proxy fields with their defaults: Method 0, which leaves the proxy off,
    ''' port 21, and empty host, user and password. The file path is built under PathAppData.
    ''' </summary>
    Public Sub SettingsProxyInit()
        SettingsProxyFile = PathAppData & "\Proxy.dat"
        ModSettingsFile.SettingsField(ModSettingsFile.EnumSettingsArray.Ftp, SettingsProxy, EnumSettingsProxy.Method, ModSettingsFile.EnumSettingsType.Int, 0)
        ModSettingsFile.SettingsField(ModSettingsFile.EnumSettingsArray.Ftp, SettingsProxy, EnumSettingsProxy.Port, ModSettingsFile.EnumSettingsType.Int, 21)
        ModSettingsFile.SettingsField(ModSettingsFile.EnumSettingsArray.Ftp, SettingsProxy, EnumSettingsProxy.Hostname, ModSettingsFile.EnumSettingsType.Str, "")
        ModSettingsFile.SettingsField(ModSettingsFile.EnumSettingsArray.Ftp, SettingsProxy, EnumSettingsProxy.Username, ModSettingsFile.EnumSettingsType.Str, "")
        ModSettingsFile.SettingsField(ModSettingsFile.EnumSettingsArray.Ftp, SettingsProxy, EnumSettingsProxy.Password, ModSettingsFile.EnumSettingsType.Str, "")
    End Sub

    ''' <summary>
    ''' Returns the prefix only for seasons after 2020, so older seasons get an empty string, and an
    ''' empty filter turns off prefix matching in Ftp2GetDirectoryListing. Example: Season 2023, an
    ''' empty SeasonSub and OrgCodex AG give "2023_AG~".
    ''' </summary>
    Function FtpStartsWithSeasonAndOrgcode() As String
        Dim StartsWith As String = String.Empty
        If Season > 2020 Then StartsWith = Season.ToString & SeasonSub & "_" & OrgCodex.ToString & "~"
        Return StartsWith
    End Function

    ''' <summary>
    ''' Always ends with a slash; with Account "/client", Season 2023 and OrgCodex AG the result is
    ''' "/client/Trackers/2023_AG/".
    ''' </summary>
    Function FtpPathForTrackers(ByVal Ftp As Chilkat.Ftp2) As String
        Return Ftp.Account & "/Trackers/" & Season.ToString & "_" & OrgCodex.ToString & "/"
    End Function

    ''' <summary>
    ''' Works from the Result argument rather than the shared FtpResult. It sets the button image
    ''' and pushes the matching status text through UpdateMessage; InternetError and NotConnected
    ''' share one text.
    ''' </summary>
    Sub FtpVersionCheckTssbImage(ByRef Tssb As ToolStripSplitButton, ByVal Result As EnumFtpResult)
        With Tssb
            Dim Text As String = String.Empty
            Select Case Result
                Case FtpResult.NoManifest
                    .Image = My.Resources.UpdateError
                    Text = "No manifest found"
                Case FtpResult.Connecting : .Image = My.Resources.UpdateChecking : Text = "Checking for software updates..."
                Case FtpResult.FolderDoesNotExist
                    .Image = My.Resources.UpdateError
                    Text = "This version of " & ProgTitle() & " is no longer supported."
                Case FtpResult.NotConnected, FtpResult.InternetError
                    .Image = My.Resources.UpdateError
                    Text = "Connection Error"
                Case FtpResult.NeedsUpdating
                    .Image = My.Resources.UpdateOutdated
                    Text = ProgTitle() & " needs Updating (click icon for details)"
                Case FtpResult.UpToDate
                    .Image = My.Resources.UpdateOk
                    Text = ProgTitle() & " is up to date"
            End Select
            UpdateMessage(True, Text)
        End With
    End Sub

    ''' <summary>
    ''' Reads the shared FtpResult and ignores any earlier result passed elsewhere. NoManifest has
    ''' no case here, so that status shows a box with an empty message.
    ''' </summary>
    Sub FtpVersionCheckResultDescrip(ByVal GetQuestions As Boolean)
        Dim Descrip As String = String.Empty
        Dim ShowPopup As Boolean = True
        Select Case FtpResult
            Case FtpResult.Connecting : Descrip = "Connecting to the internet to see if any files need to be updated."
            Case FtpResult.NotConnected : Descrip = "This computer is not connected to the internet, or access is being blocked."
            Case FtpResult.InternetError : Descrip = "Error connecting to the internet to check file status."
            Case FtpResult.FolderDoesNotExist : Descrip = "Update information not found. This product's support period might have expired."
            Case FtpResult.NeedsUpdating : Descrip = "One or more of your files need to be updated. Close this program and run Update Manager to fix this problem."
            Case FtpResult.UpToDate
                If ShowPopup Or GetQuestions Then
                    Descrip = "No new files available for download."
                Else
                    Descrip = "All files are up to date!"
                End If
        End Select
        MessageBox.Show(Descrip, ProgTitle(), MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub


    ''' <summary>
    ''' Always connects to BrideRexComFtp. If the connection fails it sets InternetError and returns
    ''' an empty list; otherwise it runs the search on the open client and disconnects.
    ''' </summary>
    Function Ftp2UpdatesFind(ByVal Drivers As List(Of String), _
                             ByVal UpdateCheckFolder As EnumUpdateCheckFolder, _
                             ByVal StartsWithFilter As String, ByVal Pattern As String, _
                             ByVal PathTo As String, ByVal PathToUpdateables As String, _
                             ByVal UseVersions As Boolean, _
                             ByVal ReturnAll As Boolean, _
                             ByVal ShowMessages As Boolean) As List(Of Ftp2File)
        Dim Files As New List(Of Ftp2File)
        Dim Ftp As Chilkat.Ftp2 = Ftp2Connect(EnumConnectToSite.BrideRexComFtp, False, ShowMessages, False)
        If Not Ftp Is Nothing Then
            Files = Ftp2UpdatesFind(Ftp, Drivers, UpdateCheckFolder, StartsWithFilter, Pattern, PathTo, PathToUpdateables, UseVersions, ReturnAll, ShowMessages)
            Ftp2Disconnect(Ftp)
        Else
            FtpResult = FtpResult.InternetError
        End If
        Return Files
    End Function

    ''' <summary>
    ''' Lists the season folder through Ftp2UpdatesFindGetFiles. For the UpdateManager folder it
    ''' first refreshes any outdated manifests, then reads their lines to build the set of names the
    ''' user is entitled to, and keeps only the listed files whose NameEdited is in that set.
    ''' </summary>
    Function Ftp2UpdatesFind(ByRef Ftp As Chilkat.Ftp2, _
                             ByVal Drivers As List(Of String), _
                             ByVal UpdateCheckFolder As EnumUpdateCheckFolder, _
                             ByVal StartsWithFilter As String, ByVal Pattern As String, _
                             ByVal PathTo As String, ByVal PathToUpdateables As String, _
                             ByVal UseVersions As Boolean, _
                             ByVal ReturnAll As Boolean, _
                             ByVal ShowMessages As Boolean) As List(Of Ftp2File)
        Dim Files As New List(Of Ftp2File)
        Dim DriversInc As New List(Of String)

        ' With no drivers given, the org code itself is the single driver, so each manifest line
        ' still expands at least once.
        If Not Drivers Is Nothing AndAlso Drivers.Count > 0 Then _
            DriversInc.AddRange(Drivers) Else DriversInc.Add(OrgCodex.ToString)

        '------------------------Look at file(s)-----------------------------------------------
        Dim ManifestFiles As New List(Of IO.FileInfo)
        ' This call already sets FtpResult from its own comparison; the manifest pass below can
        ' overwrite it.
        Dim FilesRaw As List(Of Ftp2File) = Ftp2UpdatesFindGetFiles(Ftp, UpdateCheckFolder, StartsWithFilter, _
                                                                    Pattern, PathTo, PathToUpdateables, _
                                                                    UseVersions, ReturnAll, ShowMessages)
        If UpdateCheckFolder = EnumUpdateCheckFolder.UpdateManager Then
            For Each FileRaw In FilesRaw
                ' A manifest counts only when the matching program is installed, or when AdminMode
                ' is on. The program path comes from swapping the manifest extension for the exe
                ' extension on NameEdited, so "QuestionPro" plus the manifest extension is checked
                ' as PathProgFiles\QuestionPro plus the exe extension.
                If FileRaw.NameEdited.EndsWith(ExtWithDot(EnumExt.manifest)) Then
                    Dim ProgFi As New IO.FileInfo(PathProgFiles & "\" & FileRaw.NameEdited.Replace(ExtWithDot(EnumExt.manifest), ExtWithDot(EnumExt.exe)))
                    If AdminMode Or ProgFi.Exists Then
                        'Download any update managers that do not exist or are outdated
                        If Not FileRaw.LocalFi.Exists Or FileRaw.Version > FileRaw.LocalVersion Then
                            Ftp2Download(Ftp, FileRaw, False, False)
                            Dim Settings(0, 0) As ModSettingsFile.StructSettings
                            With Settings(0, 0)
                                .Key = FileRaw.LocalFi.Name
                                .Int = FileRaw.Version
                            End With
                            SettingsSave(ModSettingsFile.EnumSettingsArray.FileVersions, FileVersions, Settings)
                        End If
                        ' Added even when no download was needed, so an up-to-date local manifest
                        ' is still read below.
                        ManifestFiles.Add(FileRaw.LocalFi)
                    End If
                End If
            Next

            'Build a list of files to match (for games assigned, build other files to check for, and add to files list)
            Dim FileStrings As New List(Of String)
            If ManifestFiles.Count > 0 Then
                For Each ManifestFi In ManifestFiles
                    If ManifestFi.Exists Then
                        Dim Lines() As String
                        Dim SearchIn As Boolean = True
                        If SearchIn Or ManifestFi.Name.Replace("-", "").StartsWith(EnumProgId.UpdateManager.ToString) Then
                            ' Lines are split on CRLF with empty entries removed, so blank lines
                            ' never become match strings.
                            Lines = My.Computer.FileSystem.ReadAllText(ManifestFi.FullName).Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)

                            For Each Line In Lines
                                Dim Match As Boolean = False

                                'Don't match the AG games if the main question file is not there
                                Select Case OrgCodex
                                    Case EnumOrgcodex.AG
                                        Dim Ext As EnumExt = ExtFromFile(Line)
                                        Select Case Ext
                                            Case EnumExt.ques, EnumExt.qpro
                                                Dim QuestionFi As New IO.FileInfo(PathProgFiles & "\Questions AG.txt")
                                                If Not QuestionFi.Exists Then Match = True
                                        End Select
                                End Select

                                If Not Match Then
                                    ' Expands placeholders and lowercases the result, skipping
                                    ' duplicates. Example: line "*ORGCODEDRIVER*_Data.txt" with
                                    ' drivers AG and XY adds "ag_data.txt" and "xy_data.txt".
                                    Line = Line.Replace("*ORGCODE*", OrgCodex.ToString)
                                    For Each Driver In DriversInc
                                        Dim DriverLine As String = Line.Replace("*ORGCODEDRIVER*", Driver)
                                        If Not FileStrings.Contains(DriverLine.ToLower) Then FileStrings.Add(DriverLine.ToLower)
                                    Next
                                End If
                            Next
                        End If
                    End If
                Next
                FileStrings.Sort()

                ' Starts from UpToDate, and any kept file that is unversioned or older locally
                ' switches it to NeedsUpdating. Server names beginning with "~" are kept even when
                ' no manifest lists them.
                FtpResult = FtpResult.UpToDate
                For Each FileRaw In FilesRaw
                    If FileStrings.Contains(FileRaw.NameEdited.ToLower) Or FileRaw.Name.StartsWith("~") Then
                        Files.Add(FileRaw)
                        If Not UseVersions Or FileRaw.LocalVersion < FileRaw.Version Then FtpResult = FtpResult.NeedsUpdating
                    End If
                Next
            ElseIf FtpResult <> FtpResult.FolderDoesNotExist AndAlso FtpResult <> FtpResult.InternetError Then
                FtpResult = FtpResult.NoManifest
            End If
        Else
            ' Other folders skip manifest filtering; the raw list and the FtpResult set by
            ' Ftp2UpdatesFindGetFiles are returned as they are.
            Files.AddRange(FilesRaw)
        End If
        Return Files
    End Function


    ''' <summary>
    ''' Lists one season folder and pairs each server entry with its expected local file and locally
    ''' recorded version. It returns the entries that need downloading, or every candidate when
    ''' ReturnAll is set.
    ''' </summary>
    Private Function Ftp2UpdatesFindGetFiles(ByRef Ftp As Chilkat.Ftp2, _
                                             ByVal UpdateCheckFolder As EnumUpdateCheckFolder, _
                                             ByVal StartsWithFilter As String, ByVal Pattern As String, _
                                             ByVal PathTo As String, ByVal PathToUpdateables As String, _
                                             ByVal UseVersions As Boolean, _
                                             ByVal ReturnAll As Boolean, _
                                             ByVal ShowMessages As Boolean) As List(Of Ftp2File)
        Dim Files As New List(Of Ftp2File)
        Dim PathAddendum As String = String.Empty
        Select Case UpdateCheckFolder
            Case EnumUpdateCheckFolder.UpdateManager : PathAddendum = "UpdateManager/" & Season.ToString
            Case EnumUpdateCheckFolder.QuestionPro : PathAddendum = "Question-Pro" & "/" & Season.ToString
            Case EnumUpdateCheckFolder.QuestionProBasic5 : PathAddendum = "Question-Pro" & "/" & Season.ToString & "/Basic5"
        End Select
        ' SeasonSub is appended straight after the season with no separator. Example: Account
        ' "/client", UpdateManager, Season 2023 and an empty SeasonSub give
        ' "/client/UpdateManager/2023".
        Dim FtpPath As String = Ftp.Account & "/" & PathAddendum & SeasonSub
        ' An empty pattern becomes "*" so the listing matches every name.
        If Pattern = "" Then Pattern = "*"
        ' Any exception during listing or local lookups sets InternetError and returns whatever
        ' was collected before it.
        Try
            Dim Dir As Ftp2Directory = Ftp2GetDirectoryListing(Ftp, FtpPath, StartsWithFilter, Pattern, False, ShowMessages)
            If Dir.Exists Then
                Dim NeedsUpdatingCtr As Integer
                Dim Version As Integer
                If Not Dir.Files Is Nothing Then
                    For Each DirFile In Dir.Files
                        ' The case-insensitive comparison skips the update manager executable, so
                        ' it is never offered for download by this search.
                        If DirFile.Name.ToLower <> "updatemanager.exe" Then   'Doesn't need updating by itself!
                            ' Uses the same IndexOfCount test that Ftp2GetDirectoryListing uses to
                            ' decide whether a version suffix was split off the name.
                            Dim HasVersion As Boolean = (IndexOfCount(DirFile.Name, ".") > 1)

                            'Using "NameEDited for version checking (when name has been changed to accomidate local file names)
                            Dim FileName As String = DirFile.NameEdited
                            ' A leading "~" marks a file to fetch even if it is not installed
                            ' locally; the mark is dropped from the local name, so "~Notes.txt"
                            ' maps to local "Notes.txt".
                            If FileName.StartsWith("~") Then FileName = FileName.Substring(1)
                            ' Entries whose local name is empty, "." or "..", or contains path
                            ' characters are skipped, so a server name cannot redirect the local
                            ' write outside TempPath.
                            If Not Ftp2LocalNameIsPlain(FileName) Then Continue For
                            Dim TempPath As String = PathTo
                            ' Updateable files go to PathToUpdateables when that is given,
                            ' manifests go to PathAppDataManifests, and everything else goes to
                            ' PathTo.
                            If PathToUpdateables <> "" AndAlso FileIsUpdateable(DirFile.NameEdited) Then
                                TempPath = PathToUpdateables
                            Else
                                If DirFile.NameEdited.EndsWith(ExtWithDot(EnumExt.manifest)) Then TempPath = PathAppDataManifests
                            End If

                            Dim LocalFi As New IO.FileInfo(TempPath & "\" & FileName)
                            ' Unless ReturnAll or a "~" prefix applies, only files already present
                            ' locally are considered, so files the user never installed are not
                            ' offered.
                            If ReturnAll Or DirFile.Name.StartsWith("~") Or LocalFi.Exists Then  'Only download files that exist
                                Version = 0
                                ' The local version comes from settings only when versions are in
                                ' use and the name carries a suffix. A -1 from
                                ' FileGetVersionFromSettings becomes 0, so any server suffix of 1
                                ' or more counts as newer.
                                If UseVersions And HasVersion Then
                                    Version = FileGetVersionFromSettings(LocalFi.Name)
                                    If Version = -1 Then Version = 0
                                End If
                                ' DirFile is a copy of the array element, because Ftp2File is a
                                ' structure; these writes reach only the copy added to Files, not
                                ' Dir.Files.
                                With DirFile
                                    .LocalVersion = Version
                                    .LocalFi = LocalFi
                                    ' Example: local version 2 and server suffix 3 adds the file;
                                    ' 3 against 3 skips it unless versions are off or ReturnAll is
                                    ' set.
                                    If Not UseVersions Or .LocalVersion < .Version Or ReturnAll Then
                                        NeedsUpdatingCtr += 1
                                        Files.Add(DirFile)
                                    End If
                                End With
                            End If
                        End If
                    Next
                End If
                ' Any added entry counts toward NeedsUpdating, even when ReturnAll added it for a
                ' reason other than its version.
                If NeedsUpdatingCtr = 0 Then FtpResult = FtpResult.UpToDate Else FtpResult = FtpResult.NeedsUpdating
            End If
        Catch ex As Exception
            FtpResult = FtpResult.InternetError
        End Try
        Return Files
    End Function

    ''' <summary>
    ''' Does nothing unless ShowMessages is set. Errors mentioning access denied or a file in use by
    ''' another process are replaced by advice to close all programs; any other error text is shown
    ''' as it is.
    ''' </summary>
    Sub Ftp2Error(ByVal ShowMessages As Boolean, ByVal ErrorText As String)
        If ShowMessages Then
            Dim Go As Boolean = True
            If ErrorText.ToLower.Contains("access is denied") Or ErrorText.ToLower.Contains("because it is being used by another process") Then
                MessageBox.Show("You must close all programs (on all user accounts) before attempting to update with Update Manager.", ProgTitle(), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Go = False
            End If
            If Go Then MessageBox.Show(ErrorText, ProgTitle(), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    ''' <summary>
    ''' Returns a connected client in binary mode, or Nothing if the unlock, the connect or the
    ''' switch to binary fails. FtpResult is set to Connecting first, and each non-Nothing result
    ''' has to be passed to Ftp2Disconnect so the client is disposed and FtpBusy is cleared.
    ''' </summary>
    Function Ftp2Connect(ByVal FtpConnectTo As EnumConnectToSite, _
                         ByVal UseEvents As Boolean, _
                         ByVal ShowMessages As Boolean, _
                         ByVal UseProgressDialog As Boolean) As Chilkat.Ftp2
        FtpUseProgressDialog = UseProgressDialog
        FtpResult = FtpResult.Connecting
        Dim Ftp As New Chilkat.Ftp2()
        If Not Ftp.UnlockComponent(Ftp2UnlockCode) Then
            Ftp2Error(ShowMessages, Ftp.LastErrorText)
            Ftp = Nothing
            Return Ftp
        End If
        FtpBusy = True
        With Ftp
            Select Case FtpConnectTo
                Case EnumConnectToSite.BrideRexComAnonymous
                    .Hostname = "ftp.vendor-one.example"
                    .Username = "anonymous@vendor-one.example"
                    .Password = "password"
                    .Account = ""
                Case EnumConnectToSite.BrideRexComFtp
                    .Hostname = "ftp.vendor-one.example"
                    .Username = "YOUR_FTP_USERNAME"
                    .Password = "YOUR_FTP_PASSWORD"
                    .Account = "/client"

                    'Look for FTP override file (FtpOverride.txt) that am user can create and put in My Documents
                    'File contents:
                    'server:<hostname>
                    'prefix:<account folder>
                    'username:<username>
                    'password:<password>
                    Dim FtpOverrideFi As New IO.FileInfo(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\FtpOverride.txt")
                    If FtpOverrideFi.Exists Then
                        ' Each non-blank line is split on ":" and only the first two parts are
                        ' used, so "password:a:b" sets "a". Keys are matched case-sensitively, and
                        ' unknown keys are ignored.
                        Dim Lines() As String = My.Computer.FileSystem.ReadAllText(FtpOverrideFi.FullName).Split(New String() {vbCrLf}, StringSplitOptions.None)
                        For Each Line In Lines
                            Line = Line.Trim
                            Dim Values() As String = Line.Split(":")
                            Dim Code As String = Values(0).Trim
                            Dim Value As String = String.Empty
                            If Values.Length > 1 Then Value = Values(1).Trim
                            If Code <> "" Then
                                Select Case Values(0)
                                    Case "server" : .Hostname = Value
                                    Case "prefix" : .Account = Value
                                    Case "username" : .Username = Value
                                    Case "password" : .Password = Value
                                End Select
                            End If
                        Next
                    End If
                Case EnumConnectToSite.BrideRexNetFtp
                    .Hostname = "ftp.vendor-two.example"
                    .Username = "YOUR_FTP_USERNAME_2"
                    .Password = "YOUR_FTP_PASSWORD_2"
                    .Account = "/ftp"
                Case EnumConnectToSite.AlteViaOrgFtp
                    .Hostname = "www.league.example"
                    .Username = "YOUR_FTP_USERNAME_3"
                    .Password = "YOUR_FTP_PASSWORD"
                    .Account = "/ftp"
            End Select
            ' Only port, host, user and password are passed to the client; Method serves only as
            ' the on/off switch.
            If Not SettingsProxy Is Nothing AndAlso SettingsProxy(ModSettingsFile.EnumSettingsArray.Ftp, EnumSettingsProxy.Method).Int > 0 Then
                .ProxyPort = SettingsProxy(ModSettingsFile.EnumSettingsArray.Ftp, EnumSettingsProxy.Port).Int
                .ProxyHostname = SettingsProxy(ModSettingsFile.EnumSettingsArray.Ftp, EnumSettingsProxy.Hostname).Str
                .ProxyUsername = SettingsProxy(ModSettingsFile.EnumSettingsArray.Ftp, EnumSettingsProxy.Username).Str
                .ProxyPassword = SettingsProxy(ModSettingsFile.EnumSettingsArray.Ftp, EnumSettingsProxy.Password).Str
            End If
            ' Percent-done events fire only when UseEvents is true; the download wrappers pass
            ' ShowProgress here.
            .EnableEvents = UseEvents

            'PASV mode is required for most firewalls, etc.
            .Passive = True

            ' Makes Chilkat fetch each file size before a transfer so percent-done values can be
            ' computed.
            .AutoGetSizeForProgress = True
            Dim Success As Boolean = .Connect()
            If Not Success Then
                ' The last error text is written to ftpError.txt under the current working
                ' directory before the client is dropped.
                .SaveLastError("ftpError.txt")
                Ftp = Nothing
            Else
                ' Binary type keeps transferred files byte-for-byte, with no line-ending
                ' conversion.
                Success = .SetTypeBinary()
                If Not Success Then
                    Ftp = Nothing
                End If
            End If
        End With
        Return Ftp
    End Function

    ''' <summary>
    ''' Needs a non-Nothing client from Ftp2Connect; after this call the client is disposed and must
    ''' not be reused.
    ''' </summary>
    Sub Ftp2Disconnect(ByRef Ftp As Chilkat.Ftp2)
        Ftp.Disconnect()
        Ftp.Dispose()
        FtpBusy = False
    End Sub

    Function Ftp2ChangeDirectory(ByRef Ftp As Chilkat.Ftp2, ByVal Directory As String, ByVal ShowMessages As Boolean) As Boolean
        Dim Success As Boolean = Ftp.ChangeRemoteDir(Directory)
        If Not Success Then Ftp2Error(ShowMessages, Ftp.LastErrorText)
        Return Success
    End Function

    Function Ftp2CreateDirectory(ByRef Ftp As Chilkat.Ftp2, ByVal Directory As String, ByVal ShowMessages As Boolean) As Boolean
        Dim Success As Boolean = Ftp.CreateRemoteDir(Directory)
        If Not Success Then Ftp2Error(ShowMessages, Ftp.LastErrorText)
        Return Success
    End Function

    ''' <summary>
    ''' A failed connection sets NotConnected here, whereas Ftp2UpdatesFind sets InternetError for
    ''' the same failure.
    ''' </summary>
    Function Ftp2GetDirectoryListing(ByVal FtpConnectTo As EnumConnectToSite, ByVal Directory As String, ByVal StartsWithFilter As String, ByVal Pattern As String, ByVal IncludeSubDirectories As Boolean, ByVal ShowMessages As Boolean) As Ftp2Directory
        Dim Dir As New Ftp2Directory
        Dim Ftp As Chilkat.Ftp2 = Ftp2Connect(FtpConnectTo, False, ShowMessages, False)
        If Not Ftp Is Nothing Then
            Dir = Ftp2GetDirectoryListing(Ftp, Directory, StartsWithFilter, Pattern, IncludeSubDirectories, ShowMessages)
            Ftp2Disconnect(Ftp)
        Else
            FtpResult = FtpResult.NotConnected
        End If
        Return Dir
    End Function

    Function Ftp2GetDirectoryListing(ByRef Ftp As Chilkat.Ftp2, ByVal Directory As String, ByVal StartsWithFilter As String, ByVal Pattern As String, ByVal IncludeSubDirectories As Boolean, ByVal ShowMessages As Boolean) As Ftp2Directory
        '------------NOTE: FtpResult is set to "Folder Does Not Exist" whenever the command cannot change to the folder....
        '......because it usually means the whole operation was denied.
        Dim Dir As New Ftp2Directory
        Dim Success As Boolean = Ftp.ChangeRemoteDir(Directory)
        If Not Success Then
            Ftp2Error(ShowMessages, Ftp.LastErrorText)
            FtpResult = FtpResult.FolderDoesNotExist
            Dir.Exists = False
        Else
            Dim Index As Integer
            Dir.Exists = True

            ' Builds the server-side pattern from the prefix plus the pattern, with "**" collapsed
            ' by StringReplaceAll; prefix "2023_AG~" and pattern "*.txt" become "2023_AG~*.txt".
            Dim ListPattern As String = StartsWithFilter
            If StartsWithFilter <> "" Then ListPattern &= "*"
            ListPattern &= Pattern
            ListPattern = StringReplaceAll(ListPattern, "**", "*")

            Ftp.ListPattern = ListPattern

            ' A negative count means the listing failed; Dir then stays Exists = True with Files
            ' left Nothing.
            Dim NumFilesAndDirs As Long = Ftp.NumFilesAndDirs
            If NumFilesAndDirs < 0 Then
            Else
                Dim N As Long
                For N = 0 To NumFilesAndDirs - 1
                    Dim Name As String = Ftp.GetFilename(N)

                    ' The prefix is checked again on the client side, case-sensitively, after the
                    ' server has applied its pattern.
                    If StartsWithFilter = "" Or Name.StartsWith(StartsWithFilter) Then
                        Dim IsDirectory As Boolean = Ftp.GetIsDirectory(N)
                        Dim NameNoExt As String = String.Empty
                        Dim NameExt As String = String.Empty
                        If IsDirectory Then
                            NameNoExt = Name
                        Else
                            ' A name with no dot keeps its whole text as NameNoExt and an empty
                            ' NameExt; for "Data.txt.4" the split gives "Data.txt" and ".4".
                            Dim LastDot As Integer = Name.LastIndexOf(".")
                            If LastDot < 0 Then LastDot = Name.Length
                            NameNoExt = Name.Substring(0, LastDot)
                            NameExt = Name.Substring(LastDot)
                        End If

                        Dim Version As Integer = 0
                        Dim NameEdited As String = Name 'used only for version check (when files have to be redirected, first name part changed)
                        ' When IndexOfCount(Name, ".") exceeds 1, the text after the last dot is
                        ' read with Val as the version and dropped from NameEdited. With that test
                        ' passing, "Data.txt.4" gives Version 4 and NameEdited "Data.txt"; a
                        ' non-numeric suffix gives 0.
                        If IndexOfCount(Name, ".") > 1 Then
                            Dim LastDot As Integer = Name.LastIndexOf(".")
                            Version = Val(Name.Substring(LastDot + 1))
                            NameEdited = Name.Substring(0, LastDot)
                        End If

                        Dim Author As String = String.Empty
                        Dim Questions As Integer = -1
                        ' For org AG, NameNoExt is split on "~": field 0 is ignored, field 1 is
                        ' the author, field 2 is a numeric question count, and field 3 plus
                        ' NameExt becomes NameEdited. Example: "2023_AG~Smith~25~Quiz.qpro" gives
                        ' Smith, 25 and "Quiz.qpro". Other orgs keep the name unchanged in this
                        ' branch.
                        If IndexOfCount(Name, "~") > 1 Then
                            Select Case OrgCodex
                                Case EnumOrgcodex.AG
                                    Dim Values() As String = NameNoExt.Split("~")
                                    For X As Integer = 0 To Values.Length - 1
                                        Select Case X
                                            Case 0 'FILLER!
                                            Case 1 : Author = Values(1)
                                            Case 2 : If IsNumeric(Values(2)) Then Questions = Val(Values(2))
                                            Case 3 : NameEdited = Values(3) & NameExt
                                        End Select
                                    Next
                            End Select
                        Else
                            ' Names without the tilde fields lose the prefix, so
                            ' "2023_AG~Report.txt" becomes "Report.txt".
                            If StartsWithFilter <> "" Then NameEdited = NameEdited.Substring(StartsWithFilter.Length)
                        End If

                        ' Directories are kept only when IncludeSubDirectories is set. Index
                        ' counts kept entries rather than N, and the array grows by one for each
                        ' kept entry.
                        If IncludeSubDirectories Or Not IsDirectory Then
                            ReDim Preserve Dir.Files(Index)
                            With Dir.Files(Index)
                                .Path = Directory
                                .Name = Name
                                .Size = Ftp.GetSize(N)
                                .IsDirectory = IsDirectory
                                ' This timestamp is copied onto the local file after a successful
                                ' download.
                                .DateTime = Ftp.GetLastModifiedTime(N)
                                .Version = Version
                                .NameEdited = NameEdited
                                .Author = Author
                                .Questions = Questions
                                Index += 1
                            End With
                        End If
                    End If
                Next
            End If
        End If
        Return Dir
    End Function


    ''' <summary>
    ''' Returns False when the connection fails, which is the same as the file not being found.
    ''' </summary>
    Function Ftp2FileExists(ByVal FtpConnectTo As EnumConnectToSite, ByVal Path As String, ByVal Pattern As String, _
                            ByVal ShowMessages As Boolean) As Boolean
        Dim FileFound As Boolean
        Dim Ftp As Chilkat.Ftp2 = Ftp2Connect(FtpConnectTo, False, ShowMessages, False)
        If Not Ftp Is Nothing Then
            FileFound = Ftp2FileExists(Ftp, Path, Pattern, ShowMessages)
            Ftp2Disconnect(Ftp)
        End If
        Return FileFound
    End Function

    ''' <summary>
    ''' True only when exactly one entry matches the pattern; no match, or several, gives False.
    ''' </summary>
    Function Ftp2FileExists(ByRef Ftp As Chilkat.Ftp2, ByVal Path As String, ByVal Pattern As String, _
                            ByVal ShowMessages As Boolean) As Boolean
        Dim FileFound As Boolean
        Dim Dir As Ftp2Directory = Ftp2GetDirectoryListing(Ftp, Path, "", Pattern, False, ShowMessages)
        If Dir.Exists Then
            If Not Dir.Files Is Nothing AndAlso Dir.Files.Length = 1 Then FileFound = True
        End If
        Return FileFound
    End Function


    ''' <summary>
    ''' Returns False when the connection fails.
    ''' </summary>
    Function Ftp2Delete(ByVal FtpConnectTo As EnumConnectToSite, ByVal Files() As Ftp2File, _
                        ByVal ShowMessages As Boolean) As Boolean
        Dim Success As Boolean
        Dim Ftp As Chilkat.Ftp2 = Ftp2Connect(FtpConnectTo, False, ShowMessages, False)
        If Not Ftp Is Nothing Then
            Success = Ftp2Delete(Ftp, Files, ShowMessages)
            Ftp2Disconnect(Ftp)
        End If
        Return Success
    End Function

    ''' <summary>
    ''' Deletes each entry at Path/Name and carries on after a failure; the overall result is False
    ''' if any delete failed. Per-file results are written into the caller's array, because an array
    ''' passed ByVal is still the same array object.
    ''' </summary>
    Function Ftp2Delete(ByRef Ftp As Chilkat.Ftp2, ByVal Files() As Ftp2File, ByVal ShowMessages As Boolean) As Boolean
        Dim Success As Boolean = True
        If Not Files Is Nothing Then
            Dim PrevRemoteDir As String = String.Empty
            For I As Integer = 0 To Files.Length - 1
                If Files(I).Path <> PrevRemoteDir Then
                    Ftp.ChangeRemoteDir(Files(I).Path)
                    PrevRemoteDir = Files(I).Path
                End If
                Files(I).Success = Ftp.DeleteRemoteFile(Files(I).Path & "/" & Files(I).Name)
                If Not Files(I).Success Then
                    Ftp2Error(ShowMessages, Ftp.LastErrorText)
                    Success = False
                End If
            Next
        End If
        Return Success
    End Function


    Function Ftp2DeleteMatching(ByVal FtpConnectTo As EnumConnectToSite, _
                                ByVal Path As String, ByVal Pattern As String, _
                                ByVal ShowMessages As Boolean) As Boolean
        Dim Success As Boolean
        Dim Ftp As Chilkat.Ftp2 = Ftp2Connect(FtpConnectTo, False, ShowMessages, False)
        If Not Ftp Is Nothing Then
            Success = Ftp2DeleteMatching(Ftp, Path, Pattern, ShowMessages)
            Ftp2Disconnect(Ftp)
        End If
        Return Success
    End Function

    ''' <summary>
    ''' Succeeds only when at least one file was deleted, so an empty match returns False just like
    ''' a failed directory change.
    ''' </summary>
    Function Ftp2DeleteMatching(ByRef Ftp As Chilkat.Ftp2, ByVal Path As String, ByVal Pattern As String, _
                                ByVal ShowMessages As Boolean) As Boolean
        Dim Success As Boolean
        Dim DirChanged As Boolean = Ftp.ChangeRemoteDir(Path)
        If Not DirChanged Then
            Ftp2Error(ShowMessages, Ftp.LastErrorText)
        Else
            Dim TotalNumDeleted As Long = Ftp.DeleteMatching(Pattern)
            If TotalNumDeleted > 0 Then Success = True
        End If
        Return Success
    End Function

    ''' <summary>
    ''' Wraps the structure in a new one-element array that holds a copy, so the Success flag set by
    ''' the transfer is not written back to File.
    ''' </summary>
    Function Ftp2Download(ByRef Ftp As Chilkat.Ftp2, _
                          ByRef File As Ftp2File, _
                          ByVal ShowProgress As Boolean, _
                          ByVal ShowMessages As Boolean) As Boolean
        Dim Files As Ftp2File() = {File}
        Return Ftp2Download(Ftp, Files, ShowProgress, ShowMessages)
    End Function

    ''' <summary>
    ''' Events are enabled on the new connection only when ShowProgress is set, which is what drives
    ''' the progress display.
    ''' </summary>
    Function Ftp2Download(ByVal FtpConnectTo As EnumConnectToSite, _
                          ByRef Files() As Ftp2File, _
                          ByVal ShowProgress As Boolean, _
                          ByVal ShowMessages As Boolean) As Boolean
        Dim Success As Boolean
        Dim Ftp As Chilkat.Ftp2 = Ftp2Connect(FtpConnectTo, ShowProgress, ShowMessages, False)
        If Not Ftp Is Nothing Then
            Success = Ftp2Download(Ftp, Files, ShowProgress, ShowMessages)
            Ftp2Disconnect(Ftp)
        End If
        Return Success
    End Function

    ''' <summary>
    ''' For each file it switches to the remote directory when the directory changes, deletes any
    ''' existing local copy, downloads from Path/Name to LocalFi, and on success stamps the server
    ''' time onto the local file. A failed transfer therefore leaves no local copy. The loop stops
    ''' early if ProgressCanceled is set.
    ''' </summary>
    Function Ftp2Download(ByRef Ftp As Chilkat.Ftp2, _
                          ByRef Files() As Ftp2File, _
                          ByVal ShowProgress As Boolean, _
                          ByVal ShowMessages As Boolean) As Boolean
        Dim Success As Boolean = True
        Dim Ctr As Integer
        If Not Files Is Nothing Then
            AddHandler Ftp.OnFtpPercentDone, AddressOf Ftp2_OnPercentDone
            UpdateMessage(ShowProgress, EnumMessage.Downloading)
            Dim PrevRemoteDir As String = String.Empty
            For I As Integer = 0 To Files.Length - 1
                If Files(I).Path <> PrevRemoteDir Then
                    Ftp.ChangeRemoteDir(Files(I).Path)
                    PrevRemoteDir = Files(I).Path
                End If
                ' LocalFi must be set on every entry, because it supplies both the progress label
                ' and the download target.
                Ftp2ProgressMessage = Files(I).LocalFi.Name
                If Files(I).LocalFi.Exists Then Files(I).LocalFi.Delete()
                Files(I).Success = Ftp.GetFile(Files(I).Path & "/" & Files(I).Name, Files(I).LocalFi.FullName)
                If Not Files(I).Success Then
                    Ftp2Error(ShowMessages, Ftp.LastErrorText)
                    Success = False
                Else
                    Ctr += 1
                    If Files(I).DateTime <> Nothing Then Files(I).LocalFi.LastWriteTime = Files(I).DateTime
                End If
                ' Lets the UI process events so a cancel click can set ProgressCanceled before the
                ' next file.
                Application.DoEvents()
                If ProgressCanceled Then Exit For
            Next
            UpdateMessage(ShowProgress, EnumMessage.None)
            UpdateProgress(ShowProgress, 0, 0, "")
            If ShowMessages Then MessageBox.Show(Ctr.ToString & " files downloaded.", ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        Return Success
    End Function

    ''' <summary>
    ''' Lists the remote folder, downloads each entry with a plain NameEdited into LocalDir under
    ''' that name, and deletes the files from the server only when every download succeeded. In that
    ''' case Files receives the entries; on any failure Files is left as it was and nothing is
    ''' deleted. The delete step always shows its errors.
    ''' </summary>
    Function Ftp2DownloadByPattern(ByVal FtpConnectTo As EnumConnectToSite, ByVal RemoteDir As String, ByVal StartsWithFilter As String, ByVal Pattern As String, ByVal LocalDir As String, _
                                   ByVal ShowProgress As Boolean, ByVal ShowMessage As Boolean, _
                                   ByRef Files() As Ftp2File) As Boolean
        Dim Success As Boolean
        Dim Ftp As Chilkat.Ftp2 = Ftp2Connect(FtpConnectTo, ShowProgress, ShowMessage, False)
        If Not Ftp Is Nothing Then
            Dim FtpPath As String = Ftp.Account & "/" & RemoteDir
            Dim Dir As Ftp2Directory = Ftp2GetDirectoryListing(Ftp, FtpPath, StartsWithFilter, Pattern, False, ShowMessage)
            If Not Dir.Files Is Nothing AndAlso Dir.Files.Length > 0 Then
                Dim Kept As New List(Of Ftp2File)
                For I As Integer = 0 To Dir.Files.Length - 1
                    If Ftp2LocalNameIsPlain(Dir.Files(I).NameEdited) Then
                        Dir.Files(I).LocalFi = New IO.FileInfo(LocalDir & "\" & Dir.Files(I).NameEdited)
                        Kept.Add(Dir.Files(I))
                    End If
                Next
                Dir.Files = Kept.ToArray()
                If Dir.Files.Length > 0 Then
                    Success = Ftp2Download(Ftp, Dir.Files, ShowProgress, ShowMessage)
                    If Success Then
                        Files = Dir.Files
                        Ftp2Delete(Ftp, Dir.Files, True)
                    End If
                End If
            End If
            Ftp2Disconnect(Ftp)
        End If
        Return Success
    End Function


    ''' <summary>
    ''' Example: "report.txt" passes, while "..", "a\b" and "a/b" fail, because both slashes are
    ''' invalid file-name characters on Windows. The final GetFileName check rejects any remaining
    ''' path form.
    ''' </summary>
    Private Function Ftp2LocalNameIsPlain(ByVal Name As String) As Boolean
        If String.IsNullOrEmpty(Name) OrElse Name = "." OrElse Name = ".." Then Return False
        If Name.IndexOfAny(IO.Path.GetInvalidFileNameChars()) >= 0 Then Return False
        Return IO.Path.GetFileName(Name) = Name
    End Function

    Function Ftp2Upload(ByVal FtpConnectTo As EnumConnectToSite, _
                         ByRef Files() As Ftp2File, _
                         ByVal ShowProgress As Boolean, _
                         ByVal ShowMessages As Boolean) As Boolean
        Dim Success As Boolean
        Dim Ftp As Chilkat.Ftp2 = Ftp2Connect(FtpConnectTo, ShowProgress, ShowMessages, False)
        If Not Ftp Is Nothing Then
            Success = Ftp2Upload(Ftp, Files, ShowProgress, ShowMessages)
            Ftp2Disconnect(Ftp)
        End If
        Return Success
    End Function

    ''' <summary>
    ''' Uploads each LocalFi to Path/Name and keeps going after a failed file; the result is False
    ''' if any upload failed. The progress handler is attached only when ShowProgress is set, and
    ''' file names are shown only when ShowMessages is set. The cancel flag is checked only after a
    ''' successful upload.
    ''' </summary>
    Function Ftp2Upload(ByRef Ftp As Chilkat.Ftp2, _
                          ByRef Files() As Ftp2File, _
                          ByVal ShowProgress As Boolean, _
                          ByVal ShowMessages As Boolean) As Boolean
        Dim Success As Boolean = True
        If Not Files Is Nothing Then
            If ShowProgress Then AddHandler Ftp.OnFtpPercentDone, AddressOf Ftp2_OnPercentDone
            UpdateMessage(ShowProgress, EnumMessage.Uploading)
            Dim PrevRemoteDir As String = String.Empty
            For I As Integer = 0 To Files.Length - 1
                If Files(I).Path <> PrevRemoteDir Then
                    Ftp.ChangeRemoteDir(Files(I).Path)
                    PrevRemoteDir = Files(I).Path
                End If
                If ShowMessages Then Ftp2ProgressMessage = Files(I).Name Else Ftp2ProgressMessage = ""
                Files(I).Success = Ftp.PutFile(Files(I).LocalFi.FullName, Files(I).Path & "/" & Files(I).Name)
                If Not Files(I).Success Then
                    Ftp2Error(ShowMessages, Ftp.LastErrorText)
                    Success = False
                Else
                    Application.DoEvents()
                    If ProgressCanceled Then Exit For
                End If
            Next
            UpdateMessage(ShowProgress, EnumMessage.None)
            UpdateProgress(ShowProgress, 0, 0, "")
        End If
        Return Success
    End Function

    ''' <summary>
    ''' Sends the percentage either to the FrmProgress bar, fixed to a 1 to 100 range, or to
    ''' UpdateProgress with the current file name, depending on how the last Ftp2Connect was called.
    ''' </summary>
    Private Sub Ftp2_OnPercentDone(ByVal sender As Object, ByVal args As Chilkat.FtpPercentDoneEventArgs)
        If FtpUseProgressDialog Then
            With FrmProgress
                .ProgressBar1.Style = ProgressBarStyle.Blocks
                .ProgressBar1.Minimum = 1
                .ProgressBar1.Maximum = 100
                .ProgressBar1.Value = args.PercentDone
                .Refresh()
            End With
        Else
            UpdateProgress(True, args.PercentDone, 100, Ftp2ProgressMessage)
        End If
    End Sub


    ''' <summary>
    ''' Opens its own connection to AlteViaOrgFtp and uses the passed client only for its Account
    ''' value. The lock file is looked up at Account/Score-Master/Season_OrgCodex; if it is found
    ''' the user is told posting is locked and False is returned. A failed connection counts as not
    ''' found, so the result is True.
    ''' </summary>
    Function FtpUnlocked(ByRef Ftp As Chilkat.Ftp2)
        Dim Unlocked As Boolean
        If Ftp2FileExists(EnumConnectToSite.AlteViaOrgFtp, Ftp.Account & "/Score-Master/" & Season.ToString & "_" & OrgCodex.ToString, "Locked.txt", False) Then
            UpdateMessage(True, "Error posting.")
            MessageBox.Show("LOCKED: This program is no longer able to post data.", ProgTitle(), MessageBoxButtons.OK, MessageBoxIcon.Stop)
        Else
            Unlocked = True
        End If
        Return Unlocked
    End Function


    ''' <summary>
    ''' Uploads one local file under a fixed remote name, first deleting what it replaces. RemoteDir
    ''' is appended to Account with no separator, so it has to start with "/". The connection always
    ''' has events and error messages on, whatever ShowMessage says.
    ''' </summary>
    Function FtpSend(ByVal Frm As Form, _
                     ByVal FtpConnectTo As EnumConnectToSite, _
                     ByVal LocalFile As String, _
                     ByVal RemoteDir As String, _
                     ByVal RemoteFile As String, _
                     ByVal VersionFlag As Boolean, ByVal ShowMessage As Boolean) As Boolean
        If ShowMessage Then
            UpdateCursor(True, Cursors.WaitCursor)
            With FrmProgress
                .PublicMessage = EnumMessage.Uploading
                .Owner = Frm
                .Show()
                .Refresh()
            End With
        End If

        Dim Success As Boolean
        Dim Ftp As Chilkat.Ftp2 = Ftp2Connect(FtpConnectTo, True, True, False)
        If Not Ftp Is Nothing Then
            Dim FtpRemotePath As String = Ftp.Account & RemoteDir
            Dim Dir As Ftp2Directory = Ftp2GetDirectoryListing(Ftp, FtpRemotePath, "", RemoteFile & "*", False, ShowMessage)
            If Dir.Exists Then
                Dim Version As Integer
                If Not Dir.Files Is Nothing Then
                    ' With VersionFlag set, every entry whose name starts with RemoteFile
                    ' (case-insensitive) is deleted, and the Version of the last one seen is kept.
                    ' Without it, only an exact case-insensitive name match is deleted.
                    For Each DirFile In Dir.Files
                        If VersionFlag Then
                            If DirFile.Name.ToLower.StartsWith(RemoteFile.ToLower) Then
                                Version = DirFile.Version
                                Ftp2DeleteMatching(Ftp, DirFile.Path, DirFile.Name, True)
                            End If
                        Else
                            If DirFile.Name.ToLower = RemoteFile.ToLower Then
                                Ftp2DeleteMatching(Ftp, Ftp.Account & RemoteDir, DirFile.Name, True)
                            End If
                        End If
                    Next
                End If
                ' Example: if the server held "Scores.csv.4", the new upload is "Scores.csv.5";
                ' with no earlier copy it is "Scores.csv.1".
                If VersionFlag Then RemoteFile &= "." & (Version + 1).ToString

                Dim Files(0) As Ftp2File
                With Files(0)
                    .Path = Ftp.Account & RemoteDir
                    .Name = RemoteFile
                    .LocalFi = New IO.FileInfo(LocalFile)
                End With

                ' Always uploads with progress and error messages on, whatever ShowMessage says.
                Success = Ftp2Upload(Ftp, Files, True, True)

                If ShowMessage Then
                    If Success Then
                        MessageBox.Show("File posted successfully — Thank You!", ProgTitle(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        MessageBox.Show("ERROR: File NOT posted.", ProgTitle(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                End If
            End If
            Ftp2Disconnect(Ftp)
        End If
        If ShowMessage Then
            ' Closes the progress form only when it was shown at the top of this function.
            FrmProgress.Dispose()
            UpdateCursor(True, Cursors.Default)
        End If
        Return Success
    End Function

    ''' <summary>
    ''' For EnumSortOrder.Chrono, entries compare by Name using String.CompareTo; every other sort
    ''' order returns 0, so all entries compare as equal. It is a non-generic IComparer, so each
    ''' argument is cast back to Ftp2File.
    ''' </summary>
    Friend Class IComparerSortFtp2File
        Implements IComparer
        Private SortOrder As EnumSortOrder
        Sub New(ByVal InSortOrder As EnumSortOrder)
            SortOrder = InSortOrder
        End Sub
        Private Function IComparerCompare(ByVal InX As Object, ByVal InY As Object) As Integer Implements IComparer.Compare
            Dim X As Ftp2File = CType(InX, Ftp2File)
            Dim Y As Ftp2File = CType(InY, Ftp2File)
            Select Case SortOrder
                Case EnumSortOrder.Chrono : Return X.Name.CompareTo(Y.Name)
            End Select
            Return 0
        End Function
    End Class
End Module
