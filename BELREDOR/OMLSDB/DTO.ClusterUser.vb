Namespace OMLSDB.DTO
    ''' <summary>
    ''' A user a linked server shares with this one. GroupName is the user's group on the remote
    ''' server, GroupID the local group chosen for it, IsAccept the manager's choice. IsMemberUser is
    ''' True while a local user (UserID) stands for the remote user; ClusterUser is True while the
    ''' remote server still shares the user. Name is the name the list is sorted by (the display name).
    ''' </summary>
    Public Class ClusterUser
        Public Property ClusterUserID() As Integer
        Public Property ClusterLinkserverID() As Integer
        Public Property UserID() As Integer
        Public Property LoginName() As String
        Public Property DisplayName() As String
        Public Property Name() As String
        Public Property GroupName() As String
        Public Property GroupID() As Integer
        Public Property IsAccept() As Boolean
        Public Property IsMemberUser() As Boolean
        Public Property ClusterUser() As Boolean
        Public Property ErrorMessage() As String
    End Class
End Namespace
