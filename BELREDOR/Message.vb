''' <summary>
''' One request to the chat server's web service.
''' </summary>
Public Class Message
    Public Property Key As String
    Public Property Flag As UShort
    Public Property Destination As String
    Public Property Data As String

    Public Sub New(ByVal key As String, ByVal flag As UShort, ByVal destination As String, ByVal data As String)
        Me.Key = key
        Me.Flag = flag
        Me.Destination = destination
        Me.Data = data
    End Sub
End Class
