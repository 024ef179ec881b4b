' Loads user records from the database as User objects and prepares them for a given current user.
' GetUsers builds the list for either online or offline users. GetFilterUsers then keeps or drops
' each user by checking its encrypted group key against the current user's restriction keys, which
' it gets through GetFilters. It clears private fields on each kept user, sets its key and filter
' type, and calls AssignGenderAndRole. GetUserName looks up a single login name by ID.
Partial Public Class LSPro
#Region "Get Users"
    Private Shared Function GetUsers(isOnline As Boolean) As User()
        Dim result As User()
        Using db As New OMLSEntities
            Dim u_query As IQueryable(Of om_user_master) = db.om_user_master
            Dim g_query As IQueryable(Of om_group_master) = db.om_group_master
            If Not isOnline Then
                ' For offline listings, users and groups flagged hideoffline are excluded, and a
                ' null flag counts as not hidden; online listings skip this check.
                u_query = u_query.Where(Function(u) u.hideoffline = False Or u.hideoffline Is Nothing)
                g_query = g_query.Where(Function(g) g.hideoffline = False Or g.hideoffline Is Nothing)
            End If
            ' The inner join drops any grouped user whose group row is missing or was hidden by
            ' the filter above.
            Dim usersInGroups = From u In u_query
                Join g In g_query On u.group_id Equals g.group_id
                Where u.is_online = isOnline And u.group_id > 0
                Select User = New User With {
                    .UserID = u.user_id,
                    .DisplayName = u.display_name,
                    .GroupId = u.group_id,
                    .GroupName = g.name,
                    .UserName = u.login_name,
                    .Password = u.password,
                    .GenderName = u.gender,
                    .Email = u.email,
                    .Phone = u.mobile_phone,
                    .TempFilterType = g.filter_type,
                    .RoleName = u.role,
                    .CreatedDate = u.created_date,
                    .ClusterLinkserverID = If(u.cluster_linkserver_id.HasValue, u.cluster_linkserver_id, 0)
                }
            ' Users with group_id 0 have no group row to join, so they are selected separately
            ' with an empty group name and filter type; a negative group_id matches neither query.
            Dim usersWithoutGroup = From uu In u_query
                Where uu.is_online = isOnline And uu.group_id = 0
                Select User = New User With {
                    .UserID = uu.user_id,
                    .DisplayName = uu.display_name,
                    .GroupId = uu.group_id,
                    .GroupName = "",
                    .UserName = uu.login_name,
                    .Password = uu.password,
                    .GenderName = uu.gender,
                    .Email = uu.email,
                    .Phone = uu.mobile_phone,
                    .TempFilterType = "",
                    .RoleName = uu.role,
                    .CreatedDate = uu.created_date,
                    .ClusterLinkserverID = If(uu.cluster_linkserver_id.HasValue, uu.cluster_linkserver_id, 0)
                }
            ' The merged query runs at ToArray, inside the Using block, so the database context is
            ' still open when the rows are read.
            result = usersInGroups.Union(usersWithoutGroup).ToArray
        End Using
        Return result
    End Function

    ''' <summary>
    ''' A GenderName other than "M" or "F" leaves Gender unchanged, and IsManager is only ever set
    ''' here, never cleared.
    ''' </summary>
    Private Shared Sub AssignGenderAndRole(ByRef user As User)
        Select Case user.GenderName
            Case "M"
                user.Gender = BELREDOR.Gender.Male
            Case "F"
                user.Gender = BELREDOR.Gender.Female
        End Select
        If user.RoleName = "M" Or user.RoleName = "A" Then user.IsManager = True
    End Sub

    ''' <summary>
    ''' filterGroups keeps its incoming value when the group is not found or has no restriction
    ''' keys.
    ''' </summary>
    Private Shared Sub GetFilters(groupID As Integer, ByRef filterGroups As String)
        Dim G = GetGroup(groupID)
        If Not G Is Nothing AndAlso Not G.RestrictionGroupKeys Is Nothing Then
            filterGroups = String.Join(",", G.RestrictionGroupKeys)
        End If
    End Sub

    Private Shared Function GetFilterUsers(curUser As User, Users As User()) As User()
        Dim filteredUsers As User() = Nothing
        Dim gFilter As String, uFilter As String
        Dim filteredCount As Short
        Dim IsBlockUsers As Boolean
        Try

            gFilter = String.Empty
            uFilter = String.Empty
            filteredCount = 0
            If Users.Count > 0 Then
                GetFilters(curUser.GroupId, gFilter)
                ' Wrapping the list in commas makes Contains match whole keys only: keys "a,b"
                ' become ",a,b,", which contains ",a," but not ",ab,".
                If Not String.IsNullOrEmpty(gFilter) Then gFilter = $",{gFilter},"
                ' With no restriction keys, every user passes through unfiltered.
                If String.IsNullOrEmpty(gFilter) Then
                    filteredUsers = Users
                Else
                    If curUser.FilterType = FilterGroupType.GrandGroup Then IsBlockUsers = True ''Block otherGroupId
                    For Each U As User In Users
                        ' Keeps a user when the match test differs from Not IsBlockUsers. With
                        ' GrandGroup only users whose group key is listed stay; otherwise users
                        ' whose group key is listed are dropped.
                        If gFilter.Contains($",{EncryptGroupKey(U.GroupId)},") <> Not IsBlockUsers Then '' Xor
                            ' The array grows by one slot per kept user; if none are kept,
                            ' filteredUsers stays Nothing.
                            ReDim Preserve filteredUsers(filteredCount)
                            filteredUsers(filteredCount) = U
                            filteredCount += 1
                        End If
                    Next
                End If
            End If
            ' filteredUsers is Nothing when Users was empty or every user was filtered out, and
            ' Nothing is then returned.
            If Not filteredUsers Is Nothing Then
                For Each U As User In filteredUsers
                    U.Password = String.Empty
                    U.PersonalStatus = String.Empty
                    U.UserStatus = String.Empty
                    ' IIf turns a null Phone into an empty string.
                    U.Phone = IIf(String.IsNullOrEmpty(U.Phone), String.Empty, U.Phone)
                    U.UserKey = EncryptUserKey(U.UserID)
                    U.FilterType = GetGroupFilterType(U.TempFilterType)
                    AssignGenderAndRole(U)
                Next
            End If

        Catch ex As Exception
            ' After an exception, whatever filteredUsers holds at that point is returned, possibly
            ' with only some users processed.
            WriteLog("GetFilterUsers: " & ex.Message)
        End Try
        Return filteredUsers
    End Function

#End Region
    ''Get UserName by userID
    Friend Shared Function GetUserName(userID As Integer) As String
        Dim UserName As String
        Try
            Using db As New OMLSEntities
                ' FirstOrDefault yields Nothing when no user has this ID; after a logged
                ' exception, Nothing is returned as well.
                UserName = (From u In db.om_user_master
                            Where u.user_id = userID
                            Select u.login_name).FirstOrDefault
            End Using
        Catch ex As Exception
            WriteLog("GetUsername: " & ex.Message)
        End Try
        Return UserName
    End Function

End Class
