''' <summary>
''' The manager's data layer (LSDb) called as the manager's views and dialogs call it, on the test
''' database. Every test makes its own rows under unique names, so the tests don't depend on their
''' order. Rows the chat server would write (remote users, link status) are put in by hand.
''' </summary>
<TestFixture>
Public Class LSDbTests

    ''' <summary>
    ''' Holds the data layer every test calls; it is replaced before each test, so the tests share
    ''' nothing through this object, only through the rows they write.
    ''' </summary>
    Private ls As LSDb

    <SetUp>
    Public Sub SetUp()
        ' Each test gets a new LSDb on the fixture's connection string, so what one test sees of
        ' another's work comes only from the database.
        ls = New LSDb(ConnectionString)
    End Sub

#Region "Helpers"
    ''' <summary>As frmGroup.btnOk builds the group.</summary>
    Private Function AddGroup(ByVal name As String, Optional ByVal filterType As String = "", Optional ByVal restricted As Integer() = Nothing) As Integer
        ' GroupID 0 marks the group as new; the id returned by ls.AddGroup is the key later calls
        ' such as GetGroup, AddUser and NewGroup take.
        Return ls.AddGroup(NewGroup(0, name, filterType, restricted))
    End Function

    ''' <summary>
    ''' Used for adds (id 0) and for updates (an existing id), so UpdateGroup gets the same shape of
    ''' object that AddGroup gets.
    ''' </summary>
    Private Function NewGroup(ByVal groupID As Integer, ByVal name As String, ByVal filterType As String, ByVal restricted As Integer()) As DTO.Group
        Dim g As New DTO.Group With {.GroupID = groupID, .GroupName = name, .FilterType = filterType}
        ' Restriction rows are attached only when a filter type is given; with an empty filter
        ' RestrictionGroups is left unset, which is how the "No Restriction" update sends no list
        ' at all.
        If Not String.IsNullOrEmpty(filterType) Then
            ' If(restricted, {}) lets a filter with no ids give an empty list instead of failing
            ' on Nothing. Each DisplayName comes from GetGroup(id), so every id must be an
            ' existing group: GetGroup returns Nothing for a deleted id, and reading GroupName
            ' from it would throw.
            g.RestrictionGroups = If(restricted, {}).Select(Function(id) New DTO.GroupRestriction With {.RestrictionGroupID = id, .DisplayName = ls.GetGroup(id).GroupName}).ToList()
        End If
        Return g
    End Function

    ''' <summary>As frmUser.btnOk builds a new user (the password hashed through LSDb).</summary>
    Private Function NewUser(ByVal groupID As Integer, ByVal loginName As String, Optional ByVal password As String = "secret") As DTO.User
        ' The password is hashed before AddUser, so the stored value equals
        ' Md5AddSecret(password), which AddUserStoresWhatTheUserDialogFills compares against.
        ' GroupName is read from the group, and the fixed "F", "U" and "0123" are the values the
        ' later asserts expect back.
        Return New DTO.User With {
            .UserID = 0,
            .DisplayName = "Name " & loginName,
            .Email = loginName & "@mail.example",
            .GroupId = groupID,
            .GroupName = ls.GetGroup(groupID).GroupName,
            .LoginName = loginName,
            .Password = ls.Md5AddSecret(password),
            .Gender = "F",
            .MobilePhone = "0123",
            .Role = "U",
            .CreatedDate = Now,
            .LastLoggedIN = Now}
    End Function

    ''' <summary>
    ''' The default "secret" is the password the offline-list tests pass to LSPro.ValidateUser to
    ''' get their access token.
    ''' </summary>
    Private Function AddUser(ByVal groupID As Integer, ByVal loginName As String, Optional ByVal password As String = "secret") As Integer
        Return ls.AddUser(NewUser(groupID, loginName, password))
    End Function

    ''' <summary>frmUser's rule: the box holds the stored hash (its Tag) until the user types a new password.</summary>
    Private Function DialogPassword(ByVal text As String, ByVal tag As String) As String
        ' The box starts out holding hash H, with H in its Tag as well. Left as it is, text = tag
        ' and H is returned unhashed, so it is never hashed twice. Typing "second" differs from H
        ' and gives Md5AddSecret("second").
        If tag <> text Then Return ls.Md5AddSecret(text)
        Return text
    End Function

    ''' <summary>As frmLinkServer.btnOk builds a link sharing the selected users.</summary>
    Private Function NewLink(ByVal address As String, ByVal ParamArray sharedUserIDs As Integer()) As DTO.ClusterLinkServer
        ' Both the name and the UniqueID derived from it through
        ' modSettingEnc.GenerateUniqueNumber are compared later against what GetClusterLinkserver
        ' returns.
        Dim name As String = NewName("site")
        ' UserType "S" with the given ids shares exactly those users. Each share is sent with
        ' GroupID 0 and IsAccepted False, yet AddClusterLinkserverKeepsTheSharedUsers reads back
        ' the user's own group, so the stored group is not taken from this 0.
        Return New DTO.ClusterLinkServer With {
            .LinkserverIP = address,
            .UniqueIdentificationName = name,
            .UniqueID = modSettingEnc.GenerateUniqueNumber(name),
            .UserType = "S",
            .AvailableNewUser = False,
            .AcceptAllUsers = False,
            .ShareUser = sharedUserIDs.Select(Function(id) New DTO.ShareUser With {.UserID = id, .GroupID = 0, .IsAccepted = False}).ToList()}
    End Function

    ''' <summary>A remote user as the chat server writes it.</summary>
    Private Shared Function AddRemoteUser(ByVal linkID As Integer, ByVal loginName As String, Optional ByVal groupName As String = "Sales") As Integer
        ' Uses its own context and disposes of it before returning, so the row is saved and the
        ' next LSDb read sees it.
        Using db As New OMLSEntities(ConnectionString)
            ' Nothing links the row to a local user, so GetClusterUserList shows it as not a
            ' member until a save accepts it.
            Dim row As New om_cluster_user With {.cluster_linkserver_id = linkID, .login_name = loginName, .display_name = "Remote " & loginName,
                                                 .group_name = groupName, .is_shared = True}
            db.om_cluster_user.Add(row)
            db.SaveChanges()
            ' Read after SaveChanges, when the context has filled in the key the database gave the
            ' new row.
            Return row.cluster_user_id
        End Using
    End Function

    Private Function RemoteRow(ByVal linkID As Integer, ByVal clusterUserID As Integer) As DTO.ClusterUser
        ' Single throws when the id is not in this link's list, so a test whose row went missing
        ' or belongs to another link fails here rather than asserting on the wrong row.
        Return ls.GetClusterUserList(linkID).Single(Function(c) c.ClusterUserID = clusterUserID)
    End Function

    ''' <summary>A remote-user grid row as the dialog reads it back.</summary>
    Private Shared Function GridRow(ByVal row As DTO.ClusterUser, ByVal accept As Boolean, ByVal groupID As Integer, Optional ByVal displayName As String = Nothing) As DTO.User
        ' UserID is copied from the grid row, so for a current member it carries the local user
        ' that UpdateClusterUser updates or removes. A displayName of Nothing keeps the row's own
        ' name, and a GroupId of 0 stands for no group chosen.
        Return New DTO.User With {.ClusterUserID = row.ClusterUserID, .UserID = row.UserID, .DisplayName = If(displayName, row.DisplayName),
                                  .GroupId = groupID, .IsAccept = accept}
    End Function

    ''' <summary>frmLinkServer.SaveClusterUser: sorts the grid rows into the four lists.</summary>
    Private Sub SaveLikeTheDialog(ByVal linkID As Integer, ByVal ParamArray rows As DTO.User())
        ' Membership is read from the database as it is before this save, not from the rows passed
        ' in, so the same grid row can land in a different list on the next save.
        Dim grid = ls.GetClusterUserList(linkID)
        Dim acceptedMembers As New List(Of DTO.User), notAccepted As New List(Of DTO.User)
        Dim releasedMembers As New List(Of DTO.User), newlyAccepted As New List(Of DTO.User)
        For Each usr In rows
            ' Single throws if a passed row is not one of linkID's remote users.
            Dim isMember As Boolean = grid.Single(Function(c) c.ClusterUserID = usr.ClusterUserID).IsMemberUser
            ' A tick alone does not accept: a ticked row with GroupId 0 counts as not accepted,
            ' like row c on the first save in UpdateClusterUserFollowsTheFourLists.
            Dim accepted As Boolean = usr.GroupId <> 0 AndAlso usr.IsAccept
            ' Member and accepted goes to acceptedMembers (kept and updated); member and not
            ' accepted goes to releasedMembers (its local user is removed). A non-member goes to
            ' newlyAccepted (a local user is made) or notAccepted.
            If isMember Then
                If accepted Then acceptedMembers.Add(usr) Else releasedMembers.Add(usr)
            Else
                If accepted Then newlyAccepted.Add(usr) Else notAccepted.Add(usr)
            End If
        Next
        ' All four lists go in one call, in the order of UpdateClusterUser's parameters.
        ls.UpdateClusterUser(linkID, acceptedMembers, notAccepted, releasedMembers, newlyAccepted)
    End Sub

    Private Shared Function OfflineUserNames(ByVal accessToken As String) As List(Of String)
        ' The token decides whose view is listed, so the result follows that user's group
        ' restrictions and the hide-offline flags.
        Dim users = LSPro.GetOfflineUsers(accessToken)
        ' A Nothing result becomes an empty list, so the Contains and DoesNotContain asserts run
        ' instead of throwing.
        If users Is Nothing Then Return New List(Of String)
        Return users.Select(Function(u) u.UserName).ToList()
    End Function
