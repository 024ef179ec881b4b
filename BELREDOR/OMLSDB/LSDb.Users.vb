
Namespace OMLSDB
    Partial Public Class LSDb

#Region "Users"
        ''' <summary>
        ''' All users, by display name, the users who came from linked servers included
        ''' (ClusterLinkserverID set).
        ''' </summary>
        Public Function GetUserList() As DTO.User()
            Using db = NewContext()
                Dim groupNames = GetGroupNames(db)
                Return db.om_user_master.OrderBy(Function(u) u.display_name).ToList().Select(Function(u) ToUser(u, groupNames)).ToArray()
            End Using
        End Function

        ''' <summary>
        ''' Nothing when no user has this id.
        ''' </summary>
        Public Function GetUser(ByVal userID As Integer) As DTO.User
            Using db = NewContext()
                Dim userMaster = db.om_user_master.FirstOrDefault(Function(u) u.user_id = userID)
                If userMaster Is Nothing Then Return Nothing
                Return ToUser(userMaster, GetGroupNames(db))
            End Using
        End Function

        ''' <summary>
        ''' Nothing when no user has this login name.
        ''' </summary>
        Public Function GetUser(ByVal loginName As String) As DTO.User
            Using db = NewContext()
                Dim userMaster = db.om_user_master.FirstOrDefault(Function(u) u.login_name = loginName)
                If userMaster Is Nothing Then Return Nothing
                Return ToUser(userMaster, GetGroupNames(db))
            End Using
        End Function

        ''' <summary>
        ''' Creates the user and returns its id. Password is stored as given: the caller hashes it
        ''' with Md5AddSecret. A new user is active, as LSPro makes them.
        ''' </summary>
        Public Function AddUser(ByVal user As DTO.User) As Integer
            Using db = NewContext()
                CheckLoginName(db, user.LoginName, 0)

                Dim newUser As New om_user_master With {
                    .login_name = user.LoginName,
                    .display_name = user.DisplayName,
                    .password = user.Password,
                    .gender = user.Gender,
                    .role = user.Role,
                    .email = user.Email,
                    .mobile_phone = user.MobilePhone,
                    .business_phone = user.BusinessPhone,
                    .photo = user.Photo,
                    .group_id = user.GroupId,
                    .created_date = If(user.CreatedDate = Date.MinValue, Now, user.CreatedDate),
                    .last_logged_in = user.LastLoggedIN,
                    .active = True,
                    .is_online = False,
                    .is_activedirectoryuser = user.IsActiveDirectoryUser,
                    .cluster_linkserver_id = If(user.ClusterLinkserverID.GetValueOrDefault() > 0, user.ClusterLinkserverID, Nothing),
                    .hideoffline = user.HideOffline}
                db.om_user_master.Add(newUser)
                db.SaveChanges()
                Return newUser.user_id
            End Using
        End Function

        ''' <summary>
        ''' Saves what the user dialog edits.
        ''' </summary>
        Public Sub UpdateUser(ByVal user As DTO.User)
            UpdateUser(user, False)
        End Sub

        ''' <summary>
        ''' Saves login and display name, password (as given, already hashed; kept when empty),
        ''' gender, role, e-mail, mobile phone and group. With overwrite (the import wizard
        ''' overwriting an existing user) the imported business phone, active and directory-user
        ''' flags are written too. The administrator's role is never changed.
        ''' </summary>
        Public Sub UpdateUser(ByVal user As DTO.User, ByVal overwrite As Boolean)
            Using db = NewContext()
                Dim userID As Integer = user.UserID
                Dim userMaster = db.om_user_master.FirstOrDefault(Function(u) u.user_id = userID)
                If userMaster Is Nothing Then Throw New LSProException("User not found!")
                CheckLoginName(db, user.LoginName, userID)

                userMaster.login_name = user.LoginName
                userMaster.display_name = user.DisplayName
                If Not String.IsNullOrEmpty(user.Password) Then userMaster.password = user.Password
                userMaster.gender = user.Gender
                userMaster.email = user.Email
                userMaster.mobile_phone = user.MobilePhone
                userMaster.group_id = user.GroupId
                ' The administrator stays administrator, as in LSPro.UpdateUser.
                If userMaster.role <> "A" Then userMaster.role = user.Role
                If overwrite Then
                    userMaster.business_phone = user.BusinessPhone
                    userMaster.active = user.Active
                    userMaster.is_activedirectoryuser = user.IsActiveDirectoryUser
                End If
                db.SaveChanges()
            End Using
        End Sub

        ''' <summary>
        ''' Deletes the users with these ids, except the administrator (role "A"), and returns how
        ''' many were deleted. Their sharing with linked servers goes with them.
        ''' </summary>
        Public Function DeleteUser(ByVal ids As IEnumerable(Of Integer)) As Integer
            Dim userIDs As List(Of Integer) = ids.Distinct().ToList()
            Using db = NewContext()
                Dim users = db.om_user_master.Where(Function(u) userIDs.Contains(u.user_id)).ToList().Where(Function(u) u.role <> "A").ToList()
                Dim deletedIDs As List(Of Integer) = users.Select(Function(u) u.user_id).ToList()

                For Each shareUser In db.om_cluster_share_user.Where(Function(s) deletedIDs.Contains(s.user_id)).ToList()
                    db.om_cluster_share_user.Remove(shareUser)
                Next
                For Each clusterUser In db.om_cluster_user.Where(Function(c) c.user_id.HasValue AndAlso deletedIDs.Contains(c.user_id.Value)).ToList()
                    clusterUser.user_id = Nothing
                Next
                For Each userMaster In users
                    db.om_user_master.Remove(userMaster)
                Next
                db.SaveChanges()
                Return users.Count
            End Using
        End Function

        ''' <summary>
        ''' Stores the photo's file name (under the program's Profile folder); "" for no photo.
        ''' </summary>
        Public Sub UpdatePhoto(ByVal userID As Integer, ByVal fileName As String)
            Using db = NewContext()
                Dim userMaster = db.om_user_master.FirstOrDefault(Function(u) u.user_id = userID)
                If userMaster Is Nothing Then Throw New LSProException("User not found!")
                userMaster.photo = fileName
                db.SaveChanges()
            End Using
        End Sub

        Public Function CheckUserNameExists(ByVal loginName As String) As Boolean
            Using db = NewContext()
                Return db.om_user_master.Any(Function(u) u.login_name = loginName)
            End Using
        End Function

        ''' <summary>
        ''' The password hash LSPro stores and checks at login.
        ''' </summary>
        Public Function Md5AddSecret(ByVal originalPassword As String) As String
            Return LSPro.Md5AddSecret(originalPassword)
        End Function

        ''' <summary>
        ''' The local users as the export wizard writes them: one row per user, its properties the
        ''' CSV columns, the same as the sample template's so an export imports again (Password is
        ''' the stored hash, which the import keeps as it is). Users from linked servers are left out.
        ''' </summary>
        Public Function GetExportUserList() As Object()
            Using db = NewContext()
                Dim groupNames = GetGroupNames(db)
                Return db.om_user_master.OrderBy(Function(u) u.display_name).ToList() _
                    .Where(Function(u) u.cluster_linkserver_id.GetValueOrDefault() = 0) _
                    .Select(Function(u) ToUser(u, groupNames)) _
                    .Select(Function(u) CType(New With {
                        .DisplayName = u.DisplayName,
                        .GroupName = u.GroupName,
                        .Gender = u.Gender,
                        .LoginName = u.LoginName,
                        .Password = u.Password,
                        .Role = u.Role,
                        .Email = u.Email,
                        .Phone = u.MobilePhone}, Object)).ToArray()
            End Using
        End Function

        Private Shared Function GetGroupNames(ByVal db As OMLSEntities) As Dictionary(Of Integer, String)
            Return db.om_group_master.ToDictionary(Function(g) g.group_id, Function(g) g.name)
        End Function

        Private Shared Function ToUser(ByVal u As om_user_master, ByVal groupNames As Dictionary(Of Integer, String)) As DTO.User
            Dim groupName As String = Nothing
            groupNames.TryGetValue(u.group_id, groupName)
            Return New DTO.User With {
                .UserID = u.user_id,
                .LoginName = u.login_name,
                .DisplayName = u.display_name,
                .Password = u.password,
                .GroupId = u.group_id,
                .GroupName = If(groupName, String.Empty),
                .Gender = u.gender,
                .Role = u.role,
                .Email = u.email,
                .MobilePhone = u.mobile_phone,
                .BusinessPhone = u.business_phone,
                .Photo = u.photo,
                .CreatedDate = u.created_date,
                .LastLoggedIN = u.last_logged_in,
                .Active = u.active,
                .HideOffline = u.hideoffline,
                .IsActiveDirectoryUser = u.is_activedirectoryuser,
                .ClusterLinkserverID = u.cluster_linkserver_id}
        End Function

        ''' <summary>
        ''' A login name is required and belongs to one user only.
        ''' </summary>
        Private Shared Sub CheckLoginName(ByVal db As OMLSEntities, ByVal loginName As String, ByVal userID As Integer)
            If String.IsNullOrEmpty(Trim(loginName)) Then Throw New LSProException("Login name is required")
            If db.om_user_master.Any(Function(u) u.login_name = loginName And u.user_id <> userID) Then
                Throw New LSProException(LSProException.CreateUserStatus.DuplicateUserName)
            End If
        End Sub
#End Region

    End Class
End Namespace
