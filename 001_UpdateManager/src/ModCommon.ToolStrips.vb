' Returns the index of the first ToolStrip item whose Name equals Key, or -1 when none does.
Imports System.Reflection
Imports System.Math
Imports System.IO.Compression

Partial Module ModCommon

    Public Function TspKeyIndex(Tsp As ToolStrip, Key As String) As Integer
        Dim mRet As Integer = (-1)
        For i As Integer = 0 To Tsp.Items.Count - 1
            If Tsp.Items(i).Name = Key Then
                mRet = i
                Exit For
            End If
        Next i
        Return mRet
    End Function

End Module
