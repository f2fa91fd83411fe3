Namespace My
    Partial Class MyApplication
        Private Sub MyApplication_Startup(sender As Object, e As ApplicationServices.StartupEventArgs) Handles Me.Startup
            ' Sets the program id at application startup, before CommonStart runs and before any
            ' form loads.
            ProgInfo.Id = EnumProgId.UpdateManager

            CommonStart(False)
        End Sub
    End Class
End Namespace