#End Region

#Region "Groups"
    <Test>
    Public Sub GroupListShowsRestrictionsByName()
        Dim a = NewName("A"), b = NewName("B"), g = NewName("G")
        Dim aID = AddGroup(a), bID = AddGroup(b)
        ' The restrictions are passed as b then a, but the asserts below expect a then b, so the
        ' list does not come back in the order it was given.
        Dim gID = AddGroup(g, "GG", {bID, aID})

        ' The list row carries each restriction with its partner's name filled in, not only its
        ' id.
        Dim listed = ls.GetGroupList().Single(Function(x) x.GroupID = gID)
        Assert.AreEqual("GG", listed.FilterType)
        CollectionAssert.AreEqual({a, b}, listed.RestrictionGroups.Select(Function(r) r.DisplayName).ToArray())
        CollectionAssert.AreEqual({aID, bID}, listed.RestrictionGroups.Select(Function(r) r.RestrictionGroupID).ToArray())
        ' Every restriction row holds the owning group's id, although NewGroup never sets GroupID
        ' on them.
        Assert.IsTrue(listed.RestrictionGroups.All(Function(r) r.GroupID = gID))
        ' Restrictions run one way: a is in g's list, but a's own list stays empty.
        Assert.AreEqual(0, ls.GetGroup(aID).RestrictionGroups.Count)
        Assert.AreEqual(g, ls.GetGroup(gID).GroupName)
        ' GetGroup takes a name as well as an id; an unknown name gives Nothing rather than an
        ' exception.
        Assert.AreEqual(gID, ls.GetGroup(g).GroupID)
        Assert.IsNull(ls.GetGroup(NewName("none")))
    End Sub

    <Test>
    Public Sub UpdateGroupReplacesTheRestrictionList()
        Dim aID = AddGroup(NewName("A")), bID = AddGroup(NewName("B"))
        Dim gID = AddGroup(NewName("G"), "DG", {aID})
        Dim renamed = NewName("G2")

        ' Same filter type with a different list: afterwards only bID is left, so the update
        ' replaces the list instead of adding to it.
        ls.UpdateGroup(NewGroup(gID, renamed, "DG", {bID}))
        Dim g = ls.GetGroup(gID)
        Assert.AreEqual(renamed, g.GroupName)
        CollectionAssert.AreEqual({bID}, g.RestrictionGroups.Select(Function(r) r.RestrictionGroupID).ToArray())

        ' "No Restriction": the dialog sends no list and the rows go.
        ls.UpdateGroup(NewGroup(gID, renamed, "", Nothing))
        ' With no list sent, the filter type reads back as an empty string and the earlier
        ' restriction rows are gone.
        g = ls.GetGroup(gID)
        Assert.AreEqual("", g.FilterType)
        Assert.AreEqual(0, g.RestrictionGroups.Count)
    End Sub

    <Test>
    Public Sub GroupNameMustBeUnique()
        Dim name = NewName("G")
        AddGroup(name)
        ' A second group with another name, so the UpdateGroup below renames it into a name
        ' already taken.
        Dim otherID = AddGroup(NewName("G"))
        ' The unique-name rule holds on add and on rename alike, and a blank name is refused with
        ' the same exception type.
        Assert.Throws(Of LSProException)(Sub() AddGroup(name))
        Assert.Throws(Of LSProException)(Sub() ls.UpdateGroup(NewGroup(otherID, name, "", Nothing)))
        Assert.Throws(Of LSProException)(Sub() AddGroup(" "))
    End Sub

    <Test>
    Public Sub DeleteGroupIsRefusedWhileUsersBelongToIt()
        Dim gID = AddGroup(NewName("G"))
        Dim watcherID = AddGroup(NewName("W"), "GG", {gID})
        Dim userID = AddUser(gID, NewName("u"))

        ' Refused with False, not an exception, while a user is still in the group; the group
        ' stays.
        Assert.IsFalse(ls.DeleteGroup(gID))
        Assert.IsNotNull(ls.GetGroup(gID))

        ls.DeleteUser(New List(Of Integer) From {userID})
        ' Succeeds once the group has no users. The watcher's restriction that named this group is
        ' removed with it, and deleting it a second time gives False.
        Assert.IsTrue(ls.DeleteGroup(gID))
        Assert.IsNull(ls.GetGroup(gID))
        Assert.AreEqual(0, ls.GetGroup(watcherID).RestrictionGroups.Count)
        Assert.IsFalse(ls.DeleteGroup(gID))
    End Sub

    <Test>
    Public Sub RestrictionsSavedHereFilterWhatLSProLists()
        Dim seenID = AddGroup(NewName("Seen")), hiddenID = AddGroup(NewName("Hidden"))
        ' "GG" with seenID: under this filter the viewer's offline list includes the listed
        ' group's user and leaves out the other.
        Dim viewerGroupID = AddGroup(NewName("Viewer"), "GG", {seenID})
        Dim viewer = NewName("viewer"), seen = NewName("seen"), hidden = NewName("hidden")
        AddUser(viewerGroupID, viewer)
        AddUser(seenID, seen)
        AddUser(hiddenID, hidden)

        ' Logs in as the viewer with the default password and lists through LSPro, so this checks
        ' restrictions saved through LSDb as LSPro reads them.
        Dim names = OfflineUserNames(LSPro.ValidateUser(viewer, "secret").AccessToken)
        CollectionAssert.Contains(names, seen)
        CollectionAssert.DoesNotContain(names, hidden)

        Dim viewerGroup = ls.GetGroup(viewerGroupID)
        ' Same list under "DG": the asserts below show the effect flips, hiding the listed group
        ' and showing the other.
        ls.UpdateGroup(NewGroup(viewerGroupID, viewerGroup.GroupName, "DG", {seenID}))
        names = OfflineUserNames(LSPro.ValidateUser(viewer, "secret").AccessToken)
        CollectionAssert.DoesNotContain(names, seen)
        CollectionAssert.Contains(names, hidden)
    End Sub
