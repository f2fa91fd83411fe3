''' <summary>
''' Wraps a WebBrowser that, while ShowLoadingMessage is set, hides the page behind a loading label
''' until the document completes, timing from the last Navigating event.
''' </summary>
Public Class WebBrowserEx

  Public Property ShowLoadingMessage As Boolean
    Get
      Return HoldMessageFlag
    End Get
    Set(value As Boolean)
      HoldMessageFlag = value
      If HoldMessageFlag Then
        WebBro.Visible = False
        LabLoading.Visible = True
      Else
        LabLoading.Visible = False
        WebBro.Visible = True
      End If
    End Set
  End Property

  Private HoldMessageFlag As Boolean
  Private NavigatingStarted As Date

  Private Sub WebBro_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs) Handles WebBro.DocumentCompleted
    If HoldMessageFlag Then
      ' Busy-waits with DoEvents; CInt rounds, so the loop ends once about 1.5 seconds have passed
      ' since navigation began.
      Do While CInt(Now.Subtract(NavigatingStarted).TotalSeconds) < 2
        Application.DoEvents()
      Loop
      LabLoading.Visible = False
      WebBro.Visible = True
    End If
  End Sub

  Private Sub WebBro_Navigating(sender As Object, e As WebBrowserNavigatingEventArgs) Handles WebBro.Navigating
    NavigatingStarted = Now
  End Sub

End Class
