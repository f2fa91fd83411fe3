Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Partial Module ModCommon

End Module
