''' <summary>
''' Checks several controls and helpers: list checkbox styles, drawing a combo box with no item,
''' grid cell stepping, byte-wise file comparison, the web browser's loading message and print
''' margins. NewList builds a detail list with a checkbox column, a zero-width column and a name
''' column, and fills it with rows "Row 0", "Row 1" and so on. Checked turns the ticked rows into a
''' string of indices, so each expected state is compared as plain text. Tests that use selection or
''' focus put the control on a shown form first.
''' </summary>
Public Class ControlTests

    Private Shared Function NewList(Style As ListViewEx.EnumCheckboxStyle, Rows As Integer) As ListViewEx
        Dim Lsv As New ListViewEx With {.CheckBoxes = True, .CheckboxStyle = Style, .View = View.Details}
        ModCommon.LsvColAdd(Lsv, "Checkbox", "", 20, HorizontalAlignment.Left, "", False)
        ModCommon.LsvColAdd(Lsv, "Hidden", "", 0, HorizontalAlignment.Left, "", False)
        ModCommon.LsvColAdd(Lsv, "Name", "Name", 200, HorizontalAlignment.Left, "", False)
        For i As Integer = 0 To Rows - 1
            ModListViewEx.LsvSubitem(ModCommon.LsvItemAdd(Lsv), "Name", "Row " & i)
        Next
        Return Lsv
    End Function

    Private Shared Function Checked(Lsv As ListViewEx) As String
        ' Gives the indices in CheckedItems order, joined by commas, and an empty string when no
        ' row is ticked.
        Return String.Join(",", Lsv.CheckedItems.Cast(Of ListViewItem).Select(Function(Item) Item.Index))
    End Function

    <Fact> Public Sub RadioKeepsOneTickAndSelectingARowTicksIt()
        Using Frm As New Form, Lsv As ListViewEx = NewList(ListViewEx.EnumCheckboxStyle.Radio, 3)
            ' With this set, selecting a row also ticks it, and the radio style then clears
            ' whichever row was ticked before.
            Lsv.CheckboxFromSelected = True
            Frm.Controls.Add(Lsv) : Frm.Show()
            Dim SeenWhenTicked As New List(Of String)
            ' Records the ticked set as each tick event fires. This shows whether the old tick is
            ' already gone when the event for the new tick runs.
            AddHandler Lsv.ItemChecked, Sub(s, e) If e.Item.Checked Then SeenWhenTicked.Add(Checked(Lsv))
            Lsv.Items(0).Checked = True
            Lsv.Items(2).Checked = True
            Assert.Equal("2", Checked(Lsv))
            Lsv.Items(1).Selected = True
            Assert.Equal("1", Checked(Lsv))
            ' Tick 0 sees "0". Tick 2 sees "2", because row 0 is already cleared. Selecting row 1
            ' sees "1". At no event are two rows ticked at once.
            Assert.Equal({"0", "2", "1"}, SeenWhenTicked)
        End Using
    End Sub

    <Fact> Public Sub AllClearsTheAllRowAndTheOthersClearEachOther()
        ' Here ticks on rows other than 0 stay together ("1,3"). Ticking row 0 clears all the
        ' others, and ticking any other row then clears row 0.
        Using Lsv As ListViewEx = NewList(ListViewEx.EnumCheckboxStyle.AllClears, 4)
            Lsv.Items(1).Checked = True
            Lsv.Items(3).Checked = True
            Assert.Equal("1,3", Checked(Lsv))
            Lsv.Items(0).Checked = True
            Assert.Equal("0", Checked(Lsv))
            Lsv.Items(2).Checked = True
            Assert.Equal("2", Checked(Lsv))
        End Using
    End Sub

    <Fact> Public Sub ComboDrawsItsEmptyBoxWithNoItem()
        Using Cbo As New ComboBox, Bmp As New Drawing.Bitmap(100, 20), G As Drawing.Graphics = Drawing.Graphics.FromImage(Bmp)
            ' Index -1 means no item. The middle pixel must still come out in the white back
            ' colour, so the box is painted even when there is no text to draw.
            ModCommon.CboDrawitem(Cbo, Cbo.Font, Drawing.Color.White, Drawing.Color.Black, New DrawItemEventArgs(G, Cbo.Font, New Drawing.Rectangle(0, 0, 100, 20), -1, DrawItemState.None))
            Assert.Equal(Drawing.Color.White.ToArgb, Bmp.GetPixel(50, 10).ToArgb)
        End Using
    End Sub

    <Fact> Public Sub GridNextValidMovesTheOneSelectedCell()
        ' With no new-row line the grid has exactly four cells. From (0,0), stepping forward goes
        ' to (0,1) and then wraps to (1,0).
        Using Frm As New Form, Grd As New DataGridView With {.AllowUserToAddRows = False, .ColumnCount = 2, .RowCount = 2}
            Frm.Controls.Add(Grd) : Frm.Show()
            Grd.CurrentCell = Grd.Rows(0).Cells(0)
            For Each Want In {Grd.Rows(0).Cells(1), Grd.Rows(1).Cells(0)}
                ModCommon.GrdSelectNextValid(Grd, True)
                ' After each step exactly one cell is selected, and it is the current cell.
                Assert.Equal({Want}, Grd.SelectedCells.Cast(Of DataGridViewCell))
                Assert.Same(Want, Grd.CurrentCell)
            Next
        End Using
    End Sub

    <Fact> Public Sub FilesCompareTellsNonAsciiBytesApartAndReadsFilesOpenElsewhere()
        TestEnv.Init()
        Dim A As String = PathAppDataTemp & "/a.bin", B As String = PathAppDataTemp & "/b.bin"
        ' The two files differ only in their second byte, and both second bytes lie above 0x7F,
        ' outside ASCII.
        File.WriteAllBytes(A, {&H41, &HE9})
        File.WriteAllBytes(B, {&H41, &HE8})
        Assert.False(ModCommon.FilesCompare(A, B))
        File.WriteAllBytes(B, {&H41, &HE9})
        ' A file open elsewhere for reading can still be compared.
        Using Reader As New FileStream(A, FileMode.Open, FileAccess.Read, FileShare.Read)
            ' The other stream shares only reading, so this comparison succeeds only if
            ' FilesCompare opens the files without asking for write access.
            Assert.True(ModCommon.FilesCompare(A, B))
        End Using
    End Sub

    <Fact> Public Sub WebBrowserShowsAgainWhenTheLoadingMessageIsTurnedOff()
        Using Frm As New Form, Web As New WebBrowserEx
            Frm.Controls.Add(Web) : Frm.Show()
            ' After the message is turned on and off again, the browser must be visible and the
            ' loading label hidden.
            Web.ShowLoadingMessage = True
            Web.ShowLoadingMessage = False
            Assert.True(Web.WebBro.Visible)
            Assert.False(Web.LabLoading.Visible)
        End Using
    End Sub

    <Fact> Public Sub PrintSetKeepsTheRightMarginItIsGiven()
        Using Pdoc As New Drawing.Printing.PrintDocument
            ' For preview, the right margin stays exactly as given (100).
            PdocBeginPrintSet(Pdoc, Drawing.Printing.PrintAction.PrintToPreview, EnumPaperSize.Letter, False, 50, 60, 100, 70, False)
            Assert.Equal(100, Pdoc.DefaultPageSettings.Margins.Right)
            PdocBeginPrintSet(Pdoc, Drawing.Printing.PrintAction.PrintToPrinter, EnumPaperSize.Letter, False, 50, 60, 100, 70, False)
            ' For a real printer, the hard X margin is added. For example, a HardMarginX of 12
            ' gives 112.
            Assert.Equal(100 + CInt(Pdoc.DefaultPageSettings.HardMarginX), Pdoc.DefaultPageSettings.Margins.Right)
        End Using
    End Sub

End Class
