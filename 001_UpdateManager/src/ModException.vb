Module ModException

    Public Const EmailTroubleReport As String = "support@vendor-support.example"

    ''' <summary>
    ''' The statement recorded before each SQL call, so that a trouble report can name it.
    ''' </summary>
    Public ExceptionSqlLast As String = String.Empty

#Region " === SettingsException ===== "

    Public Enum EnumSettingsException
        Name
        Email
    End Enum
    Public SettingsException(0, [Enum].GetNames(GetType(EnumSettingsException)).Length - 1) As ModSettingsFile.StructSettings
    Public SettingsExceptionFile As String
    Public Sub SettingsExceptionInit()

        SettingsExceptionFile = PathAppDataSettings & "\Exception" & ExtWithDot(EnumExt.txt)
        Call ModSettingsFile.SettingsField(0, SettingsException, EnumSettingsException.Name, ModSettingsFile.EnumSettingsType.Str, "")
        Call ModSettingsFile.SettingsField(0, SettingsException, EnumSettingsException.Email, ModSettingsFile.EnumSettingsType.Str, "")

    End Sub

#End Region

    ''' <summary>
    ''' Shows the trouble report for an exception nothing else caught.
    ''' </summary>
    Public Sub ExceptionHandler(ex As Exception)

        With FrmException
            .PublicManualReport = False
            .PublicException = ex
            .ShowDialog()
            .Dispose()
        End With

    End Sub

End Module
