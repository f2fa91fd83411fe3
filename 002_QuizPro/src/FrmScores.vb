' Shows quiz scores in a grouped list view for one range code and one person. The scores come from
' score files on disk and, when synching is on, from files on a remote FTP route. Load takes the
' starting range and person from PublicFile or from saved settings. ScoresGet then rebuilds
' LocalScores, RemoteScores and AllScores and refills both combos, and ScoresList draws rows and
' ranks from AllScores alone. The combo and checkbox handlers save their choice to SettingsLocal
' and rerun that pair, and the Loaded flag keeps them from relisting while the form loads or the
' combos are refilled. Reading remote scores also uploads local files and deletes remote ones.
Imports System.Drawing.Printing
Imports QuizPro.ModCommon
Imports QuizPro.ModFtp
Imports QuizPro.ModMain
Imports QuizPro.ModQuizPro

Friend Class FrmScores
    ''' <summary>
    ''' Set by the caller before the form is shown. When it is not empty, its parsed range code and
    ''' person choose the first filters, and ScoresList selects its row after every relisting.
    ''' </summary>
    Public PublicFile As String
    Private LocalScores As New List(Of StructQuizProScore) 'score files on this device
    Private RemoteScores As New List(Of StructQuizProScore) 'score files from the internet
    ''' <summary>
    ''' Rebuilt by each ScoresGet call from LocalScores, plus RemoteScores only while synching;
    ''' ScoresList reads nothing else.
    ''' </summary>
    Private AllScores As New List(Of StructQuizProScore) 'all local / remote scores
    ''' <summary>
    ''' Only scores whose RangeCode equals this value are listed.
    ''' </summary>
    Private CurrentRangeCode As String = String.Empty
    ''' <summary>
    ''' Rows are shown for this person plus any synched rows; rows belonging to anyone else get a
    ''' gray background.
    ''' </summary>
    Private CurrentWho As String = String.Empty
    ''' <summary>
    ''' Kept False during Load and while ScoresGet runs, so combo and checkbox events raised by
    ''' filling the controls do not start a nested ScoresGet or ScoresList.
    ''' </summary>
    Private Loaded As Boolean
    '======================================================================================================================
    Private Sub FrmScores_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub
    '======================================================================================================================
    Private Sub FrmScores_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        FrmInit(Me, My.Resources.MyScores_64, "", Nothing, Nothing)
        ' Paints the form before score loading, which may wait on the network when synching.
        Me.Refresh()

        'bitmaps for buttons
        ButPrint.Image = ImageListGetImage(FrmBitmaps.Iml16x16, "Print2")
        ButDelete.Image = ImageListGetImage(FrmBitmaps.Iml16x16, "Delete")

        'file / who to select
        If PublicFile <> "" Then
            ' Parsed the same way ScoresGetLocal parses files in PathQuizPro, with an empty route.
            Dim oScore = QuizProScoreMapFromFilename("", PublicFile)
            CurrentRangeCode = oScore.RangeCode
            CurrentWho = oScore.Who
        Else
            ' ScoresRangeCode holds the last range code, ScoresWho the last who and ScoresSynch the
            ' synch flag; each handler below writes its slot back.
            CurrentRangeCode = SettingsLocal(0, EnumSettingsLocal.ScoresRangeCode).Str
            CurrentWho = SettingsLocal(0, EnumSettingsLocal.ScoresWho).Str
        End If

        'listview columns
        QuizProScoresLsvCols(LsvExScores)

        'options
        ChkSynch.Checked = SettingsLocal(0, EnumSettingsLocal.ScoresSynch).Bool

        ' ChkSynch was set above while Loaded was still False, so its handler skipped the prompt
        ' and the reload. ScoresGet must fill AllScores before ScoresList reads it.
        ScoresGet()
        ScoresList()
        UpdateEnabled()
        ' From here on, handlers react to user changes.
        Loaded = True
    End Sub
    '======================================================================================================================
    Private Sub LsvExScores_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LsvExScores.SelectedIndexChanged
        UpdateEnabled()
    End Sub
    '======================================================================================================================
    Private Sub CboExRanges_CboSelectedIndexChanged(sender As Object, e As EventArgs) Handles CboExRanges.CboSelectedIndexChanged
        ' The chosen item's Tag becomes the range filter and is saved; this only happens when
        ' scores exist.
        If AllScores.Count > 0 Then
            Dim MyLbi = CType(CboExRanges.Cbo.SelectedItem, MyListBoxItem)
            CurrentRangeCode = MyLbi.Tag
            SettingsLocal(0, EnumSettingsLocal.ScoresRangeCode).Str = CurrentRangeCode
            SettingsSave(0, SettingsLocalFile, SettingsLocal)
        End If
        ' While ScoresGet is refilling the combo, Loaded is False, so listing waits for
        ' ScoresGet's caller.
        If Loaded Then ScoresList()
    End Sub
    Private Sub CboExWhos_CboSelectedIndexChanged(sender As Object, e As EventArgs) Handles CboExWhos.CboSelectedIndexChanged
        ' Does nothing during Load or while ScoresGet refills this combo; only the title below is
        ' updated then.
        If Loaded Then
            If CboExWhos.Cbo.Items.Count > 0 Then
                Dim MyLbi = CType(CboExWhos.Cbo.SelectedItem, MyListBoxItem)
                CurrentWho = MyLbi.Tag
                SettingsLocal(0, EnumSettingsLocal.ScoresWho).Str = CurrentWho
                SettingsSave(0, SettingsLocalFile, SettingsLocal)
            End If
            ' Both branches end with exactly one ScoresGet and ScoresList pass. Clearing the
            ' checkbox makes ChkSynch_CheckedChanged do the reload, so it is not repeated here.
            If ChkSynch.Checked Then
                ChkSynch.Checked = False 'before we clear local who (this changes synch to false, which triggers ScoresGet via ChkSynch_CheckedChanged)
            Else
                ScoresGet()
                ScoresList()
            End If
        End If
        ' The title follows the saved synch setting rather than the checkbox itself.
        If SettingsLocal(0, EnumSettingsLocal.ScoresSynch).Bool Then
            Me.Text = "Leaderboard"
        Else
            Me.Text = "Scores for " & CurrentWho
        End If
    End Sub
    '======================================================================================================================
    Private Sub ChkSynch_CheckedChanged(sender As Object, e As EventArgs) Handles ChkSynch.CheckedChanged
        ' Skipped during Load, where the checkbox is only being set from saved settings.
        If Loaded Then
            If ChkSynch.Checked Then
                Dim TextMsg As String = "Synching with internet scores will do the following:" & vbCrLf & vbCrLf
                TextMsg &= "> display your scores from other devices" & vbCrLf
                TextMsg &= "> display scores from others who are also synching their scores" & vbCrLf
                TextMsg &= "> post your highest score for each type of quiz" & vbCrLf & vbCrLf
                TextMsg &= ("Proceed?")
                Dim MyResult = MessageBox.Show(TextMsg, ProgTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                ' Setting Checked to False raises this handler again. That nested call saves False
                ' and reloads before this call goes on with the same value.
                If MyResult = DialogResult.No Then ChkSynch.Checked = False
            End If

            ' ScoresGet and ScoresList read the saved setting, not the checkbox, so the setting
            ' must be stored first.
            SettingsLocal(0, EnumSettingsLocal.ScoresSynch).Bool = ChkSynch.Checked
            SettingsSave(0, SettingsLocalFile, SettingsLocal)
            ScoresGet()
            ScoresList()
        End If
    End Sub
    '======================================================================================================================
    Private Sub ButDelete_Click(sender As Object, e As EventArgs) Handles ButDelete.Click
        ' The default button is No.
        Dim MyResult = MessageBox.Show("Delete the selected file?", ProgTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
        If MyResult = DialogResult.Yes Then
            ' The row Tag holds the file name relative to PathQuizPro, set in ScoresList.
            ' UpdateEnabled only enables Delete for local, unsynched rows.
            My.Computer.FileSystem.DeleteFile(PathQuizPro & "\" & LsvExScores.SelectedItems.Item(0).Tag)
            For Each score In LocalScores
                ' Exit For follows Remove at once, so the enumerator is never advanced over the
                ' changed list.
                If score.Filename = LsvExScores.SelectedItems.Item(0).Tag Then LocalScores.Remove(score) : Exit For
            Next
            ' The folder is rescanned anyway, so the deleted file leaves every list.
            ScoresGet()
            ScoresList()
            UpdateEnabled()
        End If
    End Sub
    '---------------------------------------------------------------------------------------------------------------------
    Private Sub ButPrint_Click(sender As Object, e As EventArgs) Handles ButPrint.Click
        LsvExScores.Print(PdocGlobal, PrintAction.PrintToPrinter, True, True)
    End Sub
    '======================================================================================================================
    Private Sub ScoresGet()
        ' Clearing and refilling the combos below raises their selection events, and this stops
        ' those events from relisting.
        Loaded = False

        UpdateCursor(True, Cursors.WaitCursor)

        LsvExScores.Items.Clear()

        'local scores (exists on this device)
        ScoresGetLocal()

        'remote scores (exists on the web)
        If SettingsLocal(0, EnumSettingsLocal.ScoresSynch).Bool Then 'synching with internet
            ' Runs after ScoresGetLocal because it compares against LocalScores, sets their Ignore
            ' flags and may upload or delete files.
            ScoresGetRemote()
        End If

        'all scores
        AllScores.Clear()
        AllScores.AddRange(LocalScores)
        ' The synch setting is checked again so that local-only mode never shows RemoteScores left
        ' over from an earlier fetch.
        If SettingsLocal(0, EnumSettingsLocal.ScoresSynch).Bool Then AllScores.AddRange(RemoteScores)


        'populate range / who combos from AllScores
        CboExRanges.Cbo.Items.Clear()
        CboExWhos.Cbo.Items.Clear()
        If AllScores.Count > 0 Then
            ' Sorting by high score also fills each score's Rank; see ScoresSort.
            ScoresSort(AllScores, EnumSortOrder.QuizProScoreByHigh)
            QuizProRangesPop()
            Dim RangesList = QuizProRangeCodeList
            Dim WhosList As New List(Of String)

            'found scores that exist
            If AllScores.Count > 0 Then
                For Each score In AllScores
                    ' A range is flagged HasData when it holds a score for the current person or
                    ' any synched score.
                    If score.Who = CurrentWho Or score.Synched Then
                        Dim RangeIndex = RangesList.IndexOf(score.RangeCode)
                        If RangeIndex >= 0 Then
                            ' The element is read, changed and stored back, so the flag persists
                            ' even when the element is a value type.
                            Dim oRangeX = QuizProRanges(RangeIndex)
                            oRangeX.HasData = True
                            QuizProRanges(RangeIndex) = oRangeX
                        End If
                    End If
                    ' The person combo lists only names from local, unsynched scores, so other
                    ' players' remote scores never become selectable.
                    If score.Synched = False Then
                        If WhosList.Contains(score.Who) = False Then WhosList.Add(score.Who)
                    End If
                Next
            End If

            'range
            QuizProRangeCodesCbo(CboExRanges.Cbo, 9, CurrentRangeCode, True)

            'who
            CboExWhos.Cbo.Font = New Font("Arial", 9)
            If WhosList.Count > 0 Then
                WhosList.Sort()
                ' Defaults to 0. If CurrentWho is not among the names, the first name
                ' alphabetically is chosen; for example, a saved "Ann" with names {"Bob","Cy"}
                ' selects "Bob".
                Dim CurrentWhoIndex As Integer
                For Each Who In WhosList
                    Dim MyLbi As New MyListBoxItem(Who, 0, Who)
                    CboExWhos.Cbo.Items.Add(MyLbi)
                    If Who = CurrentWho Then CurrentWhoIndex = CboExWhos.Cbo.Items.Count - 1
                Next
                ' This raises CboExWhos' handler, but with Loaded False that handler only updates
                ' the title.
                CboExWhos.Cbo.SelectedIndex = CurrentWhoIndex
                ' Keeps the filter in step with the selection that was actually made.
                CurrentWho = CboExWhos.Cbo.SelectedItem.ToString
            End If
        End If

        UpdateCursor(True, Cursors.Default)
        ' Set True again here because Load and the handlers call ScoresGet directly.
        Loaded = True
    End Sub
    '============================================================================================================
    Private Sub ScoresGetLocal()
        ' The list is rebuilt from the folder each time, so deleted or renamed files drop out.
        LocalScores.Clear()

        'all files in local dir
        Dim DirX As New IO.DirectoryInfo(PathQuizPro)

        ' Every .txt file in PathQuizPro is treated as a score file and parsed from its name
        ' alone.
        For Each FileX In DirX.GetFiles("*" & ExtWithDot(EnumExt.txt))
            'get score
            Dim ScoreX = QuizProScoreMapFromFilename("", FileX.Name)

            'if filename no longer includes chksum (after cloud synch)
            Dim FileNotHashed = ScoreX.Filename.Remove(ScoreX.Filename.LastIndexOf("~") + 1)
            ' Val reads the leading number of the check digits, giving 0 when there is none.
            Dim OldChkSum = CInt(Val(CheckDigits(FileNotHashed, 4)))

            'include if it's admin or if hashing checks out
            If AdminMode = True Or OldChkSum = ScoreX.Check Then
                ' Files whose check digits do not match the Check parsed from the name are skipped
                ' silently unless AdminMode is on.
                LocalScores.Add(ScoreX)
            End If
        Next

        If LocalScores.Count > 0 Then ScoresSort(LocalScores, EnumSortOrder.QuizProScoreByHigh)
    End Sub
    '=========================================================================================================
    Private Sub ScoresGetRemote()
        RemoteScores.Clear()

        'orgcodes to get
        Dim OrgcodeList() As EnumOrgcodex
        ' Selects which organisation codes to fetch alongside the current one. For example, PH
        ' also fetches AG, but AG fetches only AG.
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB : OrgcodeList = {EnumOrgcodex.BBT, EnumOrgcodex.BBB}
            Case EnumOrgcodex.AG : OrgcodeList = {EnumOrgcodex.AG}
            Case EnumOrgcodex.PH : OrgcodeList = {EnumOrgcodex.AG, EnumOrgcodex.PH}
            Case EnumOrgcodex.UPCSR, EnumOrgcodex.UPCJR : OrgcodeList = {EnumOrgcodex.UPCSR, EnumOrgcodex.UPCJR}
            Case EnumOrgcodex.FM : OrgcodeList = {EnumOrgcodex.FM}
            Case EnumOrgcodex.BQF, EnumOrgcodex.CMA, EnumOrgcodex.NAZ : OrgcodeList = {EnumOrgcodex.BQF, EnumOrgcodex.CMA, EnumOrgcodex.NAZ}
            Case Else : OrgcodeList = {ModInfo.Orgcodex}
        End Select

        'Targets to get
        Dim RangeCodes = QuizProRangeCodeList()
        ' Only targets of the Compete tool are fetched.
        Dim TargetList = QuizProTargetsGet(EnumQuizProTool.Compete)
        Dim LocalOutdatedFilenamesList As New List(Of String) 'local score files to upload
        Dim LocalIgnoreFilenamesList As New List(Of String) 'local score files ignored because they duplicate something on the web
        Dim CompetitionIdsHandled As New List(Of String) 'competition ids already handled
        Dim ReplacementFilenamesList As New List(Of String) 'remote score files to delete from the web
        Dim OnlineScores = QuizProScoresGetRemoteFiles(ModInfo.SeasonAndSub, OrgcodeList, TargetList, RangeCodes)
        If OnlineScores.Count > 0 Then
            ' The loop treats only neighbouring equal identifiers as duplicates, so it relies on
            ' this order to place them together.
            ScoresSort(OnlineScores, EnumSortOrder.QuizProScoreByWho)

            Dim PreviousIdentifier = String.Empty
            For Each OnlineScore In OnlineScores
                'group scores by: competition~orgcode~person~who
                Dim CurrentIdentifier = OnlineScore.CompetitionId & "~" & OnlineScore.Orgcode & "~" & OnlineScore.Person.ToString & "~" & OnlineScore.Who
                ' Only the first online score for each identifier is compared with local scores.
                ' Later ones with the same identifier go to the delete list in the Else branch.
                If CurrentIdentifier <> PreviousIdentifier Then
                    PreviousIdentifier = CurrentIdentifier
                    Dim OnlineScoreValid = True
                    If LocalScores.Count > 0 Then
                        For Each LocalScore In LocalScores
                            Dim LocalIdentifier = LocalScore.CompetitionId & "~" & LocalScore.Orgcode & "~" & LocalScore.Person.ToString & "~" & LocalScore.Who
                            ' The competition id is recorded so that the upload pass below skips
                            ' local scores of this competition.
                            If LocalIdentifier = CurrentIdentifier Then
                                If CompetitionIdsHandled.Contains(OnlineScore.CompetitionId) = False Then
                                    CompetitionIdsHandled.Add(OnlineScore.CompetitionId)
                                End If
                                ' With equal scores the online copy is shown and the local file is
                                ' hidden. Nothing is uploaded or deleted.
                                If LocalScore.Score = OnlineScore.Score Then 'found an online score of the exact same score as a local score. If ignorelist doesn't already contain this file, add it locally
                                    If LocalIgnoreFilenamesList.Contains(LocalScore.Filename) = False Then
                                        LocalIgnoreFilenamesList.Add(LocalScore.Filename)
                                    End If
                                Else
                                    ' Example: a local ScoreCalc of 40 against an online 55 takes
                                    ' this branch. The online score is dropped from the view and
                                    ' queued for deletion, and the local file is queued for upload
                                    ' and hidden locally.
                                    If LocalScore.ScoreCalc <= OnlineScore.ScoreCalc Then
                                        OnlineScoreValid = False
                                        If LocalOutdatedFilenamesList.Contains(LocalScore.Filename) = False Then
                                            LocalOutdatedFilenamesList.Add(LocalScore.Filename)
                                        End If
                                        If ReplacementFilenamesList.Contains(OnlineScore.Filename) = False Then
                                            ReplacementFilenamesList.Add(OnlineScore.Filename)
                                        End If
                                        If LocalIgnoreFilenamesList.Contains(LocalScore.Filename) = False Then
                                            LocalIgnoreFilenamesList.Add(LocalScore.Filename)
                                        End If
                                    Else
                                        'remote score exists, but is no longer of interest
                                    End If
                                End If
                            End If
                        Next
                    End If
                    ' Online scores that no local score replaced are shown.
                    If OnlineScoreValid Then
                        RemoteScores.Add(OnlineScore)
                    End If
                Else
                    ' Duplicate identifiers after the first are removed from the web.
                    ReplacementFilenamesList.Add(OnlineScore.Filename)
                End If
            Next
        End If

        'local scores not also on web will be uploaded
        If LocalScores.Count > 0 Then
            ' A local score whose competition id matched no online score is uploaded and hidden
            ' locally. Because the id is then recorded, only the first such local score per
            ' competition, in LocalScores' order, is handled; for example, two local files of one
            ' unseen competition upload only the first.
            For Each LocalScore In LocalScores
                If Not CompetitionIdsHandled.Contains(LocalScore.CompetitionId) Then
                    If LocalOutdatedFilenamesList.Contains(LocalScore.Filename) = False Then LocalOutdatedFilenamesList.Add(LocalScore.Filename)
                    If LocalIgnoreFilenamesList.Contains(LocalScore.Filename) = False Then LocalIgnoreFilenamesList.Add(LocalScore.Filename)
                    CompetitionIdsHandled.Add(LocalScore.CompetitionId)
                End If
            Next
        End If


        ' Each uploaded file is also added to RemoteScores as a synched score parsed from its
        ' name, so it shows without a second fetch.
        If LocalOutdatedFilenamesList.Count > 0 Then
            Dim FtpFilesUp As New List(Of StructFtpFile)
            For Each FilenameX In LocalOutdatedFilenamesList
                Dim OFtpFileX As New StructFtpFile : With OFtpFileX
                    .LocalFi = New IO.FileInfo(PathQuizPro & "\" & FilenameX)
                    .ConnectTo = EnumFtpConnectTo.BrideRexCom
                    ' The remote folder is per season and sub-season; deletes use the same route.
                    .RemoteRoute = "/Quiz-Pro/" & ModInfo.Season & ModInfo.SeasonSub
                    .RemoteFilename = FilenameX
                End With
                FtpFilesUp.Add(OFtpFileX)

                'add to RemoteScores and mark as synched
                Dim RemoteScore = QuizProScoreMapFromFilename("/Quiz-Pro", FilenameX)
                RemoteScore.Synched = True
                RemoteScores.Add(RemoteScore)
            Next
            ' All uploads go in one batch.
            FtpUpload(FtpFilesUp, False)
        End If
        If ReplacementFilenamesList.Count > 0 Then
            Dim FtpFilesDelete As New List(Of StructFtpFile)
            For Each FilenameX In ReplacementFilenamesList
                Dim OFtpFileX As New StructFtpFile : With OFtpFileX
                    .ConnectTo = EnumFtpConnectTo.BrideRexCom
                    .RemoteRoute = "/Quiz-Pro/" & ModInfo.Season & ModInfo.SeasonSub
                    .RemoteFilename = FilenameX
                End With
                FtpFilesDelete.Add(OFtpFileX)
            Next
            ' Deletes the queued remote files in one batch.
            FtpDelete(FtpFilesDelete, False)
        End If

        ' When synching, ScoresList hides Ignore rows because the same score is shown through a
        ' remote or synched entry.
        If LocalIgnoreFilenamesList.Count > 0 Then
            For i As Integer = 0 To LocalScores.Count - 1
                If LocalIgnoreFilenamesList.Contains(LocalScores(i).Filename) Then
                    Dim LocalScore = LocalScores(i)
                    LocalScore.Ignore = True
                    ' Written back so the flag persists even when the list element is a value
                    ' type.
                    LocalScores(i) = LocalScore
                End If
            Next
        End If

        If RemoteScores.Count > 0 Then
            ScoresSort(OnlineScores, EnumSortOrder.QuizProScoreByHigh)
        End If
    End Sub
    '======================================================================================================================
    Private Sub UpdateEnabled()
        If LsvExScores.SelectedItems.Count = 0 Then
            ButDelete.Enabled = False
        Else
            ' Enabled only for a row with a file name in Tag and an empty "Synched" column,
            ' meaning a local file.
            ButDelete.Enabled = (LsvExScores.SelectedItems.Item(0).Tag <> "" AndAlso LsvExScores.SelectedItems.Item(0).SubItems.Item("Synched").Text = "") 'it's a file and it's not remote
        End If
    End Sub
    '======================================================================================================================
    Private Sub ScoresList()
        Dim CurrentStyle As EnumQuizProStyle = -1
        Dim GroupsUsed As New List(Of String)
        LsvExScores.Items.Clear()
        LsvExScores.Groups.Clear()
        LsvExScores.Items.Clear()
        For Each score In AllScores
            ' While synching, local scores marked Ignore are hidden; without synching, every local
            ' score of the range is listed.
            If score.RangeCode = CurrentRangeCode And (Not SettingsLocal(0, EnumSettingsLocal.ScoresSynch).Bool Or Not score.Ignore) Then
                If score.Who = CurrentWho Or (score.Synched And SettingsLocal(0, EnumSettingsLocal.ScoresSynch).Bool) Then
                    ' Skips scores whose style is not valid for their target under the Compete
                    ' tool.
                    Dim StylesX = QuizProStylesGet(score.Target, EnumQuizProTool.Compete)
                    If StylesX.Contains(score.Style) Then
                        If score.Style <> CurrentStyle Then
                            CurrentStyle = score.Style
                        End If

                        Dim MyGroupKey = String.Empty
                        ' JBQ gets one group per range; all others get one group per range, target
                        ' and style. A group's header comes from the first score placed in it.
                        Select Case ModInfo.Orgcodex
                            Case EnumOrgcodex.JBQ : MyGroupKey = score.RangeCode
                            Case Else : MyGroupKey = score.RangeCode & "~" & score.Target & "~" & score.Style
                        End Select

                        ' GroupsUsed gains an entry exactly when a group is added, so one index
                        ' serves both lists.
                        Dim GroupIndex = GroupsUsed.IndexOf(MyGroupKey)
                        If GroupIndex = -1 Then
                            GroupsUsed.Add(MyGroupKey)
                            GroupIndex = GroupsUsed.Count - 1
                            With LsvExScores.Groups
                                Dim MyGroup As New ListViewGroup : With MyGroup
                                    .Header = QuizProTargetDescrip(score.Target, True, False) & " / " & QuizProStyleDescrip(score.Style)
                                    .Tag = GroupsUsed.Item(GroupIndex)
                                End With
                                LsvExScores.Groups.Add(MyGroup)
                            End With
                        End If

                        Dim LsvX = LsvItemAdd(LsvExScores, False, "")
                        With LsvX
                            .Group = LsvExScores.Groups.Item(GroupIndex)
                            QuizProScoresLsvData(LsvExScores, LsvX, score)
                            ' The file name in Tag is used by Delete and by UpdateEnabled.
                            .Tag = score.Filename
                            ' Rows of other people, which are shown only when synched, are grayed.
                            If score.Who <> CurrentWho Then
                                .BackColor = Color.LightGray
                            End If
                        End With
                    End If
                End If
            End If
        Next

        'ranks
        If LsvExScores.Groups.Count > 0 Then
            ' Numbers rows by their order within each group, which follows AllScores' sort. Ties
            ' get distinct numbers: 90, 90, 80 become 1, 2, 3, unlike the shared Rank from
            ' ScoresSort.
            For Each lvgroup As ListViewGroup In LsvExScores.Groups
                Dim rank As Integer = 0
                For Each lvitem As ListViewItem In lvgroup.Items
                    rank += 1
                    lvitem.SubItems.Item("Rank").Text = rank.ToString
                Next
            Next
        End If

        'select?
        If PublicFile <> "" Then
            Dim SelectItem = LsvFindItem(LsvExScores, "", PublicFile)
            If SelectItem IsNot Nothing Then
                SelectItem.Selected = True
                SelectItem.EnsureVisible()
            End If
        End If

        'checked items
        If LsvExScores.CheckedItems.Count > 0 Then
            ' Reported after every listing whenever any row is checked.
            MessageBox.Show(LsvExScores.CheckedItems.Count.ToString & " marked for deletion.")
        End If
    End Sub
    '====================================================================================================================
    Private Sub ScoresSort(ByRef Scores As List(Of StructQuizProScore), SortOrder As EnumSortOrder)
        ' An empty list is left untouched.
        If Scores.Count > 0 Then
            Dim ScoresArray = Scores.ToArray
            ' The sorted copy refills the same list object, so callers see the new order in their
            ' own list.
            Array.Sort(ScoresArray, New IComparerSortQuizProScore(SortOrder))
            Scores.Clear()
            ' Only the high-score order assigns ranks. Numbering restarts at each change of
            ' RangeCode or Style, and equal scores share a rank while the next distinct score
            ' takes its position, so 90, 90, 80 rank 1, 1, 3.
            If SortOrder = EnumSortOrder.QuizProScoreByHigh Then
                Dim CurrentRange = String.Empty
                Dim CurrentStyle As Integer
                Dim Position As Integer
                Dim RecentRank As Integer
                Dim RecentScore As Integer
                For Each Score In ScoresArray
                    If Score.RangeCode <> CurrentRange Or CInt(Score.Style) <> CurrentStyle Then
                        CurrentRange = Score.RangeCode
                        CurrentStyle = CInt(Score.Style)
                        Position = 0
                        ' With -1 as the previous score, the first score of each block always gets
                        ' a new rank, provided scores are not negative.
                        RecentScore = -1
                        RecentRank = -1
                    End If
                    Position += 1
                    If Score.Score <> RecentScore Then
                        Score.Rank = Position
                        RecentRank = Position
                    Else
                        Score.Rank = RecentRank
                    End If
                    RecentScore = CInt(Score.Score)
                    Scores.Add(Score)
                Next
            Else
                Scores.AddRange(ScoresArray)
            End If
        End If
    End Sub
End Class
