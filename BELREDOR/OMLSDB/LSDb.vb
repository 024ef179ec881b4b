Imports MySql.Data.MySqlClient

Namespace OMLSDB
    ''' <summary>
    ''' The manager's data layer: groups, users, client settings and cluster link servers, kept in
    ''' the same tables LSPro reads. Each call opens its own OMLSEntities on the connection string
    ''' the constructor was given.
    ''' </summary>
    Partial Public Class LSDb
        Private ReadOnly _connectionString As String

        ''' <summary>
        ''' The default database, from a full connection string (Config.GetSqlCePath).
        ''' </summary>
        Public Sub New(ByVal connectionString As String)
            _connectionString = connectionString
        End Sub

        ''' <summary>
        ''' A custom database server, as the Database Settings dialog stores it. The server may carry
        ''' a port: "host:3307" or "host,3307".
        ''' </summary>
        Public Sub New(ByVal server As String, ByVal database As String, ByVal user As String, ByVal password As String)
            Me.New(BuildConnectionString(server, database, user, password))
        End Sub

        Private Shared Function BuildConnectionString(ByVal server As String, ByVal database As String, ByVal user As String, ByVal password As String) As String
            Dim builder As New MySqlConnectionStringBuilder()
            Dim host As String = If(server, String.Empty).Trim()
            Dim port As UInteger
            Dim separator As Integer = host.LastIndexOfAny({":"c, ","c})
            If separator > 0 AndAlso UInteger.TryParse(host.Substring(separator + 1).Trim(), port) Then
                builder.Port = port
                host = host.Substring(0, separator).Trim()
            End If
            ' The builder quotes values, so a password holding ";" or "=" stays one value.
            builder.Server = host
            builder.Database = database
            builder.UserID = user
            builder.Password = password
            Return builder.ConnectionString
        End Function

        Private Function NewContext() As OMLSEntities
            Return New OMLSEntities(_connectionString)
        End Function

