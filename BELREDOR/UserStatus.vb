''' <summary>
''' One row of a user's status history.
''' </summary>
Public Class UserStatus
    Public Property Status As String
    Public Property StatusDate As Date
End Class
