Imports System.IO
Imports Microsoft.VisualBasic.FileIO

Partial Module ModCommon

    ''' <summary>
    ''' Parses comma-delimited records with quoted fields. A record that fails to parse is skipped
    ''' without notice but still counts in RowIdx.
    ''' </summary>
    Public Function FileReadCSV(File As String, HasHeadings As Boolean) As List(Of String())
        'Reads a CSV file and returns a list of string arrays representing the contents
        Dim rows As New List(Of String())
        Dim RowIdx As Integer
        Dim fields As String()
        Dim parser As New TextFieldParser(File) With {
            .TextFieldType = FieldType.Delimited,
            .Delimiters = {","},
            .HasFieldsEnclosedInQuotes = True
        }
        While Not parser.EndOfData
            Try
                fields = parser.ReadFields()
                ' Without headings every parsed row is kept; with them only the row at index 0 is
                ' dropped.
                If Not HasHeadings Or RowIdx > 0 Then rows.Add(fields) ' skip Headings
            Catch ex As Exception

            End Try
            RowIdx += 1
        End While
        parser.Close()
        Return rows
    End Function

End Module
