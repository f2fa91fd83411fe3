''' <summary>
''' User control that pairs a title label (LabTitle) with a value label (Lab) and exposes their
''' text, sizes and border through wrapper properties. Setting LabTitleWidth also moves and resizes
''' Lab so that it fills the rest of the control, and clicks on Lab are passed on as LabMouseClick.
''' </summary>
Public Class LabelEx

    ''' <summary>
    ''' The event is declared with EventArgs but raised with MouseEventArgs, so handlers can cast e
    ''' to read the button and position.
    ''' </summary>
    Public Event LabMouseClick(sender As Object, e As EventArgs)

    Public Property LabTitleText() As String
        Get
            Return LabTitle.Text
        End Get
        Set(ByVal value As String)
            LabTitle.Text = value
        End Set
    End Property

    Public Property LabTitleWidth() As Integer
        Get
            Return LabTitle.Width
        End Get
        Set(ByVal value As Integer)
            LabTitle.Width = value
            ' Lab starts one pixel past the title; with the title at Left 0 and width 80 in a
            ' 300-wide control, Lab gets Left 81 and Width 219.
            Lab.Left = LabTitle.Left + LabTitle.Width + 1
            Lab.Width = Me.ClientSize.Width - LabTitle.Width - 1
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
            ' This only resizes Lab without moving it, and a later LabTitleWidth set overwrites
            ' the width.
            Lab.Width = value
        End Set
    End Property

    Public Property LabHeight() As Integer
        Get
            Return Lab.Height
        End Get
        Set(ByVal value As Integer)
            Lab.Height = value
        End Set
    End Property

    Private Sub Lab_MouseClick(sender As Object, e As MouseEventArgs) Handles Lab.MouseClick
        ' Only clicks on Lab are forwarded, with Lab itself as the sender; clicks on the title
        ' raise nothing.
        RaiseEvent LabMouseClick(sender, e)
    End Sub

End Class
