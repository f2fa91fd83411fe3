' Keeps settings in a text file of Key=Value lines separated by CRLF, backed by a two-dimensional
' StructSettings array whose first index selects a row and second a setting. SettingsField must
' fill each column's key, type and default first, because SettingsRead matches lines by Key and
' converts them by Type. SettingsRead overwrites defaults with file values and calls SettingsSave
' when the file is missing or lacks a key. SettingsSave rewrites known keys in place, keeps
' unknown Key=Value lines and appends absent keys.
Imports System.IO

Module ModSettingsFile

    Public Enum EnumSettingsType
        Int
        Bool
        Str
        Font
        Color
    End Enum
    ' The row (first index) of a settings array; each array here has one row.
    Public Enum EnumSettingsArray
        Ftp = 0
        FileVersions = 0
    End Enum
    ''' <summary>
    ''' Only the field selected by Type holds the value; the others are neither read nor written.
    ''' </summary>
    Public Structure StructSettings
        Dim Key As String
        Dim Type As EnumSettingsType
        Dim Int As Integer
        Dim Bool As Boolean
        Dim Str As String
        Dim Font As Font
        Dim Color As Color
    End Structure

    Public Sub SettingsRead(FileTypex As Integer, File As String, ByRef Settings(,) As StructSettings)

        Dim FileInfo As New FileInfo(File)

        If FileInfo.Exists Then
            Dim Data = My.Computer.FileSystem.ReadAllText(FileInfo.FullName).Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
            If Data IsNot Nothing Then
                Dim Resave As Boolean
                For K = 0 To Settings.GetUpperBound(1)
                    Dim Found As Boolean = False
                    For Each Line In Data
                        ' A line matches only when it starts with the key plus "=", so "Port"
                        ' matches "Port=21" but not "PortX=1"; the first match wins, and the value
                        ' is everything after the first "=", so "a=b=c" yields "b=c".
                        If Line.StartsWith(Settings(FileTypex, K).Key & "=") Then
                            Dim Value As String = Line.Substring(Line.IndexOf("=") + 1)
                            Select Case Settings(FileTypex, K).Type
                                ' Val reads leading digits and gives 0 when there are none, so
                                ' "21abc" becomes 21 and an empty value 0.
                                Case EnumSettingsType.Int : Settings(FileTypex, K).Int = CInt(Val(Value))
                                Case EnumSettingsType.Bool : Settings(FileTypex, K).Bool = CBool(Value)
                                Case EnumSettingsType.Str : Settings(FileTypex, K).Str = Value
                                Case EnumSettingsType.Font
                                    Dim Parts = Value.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries)
                                    ' Val always uses "." as the decimal point, matching the
                                    ' invariant-culture size written by SettingsFormat, e.g.
                                    ' "Arial,9.75".
                                    Settings(FileTypex, K).Font = New Font(Parts(0), CSng(Val(Parts(1))))
                                Case EnumSettingsType.Color
                                    Dim Parts = Value.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries)
                                    ' Parts(0) is the colour name written by SettingsFormat and is
                                    ' skipped; R, G and B come from parts 1 to 3 with alpha left
                                    ' opaque, so "Red,255,0,0" gives FromArgb(255, 0, 0).
                                    Settings(FileTypex, K).Color = Color.FromArgb(CInt(Val(Parts(1))), CInt(Val(Parts(2))), CInt(Val(Parts(3))))
                            End Select
                            Found = True
                            Exit For
                        End If
                    Next
                    ' One missing key is enough to rewrite the file so it holds every key next
                    ' time.
                    If Not Found Then Resave = True
                Next
                If Resave Then
                    SettingsSave(FileTypex, File, Settings)
                End If
            End If
        Else
            ' With no file, the current default values are written to create it.
            SettingsSave(FileTypex, File, Settings)
        End If

    End Sub

    Public Sub SettingsSave(FileTypex As Integer, File As String, Settings(,) As StructSettings)

        Dim Keys As New List(Of String)
        Dim Contents As String = String.Empty

        '             read original file, and update each field
        Dim FileInfo As New FileInfo(File)
        If FileInfo.Exists Then
            Dim Data = My.Computer.FileSystem.ReadAllText(FileInfo.FullName).Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
            If Data IsNot Nothing Then
                For L = 0 To Data.Length - 1
                    ' Lines without "=" are not copied, so they disappear on every save.
                    If Data(L).Contains("=") Then
                        Dim Key = Truncate(Data(L), "=", "")
                        ' A known key keeps its original position with its current value; Keys
                        ' records it so the loop below does not append it again.
                        Dim Index = SettingsFind(FileTypex, Key, Settings)
                        If Index >= 0 Then
                            Contents &= Key & "="
                            Contents &= SettingsFormat(Settings(FileTypex, Index))
                            Keys.Add(Key)
                        Else
                            ' A line whose key this row does not define is kept verbatim.
                            Contents &= Data(L)
                        End If
                        Contents &= vbCrLf
                    End If
                Next
            End If
        End If

        '             grab entries which were not found in the current file
        For K = 0 To Settings.GetUpperBound(1)
            ' Only row FileTypex is written, as SettingsFind above reads only that row.
            Dim Setting As StructSettings = Settings(FileTypex, K)
            If Not Keys.Contains(Setting.Key) Then
                Contents &= Setting.Key & "="
                Contents &= SettingsFormat(Setting)
                Contents &= vbCrLf
            End If
        Next

        '             write the contents
        Try
            FileWriteAllText(File, Contents, False)
        Catch ex As Exception
            ' A failed write is only logged, so callers carry on with unsaved in-memory values.
            LogFileWrite("Unable to save to file: " & File)
        End Try

    End Sub

    ''' <summary>
    ''' Linear search of row FileTypex for the first column whose Key equals the given key; returns
    ''' -1 when none matches or the array is Nothing.
    ''' </summary>
    Public Function SettingsFind(FileTypex As Integer, Key As String, Settings(,) As StructSettings) As Integer

        Dim Index As Integer = -1

        If Settings IsNot Nothing Then
            For I = 0 To Settings.GetUpperBound(1)
                If Settings(FileTypex, I).Key = Key Then
                    Index = I
                    Exit For
                End If
            Next
        End If

        Return Index

    End Function

    Public Function SettingsFormat(Setting As StructSettings) As String

        Dim Contents As String = String.Empty
        Select Case Setting.Type
            Case EnumSettingsType.Int : Contents = Setting.Int.ToString
            Case EnumSettingsType.Bool : Contents = Setting.Bool.ToString
            Case EnumSettingsType.Str : Contents = Setting.Str.ToString
            Case EnumSettingsType.Font : Contents = Setting.Font.Name & "," & Setting.Font.Size.ToString(Globalization.CultureInfo.InvariantCulture)
            ' Only R, G and B are stored, so alpha is lost and comes back opaque on read.
            Case EnumSettingsType.Color : Contents = Setting.Color.Name & "," & Setting.Color.R.ToString & "," & Setting.Color.G.ToString & "," & Setting.Color.B.ToString
        End Select

        Return Contents

    End Function

    Public Sub SettingsField(FileTypex As Integer, ByRef Settings(,) As StructSettings, EnumField As [Enum], Type As EnumSettingsType, Value As Object)
        ' The column is the enum member's numeric value and Key its name, so a member Port = 3
        ' fills column 3 with Key "Port"; the array must already be wide enough for that index.
        With Settings(FileTypex, CInt(Val(EnumField)))
            .Key = EnumField.ToString
            .Type = Type
            Select Case Type
                Case EnumSettingsType.Int : .Int = CInt(Value)
                Case EnumSettingsType.Bool : .Bool = CBool(Value)
                Case EnumSettingsType.Str : .Str = CStr(Value)
                Case EnumSettingsType.Font : .Font = CType(Value, Font)
                Case EnumSettingsType.Color : .Color = CType(Value, Color)
            End Select
        End With
    End Sub

End Module
