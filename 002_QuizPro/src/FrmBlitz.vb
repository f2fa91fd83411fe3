''' <summary>
''' Shows the form, loads a shop page in its browser, then stays in Load until FtpResult leaves
''' Connecting.
''' </summary>
Public Class FrmBlitz

	Private Sub FrmBlitz_Load(sender As Object, e As EventArgs) Handles Me.Load
		FrmInit(Me, My.Resources.Blitz_16, Nothing, PanBar, {ButExClose})

		' Called before the wait loop so the window appears while Load is still running.
		Show()

		WebBrowser1.ScriptErrorsSuppressed = True
		WebBrowser1.Navigate("http://shop.example?source=desktop")

		While FtpResult = EnumFtpResult.Connecting
			Wait(0.5F, True)
		End While
	End Sub
End Class
