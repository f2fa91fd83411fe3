''' <summary>
''' QuizPro's tools outside the games, opened as FrmMdi's menu opens them, behind the security key
''' check (QpEnv): Profile, Blitz, Announcements, Help/Support and the question-file version check.
''' There is no page engine under Mono: the web pages are navigated to, not drawn.
''' </summary>
Public Class ToolsTests
    Implements IDisposable

    Private ReadOnly SettingsBefore As ModSettingsFile.StructSettings(,)

    Public Sub New()
        QpEnv.Init()
        SettingsBefore = SettingsLocal.Clone
        SettingsLocal(0, EnumSettingsLocal.VersionCheckFlag).Bool = False
        FtpResult = EnumFtpResult.UpToDate
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Array.Copy(SettingsBefore, SettingsLocal, SettingsBefore.Length)
        SettingsSave(0, SettingsLocalFile, SettingsLocal)
        UserVersionCheckFiles.Clear()
    End Sub

    <Fact> Public Sub ProfileSavesNameAndStateAndAChangeTurnsSynchOff()
        SettingsLocal(0, EnumSettingsLocal.ScoresSynch).Bool = True
        Using Mdi As New FrmMdi
            Mdi.Show()
            OnTick(Function()
                       Dim Frm As FrmProfile = Open(Of FrmProfile)()
                       If Frm Is Nothing Then Return False
                       Frm.TxtExName.Txt.Text = "ann lee"
                       Frm.CboExState.Cbo.SelectedIndex = Frm.CboExState.Cbo.FindString("MI ")
                       Frm.BeginInvoke(Sub() Frm.ButExOk.PerformClick())
                       Return True
                   End Function, Sub() Mdi.MnuProfile.PerformClick())
            Assert.False(SettingsLocal(0, EnumSettingsLocal.ScoresSynch).Bool)
            ' OK with nothing changed leaves synch as it is.
            SettingsLocal(0, EnumSettingsLocal.ScoresSynch).Bool = True
            OnTick(Function()
                       Dim Frm As FrmProfile = Open(Of FrmProfile)()
                       If Frm Is Nothing Then Return False
                       Frm.BeginInvoke(Sub() Frm.ButExOk.PerformClick())
                       Return True
                   End Function, Sub() Mdi.MnuProfile.PerformClick())
        End Using
        SettingsLocalInit()
        SettingsRead(0, SettingsLocalFile, SettingsLocal)
        Assert.Equal("ANN LEE", SettingsLocal(0, EnumSettingsLocal.ProfileName).Str)
        Assert.Equal("MI", SettingsLocal(0, EnumSettingsLocal.ProfileState).Str)
        Assert.True(SettingsLocal(0, EnumSettingsLocal.ScoresSynch).Bool)
    End Sub

    ' Blitz shows itself and navigates to the shop before it waits for an update check that is still connecting.
    <Fact> Public Sub BlitzOpensOnItsPageWhileTheUpdateCheckConnects()
        Dim ShownWhileConnecting As Boolean
        FtpResult = EnumFtpResult.Connecting
        Using Mdi As New FrmMdi
            Mdi.Show()
            OnTick(Function()
                       Dim Frm As FrmBlitz = Open(Of FrmBlitz)()
                       If Frm Is Nothing Then Return False
                       If FtpResult = EnumFtpResult.Connecting Then
                           ShownWhileConnecting = Frm.WebBrowser1.ScriptErrorsSuppressed
                           FtpResult = EnumFtpResult.UpToDate
                           Return False
                       End If
                       Frm.BeginInvoke(Sub() Frm.ButExClose.PerformClick())
                       Return True
                   End Function, Sub() Mdi.MnuBlitz.PerformClick())
        End Using
        Assert.True(ShownWhileConnecting)
        Assert.Equal(EnumFtpResult.UpToDate, FtpResult)
    End Sub

    <Fact> Public Sub AnnouncementsOpenOnceOnTheSupportPage()
        Using Mdi As New FrmMdi With {.Size = New Drawing.Size(1000, 800)}
            Mdi.Show()
            Mdi.MnuHelpAnnouncements.PerformClick()
            Mdi.MnuHelpAnnouncements.PerformClick()
            Dim Frm As FrmAnnouncements = Assert.Single(Mdi.OwnedForms.OfType(Of FrmAnnouncements))
            Assert.True(AnnouncementsShowing)
            Assert.Equal(New Drawing.Size(750, 400), Frm.Size)
            Assert.Equal("http://www.quizleague.example/Support.aspx?VSN=BQF&ProgId=QuizPro&Orgcode=BQF", Frm.Announcements1.Url)
            Frm.Close()
            Assert.False(AnnouncementsShowing)
        End Using
    End Sub

    ' FrmSupport lists the files the update check found outdated; its trouble report warns of them first.
    <Fact> Public Sub SupportShowsPeriodAndOutdatedFilesAndOpensATroubleReport()
        UserVersionCheckFiles.Add(New Ftp2File With {.LocalFi = New FileInfo(QuesFileOfficial), .LocalVersion = 2, .Version = 3})
        UserVersionCheckFiles.Add(New Ftp2File With {.LocalFi = New FileInfo("QuizPro.exe"), .LocalVersion = 5, .Version = 5})
        Dim Period As String = Nothing, Files As String() = Nothing, Shown As New List(Of String), Reported As Boolean
        Using Mdi As New FrmMdi
            Mdi.Show()
            OnTick(Function()
                       Dim Box As Form = Open(Of Form)("MessageBoxForm")
                       Dim Report As FrmException = Open(Of FrmException)()
                       Dim Frm As FrmSupport = Open(Of FrmSupport)()
                       If Box IsNot Nothing Then
                           Shown.Add(Box.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Box))
                           Box.DialogResult = DialogResult.Yes
                       ElseIf Report IsNot Nothing Then
                           Reported = Report.PublicManualReport
                           Report.BeginInvoke(Sub() Report.ButExCancel.PerformClick())
                       ElseIf Frm IsNot Nothing AndAlso Period Is Nothing Then
                           Period = Frm.LabPeriod.Text
                           Files = Frm.LsvExFiles.Items.Cast(Of ListViewItem).Select(Function(I) I.Text & " " & I.SubItems(1).Text & " " & I.SubItems(2).Text).ToArray
                           Frm.BeginInvoke(Sub() Frm.ButExTroubleReport.PerformClick())
                       ElseIf Frm IsNot Nothing AndAlso Reported Then
                           Frm.BeginInvoke(Sub() Frm.ButExClose.PerformClick())
                           Return True
                       End If
                       Return False
                   End Function, Sub() Mdi.MnuHelpSupport.PerformClick())
        End Using
        Assert.Equal("This version is eligible for technical support and program updates through 11/30/2025.", Period)
        Assert.Equal({"Questions BQF.qofficial 2 3"}, Files)
        Assert.StartsWith("Updates are available for this program.", Assert.Single(Shown))
        Assert.True(Reported)
    End Sub

    ' FrmMdi's own check stops at the FTP component's unlock; behind it, on the test's connection, the
    ' check finds a newer official question file on the server than the one downloaded here.
    <Fact> Public Sub QuestionFileVersionCheckStopsAtTheUnlockAndFindsANewerFileBehindIt()
        SettingsLocal(0, EnumSettingsLocal.VersionCheckFlag).Bool = True
        Dim Downloaded As String = Path.Combine(PathAppDataDownloads, Path.GetFileName(QuesFileOfficial))
        File.Copy(QuesFileOfficial, Downloaded, True)
        Try
            Using Mdi As New FrmMdi
                Mdi.Show()
                For I As Integer = 1 To 100
                    If Mdi.LabQuesVersionCheck.Text = "Internet error." Then Exit For
                    Wait(0.1F, True)
                Next
                Assert.Equal("Internet error.", Mdi.LabQuesVersionCheck.Text)
                Assert.Empty(QuesVersionCheckFiles)

                QuesUpdateDatabase(Mdi.LabQuesVersionCheck)
                Dim Ftp As New Chilkat.Ftp2 With {.Hostname = "localhost", .Username = "YOUR_FTP_USERNAME", .Password = "YOUR_FTP_PASSWORD", .Account = "/client"}
                Assert.True(Ftp.Connect(), Ftp.LastErrorText)
                QuesVersionCheckFiles = Ftp2UpdatesFind(Ftp, ModInfo.Drivers, EnumUpdateCheckFolder.QuestionPro, FtpStartsWithSeasonAndOrgcode(), "*", PathAppDataDownloads, "", True, False, False)
                Ftp2Disconnect(Ftp)
                QuesVersionCheckRunWorkerCompleted(Nothing, Nothing)
                Assert.Equal("Click here to update: BQF sample questions", Mdi.LabQuesVersionCheck.Text)
                Assert.Equal(Drawing.Color.Red, Mdi.LabQuesVersionCheck.BackColor)
            End Using
        Finally
            File.Delete(Downloaded)
        End Try
    End Sub

    Private Shared Function Open(Of T As Form)(Optional TypeName As String = Nothing) As T
        Return Application.OpenForms.OfType(Of T).FirstOrDefault(Function(F) F.Visible AndAlso (TypeName Is Nothing OrElse F.GetType.Name = TypeName))
    End Function

    ' Runs Action (a menu click that opens a dialog) while a timer calls Tick every 50 ms until it returns True.
    Private Shared Sub OnTick(Tick As Func(Of Boolean), Action As Action)
        Using Tmr As New Timer With {.Interval = 50}
            AddHandler Tmr.Tick, Sub() If Tick() Then Tmr.Stop()
            Tmr.Start()
            Action()
        End Using
    End Sub
End Class
