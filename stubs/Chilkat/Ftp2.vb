' Stand-in for the commercial Chilkat FTP2 component (Chilkat.Ftp2, Chilkat.FtpPercentDoneEventArgs),
' which is not served. It holds only the members the program calls and does real FTP through
' System.Net.FtpWebRequest: one login per command, passive and binary as set, directory listings
' read from the LIST reply (sizes too, so no SIZE command is sent). UnlockComponent always refuses:
' the program's unlock code is a licence check and stays in force. The proxy fields are kept but
' not used.
Namespace Global.Chilkat

    Public Class Ftp2
        Implements IDisposable

        Public Hostname, Username, Password, Account As String
        Public ProxyHostname, ProxyUsername, ProxyPassword As String
        Public ProxyPort As Integer
        Public EnableEvents, AutoGetSizeForProgress As Boolean
        Public Passive As Boolean = True
        Public ListPattern As String = "*"
        Public LastErrorText As String = ""
        Public Event OnFtpPercentDone(sender As Object, args As FtpPercentDoneEventArgs)

        Private RemoteDir As String = "/"
        Private Binary As Boolean
        Private Entries As New List(Of Entry)

        Private Class Entry
            Public Name As String
            Public IsDirectory As Boolean
            Public Size As Long
            Public Modified As Date
        End Class

        ''' <summary>
        ''' Chilkat's UnlockComponent returns True when it accepts the code; this stub returns False
        ''' for every code, a valid one included, and only sets LastErrorText.
        ''' </summary>
        Public Function UnlockComponent(UnlockCode As String) As Boolean
            LastErrorText = "UnlockComponent: the FTP component is not unlocked; the unlock code was not accepted."
            Return False
        End Function

        Public Function Connect() As Boolean
            Dim Reply As String = Send(Net.WebRequestMethods.Ftp.PrintWorkingDirectory, "/")
            If Reply Is Nothing Then Return False
            ' 257 "/home" is the current directory.
            Dim Parts() As String = Reply.Split(""""c)
            If Parts.Length > 2 Then RemoteDir = Parts(1)
            Return True
        End Function

        Public Function SetTypeBinary() As Boolean
            Binary = True
            Return True
        End Function

        Public Function SaveLastError(Path As String) As Boolean
            Try
                IO.File.WriteAllText(Path, LastErrorText)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Chilkat's Disconnect closes the open control connection. This stub has no connection to
        ''' close, so it only empties Entries, and GetFilename, GetIsDirectory, GetSize and
        ''' GetLastModifiedTime then throw for any index until NumFilesAndDirs is read again.
        ''' </summary>
        Public Function Disconnect() As Boolean
            Entries.Clear()
            Return True
        End Function

        ''' <summary>
        ''' Chilkat's Dispose releases the component's resources; in this stub the body is empty, so
        ''' Dispose does nothing and the cached listing stays.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        Public Function ChangeRemoteDir(Dir As String) As Boolean
            Dim Target As String = FullPath(Dir)
            If Send(Net.WebRequestMethods.Ftp.ListDirectory, Target.TrimEnd("/"c) & "/") Is Nothing Then Return False
            RemoteDir = Target
            Return True
        End Function

        Public Function CreateRemoteDir(Dir As String) As Boolean
            Return Send(Net.WebRequestMethods.Ftp.MakeDirectory, FullPath(Dir)) IsNot Nothing
        End Function

        ''' <summary>
        ''' Lists the current remote directory, keeping the entries whose name fits ListPattern.
        ''' Returns -1 when the listing fails.
        ''' </summary>
        Public ReadOnly Property NumFilesAndDirs As Integer
            Get
                Dim Listing As List(Of Entry) = List(RemoteDir.TrimEnd("/"c) & "/")
                If Listing Is Nothing Then Return -1
                Entries = Listing.FindAll(Function(E) PatternMatches(E.Name, ListPattern))
                Return Entries.Count
            End Get
        End Property

        Public Function GetFilename(Index As Integer) As String
            Return Entries(Index).Name
        End Function

        Public Function GetIsDirectory(Index As Integer) As Boolean
            Return Entries(Index).IsDirectory
        End Function

        Public Function GetSize(Index As Integer) As Long
            Return Entries(Index).Size
        End Function

        Public Function GetLastModifiedTime(Index As Integer) As Date
            Return Entries(Index).Modified
        End Function

        Public Function DeleteRemoteFile(RemotePath As String) As Boolean
            Return Send(Net.WebRequestMethods.Ftp.DeleteFile, FullPath(RemotePath)) IsNot Nothing
        End Function

        ''' <summary>
        ''' Deletes the files of the current remote directory that fit Pattern; returns how many, or
        ''' -1 when the directory cannot be listed.
        ''' </summary>
        Public Function DeleteMatching(Pattern As String) As Integer
            Dim Listing As List(Of Entry) = List(RemoteDir.TrimEnd("/"c) & "/")
            If Listing Is Nothing Then Return -1
            Dim Count As Integer
            For Each E As Entry In Listing
                If Not E.IsDirectory AndAlso PatternMatches(E.Name, Pattern) AndAlso DeleteRemoteFile(E.Name) Then Count += 1
            Next
            Return Count
        End Function

        Public Function GetFile(RemotePath As String, LocalPath As String) As Boolean
            Dim Total As Long
            If AutoGetSizeForProgress AndAlso EnableEvents Then
                Dim Listing As List(Of Entry) = List(FullPath(RemotePath))
                If Listing IsNot Nothing AndAlso Listing.Count = 1 Then Total = Listing(0).Size
            End If
            Return Send(Net.WebRequestMethods.Ftp.DownloadFile, FullPath(RemotePath), LocalPath, Total) IsNot Nothing
        End Function

        Public Function PutFile(LocalPath As String, RemotePath As String) As Boolean
            Return Send(Net.WebRequestMethods.Ftp.UploadFile, FullPath(RemotePath), LocalPath) IsNot Nothing
        End Function

        ' Absolute remote path: relative paths start from the current remote directory.
        Private Function FullPath(RemotePath As String) As String
            If RemotePath Is Nothing Then RemotePath = ""
            If Not RemotePath.StartsWith("/") Then RemotePath = RemoteDir & "/" & RemotePath
            Do While RemotePath.Contains("//")
                RemotePath = RemotePath.Replace("//", "/")
            Loop
            If RemotePath.Length > 1 Then RemotePath = RemotePath.TrimEnd("/"c)
            Return RemotePath
        End Function

        Private Shared Function PatternMatches(Name As String, Pattern As String) As Boolean
            If String.IsNullOrEmpty(Pattern) Then Pattern = "*"
            Dim Expression As String = "^" & Text.RegularExpressions.Regex.Escape(Pattern).Replace("\*", ".*").Replace("\?", ".") & "$"
            Return Text.RegularExpressions.Regex.IsMatch(Name, Expression, Text.RegularExpressions.RegexOptions.IgnoreCase)
        End Function

        ' Unix "ls -l" lines: type and rights, links, owner, group, size, month, day, time or year, name.
        Private Function List(RemotePath As String) As List(Of Entry)
            Dim Reply As String = Send(Net.WebRequestMethods.Ftp.ListDirectoryDetails, RemotePath)
            If Reply Is Nothing Then Return Nothing
            Dim Listing As New List(Of Entry)
            Dim LinePattern As New Text.RegularExpressions.Regex("^([-dl])\S+\s+\d+\s+\S+\s+\S+\s+(\d+)\s+(\w{3})\s+(\d{1,2})\s+(\d{1,2}:\d{2}|\d{4})\s(.+)$")
            For Each Line As String In Reply.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim M As Text.RegularExpressions.Match = LinePattern.Match(Line)
                If M.Success AndAlso M.Groups(6).Value <> "." AndAlso M.Groups(6).Value <> ".." Then
                    Dim Month As Integer = Date.ParseExact(M.Groups(3).Value, "MMM", Globalization.CultureInfo.InvariantCulture).Month
                    Dim Day As Integer = CInt(M.Groups(4).Value)
                    Dim TimeOrYear As String = M.Groups(5).Value
                    Dim Modified As Date
                    ' The server gives UTC times; a time instead of a year means within the last year.
                    If TimeOrYear.Contains(":") Then
                        Dim Hm() As String = TimeOrYear.Split(":"c)
                        Modified = New Date(Date.UtcNow.Year, Month, Day, CInt(Hm(0)), CInt(Hm(1)), 0, DateTimeKind.Utc)
                        If Modified > Date.UtcNow.AddDays(1) Then Modified = Modified.AddYears(-1)
                    Else
                        Modified = New Date(CInt(TimeOrYear), Month, Day, 0, 0, 0, DateTimeKind.Utc)
                    End If
                    Listing.Add(New Entry With {.Name = M.Groups(6).Value, .IsDirectory = M.Groups(1).Value = "d",
                                                .Size = CLng(M.Groups(2).Value), .Modified = Modified.ToLocalTime})
                End If
            Next
            Return Listing
        End Function

        ''' <summary>
        ''' Runs one FTP command. Returns the listing for list commands and the status line for
        ''' the others; Nothing on failure, with LastErrorText set.
        ''' </summary>
        Private Function Send(Method As String, RemotePath As String, Optional LocalPath As String = Nothing, Optional Total As Long = 0) As String
            LastErrorText = ""
            Try
                Dim Segments() As String = RemotePath.Split("/"c)
                For I As Integer = 0 To Segments.Length - 1
                    Segments(I) = Uri.EscapeDataString(Segments(I))
                Next
                ' The double slash makes the path absolute rather than relative to the login folder.
                Dim Request As Net.FtpWebRequest = Net.WebRequest.Create("ftp://" & Hostname & "/" & String.Join("/", Segments))
                Request.Method = Method
                Request.Credentials = New Net.NetworkCredential(Username, Password)
                Request.UsePassive = Passive
                Request.UseBinary = Binary
                Request.KeepAlive = False
                Request.Proxy = Nothing
                If Method = Net.WebRequestMethods.Ftp.UploadFile Then
                    Using Source As IO.Stream = IO.File.OpenRead(LocalPath)
                        Using Target As IO.Stream = Request.GetRequestStream()
                            Copy(Source, Target, Source.Length)
                        End Using
                    End Using
                End If
                Using Response As Net.FtpWebResponse = Request.GetResponse()
                    Using Data As IO.Stream = Response.GetResponseStream()
                        Select Case Method
                            Case Net.WebRequestMethods.Ftp.DownloadFile
                                Using Target As IO.Stream = IO.File.Create(LocalPath)
                                    Copy(Data, Target, Total)
                                End Using
                            Case Net.WebRequestMethods.Ftp.ListDirectory, Net.WebRequestMethods.Ftp.ListDirectoryDetails
                                Using Reader As New IO.StreamReader(Data)
                                    Return Reader.ReadToEnd()
                                End Using
                        End Select
                    End Using
                    Return Response.StatusDescription
                End Using
            Catch ex As Exception
                LastErrorText = Method & " " & RemotePath & ": " & ex.Message
                Return Nothing
            End Try
        End Function

        Private Sub Copy(Source As IO.Stream, Target As IO.Stream, Total As Long)
            Dim Buffer(65535) As Byte
            Dim Done As Long
            Dim LastPercent As Integer
            Do
                Dim Count As Integer = Source.Read(Buffer, 0, Buffer.Length)
                If Count <= 0 Then Exit Do
                Target.Write(Buffer, 0, Count)
                Done += Count
                If EnableEvents AndAlso Total > 0 Then
                    Dim Percent As Integer = CInt(Math.Min(100, Done * 100 \ Total))
                    If Percent > LastPercent Then
                        LastPercent = Percent
                        RaiseEvent OnFtpPercentDone(Me, New FtpPercentDoneEventArgs(Percent))
                    End If
                End If
            Loop
        End Sub
    End Class

    Public Class FtpPercentDoneEventArgs
        Inherits EventArgs
        Public ReadOnly PercentDone As Integer
        Public Sub New(Percent As Integer)
            PercentDone = Percent
        End Sub
    End Class

End Namespace
