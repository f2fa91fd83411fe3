''' <summary>
''' Declares user32 entry points for sending window messages and for reading and writing a window's
''' long values, where GWL_STYLE is the index of the window style. The ANSI SendMessageA entry is
''' bound twice: as SendMessage with a string lParam, and as SetToolColors with an integer lParam.
''' </summary>
Public Class Win32
   Public Const GWL_STYLE As Integer = -16

   Public Declare Ansi Function SendMessage Lib "user32.dll" Alias "SendMessageA" (ByVal Hwnd As System.IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As String) As Integer

   <Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="SendMessageA", _
   ExactSpelling:=True, CharSet:=Runtime.InteropServices.CharSet.Ansi, SetLastError:=True)>
   Public Shared Function SetToolColors(ByVal Hwnd As System.IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
   End Function

   <Runtime.InteropServices.DllImport("user32", EntryPoint:="GetWindowLongA", _
    ExactSpelling:=True, CharSet:=Runtime.InteropServices.CharSet.Ansi, _
    SetLastError:=True)>
   Public Shared Function GetWindowLong(ByVal Hwnd As System.IntPtr, ByVal nIndex As Integer) _
    As Integer
   End Function

   <Runtime.InteropServices.DllImport("user32", EntryPoint:="SetWindowLongA", _
    ExactSpelling:=True, CharSet:=Runtime.InteropServices.CharSet.Ansi, _
    SetLastError:=True)>
   Public Shared Function SetWindowLong(ByVal Hwnd As System.IntPtr, ByVal nIndex As Integer, _
    ByVal dwNewLong As Integer) As Integer
   End Function
End Class

#Region " === ZoomMode === "
''' <summary>
''' Zoom settings with explicit values. Custom is listed first but keeps the value 4, so declaration
''' order does not follow the numbers.
''' </summary>
Friend Enum ZoomMode
   ActualSize = 0
   Custom = 4
   FullPage = 1
   PageWidth = 2
   TwoPages = 3
End Enum
#End Region