#End Region

#Region "Users"
    <Test>
    Public Sub AddUserStoresWhatTheUserDialogFills()
        Dim gID = AddGroup(NewName("G"))
        Dim login = NewName("u")
        Dim userID = AddUser(gID, login)

        ' Active reads back true and ClusterLinkserverID has no value, though NewUser sets
        ' neither; GetUser by login finds the same row as by id, and an unknown login gives
        ' Nothing.
        Dim u = ls.GetUser(userID)
        Assert.AreEqual(login, u.LoginName)
        Assert.AreEqual("Name " & login, u.DisplayName)
        Assert.AreEqual(ls.Md5AddSecret("secret"), u.Password)
        Assert.AreEqual(gID, u.GroupId)
        Assert.AreEqual(ls.GetGroup(gID).GroupName, u.GroupName)
        Assert.AreEqual("F", u.Gender)
        Assert.AreEqual("U", u.Role)
        Assert.AreEqual("0123", u.MobilePhone)
        Assert.IsTrue(u.Active)
        Assert.IsFalse(u.ClusterLinkserverID.HasValue)
        Assert.AreEqual(userID, ls.GetUser(login).UserID)
        Assert.IsNull(ls.GetUser(NewName("none")))
        Assert.AreEqual(u.GroupName, ls.GetUserList().Single(Function(x) x.UserID = userID).GroupName)
    End Sub

    <Test>
    Public Sub LoginNameMustBeUnique()
        Dim gID = AddGroup(NewName("G"))
        Dim login = NewName("u")
        ' CheckUserNameExists is the pre-check; AddUser enforces the same rule itself by throwing.
        Assert.IsFalse(ls.CheckUserNameExists(login))
        AddUser(gID, login)
        Assert.IsTrue(ls.CheckUserNameExists(login))

        Dim ex = Assert.Throws(Of LSProException)(Sub() AddUser(gID, login))
        ' Only the start of the message is checked, so text after it may vary.
        StringAssert.StartsWith("Username already exists", ex.Message)

        Dim other = ls.GetUser(AddUser(gID, NewName("u")))
        other.LoginName = login
        ' Renaming another user into a taken login is refused on update as well.
        Assert.Throws(Of LSProException)(Sub() ls.UpdateUser(other))
    End Sub

    <Test>
    Public Sub PasswordIsKeptWhenUnchangedAndHashedWhenChanged()
        Dim gID = AddGroup(NewName("G"))
        Dim login = NewName("u")
        Dim userID = AddUser(gID, login, "first")

        ' The dialog loads the stored hash into the box and its Tag; unchanged, it is saved as it is.
        Dim u = ls.GetUser(userID)
        Dim stored = u.Password
        u.DisplayName = "Renamed"
        ' The unchanged box returns the stored hash as it is, so UpdateUser gets the hash, not
        ' plain text.
        u.Password = DialogPassword(stored, stored)
        ls.UpdateUser(u)
        Assert.AreEqual(stored, ls.GetUser(userID).Password)
        Assert.AreEqual("Renamed", ls.GetUser(userID).DisplayName)
        ' Logging in with "first" still works, which shows the hash was saved as it was and not
        ' hashed again.
        Assert.AreEqual(LoginStatus.Success, LSPro.ValidateUser(login, "first").Status)

        u = ls.GetUser(userID)
        ' "second" differs from the Tag (the stored hash), so it is hashed; afterwards "first" is
        ' refused.
        u.Password = DialogPassword("second", u.Password)
        ls.UpdateUser(u)
        Assert.AreEqual(ls.Md5AddSecret("second"), ls.GetUser(userID).Password)
        Assert.AreEqual(LoginStatus.Success, LSPro.ValidateUser(login, "second").Status)
        Assert.AreEqual(LoginStatus.InvalidLogin, LSPro.ValidateUser(login, "first").Status)
    End Sub

    <Test>
    Public Sub UserMadeHereLogsInThroughLSPro()
        Dim groupName = NewName("G")
        Dim gID = AddGroup(groupName)
        Dim login = NewName("u")
        AddUser(gID, login, "pa55")

        Dim result = LSPro.ValidateUser(login, "pa55")
        ' The login result carries the display name, the group's name, "F" mapped to Gender.Female
        ' and a non-empty token; a wrong password gives InvalidLogin.
        Assert.AreEqual(LoginStatus.Success, result.Status)
        Assert.AreEqual("Name " & login, result.DisplayName)
        Assert.AreEqual(groupName, result.GroupName)
        Assert.AreEqual(Gender.Female, result.Gender)
        Assert.IsFalse(String.IsNullOrEmpty(result.AccessToken))
        Assert.AreEqual(LoginStatus.InvalidLogin, LSPro.ValidateUser(login, "wrong").Status)
    End Sub

    <Test>
    Public Sub AdministratorIsNeitherDeletedNorDemoted()
        Dim gID = AddGroup(NewName("G"))
        Dim admin = NewUser(gID, NewName("admin"))
        ' Role "A" is set after NewUser, which always makes "U".
        admin.Role = "A"
        Dim adminID = ls.AddUser(admin)
        Dim userID = AddUser(gID, NewName("u"))

        ' The return value counts the users actually deleted: two ids are sent, but only the
        ' ordinary user goes, so 1.
        Assert.AreEqual(1, ls.DeleteUser(New List(Of Integer) From {adminID, userID}))
        Assert.IsNotNull(ls.GetUser(adminID))
        Assert.IsNull(ls.GetUser(userID))

        ' The import wizard makes every imported role "U" or "M".
        Dim imported = ls.GetUser(adminID)
        imported.Role = "U"
        ' The True overload is the import's update; asked to make the administrator "U", it leaves
        ' the role "A".
        ls.UpdateUser(imported, True)
        Assert.AreEqual("A", ls.GetUser(adminID).Role)
    End Sub

    <Test>
    Public Sub DeleteUserDeletesEveryChosenUser()
        Dim gID = AddGroup(NewName("G"))
        ' ToList runs the Select, so all three users exist before DeleteUser is called.
        Dim ids = Enumerable.Range(1, 3).Select(Function(i) AddUser(gID, NewName("u"))).ToList()

        ' Only the chosen ids go; the user between them stays.
        Assert.AreEqual(2, ls.DeleteUser(New List(Of Integer) From {ids(0), ids(2)}))
        Assert.IsNull(ls.GetUser(ids(0)))
        Assert.IsNotNull(ls.GetUser(ids(1)))
        Assert.IsNull(ls.GetUser(ids(2)))
    End Sub

    <Test>
    Public Sub OverwriteWritesTheImportedFieldsAndTheDialogKeepsThem()
        Dim gID = AddGroup(NewName("G"))
        Dim login = NewName("u")
        Dim userID = AddUser(gID, login)

        ' As frmUserImportExport.ImportUsers overwriting an existing user.
        Dim user = ls.GetUser(login)
        user.Active = True
        user.DisplayName = "Imported"
        user.Gender = "M"
        user.Role = "M"
        user.IsActiveDirectoryUser = True
        user.MobilePhone = "555"
        user.BusinessPhone = "555"
        ' The True overload writes the import's fields, BusinessPhone and IsActiveDirectoryUser
        ' included, which the asserts read back.
        ls.UpdateUser(user, True)

        Dim saved = ls.GetUser(userID)
        Assert.AreEqual("Imported", saved.DisplayName)
        Assert.AreEqual("M", saved.Role)
        Assert.AreEqual("555", saved.BusinessPhone)
        Assert.IsTrue(saved.IsActiveDirectoryUser)

        ' The user dialog's object has no business phone nor flags: they stay.
        Dim dialog = NewUser(gID, login)
        dialog.UserID = userID
        ' The plain overload keeps BusinessPhone, IsActiveDirectoryUser and Active as stored, but
        ' takes Role from the object, so the imported "M" goes back to "U".
        ls.UpdateUser(dialog)
        saved = ls.GetUser(userID)
        Assert.AreEqual("555", saved.BusinessPhone)
        Assert.IsTrue(saved.IsActiveDirectoryUser)
        Assert.IsTrue(saved.Active)
        Assert.AreEqual("U", saved.Role)
    End Sub

    <Test>
    Public Sub UpdatePhotoStoresTheFileName()
        Dim userID = AddUser(AddGroup(NewName("G")), NewName("u"))
        ' UpdatePhoto takes a Long id, hence CLng; the file name is stored as given, and an empty
        ' name reads back as null or empty.
        ls.UpdatePhoto(CLng(userID), userID & "U20240101120000.jpg")
        Assert.AreEqual(userID & "U20240101120000.jpg", ls.GetUser(userID).Photo)
        ls.UpdatePhoto(CLng(userID), "")
        Assert.IsTrue(String.IsNullOrEmpty(ls.GetUser(userID).Photo))
    End Sub

    <Test>
    Public Sub ExportRowsHaveTheTemplateColumns()
        Dim groupName = NewName("G")
        Dim gID = AddGroup(groupName)
        Dim login = NewName("u")
        AddUser(gID, login, "pw")
        Dim linkID = ls.AddClusterLinkserver(NewLink("10.9.8.7"))
        Dim remoteLogin = NewName("r")
        Dim remoteID = AddRemoteUser(linkID, remoteLogin)
        ' The remote user is accepted into gID, so it becomes a local user, and yet the export
        ' leaves it out.
        SaveLikeTheDialog(linkID, GridRow(RemoteRow(linkID, remoteID), True, gID))

        ' The property names are read by reflection and compared as an ordered list against the
        ' sample template's columns.
        Dim rows = ls.GetExportUserList()
        ' The sample template's columns, in its order: what the import reads back.
        CollectionAssert.AreEqual({"DisplayName", "GroupName", "Gender", "LoginName", "Password", "Role", "Email", "Phone"},
                                  rows(0).GetType().GetProperties().Select(Function(p) p.Name).ToArray())
        Dim row = rows.Single(Function(r) CStr(r.LoginName) = login)
        Assert.AreEqual(groupName, row.GroupName)
        ' Password is exported as the stored hash, not plain text; Phone carries the mobile number
        ' NewUser set.
        Assert.AreEqual(ls.Md5AddSecret("pw"), row.Password)
        Assert.AreEqual("0123", row.Phone)
        Assert.IsFalse(rows.Any(Function(r) CStr(r.LoginName) = remoteLogin))
    End Sub
