''' <summary>
''' Builds a trouble report and, on Send Report, saves the reporter's name and email and emails the
''' typed description with the report. The report holds the program, org, computer, last file
''' written, last SQL and the log file. The caller sets PublicManualReport or PublicException before
''' the form loads. Load reads the saved name and email back into the text boxes.
''' </summary>
Friend Class FrmException

    Public PublicManualReport As Boolean
    Public PublicException As Exception

    Private Sub FrmException_Load(sender As Object, e As EventArgs) Handles Me.Load

        FrmInit(Me, Nothing, "Trouble Report", PanBar, {ButExOk, ButExCancel})
        ButExOk.Text = "Send Report"

        ' The report is put together before the settings are read: reading them may write the
        ' settings file, which would then stand as the last file.
        Dim Report As New List(Of String)
        Report.Add("Program: " & ProgTitle() & " " & ProgVersion)
        Report.Add("Org: " & OrgCodex.ToString & " " & Theme)
        Report.Add("Computer: " & ComputerId)
        ' A manual report has no exception line, so PublicException may be left Nothing only when
        ' PublicManualReport is True.
        If Not PublicManualReport Then
            Report.Add("Exception: " & PublicException.ToString)
        End If
        Report.Add("Last file: " & ExceptionFileLast)
        Report.Add("Last SQL: " & ExceptionSqlLast)
        Report.Add("Log:")
        ' The whole log file is added as one entry, and only when it exists.
        If IO.File.Exists(FileLog) Then Report.Add(My.Computer.FileSystem.ReadAllText(FileLog))
        TxtReport.Text = Join(Report.ToArray, vbCrLf)

        SettingsExceptionInit()
        SettingsRead(0, SettingsExceptionFile, SettingsException)
        TxtExName.TxtText = SettingsException(0, EnumSettingsException.Name).Str
        TxtExEmail.TxtText = SettingsException(0, EnumSettingsException.Email).Str

    End Sub

    Private Sub ButExOk_Click(sender As Object, e As EventArgs) Handles ButExOk.Click

        ' The name and email are saved before the send, so the next report starts with them
        ' whatever EmailSend reports.
        SettingsException(0, EnumSettingsException.Name).Str = TxtExName.TxtText
        SettingsException(0, EnumSettingsException.Email).Str = TxtExEmail.TxtText
        SettingsSave(0, SettingsExceptionFile, SettingsException)

        ' EmailSend tells the user whether the report went out.
        EmailSend(TxtExName.TxtText, TxtExEmail.TxtText, EmailTroubleReport, "Trouble Report " & ProgTitle() & " " & OrgCodex.ToString & " " & ComputerId, TxtDescription.Text & vbCrLf & vbCrLf & TxtReport.Text, True, False, True)

    End Sub

End Class
