' Helpers for comparing, reading, naming, creating and deleting files. FilesCompare hashes each
' file's bytes with MD5 and compares the hashes, while FileRead and FileGetVersionFromSettings
' pull values out of a text file and out of the settings store. FileNew drives an OpenFileDialog
' in a loop, using FileFilter for its filter and FileNameEdit to split off the extension. It
' returns OK only once the chosen path does not exist yet or the old file has been deleted.
' FileElipses and FileNameEdit shape paths for display.
Imports System.IO
Imports System.Reflection
Imports System.Math
Imports System.IO.Compression
Imports System.Security.Cryptography
Imports System.Text

Partial Module ModCommon
    ''' <summary>
    ''' Throws when either path is missing; otherwise it returns True only when the MD5 hashes of
    ''' the two files match, so equal hashes are taken to mean equal contents.
    ''' </summary>
    Public Function FilesCompare(FileFullPath1 As String, FileFullPath2 As String) As Boolean
        Dim Md5 As New MD5CryptoServiceProvider
        ' ISO-8859-1 maps every byte value to one character and back, so reading the text and
        ' calling GetBytes gives back the file's original bytes for hashing.
        Dim Encoder As Encoding = Encoding.GetEncoding("iso-8859-1")
        If Not File.Exists(FileFullPath1) Then Throw New Exception(FileFullPath1 & " doesn't exist")
        If Not File.Exists(FileFullPath2) Then Throw New Exception(FileFullPath2 & " doesn't exist")
        Dim Bytes1() As Byte, Bytes2() As Byte
        Dim Hash1 As String, Hash2 As String
        Dim Reader As StreamReader
        Dim Fs As FileStream
        Dim mRet As Boolean
        Try
            Fs = New FileStream(FileFullPath1, FileMode.Open, FileAccess.Read)
            Reader = New StreamReader(Fs, Encoder, False)
            Bytes1 = Encoder.GetBytes(Reader.ReadToEnd())
            ' The hash bytes are turned into a string only so the two hashes can be compared with
            ' =.
            Hash1 = Encoder.GetString(Md5.ComputeHash(Bytes1))
            Reader.Close()
            Fs.Close()
            Fs = New FileStream(FileFullPath2, FileMode.Open, FileAccess.Read)
            Reader = New StreamReader(Fs, Encoder, False)
            Bytes2 = Encoder.GetBytes(Reader.ReadToEnd())
            Hash2 = Encoder.GetString(Md5.ComputeHash(Bytes2))
            mRet = Hash1 = Hash2
            Reader.Close()
            Fs.Close()
            Bytes1 = Nothing
            Bytes2 = Nothing
        Catch ex As Exception
            Throw ex
        End Try
        Return mRet
    End Function
    ''' <summary>
    ''' Reads the four-part version from the file's assembly metadata; AssemblyName.GetAssemblyName
    ''' throws for a file that is not a managed assembly.
    ''' </summary>
    Public Function FileGetVersionInfo(Filename As String) As Version
        ' 4 part version in project properties.  works only for dotnet format (as opposed to obsolete win32 format version info)
        Dim an As AssemblyName = AssemblyName.GetAssemblyName(Filename)
        Return an.Version
    End Function
    ''' <summary>
    ''' Returns an empty list when the file is missing; otherwise the CRLF-separated lines, with
    ''' blank lines dropped, are filtered by ArrayFilter using the tag and the RemoveTag flag.
    ''' </summary>
    Public Function FileRead(File As String, TargetStartsWithTag As String, RemoveTag As Boolean) As List(Of String)
        Dim mRet As New List(Of String)
        Dim fsi As New FileInfo(File)
        If fsi.Exists Then
            Dim Lines() As String = My.Computer.FileSystem.ReadAllText(fsi.FullName).Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
            mRet = ArrayFilter(Lines, TargetStartsWithTag, RemoveTag, 0)
        End If
        Return mRet
    End Function
    Public Function FileWithOrgcode(ByVal Arg As String) As String
        Return Arg & " " & OrgCodex.ToString
    End Function
    ''' <summary>
    ''' Shortens File for display when it lies under Directory: the directory prefix and the
    ''' separator after it are replaced by FileElipsesBase, so Directory "C:\Data" and File
    ''' "C:\Data\a.txt" give FileElipsesBase &amp; "a.txt".
    ''' </summary>
    Public Function FileElipses(ByVal Directory As String, ByVal File As String)
        Dim S As String = String.Empty
        If File <> "" Then
            ' The prefix test ignores case and needs File to be strictly longer than Directory, so
            ' a File equal to Directory is returned as is; an empty File gives an empty string.
            If File.Length > Directory.Length AndAlso File.Substring(0, Directory.Length).ToLower = Directory.ToLower Then
                S = FileElipsesBase & File.Substring(Directory.Length + 1)
            Else : S = File
            End If
        End If
        Return S
    End Function
    ''' <summary>
    ''' Returns only the name part. With RemoveExtensionFlag, the text from the last dot onward is
    ''' dropped, so "C:\x\a.b.txt" gives "a.b" and a name without a dot stays whole; empty input
    ''' gives empty output.
    ''' </summary>
    Public Function FileNameEdit(ByVal Arg As String, RemoveExtensionFlag As Boolean) As String
        Dim mRet As String = String.Empty
        If Arg = "" Then Return mRet
        Dim fsi As New FileInfo(Arg)
        mRet = fsi.Name
        If RemoveExtensionFlag Then
            Dim idx As Integer
            idx = fsi.Name.LastIndexOf(".")
            If idx >= 0 Then mRet = fsi.Name.Substring(0, idx)
        End If
        Return mRet
    End Function
    ''' <summary>
    ''' Shows Cdl until the user cancels or picks a usable name, and builds the target path with Ext
    ''' as its extension, whatever extension was typed.
    ''' </summary>
    Public Function FileNew(ByRef Cdl As OpenFileDialog, PathTemp As String, Ext As EnumExt, FilesOpened() As String) As DialogResult
        Dim Ans As DialogResult
        Dim fsi As FileInfo
        Dim chk As FileInfo
        Dim BaseName As String, PathNew As String
        With Cdl
            If .Title = "" Then .Title = "New"
            .InitialDirectory = PathTemp
            .DefaultExt = "." & Ext.ToString
            .Filter = FileFilter(Ext)
            .CheckFileExists = False
            .Multiselect = False
            .AddExtension = True ' nec
            .ValidateNames = True
        End With
        ' Each pass shows the dialog again. Continue Do, a file that is already open and a "No" to
        ' the overwrite prompt all return here, so only a cancelled dialog, a path that does not
        ' exist yet or the overwrite branch end the loop.
        Do
            Ans = Cdl.ShowDialog()
            If Ans <> DialogResult.OK Then Exit Do
            fsi = New FileInfo(Cdl.FileName)
            BaseName = FileNameEdit(fsi.Name, True)
            ' BaseName has lost its last extension, so a typed "report.txt" becomes "report." &
            ' Ext; doubled backslashes, such as a root directory that already ends in "\" followed
            ' by the added "\", are collapsed.
            PathNew = fsi.Directory.ToString & "\" & BaseName & "." & Ext.ToString
            PathNew = StringReplaceAll(PathNew, "\\", "\")
            ' A dot still left in BaseName would give the file a second extension, so the user is
            ' sent back with the base name filled in.
            If IndexOfCount(BaseName, ".") > 0 Then
                MessageBox.Show("Cannot use . in file name, other than the extension:" & vbCrLf & BaseName, ProgTitle,
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Cdl.FileName = BaseName
                Continue Do
            End If
            chk = New FileInfo(PathNew)
            If chk.Exists Then
                Dim dup As Boolean = False
                If FilesOpened IsNot Nothing Then
                    For Each Opened As String In FilesOpened
                        ' The opened-file check compares the dialog's own path without regard to
                        ' case; a match blocks the overwrite and the dialog reappears.
                        If Opened.ToLower = Cdl.FileName.ToLower Then
                            MessageBox.Show("This file is opened.", ProgTitle,
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            dup = True
                        End If
                    Next
                End If
                ' Answering No to the overwrite prompt also shows the dialog again rather than
                ' cancelling.
                If Not dup Then
                    If MessageBox.Show(chk.Name & vbCrLf & vbCrLf & "WARNING: This file already exists and will be overwritten" &
                         " if you continue. Do you want to overwrite this file?",
                         ProgTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                        ' A failed delete is retried while the user asks for it, else Cancel is
                        ' returned, so OK is returned only after the old file is gone.
                        Do
                            Try
                                chk.Delete()
                            Catch ex As Exception
                                If MessageBox.Show(ex.Message, ProgTitle, MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation) = DialogResult.Retry Then Continue Do
                                Ans = DialogResult.Cancel
                            End Try
                            Exit Do
                        Loop
                        Exit Do
                    End If
                End If
            Else
                ' The target does not exist yet, so OK is returned unchanged.
                Exit Do
            End If
        Loop
        Return Ans
    End Function
    ''' <summary>
    ''' True only when the extension found by ExtGet is qdata, ques or qpro; Array.IndexOf returns
    ''' -1 for anything else.
    ''' </summary>
    Public Function FileIsUpdateable(Arg As String) As Boolean
        Dim mRet As Boolean
        Dim arr As EnumExt() = {
            EnumExt.qdata, EnumExt.ques, EnumExt.qpro
            }
        Dim i As Integer
        Dim fsi As FileInfo = New FileInfo(Arg)
        Dim Ext As EnumExt = ExtGet(fsi.Name)
        i = Array.IndexOf(arr, Ext)
        If i >= 0 Then mRet = True
        Return mRet
    End Function
    ''' <summary>
    ''' Deletes the matching files in Path itself and not in subfolders, since GetFiles with only a
    ''' pattern searches the top directory; a failed delete throws and stops the rest.
    ''' </summary>
    Public Sub FileDeleteAllWithPattern(ByVal Path As String, ByVal Pattern As String)
        Dim di As DirectoryInfo
        Dim fi As FileInfo
        di = New DirectoryInfo(Path)
        For Each fi In di.GetFiles(Pattern)
            fi.Delete()
        Next fi
    End Sub
    ''' <summary>
    ''' Looks up FileName as an integer key in the FileVersions section of the main settings,
    ''' passing a one-element array in the form SettingsRead takes.
    ''' </summary>
    Public Function FileGetVersionFromSettings(FileName As String) As Integer
        Dim mRet As Integer = -1
        Dim Arr(0, 0) As ModSettingsFile.StructSettings
        With Arr(0, 0)
            .Key = FileName
            .Type = ModSettingsFile.EnumSettingsType.Int
            ModSettingsFile.SettingsRead(EnumSettingsId.Main, FileVersions, Arr)
            ' The -1 start value is always replaced by the Int field as SettingsRead leaves it.
            mRet = Arr(0, 0).Int
        End With
        Return mRet
    End Function
End Module
