' Sets up and runs System.Drawing.Printing jobs for the program's fixed page layouts. A caller
' first sets landscape and margins with PdocBeginPrint (stock margins per layout) or
' PdocBeginPrintSet (caller margins), then calls PdocStart. PdocStart checks for printers, applies
' the page size from PdocPaperSize, and then either shows a preview or prints. Sizes and margins
' are in hundredths of an inch, so Letter is 850 by 1100. ImageFactor is shared module state that
' scales only the DELUXE_IMAGE size and margins.
Imports System.Drawing.Printing

Module ModPrint
  Public Const ColNamePrintCodes As String = "PrintCodes"

  ''' <summary>
  ''' Multiplier for the DELUXE_IMAGE layout only: with 3 the page becomes 1650 by 2550 and each
  ''' stock margin 150, so PdocPaperSize and PdocBeginPrint both change when it does.
  ''' </summary>
  Public ImageFactor As Integer = 3

  Public Structure StructXY
    Public X, Y, Width, Height As Integer
  End Structure

  ''' <summary>
  ''' Names the page layouts; each _VIRTUAL member gets its own size in PdocPaperSize, while
  ''' PdocBeginPrint gives it the same margins as its plain counterpart.
  ''' </summary>
  Enum EnumPaperSize
    Letter = 0
    HORZ_VIRTUAL = 1
    HORZ = 2
    DELUXE_VIRTUAL = 3
    DELUXE = 4
    BASIC_VIRTUAL = 5
    BASIC = 6
    Stapled = 7
    Legal = 8
    DELUXE_IMAGE = 9
  End Enum

  ''' <summary>
  ''' After telling the user why, nothing more happens when no printer is found or the printer query
  ''' throws. Otherwise the page range is reset to every page so that an earlier partial range
  ''' cannot carry over into this job.
  ''' </summary>
  Sub PdocStart(ByRef Pdoc As Printing.PrintDocument, PaperSize As EnumPaperSize, PrintAction As Printing.PrintAction, PrintSetupShow As Boolean)
    ' uses whatever settings are in the Pdoc so make sure PdocBeginPrint has shifted top and left and have reversed the source if it is a report portrait print reveral
    Dim NoPrinters As Boolean
    Try
      Dim PrinterCount As Integer = Printing.PrinterSettings.InstalledPrinters.Count
      If PrinterCount = 0 Then
        MessageBox.Show("No Printers Installed. Make sure you have at least one printer installed and a default printer selected. If you do and continue to get this error, make sure you turn the printer on and wake it up before attempting to print.", ProgTitle(), MessageBoxButtons.OK, MessageBoxIcon.Error)
        NoPrinters = True
      End If
    Catch ex As Exception
      ' Any other exception shows its own message and stops the job too.
      If ex.Message = "The RPC server is unavailable" Then
        MessageBox.Show("Your print spooler is stopped. Try restarting your computer to start the spooler.", ProgTitle(), MessageBoxButtons.OK, MessageBoxIcon.Error)
        NoPrinters = True
      Else
        MessageBox.Show(ex.Message, ProgTitle(), MessageBoxButtons.OK, MessageBoxIcon.Error)
        NoPrinters = True
      End If
    End Try

    If NoPrinters = False Then
      Pdoc.DefaultPageSettings.PaperSize = PdocPaperSize(PaperSize)
      Pdoc.PrinterSettings.FromPage = Pdoc.PrinterSettings.MinimumPage
      Pdoc.PrinterSettings.ToPage = Pdoc.PrinterSettings.MaximumPage
      Pdoc.PrinterSettings.PrintRange = Printing.PrintRange.AllPages


      ' Only preview and printer are handled; any other PrintAction ends the call without output.
      Select Case PrintAction
        Case Printing.PrintAction.PrintToPreview
          ' A maximized empty form is shown first to own the preview dialog; both are disposed
          ' after the dialog closes, and the cursor is then put back.
          Dim PrintPreviewForm As New Form

          With PrintPreviewForm
            .WindowState = FormWindowState.Maximized
            .Show()
          End With

          Dim OldCursor As Cursor = Cursor.Current
          Dim PdocPrev As New CoolPrintPreviewDialog

          With PdocPrev
            .WindowState = FormWindowState.Maximized
            .Document = Pdoc
            .ShowDialog(PrintPreviewForm)  'this needs parent or the buttons disappear
          End With

          PdocPrev.Dispose()
          PrintPreviewForm.Dispose()

          Cursor.Current = OldCursor


        Case Printing.PrintAction.PrintToPrinter
          Dim Go As Boolean
          ' When the setup dialog is shown, cancelling it leaves Go False and nothing prints;
          ' without the dialog the job prints at once.
          If PrintSetupShow = True Then
            Dim DialogPrint As New PrintDialog
            With DialogPrint
              .Document = Pdoc
              .Document.PrinterSettings.PrintRange = Printing.PrintRange.AllPages
              .AllowCurrentPage = False
              .AllowPrintToFile = False
              .AllowSelection = False
              .AllowSomePages = True
              .UseEXDialog = True
              'wait for result before printing
              If .ShowDialog = DialogResult.OK Then Go = True
            End With
          Else
            Go = True
          End If
          If Go = True Then
            ' The wait cursor brackets Print because Print runs the PrintPage handlers on this
            ' thread until the job is done.
            UpdateCursor(True, Cursors.WaitCursor)
            Pdoc.Print()
            UpdateCursor(True, Cursors.Default)
          End If
      End Select
    End If
  End Sub
  ''' <summary>
  ''' Overload that forwards Pdoc and the remaining settings to the main PdocStart.
  ''' </summary>
  Sub PdocStart(ByRef PdocSavex As Printing.PrintDocument, ByRef Pdoc As Printing.PrintDocument, PaperSize As EnumPaperSize, PrintAction As Printing.PrintAction, PrintSetupShow As Boolean)
    ' leave for all the other page saves
    PdocStart(Pdoc, PaperSize, PrintAction, PrintSetupShow)
  End Sub

  ''' <summary>
  ''' Maps a layout to a PaperSize in hundredths of an inch; the virtual and image sizes carry
  ''' layout names rather than stock names. A value outside the enum returns the default-constructed
  ''' PaperSize.
  ''' </summary>
  Function PdocPaperSize(PaperSize As ModPrint.EnumPaperSize) As Drawing.Printing.PaperSize
    Dim PrintPaperSize As New PaperSize
    Select Case PaperSize
      Case ModPrint.EnumPaperSize.Legal
        PrintPaperSize = New PaperSize("Legal", 850, 1400)
      Case ModPrint.EnumPaperSize.Letter, ModPrint.EnumPaperSize.BASIC, ModPrint.EnumPaperSize.DELUXE, ModPrint.EnumPaperSize.HORZ
        PrintPaperSize = New PaperSize("Letter", 850, 1100)
      Case ModPrint.EnumPaperSize.Stapled
        PrintPaperSize = New PaperSize("Stapled", 425, 700)
      Case ModPrint.EnumPaperSize.DELUXE_IMAGE
        PrintPaperSize = New PaperSize("DELUXE", 550 * ImageFactor, 850 * ImageFactor)
      Case EnumPaperSize.DELUXE_VIRTUAL
        PrintPaperSize = New PaperSize("DELUXE", 850, 550)
      Case EnumPaperSize.HORZ_VIRTUAL
        PrintPaperSize = New PaperSize("HORZ", 850, 550)
      Case EnumPaperSize.BASIC_VIRTUAL
        PrintPaperSize = New PaperSize("BASIC", 425, 700)


    End Select
    Return PrintPaperSize
  End Function


  ''' <summary>
  ''' Applies caller-given margins with the same hard-margin shift as PdocBeginPrint, but without
  ''' per-layout stock values. PrintPdf reports whether the chosen printer's name contains PDF in
  ''' any case.
  ''' </summary>
  Sub PdocBeginPrintSet(ByRef Pdoc As Printing.PrintDocument, PrintAction As Printing.PrintAction, PaperSize As EnumPaperSize, Landscape As Boolean, PrintMarginLeft As Integer, PrintMarginTop As Integer, PrintMarginRight As Integer, PrintMarginBottom As Integer, ByRef PrintPdf As Boolean)

    Pdoc.DefaultPageSettings.Landscape = Landscape
    PrintPdf = False
    Select Case PrintAction
      Case Printing.PrintAction.PrintToPrinter
        ' Left and top drop by the hard margin and right and bottom grow by it, keeping each
        ' axis's total before IntegerCheckMin: left 50 and right 50 with HardMarginX 20 become 30
        ' and 70, still 100.
        Pdoc.DefaultPageSettings.Margins.Left = IntegerCheckMin(PrintMarginLeft - Pdoc.DefaultPageSettings.HardMarginX, 0)
        Pdoc.DefaultPageSettings.Margins.Top = IntegerCheckMin(PrintMarginTop - Pdoc.DefaultPageSettings.HardMarginY, 0)
        Pdoc.DefaultPageSettings.Margins.Right = IntegerCheckMin(PrintMarginRight + Pdoc.DefaultPageSettings.HardMarginX, 0)
        Pdoc.DefaultPageSettings.Margins.Bottom = IntegerCheckMin(PrintMarginBottom + Pdoc.DefaultPageSettings.HardMarginY, 0)

        If Pdoc.PrinterSettings.PrinterName.ToUpper.Contains("PDF") Then PrintPdf = True
      Case Printing.PrintAction.PrintToPreview
        Pdoc.DefaultPageSettings.Margins.Left = PrintMarginLeft
        Pdoc.DefaultPageSettings.Margins.Top = PrintMarginTop
        Pdoc.DefaultPageSettings.Margins.Right = PrintMarginRight
        Pdoc.DefaultPageSettings.Margins.Bottom = PrintMarginBottom
    End Select
  End Sub

  ''' <summary>
  ''' Picks stock margins for the layout, adds the caller's adjustments where the layout allows, and
  ''' writes them to the page settings. The values handed back in PrintMarginLeft and PrintMarginTop
  ''' are the stock ones before any hard-margin shift.
  ''' </summary>
  Sub PdocBeginPrint(ByRef Pdoc As Printing.PrintDocument, PrintAction As Printing.PrintAction, PaperSize As ModPrint.EnumPaperSize, Landscape As Boolean, PrintMarginLeftAdjust As Integer, PrintMarginTopAdjust As Integer, ByRef PrintMarginLeft As Integer, ByRef PrintMarginTop As Integer, ByRef PrintPdf As Boolean)
    ' these are the stock margins and need to be adjusted here for the paper size
    ' Return values passed along so this can be picked up by the repeated reports

    Pdoc.DefaultPageSettings.Landscape = Landscape

    Dim PressLeft, PressTop, PressRight, PressBottom As Integer

    Select Case PaperSize
      ' Letter and Legal apply both adjustments, and the bottom copies the adjusted top, so a top
      ' adjust of 10 gives 60 at top and bottom. The left stock is 50 or 75 depending on OrgCodex.
      Case ModPrint.EnumPaperSize.Letter, ModPrint.EnumPaperSize.Legal
        Select Case OrgCodex
          Case EnumOrgcodex.Selvetra_Old, EnumOrgcodex.Selvetra
            PressLeft = 50 + PrintMarginLeftAdjust
          Case Else
            PressLeft = 75 + PrintMarginLeftAdjust
        End Select
        PressTop = 50 + PrintMarginTopAdjust
        PressBottom = PressTop
      ' The other plain layouts ignore the left adjustment and keep a fixed bottom of 50;
      ' DELUXE_IMAGE ignores both adjustments.
      Case ModPrint.EnumPaperSize.Stapled
        PressLeft = 50
        PressTop = 50 + PrintMarginTopAdjust
        PressBottom = 50
      Case ModPrint.EnumPaperSize.HORZ, ModPrint.EnumPaperSize.HORZ_VIRTUAL
        PressLeft = 50
        PressTop = 50 + PrintMarginTopAdjust
        PressBottom = 50
      Case ModPrint.EnumPaperSize.DELUXE, ModPrint.EnumPaperSize.DELUXE_VIRTUAL
        PressLeft = 50
        PressTop = 50 + PrintMarginTopAdjust
        PressBottom = 50
      Case ModPrint.EnumPaperSize.DELUXE_IMAGE
        PressLeft = 50 * ImageFactor
        PressTop = 50 * ImageFactor
        PressBottom = 50 * ImageFactor
      Case ModPrint.EnumPaperSize.BASIC, ModPrint.EnumPaperSize.BASIC_VIRTUAL
        PressLeft = 50
        PressTop = 50 + PrintMarginTopAdjust
        PressBottom = 50
    End Select

    PrintPdf = False
    Select Case PrintAction
      Case Printing.PrintAction.PrintToPreview
        Pdoc.DefaultPageSettings.Margins.Top = PressTop
        Pdoc.DefaultPageSettings.Margins.Bottom = PressBottom
        Pdoc.DefaultPageSettings.Margins.Left = PressLeft
        Pdoc.DefaultPageSettings.Margins.Right = PressLeft
      Case Printing.PrintAction.PrintToPrinter

        Pdoc.DefaultPageSettings.Margins.Top = IntegerCheckMin(PressTop - Pdoc.DefaultPageSettings.HardMarginY, 0)
        Pdoc.DefaultPageSettings.Margins.Bottom = IntegerCheckMin(PressBottom + Pdoc.DefaultPageSettings.HardMarginY, 0)
        Pdoc.DefaultPageSettings.Margins.Left = IntegerCheckMin(PressLeft - Pdoc.DefaultPageSettings.HardMarginX, 0)
        ' Right is built from the left value plus the hard margin, so PressLeft 75 with
        ' HardMarginX 20 gives left 55 and right 95, the same 150 total as preview, where right
        ' simply equals left.
        Pdoc.DefaultPageSettings.Margins.Right = IntegerCheckMin(PressLeft + Pdoc.DefaultPageSettings.HardMarginX, 0)
        If Pdoc.PrinterSettings.PrinterName.ToUpper.Contains("PDF") Then PrintPdf = True
    End Select
    PrintMarginLeft = PressLeft
    PrintMarginTop = PressTop

  End Sub

End Module
