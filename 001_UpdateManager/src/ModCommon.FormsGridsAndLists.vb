' Shared Windows Forms helpers that set up dialogs, build window titles, size and search
' DataGridView and ListView controls, group list items by file extension and map a point to a
' RichTextBox character. The routines work directly on the controls passed in and keep no state of
' their own, though title building reads module values such as OrgCodex, Theme and ProgVersion.
' Some helpers depend on each other's conventions. LsvGroupsAddExt sets the group tags that
' LsvGroupTagFind matches against file names, so groups must exist before items are assigned.
' LsvItemAdd names every subitem after its column, which LsvFindItem relies on when it looks up a
' subitem by column name.
Imports System.ComponentModel
Imports ChilkatDotNet2.Chilkat
Imports System.Drawing.Drawing2D
Imports ChilkatDotNet2
Imports System.Text.RegularExpressions

Partial Module ModCommon
    ''' <summary>
    ''' Buttons are typed Object, so their properties are resolved at run time and any button-like
    ''' control will do. Each button gets the next tab index in array order, starting at 0. Buttons
    ''' with the recognised OK, Cancel or Close names are also wired to the form's accept and cancel
    ''' keys.
    ''' </summary>
    Public Sub FrmInit(ByRef Frm As Form, ImgTemp As Image, TextTemp As String, ByRef PanBar As Panel, ByRef Buts() As Object)
        If ImgTemp IsNot Nothing Then
            Frm.Icon = BmpIcon(ImgTemp)
        End If
        ' Menu-style captions are cleaned for the title bar, so "&Open..." becomes "Open". An
        ' empty TextTemp leaves the existing form text unchanged.
        If TextTemp <> "" Then
            TextTemp = TextTemp.Replace("...", "")
            TextTemp = TextTemp.Replace("&", "")
            Frm.Text = TextTemp
        End If
        ' The bar is stretched to the form's width and anchored on both sides, so it keeps
        ' spanning the form when the form is resized.
        If PanBar IsNot Nothing Then
            With PanBar
                .Left = 0
                .Width = Frm.Width
                .Anchor = AnchorStyles.Left Or AnchorStyles.Right
            End With
        End If
        Dim TabIndex As Integer
        ' Buttons with names that are not recognised still use up a tab index, so the tab order
        ' always follows the array order.
        If Buts IsNot Nothing Then
            For Each But As Object In Buts
                Dim Flag As Boolean
                But.TabIndex = TabIndex
                TabIndex += 1

                Flag = (But.Name = "ButExOk" OrElse But.Name = "ButXOk")
                ' The OK button gets a DialogResult of OK, an image key from FrmBitmaps.Iml16x16
                ' and "&OK" as text, which makes Alt+O its mnemonic.
                If Flag Then
                    Frm.AcceptButton = But
                    With But
                        Frm.AcceptButton = But
                        .DialogResult = DialogResult.OK
                        .ImageAlign = ContentAlignment.MiddleCenter
                        .TextImageRelation = TextImageRelation.ImageBeforeText
                        .ImageKey = ImageListGetKey(FrmBitmaps.Iml16x16, "DialogOk_White")
                        .Text = "&OK"
                    End With
                    Continue For
                End If

                Flag = (But.Name = "ButExCancel" OrElse But.Name = "ButXCancel")
                If Flag Then
                    Frm.CancelButton = But
                    With But
                        Frm.CancelButton = But
                        .DialogResult = DialogResult.Cancel
                        .ImageAlign = ContentAlignment.MiddleCenter
                        .TextImageRelation = TextImageRelation.ImageBeforeText
                        .ImageKey = ImageListGetKey(FrmBitmaps.Iml16x16, "DialogCancel_White")
                        .Text = "&Cancel"
                    End With
                    Continue For
                End If

                Flag = (But.Name = "ButExClose" OrElse But.Name = "ButXClose")
                ' A Close button is both the accept and the cancel button, so Enter and Esc both
                ' close the dialog with an OK result.
                If Flag Then
                    But.DialogResult = DialogResult.OK
                    Frm.AcceptButton = But
                    Frm.CancelButton = But
                End If
            Next
        End If
        ' This runs after the button loop, so ButtonExInit sees the form with its buttons already
        ' configured.
        ButtonExInit(Frm)
    End Sub
    ''' <summary>
    ''' Removes every ampersand but trims dots only from the ends, unlike FrmInit, which removes
    ''' "..." anywhere. For example, "&amp;Save As..." becomes "Save As".
    ''' </summary>
    Public Function FormTitleEdit(Arg As String) As String
        Dim Retval As String = Arg
        Retval = Retval.Replace("&", "")
        Retval = Retval.Trim("."c)
        Return Retval
    End Function
    ''' <summary>
    ''' Builds the title from parts joined by " | ". The Bible part is left out when it is empty,
    ''' and a non-empty Theme is added after " - ". For example, Bible "X" with no theme gives
    ''' "&lt;title&gt; | &lt;org&gt; | X | &lt;version&gt;".
    ''' </summary>
    Public Function FormGetTitle(Bible As String) As String
        Dim Retval As String = String.Empty
        Retval = ProgTitle() & " | " & OrgcodexName(OrgCodex, False) & " | "
        If Bible <> "" Then
            Retval &= Bible & " | "
        End If
        Retval &= ProgVersion
        If Theme <> "" Then
            Retval &= " - " & Theme
        End If
        Return Retval
    End Function
    ''' <summary>
    ''' Walks up the Parent chain until it reaches a control whose name starts with "frm" in any
    ''' case. The starting control counts, so a form passed in is returned as it is. The control
    ''' passed in must be, or sit inside, a control named this way.
    ''' </summary>
    Public Function FormFromControl(Cnt As Control) As Control
        Dim Retval As Control = Cnt
        Do Until Retval.Name.ToUpper.StartsWith("FRM")
            Retval = Retval.Parent
        Loop
        Return Retval
    End Function
    ''' <summary>
    ''' Frm is untyped, so its members are resolved at run time. The border is removed first, and
    ''' then a region with rounded corners clips the form. The path is disposed once the region has
    ''' been built from it.
    ''' </summary>
    Public Sub FormRounded(Frm)
        Frm.FormBorderStyle = FormBorderStyle.None
        Dim myPath As New System.Drawing.Drawing2D.GraphicsPath
        With myPath
            .StartFigure()
            ' Each corner arc has a 40 by 40 bounding box. The figure runs clockwise: top-left
            ' corner, top edge, top-right corner, right edge, bottom-right corner, bottom edge,
            ' bottom-left corner. CloseFigure joins the end back to the start, which forms the
            ' left edge.
            .AddArc(New Rectangle(0, 0, 40, 40), 180, 90)
            .AddLine(40, 0, Frm.Width - 40, 0)
            .AddArc(New Rectangle(Frm.Width - 40, 0, 40, 40), -90, 90)
            .AddLine(Frm.Width, 40, Frm.Width, Frm.Height - 40)
            .AddArc(New Rectangle(Frm.Width - 40, Frm.Height - 40, 40, 40), 0, 90)
            .AddLine(Frm.Width - 40, Frm.Height, 40, Frm.Height)
            .AddArc(New Rectangle(0, Frm.Height - 40, 40, 40), 90, 90)
            .CloseFigure()
        End With
        Frm.Region = New System.Drawing.Region(myPath)
        Frm.BackColor = Color.Red
        myPath.Dispose()
    End Sub
    ''' <summary>
    ''' Adds up the widths of the visible columns, plus the scroll bar width and 3 pixels when
    ''' ScrollBarsFlag is set. For example, visible columns of 100 and 50 with scroll bars give 150
    ''' + scroll bar width + 3.
    ''' </summary>
    Public Sub GrdWidthCalc(ByRef Grd As DataGridView, ScrollBarsFlag As Boolean)
        Dim Width As Integer
        For Each Col As DataGridViewColumn In Grd.Columns
            If Col.Visible Then Width += Col.Width
        Next
        If ScrollBarsFlag Then Width += SystemInformation.VerticalScrollBarWidth + 3
        Grd.Width = Width
    End Sub
    ''' <summary>
    ''' Returns the x position of the named column's left edge in the grid's parent coordinates.
    ''' This is Grd.Left plus 2, plus the widths of the visible columns before it in collection
    ''' order. For example, with Left 10 and earlier widths of 80 and 60, the result is 152. The
    ''' first column returns Grd.Left + 2.
    ''' </summary>
    Public Function GrdColStartCalc(ByRef Grd As DataGridView, ColName As String) As Integer
        Dim Width As Integer
        If Grd.Columns(ColName).Index > 0 Then
            For Each Col As DataGridViewColumn In Grd.Columns
                If Col.Name = ColName Then Exit For
                If Col.Visible Then Width += Col.Width
            Next
        End If
        Return Grd.Left + 2 + Width
    End Function
    ''' <summary>
    ''' Returns the index of the first item whose text matches Arg exactly, or -1 if none does.
    ''' </summary>
    Public Function GrdCellCboFind(Cell As DataGridViewComboBoxCell, Arg As String) As Integer
        Dim Retval As Integer = -1
        For i As Integer = 0 To Cell.Items.Count - 1
            If Cell.Items(i).ToString = Arg Then
                Retval = i
                Exit For
            End If
        Next
        Return Retval
    End Function
    ''' <summary>
    ''' Returns the index of the first row whose cell in column Col has text equal to Arg, or -1 if
    ''' none does. Every row checked before a match needs a non-null value in that cell.
    ''' </summary>
    Public Function GrdCellValueFind(Grd As DataGridView, Col As String, Arg As String) As Integer
        Dim Retval As Integer = -1
        For Each Row As DataGridViewRow In Grd.Rows
            If Row.Cells(Col).Value.ToString = Arg Then
                Retval = Row.Index
                Exit For
            End If
        Next
        Return Retval
    End Function
    ''' <summary>
    ''' Works like GrdCellValueFind but compares the row Tag, so every row checked before a match
    ''' needs a Tag.
    ''' </summary>
    Public Function GrdRowTagFind(Grd As DataGridView, Arg As String) As Integer
        Dim Retval As Integer = -1
        For Each Row As DataGridViewRow In Grd.Rows
            If Row.Tag.ToString = Arg Then
                Retval = Row.Index
                Exit For
            End If
        Next
        Return Retval
    End Function
    ''' <summary>
    ''' Copies values by column name, so RowTo must have every column of Grd. The row Tag is copied
    ''' too, which keeps tag-based lookups such as GrdRowTagFind working on the copy.
    ''' </summary>
    Public Sub GrdRowCopy(Grd As DataGridView, RowFrom As DataGridViewRow, RowTo As DataGridViewRow)
        For Each Col As DataGridViewColumn In Grd.Columns
            RowTo.Cells(Col.Name).Value = RowFrom.Cells(Col.Name).Value
        Next
        RowTo.Tag = RowFrom.Tag
    End Sub
    ''' <summary>
    ''' Moves the current cell to the next visible, editable cell. It scans to the right along the
    ''' selected row and then through the following rows from column 0. If IgnoreCurrent is False,
    ''' the selected cell itself can be chosen. Nothing happens if no such cell is found or if more
    ''' than one cell is selected.
    ''' </summary>
    Public Sub GrdSelectNextValid(Grd As DataGridView, IgnoreCurrent As Boolean)
        'Will only work for single cell selected
        If Grd.SelectedCells.Count = 1 Then
            Dim ColIndex As Integer = Grd.SelectedCells(0).ColumnIndex
            'This lets you skip rows before you get to the next column
            For RowIndex As Integer = Grd.SelectedCells(0).RowIndex To Grd.Rows.Count - 1
                'invisible cells and readonly cells
                For i As Integer = ColIndex To Grd.Columns.Count - 1
                    If Grd.Rows(RowIndex).Cells(i).Visible And Not Grd.Rows(RowIndex).Cells(i).ReadOnly Then
                        'Ignoring current cell in this rowcolumn?
                        If Not IgnoreCurrent Or (i <> Grd.SelectedCells(0).ColumnIndex Or RowIndex <> Grd.SelectedCells(0).RowIndex) Then
                            Grd.CurrentCell = Grd.Rows(RowIndex).Cells(i)
                            Grd.Focus()
                            Exit Sub
                        End If
                    End If
                Next
                'Skip to first column for next row
                ColIndex = 0
            Next
        End If
    End Sub
    ''' <summary>
    ''' Prefixing the keys keeps them apart from keys already in ImlTo. For example, prefix "Sm_"
    ''' and key "Open" give "Sm_Open". Images are added in index order.
    ''' </summary>
    Public Sub ImageListMerge(ImlFrom As ImageList, ByRef ImlTo As ImageList, Prefix As String)
        For i As Integer = 0 To ImlFrom.Images.Count - 1
            ImlTo.Images.Add(Prefix & ImlFrom.Images.Keys(i), ImlFrom.Images(i))
        Next
    End Sub
    ''' <summary>
    ''' Creates an item with one subitem per column. The item's own first subitem stands for column
    ''' 0, so only later columns add a new one. Each subitem is named after its column so that
    ''' lookups by name work. Reversecolor swaps the list's fore and back colours. The list needs at
    ''' least one column. The item is added to the list and returned so the caller can fill it in.
    ''' </summary>
    Public Function LsvItemAdd(ByRef Lsv As ListView, Optional Reversecolor As Boolean = False, Optional TagTemp As String = "") As ListViewItem
        Dim Retval As New ListViewItem
        Retval.Tag = TagTemp
        Retval.Name = Lsv.Columns(0).Name
        Dim ListFore As Color = Lsv.ForeColor
        Dim ListBack As Color = Lsv.BackColor
        For Each Col As ColumnHeader In Lsv.Columns
            If Col.Index > 0 Then Retval.SubItems.Add("")
            With Retval.SubItems(Retval.SubItems.Count - 1)
                .Name = Col.Name
                If Reversecolor Then
                    .ForeColor = ListBack
                    .BackColor = ListFore
                Else
                    .ForeColor = ListFore
                    .BackColor = ListBack
                End If
            End With
        Next
        Lsv.Items.Add(Retval)
        Return Retval
    End Function
    ''' <summary>
    ''' An empty key gives -1. A numeric key is used directly as the index, so "3" gives 3. Any
    ''' other key is looked up in SmallImageList. When ImageFlag is set, a -1 result is replaced by
    ''' the index of the "Blank" image.
    ''' </summary>
    Public Function LsvImageindex(Lsv As ListView, ImageIndexKey As String, ImageFlag As Boolean) As Integer
        Dim Retval As Integer = -1
        Dim Flag As Boolean = True
        Flag = ImageIndexKey = String.Empty
        If Flag Then
        Else
            Flag = IsNumeric(ImageIndexKey)
            If Flag Then
                Retval = ImageIndexKey
            Else
                Retval = ImageListGetIndex(Lsv.SmallImageList, ImageIndexKey)
            End If
        End If
        If ImageFlag And Retval = -1 Then Retval = ImageListGetIndex(Lsv.SmallImageList, "Blank")
        Return Retval
    End Function
    Public Sub LsvColAdd(ByRef Lsv As ListView, NameTemp As String, TextTemp As String, WidthTemp As Integer, TextalignTemp As HorizontalAlignment, Imagekey As String, ImageFlag As Boolean)
        Dim ColTemp As ColumnHeader = Lsv.Columns.Add(NameTemp, TextTemp, WidthTemp, TextalignTemp, Imagekey)
        ColTemp.Tag = Val(ImageFlag)
    End Sub
    ''' <summary>
    ''' IndexKey is either a column number or a column name. The widths of all other columns are
    ''' summed, plus 4 and the scroll bar width when requested. With "-1", no column is skipped and
    ''' the list width is set to that sum. Otherwise the chosen column takes the space left over,
    ''' but only if the sum fits. For example, a width of 300 with other columns of 100 and 50 and
    ''' no scroll bar gives 154, so the chosen column becomes 146.
    ''' </summary>
    Public Sub LsvColWidth(ByRef Lsv As ListView, IndexKey As String, ScrollBarsFlag As Boolean)
        If Lsv.Columns.Count > 0 Then
            Dim ColIndex As Integer
            Dim Flag As Boolean = IsNumeric(IndexKey)
            If Flag Then
                ColIndex = IndexKey
            Else
                ColIndex = Lsv.Columns(IndexKey).Index
            End If
            Dim ColWidth As Integer
            For i As Integer = 0 To Lsv.Columns.Count - 1
                If i <> ColIndex Then
                    ColWidth = ColWidth + Lsv.Columns(i).Width
                End If
            Next
            ColWidth = ColWidth + 4
            If ScrollBarsFlag Then ColWidth = ColWidth + SystemInformation.VerticalScrollBarWidth
            If IndexKey = "-1" Then
                Lsv.Width = ColWidth
            Else
                If Lsv.Columns.Count > 0 And ColWidth <= Lsv.Width Then
                    Lsv.Columns(ColIndex).Width = Lsv.Width - ColWidth
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the width to the sum of all column widths plus 4. The scroll bar width is added
    ''' whenever the list is Scrollable, whether or not a bar is actually shown.
    ''' </summary>
    Public Sub LsvAutoSizeWidth(Lsv As ListView)
        If Lsv.Columns.Count > 0 Then
            Dim Width As Integer = 4
            If Lsv.Scrollable Then Width += SystemInformation.VerticalScrollBarWidth
            For Index As Integer = 0 To Lsv.Columns.Count - 1
                Width += Lsv.Columns(Index).Width
            Next
            Lsv.Width = Width
        End If
    End Sub
    Public Sub LsvAutoSizeHeight(Lsv As ListView)
        If Lsv.Items.Count > 0 Then
            Dim Height As Integer
            ' The header is allowed 20 pixels and each item 18. E.g. 5 items with a
            ' header: 20 + 5 * 18 = 110.
            If Lsv.HeaderStyle <> ColumnHeaderStyle.None Then Height = 20
            Height += Lsv.Items.Count * 18
            Lsv.Height = Height
        End If
    End Sub
    Public Sub LsvSelect(ByRef Lsv As ListView, Index As Integer)
        ' Clears any existing selection so that only this item stays selected, then scrolls it
        ' into view. An index past the last item is ignored.
        If Lsv.Items.Count > 0 Then
            If Index <= Lsv.Items.Count - 1 Then
                Lsv.SelectedItems.Clear()
                Lsv.Items(Index).Selected = True
                Lsv.EnsureVisible(Index)
            End If
        End If
    End Sub
    Public Sub LsvSelectByTag(ByRef Lsv As ListView, Tag As String)
        ' Selects the first item whose Tag text matches. Every item checked before the match needs
        ' a Tag. If nothing matches, the current selection is left as it is.
        If Lsv.Items.Count > 0 Then
            For Each Item As ListViewItem In Lsv.Items
                If Item.Tag.ToString = Tag Then
                    Lsv.SelectedItems.Clear()
                    Item.Selected = True
                    Item.EnsureVisible()
                    Exit For
                End If
            Next
        End If
    End Sub
    Public Sub LsvCheck(ByRef Lsv As ListView, Index As Integer)
        If Lsv.Items.Count > 0 Then
            ' An Index of -1 checks every item, and an index up to the last item checks only that
            ' one. Other items are never unchecked here, and an index past the end does nothing.
            Select Case Index
                Case -1
                    For Each Item As ListViewItem In Lsv.Items
                        Item.Checked = True
                    Next
                Case Is <= Lsv.Items.Count - 1
                    Lsv.Items(Index).Checked = True
            End Select
        End If
    End Sub
    Public Sub LsvCheckboxClear(ByRef Lsv As ListView, Index As Integer) 'Clear all except for the selected Index
        If Lsv.Items.Count > 0 Then
            ' Unchecks every item except the one at Index and paints it white. Passing -1 clears
            ' them all.
            For Each Item As ListViewItem In Lsv.Items
                If Item.Index <> Index Then
                    Item.Checked = False
                    Item.BackColor = Color.White
                End If
            Next
        End If
    End Sub
    Public Sub LsvRemove(ByRef Lsv As ListView, Arg As String)
        ' Removes the first item found for Arg, if any. If nothing is found, the list is left
        ' unchanged.
        Dim Item As ListViewItem = Lsv.FindItemWithText(Arg)
        If Item IsNot Nothing Then Lsv.Items.Remove(Item)
    End Sub
    Public Function LsvFindItem(Lsv As ListView, Col As String, Arg As String) As ListViewItem
        Dim Retval As ListViewItem = Nothing
        For Each Item As ListViewItem In Lsv.Items
            ' An empty Col compares Arg with the item Tag. Otherwise it compares Arg with the
            ' subitem named Col, which relies on the names set by LsvItemAdd.
            If (Col = "" And Item.Tag = Arg) Or (Col <> "" AndAlso Item.SubItems(Col).Text = Arg) Then
                Retval = Item
                Exit For
            End If
        Next
        Return Retval
    End Function
    Public Sub LsvGroupsAddExt(ByRef Lsv As ListView, Exts() As EnumExt)
        ' The default list puts None last, so its empty-tag group catches whatever no other group
        ' matches.
        If Exts Is Nothing Then Exts = {EnumExt.exe, EnumExt.chm, EnumExt.txt, EnumExt.datadb, EnumExt.ques, EnumExt.qused, EnumExt.qpro, EnumExt.qwriter, EnumExt.qshare, EnumExt.twriter, EnumExt.tused, EnumExt.None}
        For Each Ext As EnumExt In Exts
            Lsv.Groups.Add(New ListViewGroup(ExtDescrip(Ext), HorizontalAlignment.Left))
            ' The tag is the enum name with a dot, e.g. EnumExt.txt gives ".txt", which
            ' LsvGroupTagFind looks for in file names; None gets an empty tag, the catch-all.
            Lsv.Groups(Lsv.Groups.Count - 1).Tag = If(Ext = EnumExt.None, "", "." & Ext.ToString)
        Next
    End Sub
    ''' <summary>
    ''' Assigns the first group whose tag appears anywhere in the lowercased file name, or the first
    ''' empty-tag group reached. For example, "Readme.TXT" goes to the ".txt" group. Because the
    ''' match uses Contains, group order matters: "a.exe.txt" lands in ".exe" when that group comes
    ''' first. If nothing matches, the item's group is left unchanged.
    ''' </summary>
    Public Sub LsvGroupTagFind(ByRef Item As ListViewItem, Arg As String) 'Arg = Filename 
        Dim Index As Integer = -1
        If Item.ListView.Groups.Count > 0 Then
            For i As Integer = 0 To Item.ListView.Groups.Count - 1
                If Arg.ToLower.Contains(Item.ListView.Groups(i).Tag) Or Item.ListView.Groups(i).Tag = "" Then
                    Item.Group = Item.ListView.Groups(i)
                    Exit For
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Returns the index of the first group whose header matches Arg exactly, or -1 if none does.
    ''' </summary>
    Public Function LsvGroupTextFind(Lsv As ListView, Arg As String) As Integer
        Dim Retval As Integer = -1
        If Lsv.Groups.Count > 0 Then
            For i As Integer = 0 To Lsv.Groups.Count - 1
                If Lsv.Groups(i).Header = Arg Then
                    Retval = i
                    Exit For
                End If
            Next
        End If
        Return Retval
    End Function
    ''' <summary>
    ''' The array grows by one slot per selected item, in SelectedItems order. When nothing is
    ''' selected, the result is Nothing rather than an empty array.
    ''' </summary>
    Public Function LsvSelectedIndexes(Lsv As ListView) As Integer()
        Dim Retval() As Integer
        If Lsv.SelectedItems.Count > 0 Then
            Dim i As Integer
            For Each Item As ListViewItem In Lsv.SelectedItems
                ReDim Preserve Retval(i)
                Retval(i) = Item.Index
                i += 1
            Next
        End If
        Return Retval
    End Function
    ''' <summary>
    ''' Allows 18 pixels per item plus 4, with nothing for a header, unlike LsvAutoSizeHeight. For
    ''' example, 5 items give 94.
    ''' </summary>
    Public Sub LsvHeight(Lsv As ListView)
        If Lsv.Items.Count > 0 Then
            Lsv.Height = Lsv.Items.Count * 18 + 4
        End If
    End Sub
    ''' <summary>
    ''' x and y are in the box's client coordinates and become whole pixels in the Point. The result
    ''' is the index of the character nearest that point.
    ''' </summary>
    Public Function RtxXySelstart(Rtx As RichTextBox, x As Single, y As Single) As Integer
        Dim pt As Point = New Point(x, y)
        Return Rtx.GetCharIndexFromPosition(pt)
    End Function
End Module
