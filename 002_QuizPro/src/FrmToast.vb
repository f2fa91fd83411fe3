''' <summary>
''' A small window over the game with a title and one line per message. It takes no focus, so
''' play goes on while it shows; the caller closes it.
''' </summary>
Friend Class FrmToast

    Public Sub New(Title As String, Messages As List(Of String))
        InitializeComponent()
        LabTitle.Text = Title
        LabMessages.Text = Join(Messages.ToArray, vbLf)
    End Sub

    Protected Overrides ReadOnly Property ShowWithoutActivation As Boolean
        Get
            Return True
        End Get
    End Property

End Class
