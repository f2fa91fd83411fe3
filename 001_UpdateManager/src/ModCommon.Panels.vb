Imports System.Reflection
Imports System.Math
Imports System.IO.Compression

Partial Module ModCommon
    Public Sub PanVerticalScrollSet(Pan As Panel, Arg As Integer, Visible As Boolean)
        ' Value must stay between Minimum and Maximum, or setting it throws
        ' ArgumentOutOfRangeException.
        If Arg < 0 Then Arg = 0
        With Pan.VerticalScroll
            'Can set value only in the range of minimum to maximum
            .Minimum = 0
            If Arg > .Maximum Then Arg = .Maximum
            .Value = Arg
            .Visible = Visible
        End With
    End Sub

End Module
