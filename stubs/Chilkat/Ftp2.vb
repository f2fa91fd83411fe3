' ---------- (c) outside library: Chilkat FTP ----------
Namespace Global.Chilkat
  Public Class Ftp2
    Implements IDisposable
    Public Account As String, Hostname As String, Username As String, Password As String
    Public ProxyHostname As String, ProxyUsername As String, ProxyPassword As String
    Public ProxyPort As Integer
    Public EnableEvents As Boolean, Passive As Boolean, AutoGetSizeForProgress As Boolean
    Public LastErrorText As String
    Public ListPattern As String
    Public ReadOnly Property NumFilesAndDirs As Integer
      Get
        Return 0
      End Get
    End Property
    Public Event OnFtpPercentDone(sender As Object, args As FtpPercentDoneEventArgs)
    Public Function UnlockComponent(code As String) As Boolean
      Return False
    End Function
    Public Function Connect() As Boolean
      Return False
    End Function
    Public Function SaveLastError(path As String) As Boolean
      Return False
    End Function
    Public Function SetTypeBinary() As Boolean
      Return False
    End Function
    Public Function Disconnect() As Boolean
      Return False
    End Function
    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
    Public Function ChangeRemoteDir(d As String) As Boolean
      Return False
    End Function
    Public Function CreateRemoteDir(d As String) As Boolean
      Return False
    End Function
    Public Function GetFilename(i As Integer) As String
      Return ""
    End Function
    Public Function GetIsDirectory(i As Integer) As Boolean
      Return False
    End Function
    Public Function GetSize(i As Integer) As Integer
      Return 0
    End Function
    Public Function GetLastModifiedTime(i As Integer) As Date
      Return Nothing
    End Function
    Public Function DeleteRemoteFile(f As String) As Boolean
      Return False
    End Function
    Public Function DeleteMatching(p As String) As Integer
      Return 0
    End Function
    Public Function GetFile(remote As String, local As String) As Boolean
      Return False
    End Function
    Public Function PutFile(local As String, remote As String) As Boolean
      Return False
    End Function
  End Class
  Public Class FtpPercentDoneEventArgs
    Inherits EventArgs
    Public PercentDone As Integer
  End Class
End Namespace
Namespace Global.ChilkatDotNet2
  Public Class ZZDummy
  End Class
  Namespace Chilkat
    Public Class ZZDummy
    End Class
  End Namespace
End Namespace
Namespace Global.DevComponents.DotNetBar
  Public Class ZZDummy
  End Class
  Namespace Controls
    Public Class ZZDummy
    End Class
  End Namespace
End Namespace

