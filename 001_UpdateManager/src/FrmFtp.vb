''' <summary>
''' Lists the update files found on the FTP site, lets the user pick which to download, and
''' downloads them. The caller sets the Public fields before the form loads. Load builds the
''' columns, reads existing tracker file names, adds one row per found file, and pre-checks the rows
''' that are missing locally or have an older version. Zero-width columns keep the remote name,
''' path, date and raw version, so the OK handler can rebuild the download records from the rows
''' alone. After downloading, it uploads tracker markers for the successful files and records their
''' new versions.
''' </summary>
Friend Class FrmFtp
    Public PublicStartsWithFilter As String
    Public PublicText As String

    ''' <summary>
    ''' When set, Load adds the three version columns, a higher remote version also pre-checks a
    ''' row, and the OK handler writes successful versions to the versions settings file.
    ''' </summary>
    Public PublicUseVersions As Boolean
    Public PublicGetQuestions As Boolean
    Public PublicShowAll As Boolean
    Public PublicFolder As ModFtp2.EnumUpdateCheckFolder
    Public PublicPathTo As String
    Public PublicPathToUpdateables As String
    Public PublicPattern As String
    ''' <summary>
    ''' Filled by the OK handler with the remote name of every row it submits, before the download
    ''' result is known.
    ''' </summary>
    Public PublicDownloadedFiles As New List(Of String)

    ''' <summary>
    ''' Load reads tracker files matching this prefix followed by "~"; an empty value turns off both
    ''' tracker reading and tracker writing.
    ''' </summary>
    Public PublicTrackerPatternPrefix As String
    ''' <summary>
    ''' Used when naming the tracker files uploaded after a download, as this prefix, "~" and the
    ''' remote file name.
    ''' </summary>
    Public PublicTrackerSavePrefix As String

    Private Sub FrmFtp_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        FrmInit(Me, My.Resources.Download_16, PublicText, PanBar, New Button() {ButExOk, ButExCancel})
        LsvExFile.SmallImageList = FrmBitmaps.Iml16x16

        ' The columns with width 0 are hidden but still carry the remote name, path and date time
        ' that ButExOk_Click reads back from each row.
        LsvColAdd(LsvExFile, "Checkbox", "", IndexColWidthCheckbox, HorizontalAlignment.Left, -1, False)
        LsvColAdd(LsvExFile, "FileLocalFilename", "File", 0, HorizontalAlignment.Left, -1, False)
        LsvColAdd(LsvExFile, "FileRemoteFilename", "", 0, HorizontalAlignment.Left, -1, False)
        LsvColAdd(LsvExFile, "FileRemotePath", "", 0, HorizontalAlignment.Left, -1, False)
        LsvColAdd(LsvExFile, "FileRemoteDateTime", "", 0, HorizontalAlignment.Left, -1, False)
        Select Case ProgId
            Case EnumProgId.QuizPro, EnumProgId.QuestionPro
                Select Case OrgCodex
                    Case EnumOrgcodex.SOLVEDEX, EnumOrgcodex.SYSAFEN, EnumOrgcodex.TORTARIA, EnumOrgcodex.ZALDANIA
                    Case EnumOrgcodex.FENVAZO, EnumOrgcodex.ELROREN
                    Case EnumOrgcodex.MILEDEX
                        LsvColAdd(LsvExFile, "Ques", "Ques", 50, HorizontalAlignment.Left, -1, False)
                    Case Else
                        LsvColAdd(LsvExFile, "Author", "Author", 100, HorizontalAlignment.Left, -1, False)
                        LsvColAdd(LsvExFile, "Ques", "Ques", 50, HorizontalAlignment.Left, -1, False)
                End Select
        End Select
        LsvColAdd(LsvExFile, "Size", "Size", 60, HorizontalAlignment.Right, -1, False)
        If PublicUseVersions Then
            LsvColAdd(LsvExFile, "VersionRemote", "New Version", 80, HorizontalAlignment.Left, -1, False)
            LsvColAdd(LsvExFile, "VersionRemoteNbr", "", 0, HorizontalAlignment.Left, -1, False)
            LsvColAdd(LsvExFile, "VersionLocal", "Your Version", 80, HorizontalAlignment.Left, -1, False)
        End If
        ' The Error column's text blocks checking; any non-empty value makes the row
        ' undownloadable, both here and in ItemChecked.
        LsvColAdd(LsvExFile, "Error", "", 175, HorizontalAlignment.Left, -1, True)

        LsvColWidth(LsvExFile, "FileLocalFilename", True)
        LsvExFile.Initialized = True '--- pick up group changes for col add
        LsvGroupsAddExt(LsvExFile, Nothing)

        ' The form is shown and painted before connecting, so it stays visible while the FTP
        ' listing runs.
        Me.Show()
        Me.Refresh()

        Dim Ftp As Chilkat.Ftp2 = ModFtp2.Ftp2Connect(ModFtp2.EnumConnectToSite.BrideRexComFtp, False, True, False)
        If Not Ftp Is Nothing Then
            Dim TrackedLevels As New List(Of String)
            If PublicTrackerPatternPrefix <> "" Then
                Dim FtpDirTrackers As ModFtp2.Ftp2Directory = ModFtp2.Ftp2GetDirectoryListing(Ftp, ModFtp2.FtpPathForTrackers(Ftp), "", PublicTrackerPatternPrefix & "~*", False, True)
                If FtpDirTrackers.Exists And Not FtpDirTrackers.Files Is Nothing AndAlso FtpDirTrackers.Files.Length > 0 Then
                    For Each Ftp2File As ModFtp2.Ftp2File In FtpDirTrackers.Files
                        ' The part after the last "~" is taken as the level key, so a name like
                        ' "A~B~c" yields "c"; keys are lowercased to match NameEdited.ToLower
                        ' below.
                        Dim FileToks() As String = Ftp2File.Name.Split("~"c)
                        TrackedLevels.Add(FileToks(FileToks.Length - 1).ToLower)
                    Next
                End If
            End If

            Dim ListFiles As List(Of ModFtp2.Ftp2File) = ModFtp2.Ftp2UpdatesFind(Ftp, ModFtp2.FtpDrivers, PublicFolder, PublicStartsWithFilter, PublicPattern, PublicPathTo, PublicPathToUpdateables, PublicUseVersions, PublicShowAll, True)
            For Each ListFile As ModFtp2.Ftp2File In ListFiles
                Dim LsvItem As ListViewItem = LsvItemAdd(LsvExFile, False, "")
                For Each LsvCol As ColumnHeader In LsvExFile.Columns
                    Dim SubText As String = ""
                    Dim SubColor As String = ""
                    Select Case LsvCol.Name
                        Case "FileLocalFilename" : SubText = ListFile.LocalFi.Name
                        Case "FileRemoteFilename" : SubText = ListFile.Name
                        Case "FileRemotePath" : SubText = ListFile.Path
                        Case "FileRemoteDateTime" : SubText = ListFile.DateTime
                        Case "Author" : SubText = ListFile.Author
                        ' A count of -1 is shown as "???".
                        Case "Ques" : SubText = If(ListFile.Questions = -1, "???", ListFile.Questions.ToString)
                        ' The format groups thousands, so 1234567 shows as "1,234,567" and 0 as
                        ' "0"; ButExOk_Click strips the commas again.
                        Case "Size" : SubText = ListFile.Size.ToString("###,###,##0")
                        ' The shown version joins Season and SeasonSub with the number; the raw
                        ' number goes to the hidden VersionRemoteNbr column so it can be read back
                        ' without parsing.
                        Case "VersionRemote" : SubText = Season & SeasonSub & "." & ListFile.Version
                        Case "VersionRemoteNbr" : SubText = ListFile.Version.ToString
                        ' A negative local version shows as blank.
                        Case "VersionLocal" : SubText = If(ListFile.LocalVersion < 0, "", Season & SeasonSub & "." & ListFile.LocalVersion)
                        Case "Error"
                            SubColor = "Blank"
                            ' Select Case True takes only the first matching case, so an .exe that
                            ' is not running is never checked against the tracked levels.
                            Select Case True
                                Case ListFile.LocalFi.Name.ToLower.EndsWith(".exe")
                                    Dim ProgName As String = FileNameEdit(ListFile.LocalFi.Name, True)
                                    If FileIsRunning(ProgName) Then
                                        SubColor = "Error" '--- don't paint it blue in hilites
                                        SubText = "RUNNING"
                                    End If
                                Case PublicTrackerPatternPrefix <> "" AndAlso TrackedLevels.Contains(ListFile.NameEdited.ToLower)
                                    SubColor = "Error" '--- don't paint it blue in hilites
                                    SubText = "Already downloaded for this code"
                            End Select
                    End Select

                    LsvSubitem(LsvItem, LsvCol.Index, SubText, SubColor)
                Next
                '--- check files to be downloaded
                Dim Checked As Boolean = False
                ' A row is selected when the local file is missing, or when versions are used and
                ' the local one is lower, e.g. local 3 and remote 5.
                If Not (ListFile.LocalFi.Exists) Or
               (PublicUseVersions AndAlso ListFile.LocalVersion < ListFile.Version) Then
                    Checked = True
                End If
                If Checked Then
                    ' Rows with an error, or whose local name contains "UNPUBLISHED" in any letter
                    ' case, stay unchecked even when they qualify.
                    If LsvItem.SubItems("Error").Text = "" AndAlso
                    Not ListFile.LocalFi.Name.ToUpper.Contains("UNPUBLISHED") Then
                        LsvItem.Checked = True
                    End If
                End If
                ' The Tag keeps the size as plain digits without grouping.
                LsvItem.Tag = ListFile.Size.ToString
                LsvGroupTagFind(LsvItem, ListFile.LocalFi.Extension)
            Next
            ' Rows are sorted by the local file name column.
            LsvExFile.ListViewItemSorter = New ListViewItemComparer(LsvExFile.Columns("FileLocalFilename").Index)
        End If
        ' OK stays disabled when nothing was listed, including when the connection returned
        ' Nothing.
        ButExOk.Enabled = LsvExFile.Items.Count > 0
        Select Case FtpResult
            Case ModFtp2.EnumFtpResult.FolderDoesNotExist, ModFtp2.EnumFtpResult.InternetError, ModFtp2.EnumFtpResult.NotConnected
                ModFtp2.FtpVersionCheckResultDescrip(PublicGetQuestions)
            Case ModFtp2.EnumFtpResult.UpToDate
                ' For UpToDate, the result message appears only if no row ended up checked.
                If LsvExFile.CheckedItems.Count = 0 Then
                    ModFtp2.FtpVersionCheckResultDescrip(PublicGetQuestions)
                End If
            Case ModFtp2.EnumFtpResult.NeedsUpdating  '--- no msg
        End Select
    End Sub

    Private Sub LsvExFile_ItemChecked(ByVal sender As Object, ByVal e As ItemCheckedEventArgs) Handles LsvExFile.ItemChecked
        ' Only checking is guarded; setting Checked to False below raises this event again, but
        ' that call skips the test.
        If e.Item.Checked Then
            If e.Item.SubItems("Error").Text <> "" Then
                MessageBox.Show("You cannot download a file with an error.", ProgTitle(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                e.Item.Checked = False
            End If
        End If
    End Sub

    Private Sub ButExOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButExOk.Click
        ' The wait cursor covers the whole download and is reset at the end of this handler.
        UpdateCursor(True, Cursors.WaitCursor) '--- required
        Me.Hide()
        Dim Fis() As ModFtp2.Ftp2File
        Dim FisIx As Integer
        ' The progress form is owned by this form, which is hidden first so only the progress
        ' window is visible.
        With FrmProgress
            .PublicMessage = EnumMessage.Downloading
            .Owner = Me
            .Show()
            .Refresh()
        End With
        For Each LsvItem As ListViewItem In LsvExFile.Items
            If LsvItem.Checked Then
                If LsvItem.SubItems("Error").Text = "" Then
                    Select Case True
                        Case True '--- ignore FTP directory
                            ' The array grows by one slot for each qualifying row, so Fis stays
                            ' Nothing when no row qualifies.
                            ReDim Preserve Fis(FisIx)
                            With Fis(FisIx)
                                .Path = LsvItem.SubItems("FileRemotePath").Text
                                .Name = LsvItem.SubItems("FileRemoteFilename").Text
                                Dim PathTo As String = PublicPathTo

                                ' Files that FileIsUpdateable accepts go to the separate
                                ' updateables folder when one is set; all others go to
                                ' PublicPathTo.
                                If PublicPathToUpdateables <> "" AndAlso FileIsUpdateable(.Name) Then
                                    PathTo = PublicPathToUpdateables
                                End If
                                .LocalFi = New IO.FileInfo(PathTo & "\" & LsvItem.SubItems("FileLocalFilename").Text)
                                ' The commas from the "###,###,##0" format are removed so Val
                                ' reads the whole number; "1,234,567" becomes 1234567.
                                .Size = Val(LsvItem.SubItems("Size").Text.Replace(",", ""))
                                .DateTime = CDate("#" & LsvItem.SubItems("FileRemoteDateTime").Text & "#")
                                ' The raw number comes from the hidden column, not from the
                                ' displayed Season text.
                                If PublicUseVersions Then .Version = Val(LsvItem.SubItems("VersionRemoteNbr").Text)
                            End With
                            PublicDownloadedFiles.Add(Fis(FisIx).Name)
                            FisIx += 1
                    End Select
                End If
            End If
        Next

        If Not Fis Is Nothing Then
            Dim Ftp As Chilkat.Ftp2 = ModFtp2.Ftp2Connect(ModFtp2.EnumConnectToSite.BrideRexComFtp, False, True, False)
            ' This second connection is needed because the connection from Load is not kept on the
            ' form.
            ModFtp2.Ftp2Download(Ftp, Fis, True, True)
            If PublicTrackerPatternPrefix <> "" Then
                ' One empty temp text file serves as the local source for every tracker upload;
                ' only the remote name differs per file.
                Dim TempFi As New IO.FileInfo(PathAppDataTemp & "\" & "Temp" & ExtWithDot(EnumExt.txt))
                FileWriteAllText(TempFi.FullName, "", False)
                Dim TrackerFis As New List(Of ModFtp2.Ftp2File)
                For Each Fi As ModFtp2.Ftp2File In Fis
                    Dim FiTracker As New ModFtp2.Ftp2File
                    With FiTracker
                        .Path = ModFtp2.FtpPathForTrackers(Ftp)
                        .Name = PublicTrackerSavePrefix & "~" & Fi.Name
                        .LocalFi = TempFi
                    End With
                    ' Only a file whose download set Success is marked as downloaded.
                    If Fi.Success Then TrackerFis.Add(FiTracker)
                Next
                Dim TrackerFisArray As ModFtp2.Ftp2File() = TrackerFis.ToArray
                ' Each upload creates a remote marker named with the save prefix, "~" and the
                ' downloaded file's name.
                ModFtp2.Ftp2Upload(Ftp, TrackerFisArray, False, False)
                ' The shared temp file is deleted only after all tracker uploads.
                TempFilesDelete()
            End If
            If PublicUseVersions Then '--- update History
                Dim VersionsFi As New IO.FileInfo(FileVersions)
                For Each Fi As ModFtp2.Ftp2File In Fis
                    If Fi.Success Then
                        ' SettingsSave is given a one-by-one array holding one pair, the local
                        ' file name and its new version, so each successful file is saved in its
                        ' own call.
                        Dim Settings(0, 0) As ModSettingsFile.StructSettings
                        With Settings(0, 0)
                            .Key = Fi.LocalFi.Name
                            .Int = Fi.Version
                        End With
                        ModSettingsFile.SettingsSave(ModSettingsFile.EnumSettingsArray.FileVersions, VersionsFi.FullName, Settings)
                    End If
                Next
            End If
        End If
        ' The progress form is disposed of whether or not anything was downloaded.
        FrmProgress.Dispose()
        UpdateCursor(True, Cursors.Default)
    End Sub
End Class
