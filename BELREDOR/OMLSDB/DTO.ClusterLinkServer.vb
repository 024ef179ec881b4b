Namespace OMLSDB.DTO
    ''' <summary>
    ''' A linked remote server. UserType is "A" (all local users shared), "S" (the users in
    ''' ShareUser) or "". LoginSuccess, StatusMessage and AvailableNewUser are written by the chat
    ''' server when it talks to the remote server.
    ''' </summary>
    Public Class ClusterLinkServer
        Public Property ClusterLinkserverID() As Integer
        Public Property LinkserverIP() As String
        Public Property UniqueIdentificationName() As String
        Public Property UniqueID() As Integer
        Public Property UserType() As String
        Public Property AcceptAllUsers() As Boolean?
        Public Property AvailableNewUser() As Boolean?
        Public Property LoginSuccess() As Boolean
        Public Property StatusMessage() As String
        Public Property ShareUser() As List(Of ShareUser)
    End Class
End Namespace