#End Region

#Region "Client settings"
    <Test>
    Public Sub ClientSettingsAreSavedAndReadBack()
        ' A random third octet keeps a value left from an earlier run from passing the first
        ' read-back by chance.
        Dim voiceServer = "10.0." & New Random().Next(1, 250) & ".5"
        ' ClientSettingId 1 is the row both saves write and both reads return.
        Assert.IsTrue(ls.SaveClientSettings(New DTO.ClientSettings With {.ClientSettingId = 1, .VoiceServerIp = voiceServer, .Idle = True, .IdleMinutes = 15, .ChangePassword = True}))
        Dim settings = ls.GetClientSettings()
        Assert.AreEqual(voiceServer, settings.VoiceServerIp)
        Assert.IsTrue(settings.Idle)
        Assert.AreEqual(15, settings.IdleMinutes)
        Assert.IsTrue(settings.ChangePassword)

        ' The second save overwrites the same row: every value reads back as set this time and the
        ' id is still 1.
        ls.SaveClientSettings(New DTO.ClientSettings With {.ClientSettingId = 1, .VoiceServerIp = "", .Idle = False, .IdleMinutes = 5, .ChangePassword = False})
        settings = ls.GetClientSettings()
        Assert.AreEqual(1, settings.ClientSettingId)
        Assert.IsFalse(settings.Idle)
        Assert.AreEqual(5, settings.IdleMinutes)
        Assert.IsFalse(settings.ChangePassword)
    End Sub

    <Test>
    Public Sub HideOfflineFlagsChangeWhatLSProLists()
        Dim gID = AddGroup(NewName("G")), otherID = AddGroup(NewName("O"))
        Dim viewer = NewName("viewer"), peer = NewName("peer"), other = NewName("other")
        AddUser(gID, viewer)
        Dim peerID = AddUser(gID, peer)
        AddUser(otherID, other)
        ' The token is taken once, before any flag changes; reusing it below shows the flags act
        ' on later calls without a new login.
        Dim token = LSPro.ValidateUser(viewer, "secret").AccessToken

        Try
            CollectionAssert.IsSupersetOf(OfflineUserNames(token), {peer, other})

            ' Takes comma-separated id strings, users first and groups second; the count covers
            ' both kinds, hence 2.
            Assert.IsTrue(ls.HideOfflineUsersOrGroups(peerID.ToString(), otherID.ToString()))
            Assert.AreEqual(2, ls.GetHideOfflineCount())
            Assert.IsTrue(ls.GetUser(peerID).HideOffline)
            Assert.IsTrue(ls.GetGroup(otherID).HideOffline)
            Dim names = OfflineUserNames(token)
            ' The viewer shares peer's group yet is still listed, because only the user peer was
            ' flagged, not the group.
            CollectionAssert.Contains(names, viewer)
            CollectionAssert.DoesNotContain(names, peer)
            CollectionAssert.DoesNotContain(names, other)

            ' A new choice replaces the old one.
            ls.HideOfflineUsersOrGroups("0," & peerID, "")
            Assert.AreEqual(1, ls.GetHideOfflineCount())
            CollectionAssert.Contains(OfflineUserNames(token), other)

            Assert.IsTrue(ls.RemoveAllHideOffline())
            Assert.AreEqual(0, ls.GetHideOfflineCount())
            CollectionAssert.IsSupersetOf(OfflineUserNames(token), {peer, other})
        Finally
            ' Runs even when an assert fails, so no hide flags outlive this test and change other
            ' tests' lists.
            ls.RemoveAllHideOffline()
        End Try
    End Sub
