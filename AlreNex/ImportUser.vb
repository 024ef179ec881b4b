''' <summary>
''' One row of the import wizard's user list (from a CSV file or the directory).
''' </summary>
Public Class ImportUser
    Public Property IsSelect As Boolean
    Public Property LoginName As String
    Public Property DisplayName As String
    Public Property Email As String
    Public Property Phone As String
    Public Property Gender As String
    Public Property Role As String
    Public Property GroupName As String
    Public Property Password As String
    Public Property IsActiveDirectoryUser As Boolean
End Class
