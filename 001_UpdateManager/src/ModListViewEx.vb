Module ModListViewEx

    ''' <summary>
    ''' Sets the text of the subitem with that index or column name. ImageKey (a key or index of the
    ''' list's SmallImageList; "" or -1 for none) is kept in the subitem's Tag, where ListViewEx
    ''' draws it in columns added with ImageFlag.
    ''' </summary>
    Public Sub LsvSubitem(Item As ListViewItem, IndexOrKey As Object, Text As String, Optional ImageKey As Object = "")
        Dim Subitem As ListViewItem.ListViewSubItem = Item.SubItems(IndexOrKey)
        Subitem.Text = Text
        Subitem.Tag = CStr(ImageKey)
    End Sub

End Module
