Namespace OMLSDB.DTO
    ''' <summary>
    ''' A local user shared with a linked server; IsAccepted tells whether the remote server has
    ''' accepted the user.
    ''' </summary>
    Public Class ShareUser
        Public Property UserID() As Integer
        Public Property DisplayName() As String
        Public Property GroupID() As Integer
        Public Property IsAccepted() As Boolean?
    End Class
End Namespace
