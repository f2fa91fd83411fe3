''' <summary>
''' A Button that ButtonExInit styles (flat, Iml16x16 art). Enabling or disabling it recolours it
''' and swaps its _White/_Black image through ButtonExColors.
''' </summary>
Public Class ButtonEx
    Inherits Button

    Private Sub ButtonEx_EnabledChanged(sender As Object, e As EventArgs) Handles Me.EnabledChanged
        ButtonExColors(Me)
    End Sub

End Class
