''' <summary>
''' QuizPro's tools outside the games, opened as FrmMdi's menu opens them, behind the security key
''' check (QpEnv): Profile, Blitz, Announcements, Help/Support and the question-file version check.
''' There is no page engine under Mono: the web pages are navigated to, not drawn.
''' </summary>
Public Class ToolsTests
    Implements IDisposable

    ''' <summary>
    ''' Holds the local settings as they were before the test; Dispose puts them back.
    ''' </summary>
    Private ReadOnly SettingsBefore As ModSettingsFile.StructSettings(,)

    ''' <summary>
    ''' A new instance runs for each test; FtpResult starts at UpToDate rather than Connecting,
    ''' which Blitz waits on.
    ''' </summary>
    Public Sub New()
        QpEnv.Init()
        SettingsBefore = SettingsLocal.Clone
        SettingsLocal(0, EnumSettingsLocal.VersionCheckFlag).Bool = False
        FtpResult = EnumFtpResult.UpToDate
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The saved slots are copied back into the same array and then written out, so the file
        ' matches too; the clear removes the entries the Support test adds.
        Array.Copy(SettingsBefore, SettingsLocal, SettingsBefore.Length)
        SettingsSave(0, SettingsLocalFile, SettingsLocal)
        UserVersionCheckFiles.Clear()
    End Sub

    <Fact> Public Sub ProfileSavesNameAndStateAndAChangeTurnsSynchOff()
        Dim Edit As Boolean = True
        Dim Answer As Action(Of Form) = Sub(Frm)
                                            Dim Profile As FrmProfile = TryCast(Frm, FrmProfile)
                                            ' Other forms, and a profile already closing, are
                                            ' skipped, so OK is pressed once for each showing.
                                            If Profile Is Nothing OrElse Profile.DialogResult <> DialogResult.None Then Return
                                            If Edit Then
                                                Profile.TxtExName.Txt.Text = "ann lee"
                                                Profile.CboExState.Cbo.SelectedIndex = Profile.CboExState.Cbo.FindString("MI ")
                                            End If
                                            Profile.ButExOk.PerformClick()
                                        End Sub
        SettingsLocal(0, EnumSettingsLocal.ScoresSynch).Bool = True
        Using Mdi As New FrmMdi
            Mdi.Show()
            Drive(Sub() Mdi.MnuProfile.PerformClick(), Answer)
            ' An OK that changed the name and state has turned synch off.
            Assert.False(SettingsLocal(0, EnumSettingsLocal.ScoresSynch).Bool)
            ' OK with nothing changed leaves synch as it is.
            SettingsLocal(0, EnumSettingsLocal.ScoresSynch).Bool = True
            Edit = False
            Drive(Sub() Mdi.MnuProfile.PerformClick(), Answer)
        End Using
        ' Reading the file again shows the values were saved, not just held in memory; "ann lee"
        ' is stored as "ANN LEE".
        SettingsLocalInit()
        SettingsRead(0, SettingsLocalFile, SettingsLocal)
        Assert.Equal("ANN LEE", SettingsLocal(0, EnumSettingsLocal.ProfileName).Str)
        Assert.Equal("MI", SettingsLocal(0, EnumSettingsLocal.ProfileState).Str)
        Assert.True(SettingsLocal(0, EnumSettingsLocal.ScoresSynch).Bool)
    End Sub

    ' Blitz shows itself and navigates to the shop before it waits for an update check that is still connecting.
    <Fact> Public Sub BlitzOpensOnItsPageWhileTheUpdateCheckConnects()
        Dim ShownWhileConnecting As Boolean
        ' The handler first sees Connecting, reads the browser flag then, and sets UpToDate so
        ' Blitz's wait ends; later calls close it.
        FtpResult = EnumFtpResult.Connecting
        Using Mdi As New FrmMdi
            Mdi.Show()
            Drive(Sub() Mdi.MnuBlitz.PerformClick(), Sub(Frm)
                                                         Dim Blitz As FrmBlitz = TryCast(Frm, FrmBlitz)
                                                         If Blitz Is Nothing Then Return
                                                         If FtpResult = EnumFtpResult.Connecting Then
                                                             ShownWhileConnecting = Blitz.WebBrowser1.ScriptErrorsSuppressed
                                                             FtpResult = EnumFtpResult.UpToDate
                                                         ElseIf Blitz.DialogResult = DialogResult.None Then
                                                             Blitz.ButExClose.PerformClick()
                                                         End If
                                                     End Sub)
        End Using
        Assert.True(ShownWhileConnecting)
    End Sub

    <Fact> Public Sub AnnouncementsOpenOnceOnTheSupportPage()
        Using Mdi As New FrmMdi With {.Size = New Drawing.Size(1000, 800)}
            Mdi.Show()
            ' A second click still leaves a single owned FrmAnnouncements, and
            ' AnnouncementsShowing follows it until the form is closed.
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
        ' The question file is at 2 locally and 3 on the server, while the exe is 5 on both; only
        ' the first is listed.
        UserVersionCheckFiles.Add(New Ftp2File With {.LocalFi = New FileInfo(QuesFileOfficial), .LocalVersion = 2, .Version = 3})
        UserVersionCheckFiles.Add(New Ftp2File With {.LocalFi = New FileInfo("QuizPro.exe"), .LocalVersion = 5, .Version = 5})
        Dim Period As String = Nothing, Files As String() = Nothing, Shown As List(Of String), Reported As Boolean
        Using Mdi As New FrmMdi
            Mdi.Show()
            Shown = Drive(Sub() Mdi.MnuHelpSupport.PerformClick(),
                          Sub(Frm)
                              Dim Support As FrmSupport = TryCast(Frm, FrmSupport)
                              If Support Is Nothing Then Return
                              ' BeginInvoke runs the report click after this handler returns;
                              ' later calls record a visible manual FrmException, then close
                              ' Support.
                              If Period Is Nothing Then
                                  Period = Support.LabPeriod.Text
                                  Files = Support.LsvExFiles.Items.Cast(Of ListViewItem).Select(Function(I) I.Text & " " & I.SubItems(1).Text & " " & I.SubItems(2).Text).ToArray
                                  Support.BeginInvoke(Sub() Support.ButExTroubleReport.PerformClick())
                              ElseIf Application.OpenForms.OfType(Of FrmException).Any(Function(F) F.Visible AndAlso F.PublicManualReport) Then
                                  Reported = True
                              ElseIf Reported AndAlso Support.DialogResult = DialogResult.None Then
                                  Support.ButExClose.PerformClick()
                              End If
                          End Sub)
        End Using
        Assert.Equal("This version is eligible for technical support and program updates through 11/30/2025.", Period)
        Assert.Equal({"Questions BQF.qofficial 2 3"}, Files)
        ' The one message box is the update warning, shown before the report.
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
                ' Waits up to 100 steps of 0.1 seconds for FrmMdi's own check to fail.
                For I As Integer = 1 To 100
                    If Mdi.LabQuesVersionCheck.Text = "Internet error." Then Exit For
                    Wait(0.1F, True)
                Next
                Assert.Equal("Internet error.", Mdi.LabQuesVersionCheck.Text)
                Assert.Empty(QuesVersionCheckFiles)

                QuesUpdateDatabase(Mdi.LabQuesVersionCheck)
                Dim Ftp As New Chilkat.Ftp2 With {.Hostname = "localhost", .Username = "YOUR_FTP_USERNAME", .Password = "YOUR_FTP_PASSWORD", .Account = "/client"}
                Assert.True(Ftp.Connect(), Ftp.LastErrorText)
                ' The server's files are compared with the copies in PathAppDataDownloads, where
                ' the official file was copied above.
                QuesVersionCheckFiles = Ftp2UpdatesFind(Ftp, ModInfo.Drivers, EnumUpdateCheckFolder.QuestionPro, FtpStartsWithSeasonAndOrgcode(), "*", PathAppDataDownloads, "", True, False, False)
                Ftp2Disconnect(Ftp)
                ' Calling the completion handler directly turns the label into the red update
                ' prompt.
                QuesVersionCheckRunWorkerCompleted(Nothing, Nothing)
                Assert.Equal("Click here to update: BQF sample questions", Mdi.LabQuesVersionCheck.Text)
                Assert.Equal(Drawing.Color.Red, Mdi.LabQuesVersionCheck.BackColor)
            End Using
        Finally
            ' The downloaded copy is removed even if an assert fails.
            File.Delete(Downloaded)
        End Try
    End Sub

End Class
