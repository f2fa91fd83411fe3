''' <summary>
''' Trouble reports sent through EmailSend to the local SMTP server of tests/servers/smtp.sh, which
''' stores each message in the maildir below.
''' </summary>
Public Class ExceptionTests

    ''' <summary>
    ''' The maildir "new" folder where the test SMTP server drops each delivered message. MailWith
    ''' reads every file in it.
    ''' </summary>
    Private ReadOnly MailNew As String = Path.Combine(Path.GetTempPath(), "updatemanager-smtp", "mail", "new")

    <Fact> Public Sub TroubleReportButtonSendsTheReportAndRemembersTheSender()
        TestEnv.Init()
        ' This line is written to the log, so the report that attaches the log must contain it.
        LogFileWrite("Program started")
        ' A random token in the message lets MailWith find this test's mail among mail left by
        ' earlier runs in the shared folder.
        Dim Token As String = Guid.NewGuid.ToString("N")
        Dim Message As String = ""
        Using Frm As New FrmStart
            Frm.Show()
            ' The driver timer starts before the click, so it can fill in and send the dialog that
            ' the click opens.
            Using Driver = DialogDriver(Sub(Dlg)
                                            Dlg.TxtExName.TxtText = "Pat Tester"
                                            Dlg.TxtExEmail.TxtText = "pat@example.com"
                                            Dlg.TxtDescription.Text = "Nothing downloads " & Token
                                        End Sub)
                Frm.ButExTroubleReport.PerformClick()
            End Using
        End Using
        Message = MailWith(Token)
        Assert.Contains("From: ""Pat Tester"" <pat@example.com>", Message)
        Assert.Contains("To: support@vendor-support.example", Message)
        Assert.Contains("Org: BQF Quiz", Message)
        Assert.Contains("Computer: " & ComputerId, Message)
        Assert.Contains("Last file: " & FileLog, Message)
        Assert.Contains("Program started", Message)
        ' The report came from the button and not from an exception, so it has no exception line.
        Assert.DoesNotContain("Exception:", Message)
        ' Sending also stores the sender's name and email in the exception settings file.
        Dim Settings As String = File.ReadAllText(SettingsExceptionFile)
        Assert.Contains("Name=Pat Tester", Settings)
        Assert.Contains("Email=pat@example.com", Settings)
    End Sub

    <Fact> Public Sub ExceptionHandlerSendsTheExceptionWithTheLastFileAndSql()
        TestEnv.Init()
        ' Saving the sender beforehand lets the handler's report carry it even though the driver
        ' fills nothing.
        SettingsExceptionInit()
        SettingsException(0, EnumSettingsException.Name).Str = "Lee Known"
        SettingsException(0, EnumSettingsException.Email).Str = "lee@example.com"
        SettingsSave(0, SettingsExceptionFile, SettingsException)
        Dim Token As String = Guid.NewGuid.ToString("N")
        ' The write makes this file the last file that the report names.
        FileWriteAllText(PathAppDataTemp & "/Scores.txt", "", False)
        ExceptionSqlLast = "SELECT * FROM Ques WHERE QuesKey=@QuesKey"
        Dim Ex As Exception = Nothing
        ' Throwing and catching gives the exception a stack trace, and that trace names this test
        ' method.
        Try
            Throw New InvalidOperationException("Scores file is locked " & Token)
        Catch Thrown As Exception
            Ex = Thrown
        End Try
        Using Driver = DialogDriver(Nothing)
            ExceptionHandler(Ex)
        End Using
        Dim Message As String = MailWith(Token)
        Assert.Contains("From: ""Lee Known"" <lee@example.com>", Message)
        Assert.Contains("Exception: System.InvalidOperationException: Scores file is locked " & Token, Message)
        Assert.Contains("ExceptionHandlerSendsTheExceptionWithTheLastFileAndSql", Message)
        Assert.Contains("Last file: " & PathAppDataTemp & "/Scores.txt", Message)
        Assert.Contains("Last SQL: SELECT * FROM Ques WHERE QuesKey=@QuesKey", Message)
    End Sub

    <Fact> Public Sub EmailSendReturnsTrueForAMailSent()
        Dim Token As String = Guid.NewGuid.ToString("N")
        ' All three flags are False here. The call must return True and the mail must arrive
        ' exactly once.
        Assert.True(EmailSend("Pat Tester", "pat@example.com", EmailTroubleReport, "Report " & Token, "Body", False, False, False))
        MailWith(Token)
    End Sub

    ''' <summary>
    ''' While the report dialog is open: fills it, clicks Send Report, and closes the message box
    ''' EmailSend shows.
    ''' </summary>
    Private Function DialogDriver(Fill As Action(Of FrmException)) As Timer
        ' Sent makes the dialog get filled and submitted only once, although the timer keeps
        ' ticking until disposed.
        Dim Sent As Boolean
        Dim Tmr As New Timer With {.Interval = 100}
        AddHandler Tmr.Tick, Sub()
                                 ' ToList takes a snapshot, because closing forms changes
                                 ' OpenForms during the loop.
                                 For Each Frm In Application.OpenForms.Cast(Of Form).ToList
                                     ' Message boxes are matched by type name, and any box open at
                                     ' a tick is closed, including the one EmailSend shows.
                                     If Frm.GetType.Name = "MessageBoxForm" Then
                                         Frm.Close()
                                     ElseIf TypeOf Frm Is FrmException AndAlso Frm.Visible AndAlso Not Sent Then
                                         Sent = True
                                         Dim Dlg = DirectCast(Frm, FrmException)
                                         If Fill IsNot Nothing Then Fill(Dlg)
                                         ' Clicked from the message loop, so this timer keeps
                                         ' ticking while EmailSend's message box is up.
                                         Dlg.BeginInvoke(New Action(AddressOf Dlg.ButExOk.PerformClick))
                                     End If
                                 Next
                             End Sub
        Tmr.Start()
        ' The caller disposes this timer with Using, which stops the ticks once the click has
        ' returned.
        Return Tmr
    End Function

    Private Function MailWith(Token As String) As String
        ' Assert.Single fails if no message or more than one carries the token. There is no
        ' waiting, so the mail must already be in the folder.
        Return Assert.Single(Directory.GetFiles(MailNew).Select(Function(F) File.ReadAllText(F)).Where(Function(T) T.Contains(Token)))
    End Function

End Class
