Imports System.Data.OleDb
Imports System.Text
Imports System.Reflection
Imports System.IO

Public Class CSVImportExport

    Public Event ExportProgress()

    Public Property TextDelimiter() As Char = ","c
    Public Property TextQualifiers() As Char = """"c
    Public Property HasColumnHeaders() As Boolean = True

    Public Function CsvFromDatatable(ByVal users As Object()) As String

        Dim tbl As New StringBuilder()

        '// Add CSV rows
        CreateRows(users, tbl)

        Return tbl.ToString()

    End Function

    ''' <summary>
    ''' Doubles each qualifier inside a value so the quoted field stays intact: a"b becomes a""b.
    ''' Null or empty input is returned unchanged.
    ''' </summary>
    Private Function ReplaceCSVFormat(ByVal value As String) As String
        If Not String.IsNullOrEmpty(value) Then
            value = value.Replace(TextQualifiers.ToString(), TextQualifiers.ToString() + TextQualifiers.ToString())
        End If
        Return value
    End Function

    Private Sub CreateRows(ByVal users As Object(), ByVal tbl As StringBuilder)

        ' Columns come from the first element's type, so users must be non-empty and every element
        ' must expose the same properties.
        Dim tp_ As Type = users(0).[GetType]()

        For Each prop As PropertyInfo In tp_.GetProperties()
            tbl.Append(TextQualifiers + ReplaceCSVFormat(prop.Name) + TextQualifiers + TextDelimiter)
        Next
        ' Drops the trailing delimiter left after the last field.
        If tbl.Length > 0 Then
            tbl.Remove(tbl.Length - 1, 1)
        End If
        tbl.AppendLine()

        For Each o As Object In users

            For Each prop As PropertyInfo In tp_.GetProperties()
                ' Every field is quoted, whatever its content. A Nothing value becomes an empty
                ' quoted field.
                tbl.Append(TextQualifiers + ReplaceCSVFormat(prop.GetValue(o, Nothing)) + TextQualifiers + TextDelimiter)
            Next
            If tbl.Length > 0 Then
                tbl.Remove(tbl.Length - 1, 1)
            End If
            tbl.AppendLine()

        Next
        ' Raised once, after all rows are written, not once per row.
        RaiseEvent ExportProgress()
    End Sub

    Public Function CsvToDataTable(ByVal filename As String) As DataTable

        ' Check file
        If String.IsNullOrEmpty(filename) Then
            MsgBox("File is required!")
            Return Nothing
        Else
            If Not File.Exists(filename) Then
                MsgBox("File not exists!")
                Return Nothing
            End If
        End If

        ' The Jet OLEDB text driver can't be had here: TextFieldParser reads the file into what
        ' the driver's query gave, a "Users" table whose columns are the header line's names and
        ' whose rows are the records.
        Dim Data As DataTable = New DataTable("Users")

        Using tFp As New FileIO.TextFieldParser(filename)
            tFp.SetDelimiters(New String() {TextDelimiter})
            tFp.HasFieldsEnclosedInQuotes = True
            If Not tFp.EndOfData Then
                For Each columnName As String In tFp.ReadFields()
                    Data.Columns.Add(columnName)
                Next
            End If
            While Not tFp.EndOfData
                Data.Rows.Add(tFp.ReadFields())
            End While
        End Using

        Return Data

    End Function
End Class
