' Stand-in for the Windows API declarations (user32 LockWindowUpdate, advapi32 GetUserNameA) that the
' code calls through the module Dll. There is no Windows DLL here, so each does what Mono can.
Module Dll
    ''' <summary>Windows stops redrawing the window while it is locked; here redrawing is never locked.</summary>
    Public Function LockWindowUpdate(hWnd As IntPtr) As Integer
        Return 1
    End Function

    Public Function LockWindowUpdate(hWnd As Integer) As Integer
        Return LockWindowUpdate(New IntPtr(hWnd))
    End Function

    ''' <summary>Writes the user's name into Buffer followed by Chr(0), as GetUserNameA does; Size gets its length including the Chr(0).</summary>
    Public Function GetUserName(ByRef Buffer As String, ByRef Size As Integer) As Integer
        Dim Name As String = Environment.UserName & Chr(0)
        If Name.Length > Size Then
            Size = Name.Length
            Return 0
        End If
        Buffer = Name & Buffer.Substring(Name.Length)
        Size = Name.Length
        Return 1
    End Function
End Module
