Namespace OMLSDB
    Partial Public Class LSDb

        ''' <summary>
        ''' Set on a remote user who can't be accepted because a user with the same login name is
        ''' already here.
        ''' </summary>
        Private Const LOGIN_NAME_EXISTS As String = "Login name already exists!"

#Region "Cluster link servers"
        ''' <summary>
        ''' All linked servers, oldest first, each with its shared local users.
        ''' </summary>
        Public Function GetClusterLinkserverList() As DTO.ClusterLinkServer()
            Using db = NewContext()
                Return db.om_cluster_linkserver.OrderBy(Function(l) l.cluster_linkserver_id).ToList() _
                    .Select(Function(l) ToClusterLinkServer(db, l)).ToArray()
            End Using
        End Function

        ''' <summary>
        ''' Nothing when no linked server has this id.
        ''' </summary>
        Public Function GetClusterLinkserver(ByVal clusterLinkserverID As Integer) As DTO.ClusterLinkServer
            Using db = NewContext()
                Dim linkserver = db.om_cluster_linkserver.FirstOrDefault(Function(l) l.cluster_linkserver_id = clusterLinkserverID)
                If linkserver Is Nothing Then Return Nothing
                Return ToClusterLinkServer(db, linkserver)
            End Using
        End Function

        ''' <summary>
        ''' Stores a new link with its shared users and returns its id. It starts not logged in and
        ''' without status: the chat server writes those.
        ''' </summary>
        Public Function AddClusterLinkserver(ByVal cls As DTO.ClusterLinkServer) As Integer
            Using db = NewContext()
                Dim linkserver As New om_cluster_linkserver
                CopyClusterLinkserver(cls, linkserver)
                db.om_cluster_linkserver.Add(linkserver)
                db.SaveChanges()

                SaveShareUser(db, linkserver.cluster_linkserver_id, linkserver.user_type, cls.ShareUser)
                db.SaveChanges()
                Return linkserver.cluster_linkserver_id
            End Using
        End Function

        ''' <summary>
        ''' Saves what the dialog edits (address, identification, user type, accept-all, the
        ''' new-user flag) and the shared users; login state and status stay as the chat server wrote
        ''' them.
        ''' </summary>
        Public Sub UpdateClusterLinkserver(ByVal cls As DTO.ClusterLinkServer)
            Using db = NewContext()
                Dim clusterLinkserverID As Integer = cls.ClusterLinkserverID
                Dim linkserver = db.om_cluster_linkserver.FirstOrDefault(Function(l) l.cluster_linkserver_id = clusterLinkserverID)
                If linkserver Is Nothing Then Throw New LSProException("Cluster link server not found!")
                CopyClusterLinkserver(cls, linkserver)
                SaveShareUser(db, clusterLinkserverID, linkserver.user_type, cls.ShareUser)
                db.SaveChanges()
            End Using
        End Sub

        ''' <summary>
        ''' Changes the remote server's address only.
        ''' </summary>
        Public Sub UpdateClusterLinkserverIP(ByVal clusterLinkserverID As Integer, ByVal linkserverIP As String)
            Using db = NewContext()
                Dim linkserver = db.om_cluster_linkserver.FirstOrDefault(Function(l) l.cluster_linkserver_id = clusterLinkserverID)
                If linkserver Is Nothing Then Throw New LSProException("Cluster link server not found!")
                linkserver.linkserver_ip = linkserverIP
                db.SaveChanges()
            End Using
        End Sub

        ''' <summary>
        ''' Deletes the link with its shared users, its remote users and the local users made for
        ''' them. False when no link has this id.
        ''' </summary>
        Public Function DeleteClusterLinkserver(ByVal clusterLinkserverID As Integer) As Boolean
            Using db = NewContext()
                Dim linkserver = db.om_cluster_linkserver.FirstOrDefault(Function(l) l.cluster_linkserver_id = clusterLinkserverID)
                If linkserver Is Nothing Then Return False

                For Each shareUser In db.om_cluster_share_user.Where(Function(s) s.cluster_linkserver_id = clusterLinkserverID).ToList()
                    db.om_cluster_share_user.Remove(shareUser)
                Next
                For Each clusterUser In db.om_cluster_user.Where(Function(c) c.cluster_linkserver_id = clusterLinkserverID).ToList()
                    db.om_cluster_user.Remove(clusterUser)
                Next
                For Each userMaster In db.om_user_master.Where(Function(u) u.cluster_linkserver_id.HasValue AndAlso u.cluster_linkserver_id.Value = clusterLinkserverID).ToList()
                    db.om_user_master.Remove(userMaster)
                Next
                db.om_cluster_linkserver.Remove(linkserver)
                db.SaveChanges()
                Return True
            End Using
        End Function

        ''' <summary>
        ''' The remote users of all links that are accepted here (a local user stands for each) and
        ''' still shared: the users the "Remote: n" count of a link counts.
        ''' </summary>
        Public Function GetClusterUserList() As DTO.ClusterUser()
            Using db = NewContext()
                Return ToClusterUsers(db, db.om_cluster_user.ToList()).Where(Function(c) c.ClusterUser AndAlso c.IsMemberUser).ToArray()
            End Using
        End Function

        ''' <summary>
        ''' All the remote users of one link, accepted or not, by name.
        ''' </summary>
        Public Function GetClusterUserList(ByVal clusterLinkserverID As Integer) As DTO.ClusterUser()
            Using db = NewContext()
                Return ToClusterUsers(db, db.om_cluster_user.Where(Function(c) c.cluster_linkserver_id = clusterLinkserverID).ToList()).ToArray()
            End Using
        End Function

        ''' <summary>
        ''' Saves the remote-user grid of the link dialog. Each row carries ClusterUserID, the edited
        ''' DisplayName, the chosen local GroupId and IsAccept; a row is accepted when it is ticked and
        ''' has a group. The four lists are the grid's rows sorted by the dialog:
        ''' acceptedMembers: members (a local user stands for them) still accepted: the local user
        ''' takes the name and group.
        ''' notAccepted: not members and not accepted: only the choices are kept on the row.
        ''' releasedMembers: members no longer accepted: the local user is deleted.
        ''' newlyAccepted: not members, accepted now: a local user is made (its cluster_linkserver_id set,
        ''' no password of its own, role "U") unless the login name is taken here, which is noted
        ''' on the row's ErrorMessage instead.
        ''' Whether a local user stands for the row is read from the database, not the list.
        ''' </summary>
        Public Sub UpdateClusterUser(ByVal clusterLinkserverID As Integer, ByVal acceptedMembers As List(Of DTO.User), ByVal notAccepted As List(Of DTO.User),
                                     ByVal releasedMembers As List(Of DTO.User), ByVal newlyAccepted As List(Of DTO.User))
            Using db = NewContext()
                Dim clusterUsers = db.om_cluster_user.Where(Function(c) c.cluster_linkserver_id = clusterLinkserverID).ToList()

                For Each usr In AllOf(acceptedMembers, newlyAccepted)
                    AcceptClusterUser(db, clusterLinkserverID, clusterUsers, usr)
                Next
                For Each usr In AllOf(notAccepted, releasedMembers)
                    ReleaseClusterUser(db, clusterLinkserverID, clusterUsers, usr)
                Next
                db.SaveChanges()
            End Using
        End Sub

        Private Shared Sub AcceptClusterUser(ByVal db As OMLSEntities, ByVal clusterLinkserverID As Integer, ByVal clusterUsers As List(Of om_cluster_user), ByVal usr As DTO.User)
            ' Ticked without a group isn't accepted yet (the dialog's "Group required!").
            If Not usr.IsAccept OrElse usr.GroupId <= 0 Then
                ReleaseClusterUser(db, clusterLinkserverID, clusterUsers, usr)
                Return
            End If
            Dim clusterUser = FindClusterUser(clusterUsers, usr)
            If clusterUser Is Nothing Then Return
            KeepChoices(clusterUser, usr)

            Dim localUser As om_user_master = Nothing
            If clusterUser.user_id.HasValue Then
                Dim localID As Integer = clusterUser.user_id.Value
                localUser = db.om_user_master.FirstOrDefault(Function(u) u.user_id = localID)
            End If

            If localUser Is Nothing Then
                Dim loginName As String = clusterUser.login_name
                If db.om_user_master.Any(Function(u) u.login_name = loginName) Then
                    clusterUser.user_id = Nothing
                    clusterUser.error_message = LOGIN_NAME_EXISTS
                    Return
                End If
                ' No password of its own: the user logs in at its own server.
                localUser = New om_user_master With {
                    .login_name = loginName,
                    .display_name = clusterUser.display_name,
                    .password = String.Empty,
                    .role = "U",
                    .group_id = clusterUser.group_id,
                    .created_date = Now,
                    .active = True,
                    .is_online = False,
                    .cluster_linkserver_id = clusterLinkserverID}
                db.om_user_master.Add(localUser)
                db.SaveChanges()
                clusterUser.user_id = localUser.user_id
            Else
                localUser.display_name = clusterUser.display_name
                localUser.group_id = clusterUser.group_id
            End If
            If clusterUser.error_message = LOGIN_NAME_EXISTS Then clusterUser.error_message = Nothing
        End Sub

        Private Shared Sub ReleaseClusterUser(ByVal db As OMLSEntities, ByVal clusterLinkserverID As Integer, ByVal clusterUsers As List(Of om_cluster_user), ByVal usr As DTO.User)
            Dim clusterUser = FindClusterUser(clusterUsers, usr)
            If clusterUser Is Nothing Then Return
            KeepChoices(clusterUser, usr)

            If clusterUser.user_id.HasValue Then
                Dim localID As Integer = clusterUser.user_id.Value
                Dim localUser = db.om_user_master.FirstOrDefault(Function(u) u.user_id = localID)
                ' Only a user made for this link is deleted.
                If localUser IsNot Nothing AndAlso localUser.cluster_linkserver_id.GetValueOrDefault() = clusterLinkserverID Then
                    db.om_user_master.Remove(localUser)
                End If
                clusterUser.user_id = Nothing
            End If
        End Sub

        ''' <summary>
        ''' The row's display name (kept when left empty), chosen group and tick.
        ''' </summary>
        Private Shared Sub KeepChoices(ByVal clusterUser As om_cluster_user, ByVal usr As DTO.User)
            If Not String.IsNullOrEmpty(usr.DisplayName) Then clusterUser.display_name = usr.DisplayName
            clusterUser.group_id = usr.GroupId
            clusterUser.is_accept = usr.IsAccept
        End Sub

        Private Shared Function FindClusterUser(ByVal clusterUsers As List(Of om_cluster_user), ByVal usr As DTO.User) As om_cluster_user
            If Not usr.ClusterUserID.HasValue Then Return Nothing
            Return clusterUsers.FirstOrDefault(Function(c) c.cluster_user_id = usr.ClusterUserID.Value)
        End Function

        Private Shared Function AllOf(ByVal first As List(Of DTO.User), ByVal second As List(Of DTO.User)) As IEnumerable(Of DTO.User)
            Return If(first, New List(Of DTO.User)).Concat(If(second, New List(Of DTO.User)))
        End Function

        Private Shared Sub CopyClusterLinkserver(ByVal cls As DTO.ClusterLinkServer, ByVal linkserver As om_cluster_linkserver)
            linkserver.linkserver_ip = cls.LinkserverIP
            linkserver.unique_identification_name = cls.UniqueIdentificationName
            linkserver.unique_id = cls.UniqueID
            linkserver.user_type = If(cls.UserType, String.Empty)
            linkserver.accept_all_users = cls.AcceptAllUsers.GetValueOrDefault()
            linkserver.available_new_user = cls.AvailableNewUser.GetValueOrDefault()
        End Sub

        ''' <summary>
        ''' Makes the link's shared users those of shareUsers (none when userType is empty). A user
        ''' already shared keeps the is_accepted the chat server wrote; a new one takes IsAccepted.
        ''' </summary>
        Private Shared Sub SaveShareUser(ByVal db As OMLSEntities, ByVal clusterLinkserverID As Integer, ByVal userType As String, ByVal shareUsers As List(Of DTO.ShareUser))
            Dim wanted As New Dictionary(Of Integer, Boolean)
            If Not String.IsNullOrEmpty(userType) AndAlso shareUsers IsNot Nothing Then
                For Each shareUser In shareUsers
                    If shareUser.UserID > 0 AndAlso Not wanted.ContainsKey(shareUser.UserID) Then wanted.Add(shareUser.UserID, shareUser.IsAccepted.GetValueOrDefault())
                Next
            End If

            Dim current = db.om_cluster_share_user.Where(Function(s) s.cluster_linkserver_id = clusterLinkserverID).ToList()
            For Each shareUser In current
                If Not wanted.ContainsKey(shareUser.user_id) Then db.om_cluster_share_user.Remove(shareUser)
            Next
            For Each pair In wanted
                If Not current.Any(Function(s) s.user_id = pair.Key) Then
                    db.om_cluster_share_user.Add(New om_cluster_share_user With {.cluster_linkserver_id = clusterLinkserverID, .user_id = pair.Key, .is_accepted = pair.Value})
                End If
            Next
        End Sub

        Private Shared Function ToClusterLinkServer(ByVal db As OMLSEntities, ByVal linkserver As om_cluster_linkserver) As DTO.ClusterLinkServer
            Dim clusterLinkserverID As Integer = linkserver.cluster_linkserver_id
            ' Rows of users deleted meanwhile drop out in the join.
            Dim shareUsers = (From s In db.om_cluster_share_user
                              Join u In db.om_user_master On s.user_id Equals u.user_id
                              Where s.cluster_linkserver_id = clusterLinkserverID
                              Order By u.display_name
                              Select New DTO.ShareUser With {
                                  .UserID = u.user_id,
                                  .DisplayName = u.display_name,
                                  .GroupID = u.group_id,
                                  .IsAccepted = s.is_accepted}).ToList()

            Return New DTO.ClusterLinkServer With {
                .ClusterLinkserverID = linkserver.cluster_linkserver_id,
                .LinkserverIP = linkserver.linkserver_ip,
                .UniqueIdentificationName = linkserver.unique_identification_name,
                .UniqueID = linkserver.unique_id,
                .UserType = linkserver.user_type,
                .AcceptAllUsers = linkserver.accept_all_users,
                .AvailableNewUser = linkserver.available_new_user,
                .LoginSuccess = linkserver.login_success,
                .StatusMessage = linkserver.status_message,
                .ShareUser = shareUsers}
        End Function

        Private Shared Function ToClusterUsers(ByVal db As OMLSEntities, ByVal clusterUsers As List(Of om_cluster_user)) As List(Of DTO.ClusterUser)
            Dim localIDs As List(Of Integer) = clusterUsers.Where(Function(c) c.user_id.HasValue).Select(Function(c) c.user_id.Value).ToList()
            Dim existing As New HashSet(Of Integer)(db.om_user_master.Where(Function(u) localIDs.Contains(u.user_id)).Select(Function(u) u.user_id))

            Return clusterUsers.OrderBy(Function(c) c.display_name).Select(Function(c) ToClusterUser(c, existing)).ToList()
        End Function

        ''' <summary>
        ''' existing: the ids of the local users that exist, so a row whose local user was deleted
        ''' elsewhere is not a member.
        ''' </summary>
        Private Shared Function ToClusterUser(ByVal c As om_cluster_user, ByVal existing As HashSet(Of Integer)) As DTO.ClusterUser
            Dim isMember As Boolean = c.user_id.HasValue AndAlso existing.Contains(c.user_id.Value)
            Return New DTO.ClusterUser With {
                .ClusterUserID = c.cluster_user_id,
                .ClusterLinkserverID = c.cluster_linkserver_id,
                .UserID = If(isMember, c.user_id.Value, 0),
                .LoginName = c.login_name,
                .DisplayName = c.display_name,
                .Name = c.display_name,
                .GroupName = c.group_name,
                .GroupID = c.group_id,
                .IsAccept = c.is_accept,
                .IsMemberUser = isMember,
                .ClusterUser = c.is_shared,
                .ErrorMessage = c.error_message}
        End Function
#End Region

    End Class
End Namespace
