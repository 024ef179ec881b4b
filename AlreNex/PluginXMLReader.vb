Imports System.Xml

Public Class PluginXMLReader
    Public Name As String = String.Empty
    Public Description As String = String.Empty
    Public Author As String = String.Empty
    Public Version As String = String.Empty
    Public [Date] As String = String.Empty
    Public URL As String = String.Empty

    ''' <summary>
    ''' Fields are reset first so a failed or partial read never leaves values from a previously
    ''' read file. Any exception ends the read silently, keeping whatever was read so far.
    ''' </summary>
    Public Sub ReadXMLAttributesfromXMLFile(ByVal xmlFileLocation As String)
        Try

            Name = String.Empty
            Description = String.Empty
            Author = String.Empty
            Version = String.Empty
            [Date] = String.Empty
            URL = String.Empty
            Dim xmlReader As XmlTextReader = New XmlTextReader(xmlFileLocation)
            ' Without a resolver, external DTDs and entities are not fetched.
            xmlReader.XmlResolver = Nothing
            xmlReader.WhitespaceHandling = WhitespaceHandling.None

            While Not xmlReader.EOF
                ' Elements are matched by name anywhere in the document, case-sensitively. If a
                ' name repeats, the last occurrence wins. ReadElementString already leaves the reader
                ' on the next node, so the reader moves on only when nothing was read: the elements
                ' may come in any order.
                If xmlReader.Name = "name" Then
                    Name = Trim(xmlReader.ReadElementString("name"))
                ElseIf xmlReader.Name = "description" Then
                    Description = Trim(xmlReader.ReadElementString("description"))
                ElseIf xmlReader.Name = "author" Then
                    Author = Trim(xmlReader.ReadElementString("author"))
                ElseIf xmlReader.Name = "version" Then
                    Version = Trim(xmlReader.ReadElementString("version"))
                ElseIf xmlReader.Name = "date" Then
                    [Date] = Trim(xmlReader.ReadElementString("date"))
                ElseIf xmlReader.Name = "default-url" Then
                    URL = Trim(xmlReader.ReadElementString("default-url"))
                Else
                    xmlReader.Read()
                End If
            End While

            xmlReader.Close()
            xmlReader = Nothing
        Catch ex As Exception
            Return
        End Try
    End Sub

End Class
