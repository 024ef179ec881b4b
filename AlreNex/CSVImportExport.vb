' Turns an array of objects into CSV text by reflecting over the first element's public
' properties, and reads a delimited file back into a DataTable. Export writes a header row of
' property names, then one row per object, wrapping every field in the qualifier and doubling any
' qualifier inside it. Import uses TextFieldParser with the same delimiter and takes the first
' record as the column names. ExportProgress is raised once, after all rows are written.
Imports System.Data.OleDb
Imports System.Text
Imports System.Reflection
Imports System.IO

Public Class CSVImportExport

    Public Event ExportProgress()

    Public Property TextDelimiter() As Char = ","c
    Public Property TextQualifiers() As Char = """"c
    Public Property HasColumnHeaders() As Boolean = True

    ''' <summary>
    ''' The array must hold at least one element, because the first element's type defines the
    ''' columns.
    ''' </summary>
    Public Function CsvFromObjects(ByVal users As Object()) As String

        Dim csv As New StringBuilder()

        '// Add CSV rows
        CreateRows(users, csv)

        Return csv.ToString()

    End Function

    Private Function ReplaceCSVFormat(ByVal value As String) As String
        If Not String.IsNullOrEmpty(value) Then
            ' Doubles embedded qualifiers, so the text a"b becomes a""b inside its quoted field;
            ' Nothing or empty input comes back unchanged.
            value = value.Replace(TextQualifiers.ToString(), TextQualifiers.ToString() + TextQualifiers.ToString())
        End If
        Return value
    End Function

    Private Sub CreateRows(ByVal users As Object(), ByVal csv As StringBuilder)

        ' Every later object is read through this same property list, so each must expose these
        ' properties.
        Dim rowType As Type = users(0).[GetType]()

        For Each prop As PropertyInfo In rowType.GetProperties()
            csv.Append(TextQualifiers + ReplaceCSVFormat(prop.Name) + TextQualifiers + TextDelimiter)
        Next
        ' Drops the trailing delimiter, so with properties Id and Name the header ends as
        ' "Id","Name" rather than with a comma.
        If csv.Length > 0 Then
            csv.Remove(csv.Length - 1, 1)
        End If
        csv.AppendLine()

        For Each o As Object In users

            For Each prop As PropertyInfo In rowType.GetProperties()
                ' GetValue returns an Object that is converted to String for ReplaceCSVFormat; a
                ' Nothing value ends up as an empty quoted field "".
                csv.Append(TextQualifiers + ReplaceCSVFormat(prop.GetValue(o, Nothing)) + TextQualifiers + TextDelimiter)
            Next
            If csv.Length > 0 Then
                csv.Remove(csv.Length - 1, 1)
            End If
            csv.AppendLine()

        Next
        RaiseEvent ExportProgress()
    End Sub

    ''' <summary>
    ''' Shows a message box and returns Nothing when the file name is empty or the file does not
    ''' exist.
    ''' </summary>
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
        Dim table As DataTable = New DataTable("Users")

        Using parser As New FileIO.TextFieldParser(filename)
            parser.SetDelimiters(New String() {TextDelimiter})
            ' The parser strips double quotes from fields and turns doubled quotes back into
            ' single ones.
            parser.HasFieldsEnclosedInQuotes = True
            If Not parser.EndOfData Then
                ' The header fields become string columns, in file order.
                For Each columnName As String In parser.ReadFields()
                    table.Columns.Add(columnName)
                Next
            End If
            While Not parser.EndOfData
                ' A record with more fields than there are columns makes Rows.Add throw, while a
                ' shorter record leaves its remaining columns null.
                table.Rows.Add(parser.ReadFields())
            End While
        End Using

        Return table

    End Function
End Class
