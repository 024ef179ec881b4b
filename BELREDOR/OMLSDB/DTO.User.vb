Namespace OMLSDB.DTO
    ''' <summary>
    ''' A user row as the manager shows and edits it. Password holds the stored hash (see
    ''' LSDb.Md5AddSecret); Gender is "M" or "F"; Role is "A" (administrator), "M" (manager) or "U".
    ''' ClusterLinkserverID is set (not 0) for a user who came from a linked server.
    ''' ClusterUserID and IsAccept carry a remote user's row and choice to LSDb.UpdateClusterUser.
    ''' </summary>
    Public Class User
        Public Property UserID() As Integer
        Public Property LoginName() As String
        Public Property DisplayName() As String
        Public Property Password() As String
        Public Property GroupId() As Integer
        Public Property GroupName() As String
        Public Property Gender() As String
        Public Property Role() As String
        Public Property Email() As String
        Public Property MobilePhone() As String
        Public Property BusinessPhone() As String
        Public Property Photo() As String
        Public Property CreatedDate() As Date
        Public Property LastLoggedIN() As Date?
        Public Property Active() As Boolean
        Public Property HideOffline() As Boolean?
        Public Property IsActiveDirectoryUser() As Boolean
        Public Property ClusterLinkserverID() As Integer?
        Public Property ClusterUserID() As Integer?
        Public Property IsAccept() As Boolean
    End Class
End Namespace