#End Region

#Region "Cluster link servers"
    <Test>
    Public Sub AddClusterLinkserverKeepsTheSharedUsers()
        Dim gID = AddGroup(NewName("G"))
        Dim u1 = AddUser(gID, NewName("u")), u2 = AddUser(gID, NewName("u"))
        Dim cls = NewLink("192.0.2.10:14221", u1, u2)

        Dim linkID = ls.AddClusterLinkserver(cls)
        Dim stored = ls.GetClusterLinkserver(linkID)
        Assert.AreEqual("192.0.2.10:14221", stored.LinkserverIP)
        Assert.AreEqual(cls.UniqueIdentificationName, stored.UniqueIdentificationName)
        Assert.AreEqual(cls.UniqueID, stored.UniqueID)
        Assert.AreEqual("S", stored.UserType)
        Assert.IsFalse(stored.AcceptAllUsers)
        Assert.IsFalse(stored.LoginSuccess)
        Assert.IsFalse(stored.AvailableNewUser)
        CollectionAssert.AreEquivalent({u1, u2}, stored.ShareUser.Select(Function(s) s.UserID).ToArray())
        ' Each share row reads back with its user's own group, though NewLink sent 0.
        Assert.IsTrue(stored.ShareUser.All(Function(s) s.GroupID = gID AndAlso s.IsAccepted = False))
        Assert.IsTrue(ls.GetClusterLinkserverList().Any(Function(l) l.ClusterLinkserverID = linkID))
        ' An unknown id gives Nothing, not an exception.
        Assert.IsNull(ls.GetClusterLinkserver(linkID + 100000))
    End Sub

    <Test>
    Public Sub UpdateClusterLinkserverSavesTheDialogAndKeepsTheServerStatus()
        Dim gID = AddGroup(NewName("G"))
        Dim u1 = AddUser(gID, NewName("u")), u2 = AddUser(gID, NewName("u")), u3 = AddUser(gID, NewName("u"))
        Dim linkID = ls.AddClusterLinkserver(NewLink("192.0.2.11", u1, u2))
        ' The chat server logs in, marks u1 accepted by the remote side and flags new remote users.
        Using db As New OMLSEntities(ConnectionString)
            ' Sets the fields the update should keep (login status, message) and the flag it
            ' should clear (available_new_user).
            Dim link = db.om_cluster_linkserver.Single(Function(l) l.cluster_linkserver_id = linkID)
            link.login_success = True
            link.status_message = "Connected"
            link.available_new_user = True
            ' Marks u1's share row accepted, so the update can be shown to keep that flag for a
            ' user shared again.
            db.om_cluster_share_user.Single(Function(s) s.cluster_linkserver_id = linkID And s.user_id = u1).is_accepted = True
            db.SaveChanges()
        End Using
        Assert.IsTrue(ls.GetClusterLinkserverList().Single(Function(l) l.ClusterLinkserverID = linkID).AvailableNewUser)

        Dim cls = NewLink("192.0.2.11", u1, u3)
        cls.ClusterLinkserverID = linkID
        cls.AcceptAllUsers = True
        ' The share list becomes u1 and u3: u1 keeps its accepted flag, u3 starts unaccepted, u2
        ' is dropped. AvailableNewUser takes the object's False, while LoginSuccess and
        ' StatusMessage keep the server's values.
        ls.UpdateClusterLinkserver(cls)

        Dim stored = ls.GetClusterLinkserver(linkID)
        CollectionAssert.AreEquivalent({u1, u3}, stored.ShareUser.Select(Function(s) s.UserID).ToArray())
        Assert.IsTrue(stored.ShareUser.Single(Function(s) s.UserID = u1).IsAccepted)
        Assert.IsFalse(stored.ShareUser.Single(Function(s) s.UserID = u3).IsAccepted)
        Assert.IsTrue(stored.AcceptAllUsers)
        Assert.IsFalse(stored.AvailableNewUser)
        Assert.IsTrue(stored.LoginSuccess)
        Assert.AreEqual("Connected", stored.StatusMessage)
        Assert.AreEqual(cls.UniqueIdentificationName, stored.UniqueIdentificationName)

        ' Neither option: nothing shared.
        cls.UserType = ""
        ' With an empty UserType and no list, every share row of the link is removed, and the list
        ' reads back empty rather than Nothing.
        cls.ShareUser = Nothing
        ls.UpdateClusterLinkserver(cls)
        Assert.AreEqual(0, ls.GetClusterLinkserver(linkID).ShareUser.Count)
    End Sub

    <Test>
    Public Sub UpdateClusterLinkserverIPChangesTheAddressOnly()
        Dim u1 = AddUser(AddGroup(NewName("G")), NewName("u"))
        Dim cls = NewLink("192.0.2.12", u1)
        Dim linkID = ls.AddClusterLinkserver(cls)

        ' The id goes in as a Short, hence CShort; only the address changes, and the name and
        ' shares stay.
        ls.UpdateClusterLinkserverIP(CShort(linkID), "198.51.100.12:14221")
        Dim stored = ls.GetClusterLinkserver(linkID)
        Assert.AreEqual("198.51.100.12:14221", stored.LinkserverIP)
        Assert.AreEqual(cls.UniqueIdentificationName, stored.UniqueIdentificationName)
        Assert.AreEqual(1, stored.ShareUser.Count)
    End Sub

    <Test>
    Public Sub DeleteClusterLinkserverTakesItsRemoteUsers()
        Dim gID = AddGroup(NewName("G"))
        Dim u1 = AddUser(gID, NewName("u"))
        Dim linkID = ls.AddClusterLinkserver(NewLink("192.0.2.13", u1))
        Dim remoteID = AddRemoteUser(linkID, NewName("r"))
        SaveLikeTheDialog(linkID, GridRow(RemoteRow(linkID, remoteID), True, gID))
        ' The accepted remote row now points at the local user made for it.
        Dim localID = RemoteRow(linkID, remoteID).UserID
        Assert.IsNotNull(ls.GetUser(localID))

        ' Deleting the link also removes its remote rows and the local user made from an accepted
        ' one, but not u1, which was only shared; a second delete gives False.
        Assert.IsTrue(ls.DeleteClusterLinkserver(linkID))
        Assert.IsNull(ls.GetClusterLinkserver(linkID))
        Assert.AreEqual(0, ls.GetClusterUserList(linkID).Length)
        Assert.IsNull(ls.GetUser(localID))
        Assert.IsNotNull(ls.GetUser(u1))
        Assert.IsFalse(ls.DeleteClusterLinkserver(linkID))
    End Sub

    <Test>
    Public Sub UpdateClusterUserFollowsTheFourLists()
        Dim g1 = AddGroup(NewName("G")), g2 = AddGroup(NewName("G"))
        Dim linkID = ls.AddClusterLinkserver(NewLink("192.0.2.14"))
        Dim a = AddRemoteUser(linkID, NewName("a")), b = AddRemoteUser(linkID, NewName("b"))
        Dim c = AddRemoteUser(linkID, NewName("c")), d = AddRemoteUser(linkID, NewName("d"))

        ' First save, nobody a member yet: a and b accepted ("newlyAccepted" list); c ticked without
        ' a group and d not ticked ("notAccepted" list).
        SaveLikeTheDialog(linkID, GridRow(RemoteRow(linkID, a), True, g1), GridRow(RemoteRow(linkID, b), True, g1),
                          GridRow(RemoteRow(linkID, c), True, 0), GridRow(RemoteRow(linkID, d), False, 0))
        ' Re-read after the save; these rows now carry the UserID of the local users made for a
        ' and b, and they are reused in the second save.
        Dim rowA = RemoteRow(linkID, a), rowB = RemoteRow(linkID, b), rowC = RemoteRow(linkID, c), rowD = RemoteRow(linkID, d)
        Assert.IsTrue(rowA.IsMemberUser AndAlso rowB.IsMemberUser)
        ' c was ticked without a group: it stays a non-member, yet its IsAccept tick is saved and
        ' its GroupID stays 0.
        Assert.IsFalse(rowC.IsMemberUser OrElse rowD.IsMemberUser)
        Assert.IsTrue(rowC.IsAccept)
        Assert.AreEqual(0, rowC.GroupID)
        Dim localA = ls.GetUser(rowA.UserID)
        Assert.AreEqual(linkID, localA.ClusterLinkserverID)
        Assert.AreEqual(rowA.LoginName, localA.LoginName)
        Assert.AreEqual(g1, localA.GroupId)
        Assert.AreEqual("U", localA.Role)
        ' The list without a link id holds only members for this link, a and b, not c or d.
        CollectionAssert.AreEquivalent({a, b}, ls.GetClusterUserList().Where(Function(x) x.ClusterLinkserverID = linkID).Select(Function(x) x.ClusterUserID).ToArray())

        ' Second save: a stays accepted, renamed and moved ("acceptedMembers"); b unticked
        ' ("releasedMembers"); c now has a group ("newlyAccepted"); d unchanged ("notAccepted").
        SaveLikeTheDialog(linkID, GridRow(rowA, True, g2, "Alice here"), GridRow(rowB, False, g1),
                          GridRow(rowC, True, g2), GridRow(rowD, False, 0))
        ' The rename reaches both the local user and the remote row, and the move takes g2.
        localA = ls.GetUser(rowA.UserID)
        Assert.AreEqual("Alice here", localA.DisplayName)
        Assert.AreEqual(g2, localA.GroupId)
        Assert.AreEqual("Alice here", RemoteRow(linkID, a).DisplayName)
        ' Releasing b deletes its local user and clears both flags on its remote row.
        Assert.IsNull(ls.GetUser(rowB.UserID))
        Assert.IsFalse(RemoteRow(linkID, b).IsMemberUser)
        Assert.IsFalse(RemoteRow(linkID, b).IsAccept)
        Assert.IsTrue(RemoteRow(linkID, c).IsMemberUser)
        Assert.AreEqual(g2, ls.GetUser(RemoteRow(linkID, c).UserID).GroupId)
        Assert.IsFalse(RemoteRow(linkID, d).IsMemberUser)
        CollectionAssert.AreEquivalent({a, c}, ls.GetClusterUserList().Where(Function(x) x.ClusterLinkserverID = linkID).Select(Function(x) x.ClusterUserID).ToArray())
        ' The remote users stay out of the Users view's rows (ClusterLinkserverID set).
        Assert.IsFalse(ls.GetUserList().Where(Function(u) u.ClusterLinkserverID.GetValueOrDefault() = 0).Any(Function(u) u.UserID = rowA.UserID))
    End Sub

    <Test>
    Public Sub RemoteUserWhoseLoginNameIsTakenIsNotAccepted()
        Dim gID = AddGroup(NewName("G"))
        Dim login = NewName("same")
        Dim localID = AddUser(gID, login)
        Dim linkID = ls.AddClusterLinkserver(NewLink("192.0.2.15"))
        Dim remoteID = AddRemoteUser(linkID, login)

        ' The login name is already a local user's, so accepting this row cannot make a second
        ' user with it.
        SaveLikeTheDialog(linkID, GridRow(RemoteRow(linkID, remoteID), True, gID))
        Dim row = RemoteRow(linkID, remoteID)
        Assert.IsFalse(row.IsMemberUser)
        Assert.IsTrue(row.IsAccept)
        ' The row stays a non-member with its tick kept and an error message set, and the local
        ' user with that name is left as it was.
        Assert.IsFalse(String.IsNullOrEmpty(row.ErrorMessage))
        Assert.AreEqual("Name " & login, ls.GetUser(localID).DisplayName)
    End Sub