#Region "Groups"
        ''' <summary>
        ''' All groups, by name, each with its restriction list.
        ''' </summary>
        Public Function GetGroupList() As DTO.Group()
            Using db = NewContext()
                Return ToGroups(db, db.om_group_master.OrderBy(Function(g) g.name).ToList()).ToArray()
            End Using
        End Function

        ''' <summary>
        ''' Nothing when no group has this id.
        ''' </summary>
        Public Function GetGroup(ByVal groupID As Integer) As DTO.Group
            Using db = NewContext()
                Return ToGroups(db, db.om_group_master.Where(Function(g) g.group_id = groupID).ToList()).FirstOrDefault()
            End Using
        End Function

        ''' <summary>
        ''' Nothing when no group has this name.
        ''' </summary>
        Public Function GetGroup(ByVal groupName As String) As DTO.Group
            Using db = NewContext()
                Return ToGroups(db, db.om_group_master.Where(Function(g) g.name = groupName).ToList()).FirstOrDefault()
            End Using
        End Function

        ''' <summary>
        ''' Creates the group with its restriction list and returns its id.
        ''' </summary>
        Public Function AddGroup(ByVal group As DTO.Group) As Integer
            Using db = NewContext()
                CheckGroupName(db, group.GroupName, 0)

                Dim newGroup As New om_group_master With {
                    .name = group.GroupName,
                    .filter_type = If(group.FilterType, String.Empty),
                    .hideoffline = group.HideOffline}
                db.om_group_master.Add(newGroup)
                db.SaveChanges()

                SaveGroupRestriction(db, newGroup.group_id, group)
                db.SaveChanges()
                Return newGroup.group_id
            End Using
        End Function

        ''' <summary>
        ''' Saves the name, filter type and restriction list. The hide-offline flag is kept (the
        ''' client settings set it).
        ''' </summary>
        Public Sub UpdateGroup(ByVal group As DTO.Group)
            Using db = NewContext()
                Dim groupID As Integer = group.GroupID
                Dim groupMaster = db.om_group_master.FirstOrDefault(Function(g) g.group_id = groupID)
                If groupMaster Is Nothing Then Throw New LSProException("Group not found!")
                CheckGroupName(db, group.GroupName, groupID)

                groupMaster.name = group.GroupName
                groupMaster.filter_type = If(group.FilterType, String.Empty)
                SaveGroupRestriction(db, groupID, group)
                db.SaveChanges()
            End Using
        End Sub

        ''' <summary>
        ''' False, and nothing deleted, while users belong to the group (as LSPro.DeleteGroup) or
        ''' when no group has this id. Other groups' restrictions naming it go with it.
        ''' </summary>
        Public Function DeleteGroup(ByVal groupID As Integer) As Boolean
            Using db = NewContext()
                If db.om_user_master.Any(Function(u) u.group_id = groupID) Then Return False

                Dim groupMaster = db.om_group_master.FirstOrDefault(Function(g) g.group_id = groupID)
                If groupMaster Is Nothing Then Return False

                For Each restriction In db.om_group_restriction.Where(Function(r) r.group_id = groupID Or r.restriction_group_id = groupID).ToList()
                    db.om_group_restriction.Remove(restriction)
                Next
                ' Remote users not accepted yet, for whom this group was chosen, go back to no group.
                For Each clusterUser In db.om_cluster_user.Where(Function(c) c.group_id = groupID).ToList()
                    clusterUser.group_id = 0
                Next
                db.om_group_master.Remove(groupMaster)
                db.SaveChanges()
                Return True
            End Using
        End Function

        Private Shared Function ToGroups(ByVal db As OMLSEntities, ByVal groups As List(Of om_group_master)) As List(Of DTO.Group)
            Dim groupIDs As List(Of Integer) = groups.Select(Function(g) g.group_id).ToList()
            ' Restriction rows naming a group that no longer exists drop out in the join.
            Dim restrictions = (From r In db.om_group_restriction
                                Join g In db.om_group_master On r.restriction_group_id Equals g.group_id
                                Where groupIDs.Contains(r.group_id)
                                Order By g.name
                                Select New DTO.GroupRestriction With {
                                    .GroupID = r.group_id,
                                    .RestrictionGroupID = r.restriction_group_id,
                                    .DisplayName = g.name}).ToList()

            Return groups.Select(Function(g) New DTO.Group With {
                .GroupID = g.group_id,
                .GroupName = g.name,
                .FilterType = If(g.filter_type, String.Empty),
                .HideOffline = g.hideoffline,
                .RestrictionGroups = restrictions.Where(Function(r) r.GroupID = g.group_id).ToList()}).ToList()
        End Function

        Private Shared Sub CheckGroupName(ByVal db As OMLSEntities, ByVal groupName As String, ByVal groupID As Integer)
            If String.IsNullOrEmpty(Trim(groupName)) Then Throw New LSProException("Group name is required")
            If db.om_group_master.Any(Function(g) g.name = groupName And g.group_id <> groupID) Then Throw New LSProException("Group name already exists!")
        End Sub

        ''' <summary>
        ''' Makes the group's restriction rows those of group.RestrictionGroups; none when the group
        ''' has no filter type. Ids of groups that don't exist are left out.
        ''' </summary>
        Private Shared Sub SaveGroupRestriction(ByVal db As OMLSEntities, ByVal groupID As Integer, ByVal group As DTO.Group)
            Dim wanted As New HashSet(Of Integer)
            If Not String.IsNullOrEmpty(group.FilterType) AndAlso group.RestrictionGroups IsNot Nothing Then
                Dim listed As List(Of Integer) = group.RestrictionGroups.Select(Function(r) r.RestrictionGroupID).Distinct().ToList()
                wanted.UnionWith(db.om_group_master.Where(Function(g) listed.Contains(g.group_id)).Select(Function(g) g.group_id))
            End If

            Dim current = db.om_group_restriction.Where(Function(r) r.group_id = groupID).ToList()
            For Each restriction In current
                If Not wanted.Contains(restriction.restriction_group_id) Then db.om_group_restriction.Remove(restriction)
            Next
            For Each restrictionGroupID In wanted
                If Not current.Any(Function(r) r.restriction_group_id = restrictionGroupID) Then
                    db.om_group_restriction.Add(New om_group_restriction With {.group_id = groupID, .restriction_group_id = restrictionGroupID, .temp_id = String.Empty})
                End If
            Next
        End Sub
#End Region

    End Class
End Namespace
