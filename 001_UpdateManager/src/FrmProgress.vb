''' <summary>
''' Shows what is being done (PublicMessage) and how far (ProgressBar1) during FTP transfers.
''' Cancel sets ProgressCanceled, which the transfer loops poll between files.
''' </summary>
Friend Class FrmProgress

    Public Property PublicMessage As EnumMessage
        Get
            Return HoldMessage
        End Get
        Set(value As EnumMessage)
            HoldMessage = value
            LabMessage.Text = MessageText(CInt(value).ToString)
        End Set
    End Property

    Private HoldMessage As EnumMessage

    Private Sub FrmProgress_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ProgressCanceled = False
    End Sub

    Private Sub ButCancel_Click(sender As Object, e As EventArgs) Handles ButCancel.Click
        ProgressCanceled = True
        ButCancel.Enabled = False
    End Sub

End Class