#End Region

#Region "Databases"
    <Test>
    Public Sub CustomDatabaseSettingsReachTheDatabase()
        ' Parses the test connection string so its server, port, database, uid and pwd can be
        ' handed to the other constructor.
        Dim cs As New DbConnectionStringBuilder With {.ConnectionString = ConnectionString}
        Dim userID = AddUser(AddGroup(NewName("G")), NewName("u"))

        ' This constructor takes "server:port", the database, the user and the password as
        ' separate values; it finds the same user as ls.
        Dim custom As New LSDb(CStr(cs("server")) & ":" & CStr(cs("port")), CStr(cs("database")), CStr(cs("uid")), CStr(cs("pwd")))
        Assert.AreEqual(userID, custom.GetUser(ls.GetUser(userID).LoginName).UserID)
    End Sub

    <Test>
    Public Sub InitializeCreatesAMissingDatabaseOnFirstUse()
        Dim cs As New DbConnectionStringBuilder With {.ConnectionString = ConnectionString}
        ' A database name no other run uses, so the fresh LSDb below starts out without rows.
        Dim database = NewName("omls_install").ToLowerInvariant()
        cs("database") = database
        Dim service As New InstallService()
        service.Initialize(ProviderEnum.SqlCE)

        Try
            Dim fresh As New LSDb(cs.ConnectionString)
            ' On that database a new LSDb lists no groups and can add and read one back.
            Assert.AreEqual(0, fresh.GetGroupList().Length)
            Dim gID = fresh.AddGroup(New DTO.Group With {.GroupName = "Others", .FilterType = ""})
            Assert.AreEqual("Others", fresh.GetGroup(gID).GroupName)
        Finally
            Using db As New OMLSEntities(cs.ConnectionString)
                ' Runs whether the asserts pass or not, and checks Exists first so cleanup does
                ' not throw when the database was never made.
                If db.Database.Exists() Then db.Database.Delete()
            End Using
        End Try
    End Sub
#End Region

End Class
