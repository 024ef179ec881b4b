''' <summary>
''' LSPro's jobs through the chat server's stand-in, hosted in this process by SetUpRun.
''' </summary>
<TestFixture>
Public Class LinkServerTests

    Private Shared Function LoginNew(login As String) As OMLogin
        ' Seeds a Sales user whose password equals its name, then logs in through LSPro.Login
        ' rather than ValidateUser.
        SetUpRun.AddUser(login, "U", SetUpRun.SalesID)
        Return LSPro.Login(login, login)
    End Function

    Private Shared Function LastSent() As BELREDOR.Message
        ' Each successful send adds one entry to Received, so the last entry is the message just
        ' sent.
        Return SetUpRun.Service.Received.Last()
    End Function

    <Test>
    Public Sub LoginThroughTheServer()
        Dim login = LoginNew("ann")
        Assert.AreEqual(LoginStatus.Success, login.Status)
        Assert.AreEqual("ANN", login.DisplayName)
        Assert.AreEqual("Sales", login.GroupName)
        Assert.AreEqual(Gender.Female, login.Gender)
        Assert.AreEqual(SetUpRun.Key("ann"), login.UserKey)
        ' A wrong password through the server path also gives InvalidLogin.
        Assert.AreEqual(LoginStatus.InvalidLogin, LSPro.Login("ann", "wrong").Status)
    End Sub

    <Test>
    Public Sub GetCompanyName()
        Dim token = SetUpRun.Token("plain")
        ' The option is stored encrypted and persisted by Store before the call. GetCompanyName
        ' returns the plain text, so the read path decrypts it.
        ConfigOpt.SetOption("CompanyName", modSettingEnc.EncryptStr("Acme Trading", "OM"))
        ConfigOpt.Store()
        Assert.AreEqual("Acme Trading", LSPro.GetCompanyName(token))
    End Sub

    <Test>
    Public Sub GetOnlineUsersFromTheServerOrTheDatabase()
        Dim bob = LoginNew("bob")
        LoginNew("cat")
        ' Setting bob's status before listing lets the server's list be checked for it below.
        LSPro.SendMessage(bob.AccessToken, Commands.LS_MODE.ChangeStatus, "Busy")
        ' A server session's token: the server's list.
        Dim listed = LSPro.GetOnlineUsers(bob.AccessToken).Single(Function(u) u.UserKey = bob.UserKey)
        Assert.AreEqual("BOB", listed.DisplayName)
        Assert.AreEqual("Sales", listed.GroupName)
        Assert.AreEqual("Busy", listed.UserStatus)
        ' The two extra arguments page the list. With 1,1 here and 2,1 below, each returns exactly
        ' one user, whichever source answers.
        Assert.AreEqual(1, LSPro.GetOnlineUsers(bob.AccessToken, 1, 1).Length)
        ' A database session's token: the users marked online in the database.
        Dim adminToken = SetUpRun.Token("admin")
        ' The database list for a database-session token includes bob and cat, who logged in
        ' through the server.
        CollectionAssert.IsSubsetOf({"bob", "cat"}, LSPro.GetOnlineUsers(adminToken).Select(Function(u) u.UserName))
        Assert.AreEqual(1, LSPro.GetOnlineUsers(adminToken, 2, 1).Length)
    End Sub

    <Test>
    Public Sub GetOnlineUserCount()
        Dim dan = LoginNew("dan")
        ' For both kinds of token, the count equals the length of the matching list.
        Assert.AreEqual(LSPro.GetOnlineUsers(dan.AccessToken).Length, LSPro.GetOnlineUserCount(dan.AccessToken))
        Dim adminToken = SetUpRun.Token("admin")
        Assert.AreEqual(LSPro.GetOnlineUsers(adminToken).Length, LSPro.GetOnlineUserCount(adminToken))
    End Sub

    <Test>
    Public Sub GetOfflineUsers()
        SetUpRun.AddUser("eve", "U", SetUpRun.SalesID)
        Dim adminToken = SetUpRun.Token("admin")
        ' eve is seeded but has not logged in, so she is offline until Login moves her out of this
        ' list.
        CollectionAssert.Contains(LSPro.GetOfflineUsers(adminToken).Select(Function(u) u.UserName), "eve")
        LSPro.Login("eve", "eve")
        CollectionAssert.DoesNotContain(LSPro.GetOfflineUsers(adminToken).Select(Function(u) u.UserName), "eve")
    End Sub

    <Test>
    Public Sub Logout()
        Dim fay = LoginNew("fay")
        Assert.IsTrue(LSPro.Logout(fay.AccessToken))
        ' The list must still be non-null after Logout, or Any would throw. The null check covers
        ' empty entries inside it. fay's key must be gone from it.
        Assert.IsFalse(LSPro.GetOnlineUsers(fay.AccessToken).Any(Function(u) u IsNot Nothing AndAlso u.UserKey = fay.UserKey))
        CollectionAssert.Contains(LSPro.GetOfflineUsers(SetUpRun.Token("admin")).Select(Function(u) u.UserName), "fay")
    End Sub

    <Test>
    Public Sub SendMessageFormatsFlagsAndSendsEachMode()
        Dim gus = LoginNew("gus")
        ' Server-side ids are "<ServerID>_<database id>". from names gus as sender; toID addresses
        ' mgr.
        Dim from = $"{SetUpRun.ServerID}_{SetUpRun.IdOf("gus")}"
        Dim toKey = SetUpRun.Key("mgr")
        Dim toID = $"{SetUpRun.ServerID}_{SetUpRun.IdOf("mgr")}"
        ' Checks that the last message carries gus's token as Key, the expected flag and the
        ' expected destination. It returns Data for the content checks.
        Dim sent = Function(flag As Integer, dest As String) As String
                       Dim m = LastSent()
                       Assert.AreEqual(gus.AccessToken, m.Key)
                       Assert.AreEqual(flag, m.Flag)
                       Assert.AreEqual(dest, m.Destination)
                       Return m.Data
                   End Function
        Assert.IsTrue(LSPro.SendMessage(gus.AccessToken, Commands.LS_MODE.ChangeStatus, "Lunch"))
        ' A status change has an empty destination, and the status text "Lunch" arrives as "L" in
        ' the data.
        Assert.AreEqual(Chr(6) & from & "^L;", sent(6, ""))
        Assert.IsTrue(LSPro.SendMessage(gus.AccessToken, Commands.LS_MODE.Chat, toKey, "hello"))
        ' Chat, Announcement, GroupChat and Mail all go to mgr's id with flag 12 and differ only
        ' in the data layout. Fields are split by ^ and closed by ;.
        Assert.AreEqual(Chr(1) & "hello^" & from & ";", sent(12, toID))
        Assert.IsTrue(LSPro.SendMessage(gus.AccessToken, Commands.LS_MODE.Announcement, toKey, "notice"))
        StringAssert.EndsWith("^" & from & "^^^A^GUS;", sent(12, toID))
        Assert.IsTrue(LSPro.SendMessage(gus.AccessToken, Commands.LS_MODE.OfflineMessage, toKey, "later"))
        ' An offline message uses flag 17, and its data opens with a header naming the sender's
        ' display name.
        Dim offline = sent(17, toID)
        StringAssert.StartsWith("<Offline Message from : GUS", offline)
        StringAssert.EndsWith("later^" & from & "^^^GUS;", offline)
        Assert.IsTrue(LSPro.SendMessage(gus.AccessToken, Commands.LS_MODE.GroupChat, toKey, "hi all", "room1"))
        ' The extra argument "room1" lands after the sender id.
        Assert.AreEqual(":hi all^" & from & "^room1;", sent(12, toID))
        Assert.IsTrue(LSPro.SendMessage(gus.AccessToken, Commands.LS_MODE.Mail, toKey, "body", "", "subject"))
        ' The subject follows the empty room argument and lands after the sender id.
        StringAssert.EndsWith("^" & from & "^subject^^M^GUS^^L;", sent(12, toID))
    End Sub

    <Test>
    Public Sub BadTokenOrUnknownDestinationSendsNothing()
        ' Taken before the failing calls, so the final check proves none of them sent anything.
        Dim before = SetUpRun.Service.Received.Count
        Dim token = SetUpRun.Token("plain")
        Assert.IsFalse(LSPro.SendMessage("bad", Commands.LS_MODE.Chat, SetUpRun.Key("mgr"), "x"))
        ' An unknown destination key is refused. So is a chat call given no destination at all.
        Assert.IsFalse(LSPro.SendMessage(token, Commands.LS_MODE.Chat, "unknown", "x"))
        Assert.IsFalse(LSPro.SendMessage(token, Commands.LS_MODE.Chat, "x"))
        Assert.AreEqual(before, SetUpRun.Service.Received.Count)
        ' For a bad token, each call returns an empty result instead of throwing: null lists,
        ' zero, False and an empty string.
        Assert.IsNull(LSPro.GetOnlineUsers("bad"))
        Assert.AreEqual(0, LSPro.GetOnlineUserCount("bad"))
        Assert.IsNull(LSPro.GetOfflineUsers("bad"))
        Assert.IsFalse(LSPro.Logout("bad"))
        Assert.AreEqual("", LSPro.GetCompanyName("bad"))
    End Sub

    <Test>
    Public Sub JobsSurviveWhenNoServerAnswers()
        Dim adminToken = SetUpRun.Token("admin")
        Dim hal = LoginNew("hal")
        ' Disposing the host stops the server. Finally reopens it with the same Service, so later
        ' tests see a running server and the same recorded messages.
        SetUpRun.Host.Dispose()
        Try
            ' Creating, updating and deleting users still succeed against the database with no
            ' server answering.
            Dim quiet = LSPro.CreateUser(adminToken, "quiet", "quiet", "", False, "Sales", "Quiet", Gender.Male, "")
            LSPro.UpdateUser(adminToken, quiet.UserKey, New User With {.UserName = "quiet", .DisplayName = "Still Quiet", .GroupName = "Sales"})
            Assert.IsTrue(LSPro.DeleteUser(adminToken, quiet.UserKey))
            ' A server login fails as InvalidLogin even with valid credentials. Sending, server
            ' listing and the company name also give their failure values.
            Assert.AreEqual(LoginStatus.InvalidLogin, LSPro.Login("plain", "plain").Status)
            Assert.IsFalse(LSPro.SendMessage(hal.AccessToken, Commands.LS_MODE.Chat, SetUpRun.Key("mgr"), "x"))
            Assert.IsNull(LSPro.GetOnlineUsers(hal.AccessToken))
            Assert.AreEqual("", LSPro.GetCompanyName(adminToken))
        Finally
            SetUpRun.Host = LinkServer.Program.Open(SetUpRun.Service)
        End Try
        ' After reopening, a server login succeeds again.
        Assert.AreEqual(LoginStatus.Success, LSPro.Login("plain", "plain").Status)
    End Sub

End Class
