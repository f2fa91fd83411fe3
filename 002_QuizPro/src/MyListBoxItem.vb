''' <summary>
''' A list or combo box entry: Text is shown, ItemData (a number) and Tag travel with it.
''' </summary>
Friend Class MyListBoxItem
    Public Text As String
    Public ItemData As Integer
    Public Tag As Object

    Public Sub New(Text As String, ItemData As Integer, Tag As Object)
        Me.Text = Text
        Me.ItemData = ItemData
        Me.Tag = Tag
    End Sub

    Public Overrides Function ToString() As String
        Return Text
    End Function
End Class
