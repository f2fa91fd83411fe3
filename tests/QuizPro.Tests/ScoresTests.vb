''' <summary>
''' Compete's score file and FrmScores, started from FrmMdi's menu: My Scores (list, rank, delete),
''' Internet Scores (the synch's list, upload and delete on the local FTP server that
''' tests/servers/ftp.sh serves, on a connection the test makes behind the component's unlock) and
''' Print (to a preview, with the CUPS-PDF queue of tests/servers/cups.sh installed).
''' </summary>
Public Class ScoresTests
    Implements IDisposable

    Private Const Anna As String = "ANNA LEE (OH)"
    Private Const Route As String = "/Quiz-Pro/2025fall"
    Private ReadOnly SettingsBefore As ModSettingsFile.StructSettings(,)
    Private Listed As String(), Picked As String

    Public Sub New()
        QpEnv.Init()
        SettingsBefore = SettingsLocal.Clone
        For Each Name In Directory.GetFiles(PathQuizPro)
            File.Delete(Name)
        Next
        SettingsLocal(0, EnumSettingsLocal.VersionCheckFlag).Bool = False
        SettingsLocal(0, EnumSettingsLocal.ScoresRangeCode).Str = "Har1"
        SettingsLocal(0, EnumSettingsLocal.ScoresWho).Str = Anna
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        SettingsLocal = SettingsBefore
        SettingsSave(0, SettingsLocalFile, SettingsLocal)
    End Sub

    ' A Harvest 1 verse score saved as Compete saves it; returns the file name.
    Private Shared Function Save(Who As String, Style As EnumQuizProStyle, Score As Long) As String
        Return QuizProScoreFileSave(New StructQuizProScore With {.RangeCode = "Har1", .Target = EnumQuizProTarget.Verses, .Style = Style,
            .Who = Who, .Score = Score, .QuizDateTime = #9/14/2025 10:15:00 AM#, .PostSource = EnumQuizProPostSource.DeskWin}) & ".txt"
    End Function

    Private Shared Function Rows(Scores As FrmScores) As String()
        Return Scores.LsvExScores.Items.Cast(Of ListViewItem).Select(Function(I) I.Group.Header & " " & I.SubItems("Rank").Text & " " & I.SubItems("Score").Text & " " & I.SubItems("Who").Text).ToArray
    End Function

    ''' <summary>
    ''' Plays Compete from the menu: Verses on the saved range with the profile as it stands, one
    ''' right answer or none, then the game's start moved five minutes back so that its time is up.
    ''' Listed and Picked get the rows and the selected file of the FrmScores it opens. Returns the
    ''' message boxes' texts.
    ''' </summary>
    Private Function Compete(AnswerOne As Boolean) As List(Of String)
        SettingsLocal(0, EnumSettingsLocal.ProfileName).Str = "ANNA LEE"
        SettingsLocal(0, EnumSettingsLocal.ProfileState).Str = "OH"
        Dim Started, Profiled, Answered As Boolean
        Using Mdi As New FrmMdi
            Mdi.Show()
            Return Drive(Sub()
                             Mdi.MnuCompete.PerformClick()
                             Dim Until = Date.Now.AddSeconds(60)
                             Do While Date.Now < Until And Application.OpenForms.OfType(Of FrmGame).Any
                                 Application.DoEvents()
                                 Threading.Thread.Sleep(20)
                             Loop
                         End Sub,
                         Sub(F)
                             If TypeOf F Is FrmStart And Not Started Then
                                 Started = True
                                 Dim Start = DirectCast(F, FrmStart)
                                 Start.LsvExTarget.Items.Cast(Of ListViewItem).Single(Function(I) I.Tag = EnumQuizProTarget.Verses).Checked = True
                                 Start.BeginInvoke(New Action(AddressOf Start.ButExOk.PerformClick))
                             ElseIf TypeOf F Is FrmProfile And Not Profiled Then
                                 Profiled = True
                                 Dim Profile = DirectCast(F, FrmProfile)
                                 Profile.BeginInvoke(New Action(AddressOf Profile.ButExOk.PerformClick))
                             ElseIf TypeOf F Is FrmGame And Not Answered Then
                                 Dim Game = DirectCast(F, FrmGame)
                                 Dim Right = {Game.ButQuadWords0, Game.ButQuadWords1, Game.ButQuadWords2, Game.ButQuadWords3}.FirstOrDefault(Function(B) Val(B.Tag) > 0)
                                 If Game.TimerGame.Enabled And Right IsNot Nothing Then
                                     Answered = True
                                     If AnswerOne Then Right.PerformClick()
                                     GetType(FrmGame).GetField("TimeStart", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(Game, Date.Now.AddSeconds(-300))
                                 End If
                             ElseIf TypeOf F Is FrmScores And Listed Is Nothing Then
                                 Dim Scores = DirectCast(F, FrmScores)
                                 Listed = Rows(Scores)
                                 Picked = Scores.LsvExScores.SelectedItems.Cast(Of ListViewItem).Single.Tag
                                 Scores.Close()
                             End If
                         End Sub)
        End Using
    End Function

    <Fact> Public Sub CompeteSavesTheScoreAndOpensFrmScoresOnIt()
        Compete(True)
        ' One right word, 100 points, in a file named by the score and ending in its check digits:
        ' the last four of the squared sum of the character codes before them.
        Dim Saved = Path.GetFileName(Assert.Single(Directory.GetFiles(PathQuizPro)))
        Assert.Matches("^2025fall_BQF~Har1~VS-COMP~0~ANNA LEE \(OH\)~100~20\d{12}~DeskWin~\d{4}\.txt$", Saved)
        Dim Square = CLng(Saved.Remove(Saved.LastIndexOf("~") + 1).Sum(Function(C) AscW(C))) ^ 2
        Assert.EndsWith("~" & (Square Mod 10000).ToString("0000") & ".txt", Saved)
        Assert.Equal({"Verses / Completion 1 100 " & Anna}, Listed)
        Assert.Equal(Saved, Picked)
    End Sub

    <Fact> Public Sub CompeteRecordsNoScoreOfZero()
        Assert.Contains("Session complete. This score will not be recorded because it was not above 0. Keep trying!", Compete(False))
        Assert.Empty(Directory.GetFiles(PathQuizPro))
        Assert.Null(Listed)
    End Sub

    <Fact> Public Sub MyScoresListsRanksAndDeletes()
        Dim Low = Save(Anna, EnumQuizProStyle.Completion, 900)
        Save(Anna, EnumQuizProStyle.Completion, 1200)
        ' Quote scores are seconds: the fewer, the better.
        Save(Anna, EnumQuizProStyle.Quote, 125)
        Save(Anna, EnumQuizProStyle.Quote, 95)
        Save("BEN COX (TX)", EnumQuizProStyle.Completion, 1500)
        ' A file whose score was changed fails its check digits and is left out.
        Dim Forged = Save(Anna, EnumQuizProStyle.Completion, 100)
        File.Move(Path.Combine(PathQuizPro, Forged), Path.Combine(PathQuizPro, Forged.Replace("~100~", "~9999~")))
        Using Mdi As New FrmMdi
            Mdi.Show()
            Mdi.MnuMyScores.PerformClick()
            Dim Scores = Mdi.MdiChildren.OfType(Of FrmScores).Single
            Assert.Equal({"Verses / Completion 1 1200 " & Anna, "Verses / Completion 2 900 " & Anna,
                          "Verses / Quote 1 01:35 " & Anna, "Verses / Quote 2 02:05 " & Anna}, Rows(Scores))
            Assert.Equal({Anna, "BEN COX (TX)"}, Scores.CboExWhos.Cbo.Items.Cast(Of Object).Select(Function(I) I.ToString).ToArray)
            Assert.False(Scores.ButDelete.Enabled)
            Scores.LsvExScores.Items(1).Selected = True
            Assert.True(Scores.ButDelete.Enabled)
            Assert.Equal({"Delete the selected file?"}, Drive(AddressOf Scores.ButDelete.PerformClick))
            Assert.False(File.Exists(Path.Combine(PathQuizPro, Low)))
            Assert.Equal({"Verses / Completion 1 1200 " & Anna, "Verses / Quote 1 01:35 " & Anna, "Verses / Quote 2 02:05 " & Anna}, Rows(Scores))
        End Using
    End Sub

    <Fact> Public Sub InternetScoresListUploadAndDeleteOnTheServer()
        Dim Mine = Save(Anna, EnumQuizProStyle.Completion, 1200)
        ' Connected as Ftp2Connect connects to EnumConnectToSite.BrideRexComFtp, the host at this machine.
        Dim Ftp As New Chilkat.Ftp2 With {.Hostname = "localhost", .Username = "YOUR_FTP_USERNAME", .Password = "YOUR_FTP_PASSWORD", .Account = "/client"}
        Assert.True(Ftp.Connect(), Ftp.LastErrorText)
        Dim Up As New List(Of StructFtpFile) From {New StructFtpFile With {.LocalFi = New FileInfo(PathQuizPro & "\" & Mine),
            .ConnectTo = EnumFtpConnectTo.BrideRexCom, .RemoteRoute = "/Quiz-Pro/" & ModInfo.Season & ModInfo.SeasonSub, .RemoteFilename = Mine}}
        Dim OnServer = Function() FtpDirFiles(Ftp, EnumFtpConnectTo.BrideRexCom, Route, "", False, False).Select(Function(F) F.RemoteFilename).OrderBy(Function(S) S).ToArray
        Try
            Dim Cara = Assert.Single(OnServer())
            ' The program's own connection stops at the component's unlock, so the synch sends nothing.
            Using Mdi As New FrmMdi
                Mdi.Show()
                Drive(AddressOf Mdi.MnuInternetScores.PerformClick)
                Assert.True(Mdi.MdiChildren.OfType(Of FrmScores).Single.ChkSynch.Checked)
            End Using
            ' No longer Connecting, which Support and Blitz wait on.
            Assert.Equal(EnumFtpResult.InternetError, FtpResult)
            Assert.Equal({Cara}, OnServer())
            ' Behind it: the other player's score that QuizProScoresGetRemoteFiles reads from the list,
            ' then the upload of the local score and the delete of a replaced one, as ScoresGetRemote makes them.
            Dim Other = QuizProScoreMapFromFilename(Route, Cara)
            Assert.Equal("CMA CARA DIAZ (MI) 1100", Other.Orgcode & " " & Other.Who & " " & Other.Score)
            Assert.True(FtpEachFile(Ftp, Up, True, False))
            Assert.Equal({Mine, Cara}, OnServer())
            Assert.True(FtpEachFile(Ftp, Up, False, False))
            Assert.Equal({Cara}, OnServer())
        Finally
            If OnServer().Contains(Mine) Then FtpEachFile(Ftp, Up, False, False)
            Ftp2Disconnect(Ftp)
        End Try
    End Sub

    <Fact> Public Sub PrintPrintsTheList()
        Save(Anna, EnumQuizProStyle.Completion, 900)
        Save(Anna, EnumQuizProStyle.Completion, 1200)
        Dim Before = PdocGlobal.PrintController
        Dim Preview As New Drawing.Printing.PreviewPrintController
        Using Mdi As New FrmMdi
            Mdi.Show()
            Mdi.MnuMyScores.PerformClick()
            PdocGlobal.PrintController = Preview
            ' The print set-up dialog is answered OK.
            Drive(AddressOf Mdi.MdiChildren.OfType(Of FrmScores).Single.ButPrint.PerformClick,
                  Sub(F) If F.GetType.Name = "DialogForm" Then F.Controls.OfType(Of Button).Single(Function(B) B.Text = "OK").PerformClick())
            PdocGlobal.PrintController = Before
        End Using
        ' One page: the column heads and the two rows, each a run of pixel rows with ink.
        Dim Page As Drawing.Bitmap = Assert.Single(Preview.GetPreviewPageInfo).Image
        Dim Count As Integer, Above As Boolean
        For Y As Integer = 0 To Page.Height - 1
            Dim Ink As Boolean = Enumerable.Range(0, Page.Width \ 2).Any(Function(X) Page.GetPixel(X * 2, Y).GetBrightness < 0.9)
            If Ink And Not Above Then Count += 1
            Above = Ink
        Next
        Assert.Equal(3, Count)
    End Sub

    ' A score of 14 September is listed the same where the day is written before the month.
    <Fact> Public Sub MyScoresListsAScoreWhereTheDayComesFirst()
        Save(Anna, EnumQuizProStyle.Completion, 900)
        Dim Culture = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-GB")
        Try
            Using Mdi As New FrmMdi
                Mdi.Show()
                Mdi.MnuMyScores.PerformClick()
                Assert.Equal({"Verses / Completion 1 900 " & Anna}, Rows(Mdi.MdiChildren.OfType(Of FrmScores).Single))
            End Using
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = Culture
        End Try
    End Sub

End Class
