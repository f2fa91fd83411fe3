''' <summary>
''' Compete's score file and FrmScores: My Scores (list, rank, delete), the Internet Scores synch
''' (list, upload and delete on the local FTP server that tests/servers/ftp.sh serves, on a
''' connection the test makes behind the component's unlock) and Print (to a preview with the
''' CUPS-PDF queue of tests/servers/cups.sh installed).
''' </summary>
Public Class ScoresTests
    Private Const Anna As String = "ANNA LEE (OH)"
    Private ReadOnly Range As String

    Public Sub New()
        QpEnv.Init()
        For Each Name In Directory.GetFiles(PathQuizPro)
            File.Delete(Name)
        Next
        Range = QuizProRanges(0).Code
        SettingsLocal(0, EnumSettingsLocal.ScoresRangeCode).Str = Range
        SettingsLocal(0, EnumSettingsLocal.ScoresWho).Str = Anna
        SettingsLocal(0, EnumSettingsLocal.ScoresSynch).Bool = False
    End Sub

    ' A verse completion score saved as Compete saves it; returns the file name.
    Private Function Save(Who As String, Score As Long) As String
        Return QuizProScoreFileSave(New StructQuizProScore With {.RangeCode = Range, .Target = EnumQuizProTarget.Verses,
            .Style = EnumQuizProStyle.Completion, .Who = Who, .Score = Score, .QuizDateTime = #9/14/2025 10:15:00 AM#,
            .PostSource = EnumQuizProPostSource.DeskWin}) & ".txt"
    End Function

    Private Shared Function Rows(Scores As FrmScores) As String()
        Return Scores.LsvExScores.Items.Cast(Of ListViewItem).Select(Function(I) I.SubItems("Rank").Text & " " & I.SubItems("Score").Text & " " & I.SubItems("Who").Text).ToArray
    End Function

    <Fact> Public Sub MyScoresListsRanksAndDeletes()
        Dim Low = Save(Anna, 900)
        Save(Anna, 1200)
        Save("BEN COX (TX)", 1500)
        ' A score file whose name was changed fails its check digits and is not listed.
        Dim Forged = Save(Anna, 100)
        File.Move(Path.Combine(PathQuizPro, Forged), Path.Combine(PathQuizPro, Forged.Replace("~100~", "~9999~")))
        Using Scores As New FrmScores
            Scores.Show()
            Assert.Equal({"1 1200 " & Anna, "2 900 " & Anna}, Rows(Scores))
            Assert.Equal({Anna, "BEN COX (TX)"}, Scores.CboExWhos.Cbo.Items.Cast(Of Object).Select(Function(I) I.ToString).ToArray)
            Scores.LsvExScores.Items(1).Selected = True
            Assert.True(Scores.ButDelete.Enabled)
            Answer("Yes", AddressOf Scores.ButDelete.PerformClick)
            Assert.False(File.Exists(Path.Combine(PathQuizPro, Low)))
            Assert.Equal({"1 1200 " & Anna}, Rows(Scores))
        End Using
    End Sub

    ' Connects as Ftp2Connect does for EnumConnectToSite.BrideRexComFtp, with the host at this machine.
    Private Shared Function Connect() As Chilkat.Ftp2
        Dim Ftp As New Chilkat.Ftp2 With {.Hostname = "localhost", .Username = "YOUR_FTP_USERNAME", .Password = "YOUR_FTP_PASSWORD",
                                          .Account = "/client", .Passive = True}
        Assert.True(Ftp.Connect(), Ftp.LastErrorText)
        Assert.True(Ftp.SetTypeBinary())
        Return Ftp
    End Function

    <Fact> Public Sub InternetScoresListUploadAndDeleteOnTheServer()
        Dim Mine = Save(Anna, 1200)
        ' The route as ScoresGetRemote uploads to and QuizProScoresGetRemoteFiles lists.
        Dim Route = "/Quiz-Pro/" & ModInfo.Season & ModInfo.SeasonSub
        Assert.Equal("/Quiz-Pro/" & ModInfo.SeasonAndSub, Route)
        Dim Ftp = Connect()
        Dim Listed = Function() FtpDirFiles(Ftp, EnumFtpConnectTo.BrideRexCom, Route, "", False, False).
            Select(Function(F) QuizProScoreMapFromFilename(Route, F.RemoteFilename)).Select(Function(S) S.Who & " " & S.Score & " " & S.Orgcode).OrderBy(Function(S) S).ToArray
        Try
            Assert.Equal({"CARA DIAZ (MI) 1100 CMA"}, Listed())
            Dim Up As New StructFtpFile With {.LocalFi = New FileInfo(PathQuizPro & "\" & Mine), .ConnectTo = EnumFtpConnectTo.BrideRexCom,
                                              .RemoteRoute = Route, .RemoteFilename = Mine}
            Assert.True(FtpEachFile(Ftp, New List(Of StructFtpFile) From {Up}, True, False))
            Assert.Equal({Anna & " 1200 BQF", "CARA DIAZ (MI) 1100 CMA"}, Listed())
            Assert.True(FtpEachFile(Ftp, New List(Of StructFtpFile) From {Up}, False, False))
            Assert.Equal({"CARA DIAZ (MI) 1100 CMA"}, Listed())
        Finally
            Ftp2Disconnect(Ftp)
        End Try
    End Sub

    <Fact> Public Sub PrintPrintsTheList()
        Save(Anna, 900)
        Save(Anna, 1200)
        Dim Before = PdocGlobal.PrintController
        Using Scores As New FrmScores
            Scores.Show()
            Dim Preview As New Drawing.Printing.PreviewPrintController
            PdocGlobal.PrintController = Preview
            Using Tmr As New Timer With {.Interval = 200}
                AddHandler Tmr.Tick, Sub()
                                         For Each F As Form In Application.OpenForms
                                             Console.WriteLine("FORM " & F.GetType.FullName & " " & F.Text & " " & String.Join(",", F.Controls.Cast(Of Control).Select(Function(C) C.GetType.Name & ":" & C.Text)))
                                         Next
                                     End Sub
                Tmr.Start()
                Scores.ButPrint.PerformClick()
            End Using
            PdocGlobal.PrintController = Before
            Dim Pages = Preview.GetPreviewPageInfo
            Assert.Single(Pages)
        End Using
    End Sub

    ' Runs Action, clicking the button with that text (or OK) on each message box it shows; returns their texts.
    Private Shared Function Answer(Text As String, Action As Action) As List(Of String)
        Dim Shown As New List(Of String)
        Using Tmr As New Timer With {.Interval = 50}
            AddHandler Tmr.Tick, Sub()
                                     For Each Box As Form In Application.OpenForms.Cast(Of Form).Where(Function(F) F.GetType.Name = "MessageBoxForm").ToArray
                                         Shown.Add(Box.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Box))
                                         Box.Controls.OfType(Of Button).First(Function(B) B.Text = Text Or B.Text = "OK").PerformClick()
                                     Next
                                 End Sub
            Tmr.Start()
            Action()
        End Using
        Return Shown
    End Function

End Class
