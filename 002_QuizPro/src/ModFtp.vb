''' <summary>
''' QuizPro's score files on the FTP site, run through ModFtp2. A StructFtpFile names its site and
''' its route without the account folder; once connected, the account folder is put in front and
''' the files go to the Ftp2 function that does the job.
''' </summary>
Module ModFtp

    Public Enum EnumFtpConnectTo
        BrideRexCom = ModFtp2.EnumConnectToSite.BrideRexComFtp
    End Enum

    Public Structure StructFtpFile
        Public ConnectTo As EnumFtpConnectTo
        Public LocalFi As IO.FileInfo
        Public RemoteFilename As String
        Public RemoteRoute As String
    End Structure

    ''' <summary>
    ''' The files in Route on site Location (an EnumFtpConnectTo value) whose names start with
    ''' StartsWithFilter. No connection or no folder gives an empty list.
    ''' </summary>
    Public Function FtpDirFiles(Location As Integer, Route As String, StartsWithFilter As String, IncludeSubDirectories As Boolean, UseEvents As Boolean, ShowMessages As Boolean) As List(Of StructFtpFile)
        Dim Files As New List(Of StructFtpFile)
        Dim Ftp As Chilkat.Ftp2 = Ftp2Connect(CType(Location, EnumConnectToSite), UseEvents, ShowMessages, False)
        If Ftp IsNot Nothing Then
            Files = FtpDirFiles(Ftp, CType(Location, EnumFtpConnectTo), Route, StartsWithFilter, IncludeSubDirectories, ShowMessages)
            Ftp2Disconnect(Ftp)
        Else
            FtpResult = EnumFtpResult.NotConnected
        End If
        Return Files
    End Function

    Public Function FtpDirFiles(Ftp As Chilkat.Ftp2, ConnectTo As EnumFtpConnectTo, Route As String, StartsWithFilter As String, IncludeSubDirectories As Boolean, ShowMessages As Boolean) As List(Of StructFtpFile)
        Dim Files As New List(Of StructFtpFile)
        Dim Dir As Ftp2Directory = Ftp2GetDirectoryListing(Ftp, Ftp.Account & Route, StartsWithFilter, "*", IncludeSubDirectories, ShowMessages)
        If Dir.Files IsNot Nothing Then
            For Each File As Ftp2File In Dir.Files
                Dim FtpFile As New StructFtpFile
                With FtpFile
                    .ConnectTo = ConnectTo
                    .RemoteRoute = Route
                    .RemoteFilename = File.Name
                End With
                Files.Add(FtpFile)
            Next
        End If
        Return Files
    End Function

    ''' <summary>
    ''' Puts each file's LocalFi on the server as RemoteRoute/RemoteFilename. True when every file
    ''' went up.
    ''' </summary>
    Public Function FtpUpload(Files As List(Of StructFtpFile), ShowMessages As Boolean) As Boolean
        Return FtpEachSite(Files, True, ShowMessages)
    End Function

    ''' <summary>
    ''' Deletes RemoteRoute/RemoteFilename of each file from the server. True when every file went.
    ''' </summary>
    Public Function FtpDelete(Files As List(Of StructFtpFile), ShowMessages As Boolean) As Boolean
        Return FtpEachSite(Files, False, ShowMessages)
    End Function

    Private Function FtpEachSite(Files As List(Of StructFtpFile), Upload As Boolean, ShowMessages As Boolean) As Boolean
        Dim Success As Boolean = True
        For Each Site As EnumFtpConnectTo In Files.Select(Function(F) F.ConnectTo).Distinct
            Dim Ftp As Chilkat.Ftp2 = Ftp2Connect(CType(Site, EnumConnectToSite), False, ShowMessages, False)
            If Ftp Is Nothing Then FtpResult = EnumFtpResult.InternetError : Return False
            Success = Success And FtpEachFile(Ftp, Files.Where(Function(F) F.ConnectTo = Site).ToList, Upload, ShowMessages)
            Ftp2Disconnect(Ftp)
        Next
        Return Success
    End Function

    Public Function FtpEachFile(Ftp As Chilkat.Ftp2, Files As List(Of StructFtpFile), Upload As Boolean, ShowMessages As Boolean) As Boolean
        Dim Ftp2Files(Files.Count - 1) As Ftp2File
        For I As Integer = 0 To Files.Count - 1
            Ftp2Files(I).Path = Ftp.Account & Files(I).RemoteRoute
            Ftp2Files(I).Name = Files(I).RemoteFilename
            Ftp2Files(I).LocalFi = Files(I).LocalFi
        Next
        If Upload Then Return Ftp2Upload(Ftp, Ftp2Files, False, ShowMessages)
        Return Ftp2Delete(Ftp, Ftp2Files, ShowMessages)
    End Function

End Module
