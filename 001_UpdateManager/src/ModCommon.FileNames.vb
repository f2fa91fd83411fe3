' Path and file-name helpers, a text writer that records its target file, and a delete that
' retries before it reports failure to the user.
Imports System.IO
Imports System.Reflection
Imports System.Math
Imports System.IO.Compression
Imports Microsoft.VisualBasic.FileIO

Partial Module ModCommon
    ''' <summary>
    ''' Path separators and the drive colon are removed as well, so a full path such as "C:\a\b.txt"
    ''' becomes "Cab.txt".
    ''' </summary>
    Public Function FileNameRemoveInvalid(Arg As String) As String
        Dim mRet As String = Arg
        Dim chrInvalid() As String = {"\", "/", ":", "*", "?", "<", ">", "|", Chr(34)}
        For Each Invalid As String In chrInvalid
            mRet = mRet.Replace(Invalid, "")
        Next
        Return mRet
    End Function
    Public Function FileGetName(Arg As String) As String
        Dim mRet As String = String.Empty
        ' Only a backslash marks a path here; a name without one, including a forward-slash path,
        ' comes back unchanged.
        If Arg.Contains("\") Then
            Dim fi As FileInfo = New FileInfo(Arg)
            mRet = fi.Name
        Else
            mRet = Arg
        End If
        Return mRet
    End Function
    Public Function FileGetDirectory(Arg As String) As String
        Dim fi As FileInfo = New FileInfo(Arg)
        Return fi.DirectoryName
    End Function
    Public Sub FileWriteAllText(File As String, Data As String, Append As Boolean)
        ' Set before writing so that ExceptionFileLast names this file if WriteAllText throws.
        ExceptionFileLast = File
        My.Computer.FileSystem.WriteAllText(File, Data, Append)
    End Sub
    Public Sub FileDelete(ByVal File As String)
        Dim Tries As Integer
        UpdateCursor(True, Cursors.WaitCursor)
        ' Makes up to six attempts (Tries 0 through 5) and calls Wait after each failure; a
        ' success sets Tries to 0, so the message below appears only when every attempt failed.
        Do While Tries <= 5
            Try
                My.Computer.FileSystem.DeleteFile(File)
                Tries = 0
            Catch ex As Exception
                GoTo Increment
            End Try
            Exit Do
Increment:
            Tries += 1
            Wait(0.5, True)
        Loop
        UpdateCursor(True, Cursors.Default)
        If Tries > 0 Then MessageBox.Show("Cannot delete file.", ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub
End Module
