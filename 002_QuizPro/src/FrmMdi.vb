''' <summary>
''' The main window. Its menu and tool bar start each tool; score lists and the Study and Test
''' games open inside it, and its status bar shows messages, progress and the update check.
''' </summary>
Friend Class FrmMdi
    Private WithEvents BgwVersionCheck As New ComponentModel.BackgroundWorker

    Private Sub FrmMdi_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = ProgTitle() & " - " & ModInfo.SeasonAndSub & " " & ModInfo.Orgcodex.ToString
        StatusBarInit(TssbCheck, TsslMessage, TspbProgress, TsslProgress)
        ModQues.QuesVersionCheckLab = LabQuesVersionCheck
    End Sub

    Private Sub FrmMdi_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If SettingsLocal(0, EnumSettingsLocal.VersionCheckFlag).Bool Then
            FtpResult = EnumFtpResult.Connecting
            FtpVersionCheckTssbImage(TssbCheck, FtpResult)
            BgwVersionCheck.RunWorkerAsync()
        End If
    End Sub

#Region "Update check"
    ''' <summary>
    ''' Compares the program's files with the update folder on the server; FrmSupport lists the
    ''' outdated ones.
    ''' </summary>
    Private Sub BgwVersionCheck_DoWork(sender As Object, e As ComponentModel.DoWorkEventArgs) Handles BgwVersionCheck.DoWork
        UserVersionCheckFiles = Ftp2UpdatesFind(ModInfo.Drivers, EnumUpdateCheckFolder.UpdateManager, "", "", PathProgFiles, PathAppDataDatabases, True, False, False)
    End Sub

    ''' <summary>
    ''' Shows the result, then checks the question file where the org has one to check. The two
    ''' checks run one after the other because both report through FtpResult.
    ''' </summary>
    Private Sub BgwVersionCheck_RunWorkerCompleted(sender As Object, e As ComponentModel.RunWorkerCompletedEventArgs) Handles BgwVersionCheck.RunWorkerCompleted
        FtpVersionCheckTssbImage(TssbCheck, FtpResult)
        QuesUpdateDatabase(LabQuesVersionCheck)
        If LabQuesVersionCheck.Visible Then
            Dim Bgw As New ComponentModel.BackgroundWorker
            AddHandler Bgw.DoWork, AddressOf QuesVersionCheckDoWork
            AddHandler Bgw.RunWorkerCompleted, AddressOf QuesVersionCheckRunWorkerCompleted
            Bgw.RunWorkerAsync()
        End If
    End Sub

    Private Sub TssbCheck_ButtonClick(sender As Object, e As EventArgs) Handles TssbCheck.ButtonClick
        FtpVersionCheckResultDescrip(False)
    End Sub

    Private Sub LabQuesVersionCheck_Click(sender As Object, e As EventArgs) Handles LabQuesVersionCheck.Click
        FtpVersionCheckResultDescrip(True)
    End Sub
#End Region

