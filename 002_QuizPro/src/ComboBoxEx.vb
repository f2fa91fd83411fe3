''' <summary>
''' A label and a combo box on one line, like TextBoxEx: the combo box sits 1 pixel right of the
''' label and keeps its own width.
''' </summary>
Public Class ComboBoxEx

    ''' <summary>
    ''' Raised with this control as sender, not the inner combo box, so handlers receive the
    ''' ComboBoxEx itself.
    ''' </summary>
    Public Event CboSelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Setting the label text does not move the combo box; only LabWidth repositions it.
    ''' </summary>
    Public Property LabText() As String
        Get
            Return Lab.Text
        End Get
        Set(ByVal value As String)
            Lab.Text = value
        End Set
    End Property

    Public Property LabWidth() As Integer
        Get
            Return Lab.Width
        End Get
        Set(ByVal value As Integer)
            Lab.Width = value
            ' Keeps the combo box 1 pixel right of the label; for example, a label at Left 0 with
            ' Width 80 puts the combo box at Left 81.
            Cbo.Left = Lab.Left + Lab.Width + 1
        End Set
    End Property

    Public Property LabBorderStyle() As System.Windows.Forms.BorderStyle
        Get
            Return Lab.BorderStyle
        End Get
        Set(ByVal value As System.Windows.Forms.BorderStyle)
            Lab.BorderStyle = value
        End Set
    End Property

    Public Property CboText() As String
        Get
            Return Cbo.Text
        End Get
        Set(ByVal value As String)
            Cbo.Text = value
        End Set
    End Property

    Public Property CboWidth() As Integer
        Get
            Return Cbo.Width
        End Get
        Set(ByVal value As Integer)
            ' Changing the width leaves the combo box's left edge where it was.
            Cbo.Width = value
        End Set
    End Property

    Private Sub Cbo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo.SelectedIndexChanged
        RaiseEvent CboSelectedIndexChanged(Me, e)
    End Sub

End Class
