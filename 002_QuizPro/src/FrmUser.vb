''' <summary>
''' Asks who uses this computer account: the caller sets PublicAccount (and PublicCode when known)
''' and reads PublicCode back after OK.
''' </summary>
Friend Class FrmUser
    Public PublicAccount As String = String.Empty
    Public PublicCode As String = String.Empty

    Private Sub FrmUser_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        FrmInit(Me, My.Resources.User_16, "User", PanBar, New Button() {ButExOk, ButExCancel})
        LabAccount.Text = "Computer user: " & PublicAccount
        TxtCode.Text = PublicCode
    End Sub

    Private Sub ButExOk_Click(sender As Object, e As EventArgs) Handles ButExOk.Click
        PublicCode = TxtCode.Text
    End Sub
End Class
