''' <summary>
''' Text drawn into a picture (PicText) that can be taller than the panel showing it (PanText); the
''' scroll bar VscManual moves the picture up by its value.
''' </summary>
Public Class PictureBoxHilite

    Public Sub Clear()
        PicText.Image = Nothing
        VscManual.Value = 0
        PicText.Top = 0
    End Sub

    Private Sub VscManual_ValueChanged(sender As Object, e As EventArgs) Handles VscManual.ValueChanged
        PicText.Top = -VscManual.Value
    End Sub

End Class
