Partial Public Class LSPro

#Region "Filter Group"

    'Create new group
    Private Shared Function CreateGroup(ByVal group As Group) As Integer
        Using entities As New OMLSEntities()
            ' Validated inside the Using block, so the context is still disposed when this throws.
            If String.IsNullOrEmpty(group.GroupName) Then Throw New LSProException("Group name is required")

            ' Group names must be unique across every row of om_group_master, compared as the
            ' database compares strings.
            If entities.om_group_master.FirstOrDefault(Function(g) g.name = group.GroupName) IsNot Nothing Then Throw New LSProException("Group name already exists!")

            ' filter_type is stored as a short code produced by the enum-to-string overload below,
            ' so None is saved as an empty string.
            Dim newGroup = New om_group_master() With {.name = group.GroupName, .filter_type = GetGroupFilterType(group.FilterGroupType)}
            entities.AddToom_group_master(newGroup)
            entities.SaveChanges()
            ' group_id is only populated once SaveChanges has inserted the row, which is why the
            ' id is read after saving.
            Return newGroup.group_id
        End Using
    End Function

    ''' <summary>
    ''' Maps GrandGroup to "GG", DeniedGroup to "DG" and every other value, including None, to an
    ''' empty string.
    ''' </summary>
    Private Shared Function GetGroupFilterType(ByVal groupType As FilterGroupType) As String
        Dim filterType = String.Empty

        If groupType = FilterGroupType.GrandGroup Then filterType = "GG" Else If groupType = FilterGroupType.DeniedGroup Then filterType = "DG" Else filterType = String.Empty

        Return filterType
    End Function

    ''' <summary>
    ''' Reverse of the overload above: "GG" gives GrandGroup, "DG" gives DeniedGroup, and any other
    ''' code, empty or unknown, gives None.
    ''' </summary>
    Private Shared Function GetGroupFilterType(ByVal groupType As String) As FilterGroupType
        Dim filterType = FilterGroupType.None
        If groupType = "GG" Then filterType = FilterGroupType.GrandGroup Else If groupType = "DG" Then filterType = FilterGroupType.DeniedGroup Else filterType = FilterGroupType.None
        Return filterType
    End Function

    ''' <summary>
    ''' Create New Group Filter
    ''' </summary>
    Public Shared Function CreateGroup(accessToken As String, groupName As String, filterGroupType As FilterGroupType, filterGroupKeys As String()) As String
        ' Only administrator or manager tokens may create groups; anything else is rejected with
        ' an exception rather than a return value.
        If Not IsAdminOrManagerUser(accessToken) Then Throw New LSProException("Invalid Authentication")

        Dim g As New Group()
        g.GroupName = groupName
        g.FilterGroupType = filterGroupType
        ' The group is inserted and committed first so that its new id exists before restriction
        ' rows reference it.
        Dim groupID = CreateGroup(g)
        ' Restrictions are written through a separate context, so the group row is already saved
        ' when this runs.
        CreateGroupRestriction(groupID, filterGroupType, filterGroupKeys)
        ' The caller receives the encrypted id, and this key is what UpdateGroup, DeleteGroup and
        ' GetGroup expect back.
        g.GroupKey = EncryptGroupKey(groupID)
        Return g.GroupKey
    End Function


    ''' <summary>
    ''' Update Group Filter
    ''' </summary>
    Public Shared Sub UpdateGroup(accessToken As String, groupKey As String, groupName As String, filterGroupType As FilterGroupType, filterGroupKeys As String())
        If Not IsAdminOrManagerUser(accessToken) Then Throw New LSProException("Invalid Authentication")

        ' DecryptGroupKey yields 0 for an empty or undecryptable key, in which case no row matches
        ' and the method returns without changing anything.
        Dim groupId As Integer = DecryptGroupKey(groupKey)
        Using entities As New OMLSEntities()
            If String.IsNullOrEmpty(groupName) Then Throw New LSProException("Group name is required")

            ' The current group is excluded from the duplicate check, so saving a group under its
            ' own unchanged name is allowed.
            If entities.om_group_master.FirstOrDefault(Function(g) g.name = groupName And g.group_id <> groupId) IsNot Nothing Then Throw New LSProException("Group name already exists!")

            Dim groupMaster = entities.om_group_master.FirstOrDefault(Function(g) g.group_id = groupId)
            If groupMaster IsNot Nothing Then
                groupMaster.name = groupName
                groupMaster.filter_type = GetGroupFilterType(filterGroupType)
                entities.Entry(groupMaster).State = EntityState.Modified
                entities.SaveChanges()
                ' CreateGroupRestriction first deletes all existing restrictions for this group,
                ' so the supplied keys replace the old set rather than adding to it.
                CreateGroupRestriction(groupId, filterGroupType, filterGroupKeys)

                ' Tells the running service that user and group data changed, after the database
                ' work is saved.
                modCommon.OLSPROSERVICE.ChangeUser()

            End If
        End Using
    End Sub
    Public Shared Function DeleteGroup(accessToken As String, groupKey As String) As Boolean
        If Not IsAdminOrManagerUser(accessToken) Then Throw New LSProException("Invalid Authentication")

        ' An undecryptable key becomes 0, which matches no group, so the method still reaches
        ' Return True.
        Dim groupId As Integer = DecryptGroupKey(groupKey)
        Using entities As New OMLSEntities()
            ' Group cannot be delete when assign still exist user
            If entities.om_user_master.Where(Function(u) u.group_id = groupId).Count > 0 Then Throw New LSProException("Group cannot be deleted, because some user(s) still belong to them.")

            Dim groupDefault = entities.om_group_master.Where(Function(g) g.name = "Others").Select(Function(g) g.group_id).FirstOrDefault()
            If groupDefault = groupId Then groupDefault = 0
            For Each user In entities.om_user_master.Where(Function(u) u.group_id = groupId).ToArray()
                user.group_id = groupDefault
                entities.Entry(user).State = EntityState.Modified
            Next
            ' The group row is removed from this context, but DeleteGroupRestriction saves its
            ' restriction deletions in its own context before this context's SaveChanges runs.
            Dim groupMaster = entities.om_group_master.FirstOrDefault(Function(g) g.group_id = groupId)
            If groupMaster IsNot Nothing Then
                entities.om_group_master.Remove(groupMaster)
                DeleteGroupRestriction(groupId)
                entities.SaveChanges()
            End If
            ' Returns True whenever no exception is thrown, whether or not a group row was found
            ' and deleted.
            Return True
        End Using
    End Function


    Public Shared Function GetAllGroups(accessToken As String) As Group()
        Try
            Dim fromUser = ""
            Dim connectedToLS As Boolean = False
            ' Unlike the admin-only methods, an invalid token here returns Nothing instead of
            ' throwing.
            If Not ValidateAccessToken(accessToken, fromUser, connectedToLS) Then
                Return Nothing
            End If
            Using entities As New OMLSEntities()
                'Filter type of Group List
                Dim groups = (From g In entities.om_group_master Group Join r In entities.om_group_restriction On g.group_id Equals r.group_id Into Group
                    Select New Group() With { _
                     .GroupID = g.group_id, _
                     .GroupName = g.name, _
                     .TempFilterType = g.filter_type, _
                      .RestrictionGroups = Group}).OrderBy(Function(g) g.GroupName).ToArray()

                ' Keys and enum values are filled in after ToArray, in memory, because they call
                ' EncryptGroupKey and GetGroupFilterType on each item.
                For Each item In groups
                    item.GroupKey = EncryptGroupKey(item.GroupID)
                    item.FilterGroupType = GetGroupFilterType(item.TempFilterType)
                    ' The inner join drops any restriction whose restricted group id no longer
                    ' exists in om_group_master.
                    item.RestrictionGroupKeys = (From r In item.RestrictionGroups Join g In entities.om_group_master On r.restriction_group_id Equals g.group_id Select EncryptGroupKey(g.group_id)).ToArray()
                Next
                Return groups

            End Using
        Catch ex As Exception
            ' Any failure is logged and reported as Nothing, so callers cannot tell an error apart
            ' from an invalid token.
            Func.WriteLog("GetGroupList: " & ex.Message)
            Return Nothing
        End Try
    End Function

    Public Shared Function GetGroup(accessToken As String, groupKey As String) As Group
        Try
            Dim fromUser = ""
            Dim connectedToLS As Boolean = False
            If Not ValidateAccessToken(accessToken, fromUser, connectedToLS) Then
                Return Nothing
            End If
            Dim groupId As Integer = DecryptGroupKey(groupKey)
            ' Delegates to the integer overload; an undecryptable key arrives there as id 0.
            Return GetGroup(groupId)

        Catch ex As Exception
            Func.WriteLog("GetGroup: " & ex.Message)
            Return Nothing
        End Try

    End Function
