Imports System.Drawing.Printing

''' <summary>
''' A ListView that keeps its ticks by CheckboxStyle, ticks the row that is selected
''' (CheckboxFromSelected), draws the image whose key LsvSubitem keeps in a subitem's Tag in the
''' columns that LsvColAdd made with ImageFlag, and prints its rows.
''' </summary>
Public Class ListViewEx
    Inherits ListView

    ''' <summary>
    ''' Radio keeps one row ticked. AllClears: ticking the first row (the ALL row) clears the
    ''' others, and ticking any other row clears the first.
    ''' </summary>
    Public Enum EnumCheckboxStyle
        None
        AllClears
        Radio
    End Enum

    Public Property CheckboxStyle As EnumCheckboxStyle
    Public Property CheckboxFromSelected As Boolean
    ''' <summary>Set by the callers once the list is filled; their ItemChecked handlers read it.</summary>
    Public Property Initialized As Boolean
    ''' <summary>Print: each page ends with its page number.</summary>
    Public Property ReportEndOfPage As Boolean
    ''' <summary>Print: columns are as wide as their widest text rather than as on screen.</summary>
    Public Property ReportFromContent As Boolean
    Public Property ImageLists As ImageList()

    Private PrintActionHold As PrintAction
    Private PrintLandscape As Boolean
    Private PrintRow As Integer
    Private PrintPageNbr As Integer

    Public Sub New()
        OwnerDraw = True
    End Sub

    Protected Overrides Sub OnItemCheck(ice As ItemCheckEventArgs)
        ' The other ticks are cleared before the new one is set, so ItemChecked handlers that
        ' read CheckedItems(0) see the new row alone.
        If ice.NewValue = CheckState.Checked Then
            For Each Item As ListViewItem In Items
                If Item.Checked AndAlso Item.Index <> ice.Index Then
                    Select Case CheckboxStyle
                        Case EnumCheckboxStyle.Radio
                            Item.Checked = False
                        Case EnumCheckboxStyle.AllClears
                            If ice.Index = 0 Or Item.Index = 0 Then Item.Checked = False
                    End Select
                End If
            Next
        End If
        MyBase.OnItemCheck(ice)
    End Sub

    Protected Overrides Sub OnItemSelectionChanged(e As ListViewItemSelectionChangedEventArgs)
        If CheckboxFromSelected AndAlso e.IsSelected Then e.Item.Checked = True
        MyBase.OnItemSelectionChanged(e)
    End Sub

    Protected Overrides Sub OnDrawColumnHeader(e As DrawListViewColumnHeaderEventArgs)
        e.DrawDefault = True
        MyBase.OnDrawColumnHeader(e)
    End Sub

    Protected Overrides Sub OnDrawItem(e As DrawListViewItemEventArgs)
        ' In Details view the subitems draw the row; a default-drawn item would not raise them.
        e.DrawDefault = View <> View.Details
        MyBase.OnDrawItem(e)
    End Sub

    Protected Overrides Sub OnDrawSubItem(e As DrawListViewSubItemEventArgs)
        Dim ImageIndex As Integer = -1
        If e.ColumnIndex > 0 AndAlso Val(e.Header.Tag) <> 0 AndAlso SmallImageList IsNot Nothing Then
            ImageIndex = LsvImageindex(Me, e.SubItem.Tag, False)
        End If
        If ImageIndex < 0 OrElse ImageIndex >= SmallImageList.Images.Count Then
            e.DrawDefault = True
        Else
            Dim Selected As Boolean = e.Item.Selected AndAlso FullRowSelect
            Using Back As New SolidBrush(If(Selected, SystemColors.Highlight, e.SubItem.BackColor))
                e.Graphics.FillRectangle(Back, e.Bounds)
            End Using
            SmallImageList.Draw(e.Graphics, e.Bounds.Left + 1, e.Bounds.Top + (e.Bounds.Height - SmallImageList.ImageSize.Height) \ 2, ImageIndex)
            Dim TextBounds As New Rectangle(e.Bounds.Left + SmallImageList.ImageSize.Width + 2, e.Bounds.Top, Math.Max(0, e.Bounds.Width - SmallImageList.ImageSize.Width - 2), e.Bounds.Height)
            TextRenderer.DrawText(e.Graphics, e.SubItem.Text, e.SubItem.Font, TextBounds, If(Selected, SystemColors.HighlightText, e.SubItem.ForeColor), TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
        End If
        MyBase.OnDrawSubItem(e)
    End Sub

    ''' <summary>
    ''' Prints the rows on Letter paper through PdocStart: a bold header line of the column titles,
    ''' then one line a row, in the columns that are visible (width above 0), as many pages as the
    ''' rows need.
    ''' </summary>
    Public Sub Print(Pdoc As PrintDocument, Action As PrintAction, PrintSetupShow As Boolean, Landscape As Boolean)
        PrintActionHold = Action
        PrintLandscape = Landscape
        AddHandler Pdoc.BeginPrint, AddressOf Pdoc_BeginPrint
        AddHandler Pdoc.PrintPage, AddressOf Pdoc_PrintPage
        Try
            PdocStart(Pdoc, EnumPaperSize.Letter, Action, PrintSetupShow)
        Finally
            RemoveHandler Pdoc.BeginPrint, AddressOf Pdoc_BeginPrint
            RemoveHandler Pdoc.PrintPage, AddressOf Pdoc_PrintPage
        End Try
    End Sub

    Private Sub Pdoc_BeginPrint(sender As Object, e As PrintEventArgs)
        Dim Pdoc As PrintDocument = sender
        Dim PrintMarginLeft, PrintMarginTop As Integer
        Dim PrintPdf As Boolean
        PdocBeginPrint(Pdoc, PrintActionHold, EnumPaperSize.Letter, PrintLandscape, 0, 0, PrintMarginLeft, PrintMarginTop, PrintPdf)
        PrintRow = 0
        PrintPageNbr = 0
    End Sub

    Private Sub Pdoc_PrintPage(sender As Object, e As PrintPageEventArgs)
        Dim Cols As New List(Of ColumnHeader)
        For Each Col As ColumnHeader In Columns
            If Col.Width > 0 Then Cols.Add(Col)
        Next
        Using FontBold As New Font(Font, FontStyle.Bold)
            Dim Widths(Cols.Count - 1) As Single
            For i As Integer = 0 To Cols.Count - 1
                Widths(i) = Cols(i).Width
                If ReportFromContent Then
                    Widths(i) = e.Graphics.MeasureString(Cols(i).Text, FontBold).Width
                    For Each Item As ListViewItem In Items
                        Widths(i) = Math.Max(Widths(i), e.Graphics.MeasureString(PrintText(Item, Cols(i)), Item.Font).Width)
                    Next
                End If
            Next
            ' Columns wider together than the page are narrowed to fit it.
            Dim Factor As Single = Math.Min(1, e.MarginBounds.Width / Math.Max(1, Widths.Sum))
            Dim LineHeight As Single = FontBold.GetHeight(e.Graphics) * 1.2!
            Dim Y As Single = e.MarginBounds.Top
            PrintLine(e, Y, Widths, Factor, Cols.Select(Function(Col) Col.Text).ToArray, FontBold)
            Y += LineHeight
            Do While PrintRow < Items.Count AndAlso Y + LineHeight <= e.MarginBounds.Bottom
                Dim Item As ListViewItem = Items(PrintRow)
                PrintLine(e, Y, Widths, Factor, Cols.Select(Function(Col) PrintText(Item, Col)).ToArray, Item.Font)
                Y += LineHeight
                PrintRow += 1
            Loop
        End Using
        PrintPageNbr += 1
        If ReportEndOfPage Then e.Graphics.DrawString("Page " & PrintPageNbr, Font, Brushes.Black, e.MarginBounds.Left, e.MarginBounds.Bottom)
        e.HasMorePages = PrintRow < Items.Count
    End Sub

    Private Function PrintText(Item As ListViewItem, Col As ColumnHeader) As String
        If Col.Index < Item.SubItems.Count Then Return Item.SubItems(Col.Index).Text
        Return ""
    End Function

    Private Sub PrintLine(e As PrintPageEventArgs, Y As Single, Widths() As Single, Factor As Single, Texts() As String, PrintFont As Font)
        Dim X As Single = e.MarginBounds.Left
        For i As Integer = 0 To Texts.Length - 1
            e.Graphics.DrawString(Texts(i), PrintFont, Brushes.Black, New RectangleF(X, Y, Widths(i) * Factor, PrintFont.GetHeight(e.Graphics) * 1.2!))
            X += Widths(i) * Factor
        Next
    End Sub

End Class
