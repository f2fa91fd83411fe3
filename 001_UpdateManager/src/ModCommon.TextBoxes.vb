' TextBox helpers: one lets a KeyPress through only for digits and control keys, the other selects
' all text.
Imports System.Reflection
Imports System.Math
Imports System.IO.Compression

Partial Module ModCommon
    Public Sub TxtNumeric(ByVal e As KeyPressEventArgs)
        Dim ch As Char = e.KeyChar
        ' Control characters such as Backspace still pass; anything else is dropped with a beep.
        If Not (Char.IsDigit(ch) Or Char.IsControl(ch)) Then
            e.Handled = True
            Beep()
        End If
    End Sub
    Public Sub TxtSelect(ByRef Txt As TextBox)
        ' Example uses: TxtSelect(Txt)
        Txt.SelectionStart = 0
        Txt.SelectionLength = Txt.Text.Length
    End Sub
End Module
