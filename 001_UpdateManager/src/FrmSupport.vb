Imports System.IO
Imports System.Windows.Forms

Public Class FrmSupport

    Private Sub FrmSupport_Load(sender As Object, e As EventArgs) Handles Me.Load

        ModCommon.FrmInit(Me, My.Resources.HelpSupport_16, Nothing, PanBar, New Button() {ButExClose})

        ' Invariant culture keeps the slashes whatever the user's regional date separator is.
        LabPeriod.Text = "This version is eligible for technical support and program updates through " & HelpEnds().ToString("MM/dd/yyyy", Globalization.DateTimeFormatInfo.InvariantInfo) & "."

        WebBroExBulletins.ShowLoadingMessage = True
        ' The form is shown before the blocking steps below, so it is visible while the bulletin
        ' page loads and the check finishes.
        Me.Show()

        WebBroExBulletins.WebBro.Navigate("http://www.vendor-support.example/support/software_data.html")

        ' Polls every half second with no time limit until the FTP check leaves the Connecting
        ' state.
        Do Until ModFtp2.FtpResult <> ModFtp2.EnumFtpResult.Connecting
            ModCommon.Wait(1 / 2, True)
        Loop

        If ModFtp2.UserVersionCheckFiles.Count > 0 Then

            Dim ImlSmall As New ImageList
            ImlSmall.Images.Add(My.Resources.UpdateOutdated)
            LsvExFiles.SmallImageList = ImlSmall
            ModCommon.LsvColAdd(Me.LsvExFiles, "FileLocal", "File", 0, HorizontalAlignment.Left, -1, False)
            ModCommon.LsvColAdd(Me.LsvExFiles, "VersionLocal", "Your Version", 75, HorizontalAlignment.Center, -1, False)
            ModCommon.LsvColAdd(Me.LsvExFiles, "VersionRemote", "New Version", 75, HorizontalAlignment.Center, -1, False)
            ModCommon.LsvColWidth(Me.LsvExFiles, "FileLocal", False)

            For Each Ftp2Fil In ModFtp2.UserVersionCheckFiles

                ' Only files older than the remote version are listed, so the list can stay empty
                ' even when files were checked.
                If Ftp2Fil.LocalVersion < Ftp2Fil.Version Then

                    Dim LviFile As ListViewItem = ModCommon.LsvItemAdd(Me.LsvExFiles)
                    ModListViewEx.LsvSubitem(LviFile, "FileLocal", Ftp2Fil.LocalFi.Name)
                    ' The subitem keys must match the column names added above.
                    LviFile.SubItems("VersionLocal").Text = Ftp2Fil.LocalVersion.ToString
                    LviFile.SubItems("VersionRemote").Text = Ftp2Fil.Version.ToString

                End If

            Next

        End If

        If LsvExFiles.Items.Count = 0 Then
            LabFiles.Text = "All files are up to date."
        End If

    End Sub

    Private Sub ButExTroubleReport_Click(sender As Object, e As EventArgs) Handles ButExTroubleReport.Click

        Dim CreateReport As Boolean = True

        If LsvExFiles.Items.Count > 0 Then
            ' No is the default button, so pressing Enter cancels the report.
            If MessageBox.Show("Updates are available for this program. Run Update Manager to get these files before you submit a trouble report." & ControlChars.NewLine & ControlChars.NewLine & _
                               "Continue with trouble report?", ModCommon.ProgTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                CreateReport = False
            End If
        End If

        If CreateReport = True Then
            With FrmException
                .PublicManualReport = True
                .ShowDialog()
                ' Disposing the default instance means the next use starts from a fresh form.
                .Dispose()
            End With
        End If

    End Sub

    Private Sub WebBrowserBulletins_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs)


    End Sub

End Class
