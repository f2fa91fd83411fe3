' Builds file-dialog filter strings from extension values, and tests whether a file can be opened,
' mapping the "file locked" error to True and re-raising any other error.
Imports System.IO
Imports System.Reflection
Imports System.Math
Imports System.IO.Compression

Partial Module ModCommon
    ''' <summary>
    ''' Produces "TypeDescrip (patterns)|patterns", the display text and then the pattern list that
    ''' a dialog Filter expects, with one "*" pattern per extension joined by ";" through
    ''' StringAddDelim.
    ''' </summary>
    Public Function FileFilter(ByVal Exts As EnumExt(), TypeDescrip As String) As String
        Dim Patterns As String = String.Empty
        For Each Ext As EnumExt In Exts
            StringAddDelim(Patterns, ";")
            Patterns &= "*" & ExtWithDot(Ext)
        Next
        Return TypeDescrip & " (" & Patterns & ")|" & Patterns
    End Function
    Public Function FileFilter(Ext As EnumExt) As String
        Return ExtDescrip(Ext) & "|*" & ExtWithDot(Ext)
    End Function
    Public Function FileIsLocked(filename As String, ByVal file_access As FileAccess) As Boolean
        Dim strm As FileStream
        Dim iErr As Integer
        ' Opening and then closing the file is the whole test; iErr stays 0 when the open
        ' succeeds.
        Try
            strm = New FileStream(filename, FileMode.Open, file_access)
            strm.Close()
        Catch ex As Exception
            iErr = Err.Number
        End Try
        Select Case iErr
            Case 0
                Return False
            Case 57 ' file locked
                Return True
            Case Else
                Err.Raise(iErr)
        End Select
    End Function
End Module
