''' <summary>
''' Sorts list view items by the text of one column.
''' </summary>
Friend Class ListViewItemComparer
    Implements IComparer
    Private ColumnIndex As Integer
    Sub New(ByVal InColumnIndex As Integer)
        ColumnIndex = InColumnIndex
    End Sub
    Private Function IComparerCompare(ByVal InX As Object, ByVal InY As Object) As Integer Implements IComparer.Compare
        Return String.Compare(CType(InX, ListViewItem).SubItems(ColumnIndex).Text, CType(InY, ListViewItem).SubItems(ColumnIndex).Text)
    End Function
End Class
