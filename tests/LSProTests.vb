''' <summary>
''' LSPro's user, group, photo and status jobs against MariaDB (users and the Sales group seeded by SetUpRun).
''' </summary>
<TestFixture>
Public Class LSProTests
    ''' <summary>
    ''' Tokens for the three users that SetUpRun seeds. They are fetched once per fixture and shared
    ''' by every test. A test that needs another user's token calls SetUpRun.Token itself.
    ''' </summary>
    Private adminToken, mgrToken, plainToken As String

    <OneTimeSetUp>
    Public Sub GetTokens()
        ' OneTimeSetUp runs before any test in the fixture, so these fields are filled before the
        ' first test reads them.
        adminToken = SetUpRun.Token("admin")
        mgrToken = SetUpRun.Token("mgr")
        plainToken = SetUpRun.Token("plain")
    End Sub

    Private Function GroupKey(name As String) As String
        ' Single throws if no group has this name, and also if more than one does. Every name
        ' passed here must therefore be unique among the groups the admin token lists at that
        ' moment.
        Return LSPro.GetAllGroups(adminToken).Single(Function(g) g.GroupName = name).GroupKey
    End Function

    <Test>
    Public Sub ValidateUserWithRightPassword()
        ' For seeded users the password equals the login name. The assertions below pin each field
        ' that a successful login fills from the seeded row.
        Dim login = LSPro.ValidateUser("mgr", "mgr")
        Assert.AreEqual(LoginStatus.Success, login.Status)
        Assert.IsNotEmpty(login.AccessToken)
        Assert.AreEqual("MGR", login.DisplayName)
        Assert.AreEqual(SetUpRun.Key("mgr"), login.UserKey)
        Assert.AreEqual("Sales", login.GroupName)
        Assert.AreEqual(Gender.Female, login.Gender)
    End Sub

    <Test>
    Public Sub ValidateUserFailsForWrongPasswordInactiveOrUnknownUser()
        ' This user is seeded with False as the last argument, and its password matches its name.
        ' Its InvalidLogin result therefore comes from that flag and not from the password.
        SetUpRun.AddUser("inactive", "U", SetUpRun.SalesID, False)
        Assert.AreEqual(LoginStatus.InvalidLogin, LSPro.ValidateUser("mgr", "wrong").Status)
        Assert.AreEqual(LoginStatus.InvalidLogin, LSPro.ValidateUser("inactive", "inactive").Status)
        ' An unknown login gets no token at all (null), not just a failed status.
        Assert.IsNull(LSPro.ValidateUser("nobody", "nobody").AccessToken)
    End Sub

    <Test>
    Public Sub RolesByToken()
        Assert.IsTrue(LSPro.IsAdminUser(adminToken))
        Assert.IsFalse(LSPro.IsAdminUser(mgrToken))
        ' With a second argument, the check is about the given user key and not the token's owner.
        ' Admin's token asking about plain returns False.
        Assert.IsTrue(LSPro.IsAdminUser(adminToken, SetUpRun.Key("admin")))
        Assert.IsFalse(LSPro.IsAdminUser(adminToken, SetUpRun.Key("plain")))
        Assert.IsTrue(LSPro.IsManagerUser(mgrToken))
        ' The manager role is separate from admin: admin's token is not a manager. An unknown
        ' token gives False rather than an exception.
        Assert.IsFalse(LSPro.IsManagerUser(adminToken))
        Assert.IsFalse(LSPro.IsManagerUser(plainToken))
        Assert.IsFalse(LSPro.IsManagerUser("bad"))
    End Sub

    <Test>
    Public Sub CreateUser()
        ' The arguments run: token, login, password, e-mail, manager flag, group name, display
        ' name, gender and a last string. A manager's token is enough to create a user.
        Dim created = LSPro.CreateUser(mgrToken, "newbie", "pw", "newbie@example.com", True, "Sales", "New Bie", Gender.Male, "123")
        ' Creation records "NewUser <id>" as the last change the service saw. The id is the
        ' database id from SetUpRun.IdOf, not the returned key.
        Assert.AreEqual("NewUser " & SetUpRun.IdOf("newbie"), SetUpRun.Service.Changes.Last())
        Dim login = LSPro.ValidateUser("newbie", "pw")
        Assert.AreEqual(created.UserKey, login.UserKey)
        Assert.AreEqual("New Bie", login.DisplayName)
        ' The True manager flag passed at creation is what makes the new login's token a manager.
        Assert.IsTrue(LSPro.IsManagerUser(login.AccessToken))
        ' Without a group name (a directory user with no department) the user gets no group.
        Dim groupless = LSPro.CreateUser(adminToken, "groupless", "pw", "", False, "", "Groupless", Gender.Male, "")
        ' A user created with an empty group name can still log in.
        Assert.AreEqual(LoginStatus.Success, LSPro.ValidateUser("groupless", "pw").Status)
        Assert.IsNull(LSPro.GetUser(adminToken, groupless.UserKey).GroupName)
    End Sub

    <Test>
    Public Sub CreateUserErrors()
        ' Returns the message of the LSProException that CreateUser throws. Assert.Throws fails
        ' the test if nothing is thrown or another type is thrown.
        Dim create = Function(token As String, name As String, email As String, group As String) Assert.Throws(Of LSProException)(
            Sub() LSPro.CreateUser(token, name, "pw", email, False, group, name, Gender.Male, "")).Message
        ' "plain" already exists from seeding. StartsWith is used because the message goes on past
        ' this prefix.
        StringAssert.StartsWith("Username already exists", create(adminToken, "plain", "", "Sales"))
        StringAssert.StartsWith("The e-mail address provided is invalid", create(adminToken, "x1", "not-an-address", "Sales"))
        Assert.AreEqual("Invalid Group Name.", create(adminToken, "x2", "", "NoSuchGroup"))
        ' plain is neither admin nor manager, so its token may not create users even with valid
        ' data.
        Assert.AreEqual("Invalid Authentication", create(plainToken, "x3", "", "Sales"))
        ' Text that merely contains an address is rejected, so the whole string must be an
        ' address.
        StringAssert.StartsWith("The e-mail address provided is invalid", create(adminToken, "x4", "write to a@example.com", "Sales"))
    End Sub

    <Test>
    Public Sub GetAllUsersAppliesGroupRestrictions()
        Dim salesKey = GroupKey("Sales")
        ' A GrandGroup lists groups its members may see; a DeniedGroup lists groups hidden from
        ' them. Both are built on Sales here.
        LSPro.CreateGroup(adminToken, "SeesSales", FilterGroupType.GrandGroup, {salesKey})
        LSPro.CreateGroup(adminToken, "HidesSales", FilterGroupType.DeniedGroup, {salesKey})
        LSPro.CreateUser(adminToken, "seer", "seer", "", False, "SeesSales", "Seer", Gender.Male, "")
        LSPro.CreateUser(adminToken, "hider", "hider", "", False, "HidesSales", "Hider", Gender.Male, "")
        Dim seen = LSPro.GetAllUsers(SetUpRun.Token("seer")).Select(Function(u) u.UserName).ToArray()
        ' seer's GrandGroup on Sales lets it see mgr and plain but not admin.
        CollectionAssert.IsSubsetOf({"mgr", "plain"}, seen)
        CollectionAssert.DoesNotContain(seen, "admin")
        Dim hidden = LSPro.GetAllUsers(SetUpRun.Token("hider")).Select(Function(u) u.UserName).ToArray()
        ' hider's DeniedGroup on Sales hides mgr but still shows admin, hider itself and seer.
        CollectionAssert.IsSubsetOf({"admin", "hider", "seer"}, hidden)
        CollectionAssert.DoesNotContain(hidden, "mgr")
        ' The admin token sees users from every group, including both restricted ones.
        CollectionAssert.IsSubsetOf({"admin", "mgr", "seer", "hider"}, LSPro.GetAllUsers(adminToken).Select(Function(u) u.UserName))
    End Sub

    <Test>
    Public Sub GetUser()
        ' Any valid token, even plain's, may read another user's record.
        Dim u = LSPro.GetUser(plainToken, SetUpRun.Key("mgr"))
        Assert.AreEqual("mgr", u.UserName)
        Assert.AreEqual("Sales", u.GroupName)
        Assert.IsTrue(u.IsManager)
        ' An unknown token gives null, not an exception.
        Assert.IsNull(LSPro.GetUser("bad", SetUpRun.Key("mgr")))
        ' A service hands the user on with its public fields, not its password.
        Dim json = Func.JSonSerializationObject(u)
        ' The serialized JSON keeps the property name UserName as written.
        StringAssert.Contains("""UserName"":""mgr""", json)
        StringAssert.DoesNotContain("Password", json)
    End Sub

    <Test>
    Public Sub UpdateUserKeepsTheAdminRole()
        Dim id = SetUpRun.AddUser("editme", "U", SetUpRun.SalesID)
        Dim key = SetUpRun.Key("editme")
        ' A manager may edit a Sales user, including its login name and manager flag.
        LSPro.UpdateUser(mgrToken, key, New User With {.UserName = "edited", .DisplayName = "Edited", .GroupName = "Sales", .Gender = Gender.Male, .IsManager = True})
        ' An update records "UpdateUser <id>", keyed by database id like creation.
        Assert.AreEqual("UpdateUser " & id, SetUpRun.Service.Changes.Last())
        Dim u = LSPro.GetUser(adminToken, key)
        Assert.AreEqual("edited", u.UserName)
        Assert.AreEqual(Gender.Male, u.Gender)
        Assert.IsTrue(u.IsManager)
        ' Seeded with role "A" and group id 0, admin2 is an admin. It is then updated with
        ' IsManager False and a group, and it must stay an admin.
        SetUpRun.AddUser("admin2", "A", 0)
        LSPro.UpdateUser(adminToken, SetUpRun.Key("admin2"), New User With {.UserName = "admin2", .DisplayName = "Second", .GroupName = "Sales", .IsManager = False})
        Assert.IsTrue(LSPro.IsAdminUser(SetUpRun.Token("admin2")))
    End Sub

    <Test>
    Public Sub ChangePassword()
        SetUpRun.AddUser("pwuser", "U", SetUpRun.SalesID)
        ' ChangePassword returns True on success. Afterwards only the new password works; the old
        ' name-as-password login fails.
        Assert.IsTrue(LSPro.ChangePassword(adminToken, SetUpRun.Key("pwuser"), "secret"))
        Assert.AreEqual(LoginStatus.Success, LSPro.ValidateUser("pwuser", "secret").Status)
        Assert.AreEqual(LoginStatus.InvalidLogin, LSPro.ValidateUser("pwuser", "pwuser").Status)
    End Sub

    <Test>
    Public Sub DeleteUserButNotTheAdmin()
        SetUpRun.AddUser("delme", "U", SetUpRun.SalesID)
        Dim key = SetUpRun.Key("delme")
        ' A manager may delete a Sales user, after which GetUser on that key returns null.
        Assert.IsTrue(LSPro.DeleteUser(mgrToken, key))
        Assert.IsNull(LSPro.GetUser(adminToken, key))
        ' Deleting the admin is refused with False rather than an exception, and the admin role
        ' stays in force.
        Assert.IsFalse(LSPro.DeleteUser(mgrToken, SetUpRun.Key("admin")))
        Assert.IsTrue(LSPro.IsAdminUser(adminToken))
        ' A manager of a group that doesn't see Sales may not touch its users.
        Dim noSales = NewName("NoSales")
        ' The group denies Sales, so outmgr, a manager created in it, cannot see Sales users.
        LSPro.CreateGroup(adminToken, noSales, FilterGroupType.DeniedGroup, {GroupKey("Sales")})
        LSPro.CreateUser(adminToken, "outmgr", "outmgr", "", True, noSales, "Out", Gender.Male, "")
        SetUpRun.AddUser("keepme", "U", SetUpRun.SalesID)
        key = SetUpRun.Key("keepme")
        ' The refusal takes two forms: DeleteUser returns False while ChangePassword throws
        ' LSProException. The user survives both.
        Assert.IsFalse(LSPro.DeleteUser(SetUpRun.Token("outmgr"), key))
        Assert.Throws(Of LSProException)(Sub() LSPro.ChangePassword(SetUpRun.Token("outmgr"), key, "x"))
        Assert.IsNotNull(LSPro.GetUser(adminToken, key))
    End Sub

    <Test>
    Public Sub Groups()
        Dim salesKey = GroupKey("Sales")
        ' A manager may create groups, and plain's token may list them.
        LSPro.CreateGroup(mgrToken, "Team", FilterGroupType.DeniedGroup, {salesKey})
        Dim team = LSPro.GetAllGroups(plainToken).Single(Function(g) g.GroupName = "Team")
        Assert.AreEqual(FilterGroupType.DeniedGroup, team.FilterGroupType)
        StringAssert.Contains("""GroupName"":""Team""", Func.JSonSerializationObject(team))
        ' The restriction keys come back exactly as given, in order.
        CollectionAssert.AreEqual({salesKey}, team.RestrictionGroupKeys)
        ' UpdateGroup replaces the name and type under the same group key.
        LSPro.UpdateGroup(adminToken, team.GroupKey, "Team2", FilterGroupType.GrandGroup, {salesKey})
        Dim changed = LSPro.GetGroup(plainToken, team.GroupKey)
        Assert.AreEqual("Team2", changed.GroupName)
        Assert.AreEqual(FilterGroupType.GrandGroup, changed.FilterGroupType)
        CollectionAssert.AreEqual({salesKey}, changed.RestrictionGroupKeys)
        Dim member = LSPro.CreateUser(adminToken, "member", "pw", "", False, "Team2", "Member", Gender.Male, "")
        ' A group that still has a member cannot be deleted. Once the member is gone, DeleteGroup
        ' returns True and GetGroup returns null.
        Assert.Throws(Of LSProException)(Sub() LSPro.DeleteGroup(adminToken, team.GroupKey))
        LSPro.DeleteUser(adminToken, member.UserKey)
        Assert.IsTrue(LSPro.DeleteGroup(adminToken, team.GroupKey))
        Assert.IsNull(LSPro.GetGroup(plainToken, team.GroupKey))
    End Sub

    <Test>
    Public Sub UserPhotoAndThumbnail()
        Dim key = SetUpRun.Key("plain")
        Dim picture As Byte()
        ' Builds a 100x100 PNG in memory to upload as the photo.
        Using bmp As New Bitmap(100, 100), ms As New MemoryStream()
            bmp.Save(ms, Imaging.ImageFormat.Png)
            picture = ms.ToArray()
        End Using
        LSPro.SetUserPhoto(adminToken, key, picture)
        Using db As New OMLSEntities
            ' The photo column holds a file name. Both the Profile folder and its mini subfolder
            ' under CURDIRPATH must hold a file of that name.
            Dim name = db.om_user_master.Single(Function(u) u.login_name = "plain").photo
            Assert.IsTrue(File.Exists(Path.Combine(modCommon.CURDIRPATH, "Profile", name)))
            Assert.IsTrue(File.Exists(Path.Combine(modCommon.CURDIRPATH, "Profile", "mini", name)))
        End Using
        ' For the 100x100 upload, GetUserPhoto returns a 50x50 image, and plain's own token may
        ' read it.
        Using thumb = Image.FromStream(New MemoryStream(LSPro.GetUserPhoto(plainToken, key)))
            Assert.AreEqual(New Size(50, 50), thumb.Size)
        End Using
    End Sub

    <Test>
    Public Sub StatusHistoryNewestFirst()
        Dim id = SetUpRun.IdOf("mgr")
        Using db As New OMLSEntities
            For Each s In {("I", 10), ("B", 12), ("L", 11)}
                db.om_user_status.Add(New om_user_status With {.user_id = id, .status = s.Item1, .status_date = New Date(2024, 1, 1, s.Item2, 0, 0)})
            Next
            db.SaveChanges()
        End Using
        Dim history = LSPro.GetUserStatusHistory(adminToken, SetUpRun.Key("mgr"))
        CollectionAssert.AreEqual({"B", "L", "I"}, history.Select(Function(s) s.Status))
    End Sub

End Class
