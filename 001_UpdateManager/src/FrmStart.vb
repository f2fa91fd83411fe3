' Start window of the update manager. On load it builds the FtpDrivers list from database file
' names in the program folder. Its buttons run an FTP round-trip test, wipe the application-data
' folder, open a manual trouble report, or hand off to the FTP update dialog. The Find Files
' button sets up the shared FrmFtp instance, shows it modally and then ends the process, so the
' update dialog is the last thing that runs.
Option Explicit On

Imports System.IO
Imports Chilkat

Public Class FrmStart

    Private Sub FrmStart_Load(sender As Object, e As EventArgs) Handles Me.Load

        FrmInit(Me, Nothing, FormGetTitle(""), PanBar, {ButExOk, ButExCancel})
        ButExOk.Text = "Find Files to Update"
        StatusBarInit(Nothing, ToolStripStatusLabelMessage, ToolStripProgressBar1, ToolStripStatusLabelProgress)

        ' The truncated file name is split on spaces and its second token is added to FtpDrivers,
        ' so each name needs a space there or Tokens(1) raises an index error.
        For Each FiDatabase As FileInfo In New DirectoryInfo(PathProgFiles).GetFiles("Org*.datadb")
            Dim Tokens() As String = Truncate(FiDatabase.Name, ".", "").Split(" ")
            FtpDrivers.Add(Tokens(1))
        Next

    End Sub

    Private Sub GbxBulletins_MouseClick(sender As Object, e As MouseEventArgs)
        Announcements1.WebBroAnnouncement.Refresh()
    End Sub

    Private Sub ButTest_Click(sender As Object, e As EventArgs) Handles ButExTest.Click

        ' The temporary name is OrgCodex followed by the random value, padded to at least ten
        ' digits and cut to exactly ten characters, so a value of 42 gives "0000000042".
        Dim FiTemp As New FileInfo(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\" & OrgCodex.ToString & RandomGet(0, -1).ToString("0000000000").Substring(0, 10) & ExtWithDot(EnumExt.txt))
        FileWriteAllText(FiTemp.FullName, "Test", False)
        Dim TextErrors As New List(Of String)
        ' The checks below are nested: directory listing, upload, download, then delete. Each step
        ' runs only if the previous one succeeded, so only the first failure is recorded.
        Dim FtpObj As Ftp2 = Ftp2Connect(EnumConnectToSite.BrideRexComFtp, True, True, False)
        If FtpObj IsNot Nothing Then
            Dim RemoteDir As String

            UpdateMessage(True, "Testing directory read")
            RemoteDir = FtpObj.Account & "/UpdateManager/"
            If Ftp2GetDirectoryListing(FtpObj, RemoteDir, "", "", False, True).Exists = True Then
                Dim FtpFiles(0) As Ftp2File
                FtpFiles(0).Name = RemoteDir & FiTemp.Name
                FtpFiles(0).LocalFi = FiTemp
                FtpFiles(0).DateTime = FiTemp.CreationTime
                UpdateMessage(True, "Testing file upload")
                If Ftp2Upload(FtpObj, FtpFiles, False, True) Then
                    UpdateMessage(True, "Testing file download")
                    If Ftp2Download(FtpObj, FtpFiles, False, True) Then
                        UpdateMessage(True, "Testing file delete")
                        ' Deletion is given the site value rather than the open FtpObj.
                        If Ftp2Delete(EnumConnectToSite.BrideRexComFtp, FtpFiles, True) = True Then
                        Else
                            TextErrors.Add("Cannot delete test file")
                        End If
                    Else
                        TextErrors.Add("Cannot download test file")
                    End If
                Else
                    TextErrors.Add("Cannot update test file")
                End If
            Else
                TextErrors.Add("Cannot read directory")
            End If
            ' The local file is deleted here and again at the end. FileInfo.Delete does nothing
            ' when the file is already gone, so the later call also covers the case where no
            ' connection was made.
            FiTemp.Delete()
            Ftp2Disconnect(FtpObj)
        End If

        ' Clears the progress and message left in the status bar by the test steps before the
        ' result box appears.
        UpdateProgress(True, 0, 0, "")
        UpdateMessage(True, "")
        If TextErrors.Count = 0 Then
            MessageBox.Show("Tests performed successfully with no errors reported.", ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            MessageBox.Show("The following error occured:" & vbLf & vbLf & Join(TextErrors.ToArray, vbNewLine), ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
        FiTemp.Delete()

    End Sub

    Private Sub ButReset_Click(sender As Object, e As EventArgs) Handles ButExReset.Click

        ' Button2 as the default makes Enter answer No. Only Yes deletes, and each listed folder
        ' is removed with all its contents, while a missing folder is skipped.
        If MessageBox.Show("Are you sure you want to reset? This will delete all program settings for all " & BibleBowlQuiz(OrgCodex) & " software.", ProgTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            Dim Folders() As String = {PathAppData}
            For Each Folder As String In Folders
                Dim DiFolder As New DirectoryInfo(Folder)
                If DiFolder.Exists = True Then
                    DiFolder.Delete(True)
                End If
            Next
            MessageBox.Show("Done.", ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub

    ''' <summary>
    ''' End stops the process at once, without closing forms normally.
    ''' </summary>
    Private Sub ButExCancel_Click(sender As Object, e As EventArgs) Handles ButExCancel.Click

        End

    End Sub

    Private Sub ButExOk_Click(sender As Object, e As EventArgs) Handles ButExOk.Click

        UpdateCursor(True, Cursors.WaitCursor)

        Dim NbCodexes As Integer
        Dim DiProgFiles As New DirectoryInfo(PathProgFiles)
        For Each FiSecurityKey As FileInfo In DiProgFiles.GetFiles("SecurityKey*.txt")
            NbCodexes += 1
        Next

        ' All public properties are set before ShowDialog. Dispose afterwards releases the default
        ' instance, since a form shown modally is not disposed when it closes.
        With FrmFtp
            .PublicFolder = EnumUpdateCheckFolder.UpdateManager
            .PublicPathTo = PathProgFiles
            .PublicPathToUpdateables = PathAppDataDatabases
            .PublicPattern = String.Empty
            .PublicStartsWithFilter = String.Empty
            .PublicUseVersions = True
            .PublicShowAll = True
            .ShowDialog()
            .Dispose()
        End With

        ' After the update dialog closes, the cursor is restored and the program ends, so this
        ' window is never used again.
        UpdateCursor(True, Cursors.Default)
        End

    End Sub

    Private Sub ButExTroubleReport_Click(sender As Object, e As EventArgs) Handles ButExTroubleReport.Click

        ' Opens the exception form in manual-report mode and disposes it afterwards, as is done
        ' for FrmFtp.
        With FrmException
            .PublicManualReport = True
            .ShowDialog()
            .Dispose()
        End With

    End Sub

End Class