#Region "Tools"
    Private Sub MnuStudy_Click(sender As Object, e As EventArgs) Handles MnuStudy.Click, TsbStudy.Click
        ToolStart(EnumQuizProTool.Study, "Study", My.Resources.Study_16)
    End Sub

    Private Sub MnuPractice_Click(sender As Object, e As EventArgs) Handles MnuPractice.Click, TsbPractice.Click
        ToolStart(EnumQuizProTool.Practice, "Practice", My.Resources.Practice_16)
    End Sub

    Private Sub MnuCompete_Click(sender As Object, e As EventArgs) Handles MnuCompete.Click, TsbCompete.Click
        ToolStart(EnumQuizProTool.Compete, "Compete", My.Resources.Compete_16)
    End Sub

    Private Sub MnuTest_Click(sender As Object, e As EventArgs) Handles MnuTest.Click, TsbTest.Click
        ToolStart(EnumQuizProTool.Test, "Test", My.Resources.Test_16)
    End Sub

    ''' <summary>
    ''' FrmStart chooses what to play; on OK its choices go to a new game.
    ''' </summary>
    Private Sub ToolStart(Tool As EnumQuizProTool, Title As String, Image As Image)
        Using Start As New FrmStart
            Start.PublicTool = Tool
            Start.PublicTitle = Title
            Start.PublicImage = Image
            If Start.ShowDialog(Me) = DialogResult.OK Then GameShow(Start)
        End Using
    End Sub

    ''' <summary>
    ''' Copies the choices of Start to a new FrmGame and shows it. Practice and Compete size
    ''' themselves to this window and centre on the screen, so they open as their own windows;
    ''' Study and Test open inside this one.
    ''' </summary>
    Private Sub GameShow(Start As FrmStart)
        Dim Tool As EnumQuizProTool = Start.PublicTool
        Dim Passages As Boolean = (Start.PublicTarget = EnumQuizProTarget.Verses Or Start.PublicTarget = EnumQuizProTarget.Memorys)
        Dim Game As New FrmGame
        With Game
            .PublicTool = Tool
            .PublicTitle = Start.PublicTitle
            .PublicTarget = Start.PublicTarget
            .PublicStyle = Start.PublicStyle
            .PublicAnswerStyle = Start.PublicAnswerStyle
            .PublicRange = Start.Range1.ed
            .PublicQuesFile = GameQuesFile
            .PublicPassages = Start.PublicPassages
            .PublicQds = Start.PublicQds
            .PublicFalseQds = Start.PublicFalseQds
            .PublicSelectedMax = If(Passages, .PublicPassages.Length, .PublicQds.Length)
            Select Case Tool
                Case EnumQuizProTool.Compete
                    .PublicScore = New StructQuizProScore With {
                        .SeasonAndSub = ModInfo.SeasonAndSub,
                        .RangeCode = SettingsLocal(0, EnumSettingsLocal.ScoresRangeCode).Str,
                        .Target = Start.PublicTarget,
                        .Style = Start.PublicStyle,
                        .Person = SettingsLocal(0, EnumSettingsLocal.ProfilePerson).Int,
                        .Who = SettingsLocal(0, EnumSettingsLocal.ProfileName).Str & " " & Brackets(SettingsLocal(0, EnumSettingsLocal.ProfileState).Str),
                        .Orgcode = ModInfo.Orgcodex.ToString,
                        .PostSource = EnumQuizProPostSource.DeskWin}
                Case EnumQuizProTool.Test
                    ' One choice of four per item: the question's answer, or the first word the
                    ' game asks of the passage in this style, laid out as the game lays it out.
                    ReDim .PublicMultipleChoices(.PublicSelectedMax - 1)
                    For I As Integer = 0 To .PublicSelectedMax - 1
                        If Passages Then
                            .QuizproInitText(.PictureBoxHiliteGame, False, .PublicStyle, .PublicPassages(I))
                            .PublicMultipleChoices(I) = QuadWordsProcessGet(Tool, .GameParse(1).Word, .GameParse(1).WordxKey)
                        Else
                            ' Rapid Fire questions hold their answers in the question, on lines starting with "--".
                            Dim Answer As String = If(.PublicQds(I).Answer, .PublicQds(I).Question.Split(vbLf).First(Function(L) L.StartsWith("--")).Substring(2))
                            .PublicMultipleChoices(I) = QuadWordsProcessGet(Tool, Answer, .PublicQds(I).Keywordx)
                        End If
                    Next
            End Select
            Select Case Tool
                Case EnumQuizProTool.Practice, EnumQuizProTool.Compete : .Show(Me)
                Case Else
                    .MdiParent = Me
                    .Show()
            End Select
        End With
    End Sub

    Private Sub MnuBlitz_Click(sender As Object, e As EventArgs) Handles MnuBlitz.Click, TsbBlitz.Click
        Using Blitz As New FrmBlitz
            Blitz.ShowDialog(Me)
        End Using
    End Sub

    Private Sub MnuMyScores_Click(sender As Object, e As EventArgs) Handles MnuMyScores.Click, TsbMyScores.Click
        ScoresShow(False)
    End Sub

    Private Sub MnuInternetScores_Click(sender As Object, e As EventArgs) Handles MnuInternetScores.Click, TsbInternetScores.Click
        ScoresShow(True)
    End Sub

    ''' <summary>
    ''' My Scores lists this computer's scores; Internet Scores synchs them with the leaderboard.
    ''' </summary>
    Private Sub ScoresShow(Synch As Boolean)
        SettingsLocal(0, EnumSettingsLocal.ScoresSynch).Bool = Synch
        SettingsSave(0, SettingsLocalFile, SettingsLocal)
        Dim Scores As New FrmScores
        Scores.MdiParent = Me
        Scores.Show()
    End Sub

    Private Sub MnuProfile_Click(sender As Object, e As EventArgs) Handles MnuProfile.Click, TsbProfile.Click
        With FrmProfile
            .ShowDialog(Me)
            .Dispose()
        End With
    End Sub
#End Region

#Region "Window and help"
    Private Sub MnuWindowCascade_Click(sender As Object, e As EventArgs) Handles MnuWindowCascade.Click
        LayoutMdi(MdiLayout.Cascade)
    End Sub

    Private Sub MnuWindowTileHorizontal_Click(sender As Object, e As EventArgs) Handles MnuWindowTileHorizontal.Click
        LayoutMdi(MdiLayout.TileHorizontal)
    End Sub

    Private Sub MnuWindowTileVertical_Click(sender As Object, e As EventArgs) Handles MnuWindowTileVertical.Click
        LayoutMdi(MdiLayout.TileVertical)
    End Sub

    Private Sub MnuHelpContents_Click(sender As Object, e As EventArgs) Handles MnuHelpContents.Click
        HelpShow(Me)
    End Sub

    Private Sub MnuHelpSupport_Click(sender As Object, e As EventArgs) Handles MnuHelpSupport.Click
        HelpSupport()
    End Sub

    Private Sub MnuHelpResources_Click(sender As Object, e As EventArgs) Handles MnuHelpResources.Click
        InfoResources()
    End Sub

    Private Sub MnuHelpAnnouncements_Click(sender As Object, e As EventArgs) Handles MnuHelpAnnouncements.Click
        If AnnouncementsShowing Then Exit Sub
        Dim Announcements As New FrmAnnouncements With {
            .PublicPathOrUrl = InternetSite(EnumInternetPage.Support),
            .PublicProgId = ProgInfo.Id.ToString,
            .PublicOrgcode = ModInfo.Orgcodex.ToString}
        Announcements.Show(Me)
    End Sub

    Private Sub MnuFileExit_Click(sender As Object, e As EventArgs) Handles MnuFileExit.Click
        Me.Close()
    End Sub
#End Region

End Class
