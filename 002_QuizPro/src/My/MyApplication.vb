' Sets up the quiz program at launch: it names the program and its allowed organisation codes,
' loads settings, shows a splash screen, checks the user, makes the data folder, loads text,
' questions and ranges, then closes the splash and shows an ad. Exceptions nobody catches are sent
' to one handler and end the program.
Namespace My
    Partial Class MyApplication
        Private Sub MyapplicationStartup(sender As Object, e As ApplicationServices.StartupEventArgs) Handles Me.Startup
            ProgInfo.Id = EnumProgId.QuizPro
            ProgInfo.Orgcodes = "/BBT/BBB/AG/PH/UPCJR/UPCSR/AACS/MACSA/OVBQ/FM/BQF/CMA/NAZ/"

            CommonStart(False, 0, "", "", "")

            SettingsExceptionInit()
            SettingsRead(0, SettingsExceptionFile, SettingsException)

            SettingsQuesInit()
            SettingsRead(0, SettingsQuesFile, SettingsQues)

            SettingsLocalInit()
            SettingsRead(0, SettingsLocalFile, SettingsLocal)
            SettingsSave(0, SettingsLocalFile, SettingsLocal)
            SettingsStart()

            SplashShow()
            UserCheck(FrmUser, False)

            PathQuizPro = PathAppData & "\Quiz-Pro"
            ' CreateDirectory does not fail when the folder already exists, so this runs safely on
            ' every start.
            My.Computer.FileSystem.CreateDirectory(PathQuizPro)

            TextStart()

            ' QuesStart runs only for these five codes, but QuizProRangesPop below runs for every
            ' code.
            Select Case ModInfo.Orgcodex
                Case EnumOrgcodex.BBT,
                     EnumOrgcodex.BBB,
                     EnumOrgcodex.PH,
                     EnumOrgcodex.BQF,
                     EnumOrgcodex.JBQ
                    QuesStart()
            End Select
            QuizProRangesPop()

            SplashClose()
            AdShow()
        End Sub

        Private Sub MyApplication_UnhandledException(sender As Object, e As ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            ExceptionHandler(e.Exception)
            ' Setting this to True closes the program once the handler returns, instead of letting
            ' it keep running.
            e.ExitApplication = True
        End Sub
    End Class
End Namespace