#End Region

#Region "User"
    'Update user
    Private Shared Function UpdateUser(ByVal userKey As String, ByVal user As User) As Boolean
        Using entities As New OMLSEntities()
            ' GetUserID returns 0 for a key from another server or a bad key; no row then matches,
            ' and the method still returns True.
            Dim userId As Integer = GetUserID(userKey)
            ' Login names must be unique; the user being edited is excluded so its current name
            ' may be kept.
            If entities.om_user_master.FirstOrDefault(Function(u) u.login_name = user.UserName And u.user_id <> userId) IsNot Nothing Then Throw New LSProException("username already exists!")
            Dim groupId As Integer = GetGroupID(user.GroupName)
            ' The group is resolved by name, and a name that resolves to 0 or less is rejected
            ' before any field is changed.
            If groupId <= 0 Then Throw New LSProException(LSProException.CreateUserStatus.InvalidGroupName)
            ' Any gender other than Male or Female is stored as an empty string.
            Dim strGender = String.Empty
            Select Case user.Gender
                Case Gender.Male
                    strGender = "M"

                Case Gender.Female
                    strGender = "F"

            End Select

            Dim userMaster = entities.om_user_master.FirstOrDefault(Function(u) u.user_id = userId)
            If userMaster IsNot Nothing Then
                userMaster.display_name = user.DisplayName
                userMaster.group_id = groupId
                userMaster.login_name = user.UserName
                userMaster.gender = strGender
                userMaster.email = user.Email
                userMaster.mobile_phone = user.Phone
                entities.Entry(userMaster).State = EntityState.Modified
                ' Profile fields are committed before the role check, so a failure in the role
                ' save leaves these changes in place.
                entities.SaveChanges()

                '2014/03/28  admin is not to be changed - LinkServerPro
                If (userMaster.role <> "A") Then
                    ' IsManager maps to role "M" and otherwise to "U", so a non-admin can be
                    ' promoted or demoted from here.
                    userMaster.role = IIf(user.IsManager, "M", "U")
                    entities.Entry(userMaster).State = EntityState.Modified
                    entities.SaveChanges()

                End If

                '2014/03/12  authentication of user updating - LinkServerPro
                modCommon.OLSPROSERVICE.ChangeUser(LinkServerPro.UserState.UpdateUser, userId)
            End If
            Return True
        End Using
    End Function

    Private Shared Function ChangePassword(ByVal userKey As String, ByVal password As String) As Boolean
        Try
            Using entities As New OMLSEntities()
                Dim userId As Integer = GetUserID(userKey)
                Dim userMaster = entities.om_user_master.FirstOrDefault(Function(u) u.user_id = userId)
                If userMaster IsNot Nothing Then
                    ' The password is stored only as the Md5AddSecret hex string, which is also
                    ' what login checks must compare against.
                    password = Md5AddSecret(password)
                    userMaster.password = password
                    entities.Entry(userMaster).State = EntityState.Modified
                    entities.SaveChanges()
                    Return True
                End If
            End Using
        Catch ex As Exception
            Func.WriteLog("EditPassword: " & ex.Message)
        End Try
        ' False covers both an unknown user and any exception, which is logged under
        ' "EditPassword".
        Return False
    End Function



    'return the user id from userkey
    Private Shared Function GetUserID(ByVal userKey As String) As Integer
        ' User keys decrypt to "<serverId>_<userId>", e.g. "7_15" with LINKSERVERID 7 yields 15; a
        ' key for another server yields 0.
        Dim userId As Integer = 0
        Try
            Dim ids As String = DecryptUserKey(userKey)
            If Not String.IsNullOrEmpty(ids) Then
                Dim arr As String() = ids.Split("_"c)
                ' A decrypted value without "_" makes arr(1) throw, which the empty Catch turns
                ' into 0.
                If Val(arr(0)) = LINKSERVERID Then userId = Val(arr(1))
            End If
        Catch ex As Exception

        End Try
        Return userId
    End Function

#End Region
End Class
