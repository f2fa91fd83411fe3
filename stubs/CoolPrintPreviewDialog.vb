' Stand-in for the outside CoolPrintPreviewDialog component, which is not to be had: the standard
' print preview dialog under the name the code uses (Document, WindowState, ShowDialog(owner)).
Class CoolPrintPreviewDialog
    Inherits PrintPreviewDialog
End Class
