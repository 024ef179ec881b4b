''' <summary>
''' The cluster link servers (job A11) through the code the main window's view and the link dialog
''' call, on the test database. Rows the chat server would write (login state, status, remote users,
''' the new-user flag) are put in by hand.
''' </summary>
<TestFixture>
Public Class ClusterTests
    ''' <summary>
    ''' The status-strip text that the link list is made to read as a stopped server; the test sets
    ''' it by hand and expects the row it checks to show Disconnected with the DISCONNECT_LS image.
    ''' </summary>
    Private Const Stopped As String = "VeldaLor Server Status: STOPPED!"
    Private _main As AlreNex.Main
    ''' <summary>
    ''' The IdentificationName option as it was before the test, which TearDown writes back and
    ''' stores, because LoadIdentificationName writes a generated value into the options.
    ''' </summary>
    Private _savedName As String

    <SetUp>
    Public Sub NewWindow()
        OpenOptions()
        ' This replaces gLS on every test, unlike OpenOptions(db:=True), which keeps an existing
        ' one. The helpers below that open OMLSEntities(ConnectionString) directly then work on
        ' the same connection string as gLS.
        AlreNex.modCommon.gLS = New LSDb(ConnectionString)
        _savedName = ConfigOpt.GetOption("IdentificationName", "")
        _main = New AlreNex.Main()
    End Sub

    <TearDown>
    Public Sub PutNameBack()
        ' Store writes the restored name to the options file, so the encrypted host-name default
        ' stored by IdentificationNameDefaultsToTheHostNameCutTo12 does not remain.
        ConfigOpt.SetOption("IdentificationName", _savedName)
        ConfigOpt.Store()
        _main.Dispose()
    End Sub

#Region "Helpers"
    Private Shared Function AddUser(ByVal groupID As Integer) As Integer
        ' NewName gives each user a unique login, so the shared test database never sees a
        ' duplicate across tests or runs.
        Dim login = NewName("u")
        Return AlreNex.modCommon.gLS.AddUser(New DTO.User With {.LoginName = login, .DisplayName = login, .Password = "", .GroupId = groupID, .Role = "U", .Gender = "F"})
    End Function

    ''' <summary>As frmLinkServer.btnOk stores a new link.</summary>
    Private Shared Function AddLink(ByVal userType As String, ByVal acceptAll As Boolean, ByVal ParamArray sharedUserIDs As Integer()) As Integer
        ' The unique name also feeds GenerateUniqueNumber, so each link gets its own UniqueID.
        Dim name = NewName("site")
        ' Every shared local user starts not accepted, and AvailableNewUser starts False, so a
        ' link only counts for the badge after SetServerState sets the flag.
        Return AlreNex.modCommon.gLS.AddClusterLinkserver(New DTO.ClusterLinkServer With {
            .LinkserverIP = "192.0.2.30", .UniqueIdentificationName = name, .UniqueID = modSettingEnc.GenerateUniqueNumber(name),
            .UserType = userType, .AcceptAllUsers = acceptAll, .AvailableNewUser = False,
            .ShareUser = sharedUserIDs.Select(Function(id) New DTO.ShareUser With {.UserID = id, .IsAccepted = False}).ToList()})
    End Function

    ''' <summary>What the chat server writes once it has talked to the remote server.</summary>
    Private Shared Sub SetServerState(ByVal linkID As Integer, ByVal loggedIn As Boolean, ByVal newUsers As Boolean)
        Using db As New OMLSEntities(ConnectionString)
            ' Single fails the test if the link was not stored.
            Dim link = db.om_cluster_linkserver.Single(Function(l) l.cluster_linkserver_id = linkID)
            link.login_success = loggedIn
            link.status_message = If(loggedIn, "Connected", "Login failed")
            link.available_new_user = newUsers
            db.SaveChanges()
        End Using
    End Sub

    ''' <summary>A remote user as the chat server writes it (no error message).</summary>
    Private Shared Function AddRemoteUser(ByVal linkID As Integer, ByVal loginName As String, Optional ByVal isShared As Boolean = True) As Integer
        Using db As New OMLSEntities(ConnectionString)
            ' is_shared defaults to True, so a remote user counts as shared unless a test clears
            ' it afterwards.
            Dim row As New om_cluster_user With {.cluster_linkserver_id = linkID, .login_name = loginName, .display_name = "Remote " & loginName,
                                                 .group_name = "Sales", .is_shared = isShared}
            db.om_cluster_user.Add(row)
            db.SaveChanges()
            ' SaveChanges fills in the identity key, which the tests then use to find the row in
            ' grids and lists.
            Return row.cluster_user_id
        End Using
    End Function

    ''' <summary>Makes remote users members (local users made for them), as an earlier save of the dialog did.</summary>
    Private Shared Sub Accept(ByVal linkID As Integer, ByVal groupID As Integer, ByVal ParamArray clusterUserIDs As Integer())
        ' Only the last list is filled: each entry carries IsAccept True and the group for its
        ' local user. Later GetUser(Remote(...).UserID) calls depend on that local user existing.
        AlreNex.modCommon.gLS.UpdateClusterUser(linkID, Nothing, Nothing, Nothing,
            clusterUserIDs.Select(Function(id) New DTO.User With {.ClusterUserID = id, .GroupId = groupID, .IsAccept = True}).ToList())
    End Sub

    Private Shared Function Remote(ByVal linkID As Integer, ByVal clusterUserID As Integer) As DTO.ClusterUser
        ' Single fails the test when the remote user is missing from that link's list or appears
        ' twice.
        Return AlreNex.modCommon.gLS.GetClusterUserList(linkID).Single(Function(c) c.ClusterUserID = clusterUserID)
    End Function

    Private Function Row(ByVal linkID As Integer) As ListViewItem
        ' List rows are found through their Tag, which holds the link id.
        Return _main.lstvClusterLinkserver.Items.Cast(Of ListViewItem)().Single(Function(i) CInt(i.Tag) = linkID)
    End Function
#End Region

    <Test>
    Public Sub IdentificationNameDefaultsToTheHostNameCutTo12()
        ' With the name emptied, LoadIdentificationName falls back to the machine's host name.
        ConfigOpt.SetOption("IdentificationName", "")
        _main.LoadIdentificationName()

        ' Left keeps at most 12 characters, so a 15-character host name shows its first 12 and a
        ' shorter one shows whole.
        Dim expected = Left(Net.Dns.GetHostName(), 12)
        Assert.AreEqual(expected, _main.txtIdentificationName.Text)
        Dim stored = ConfigOpt.GetOption("IdentificationName", "")
        ' The stored option is the name encrypted with key "OM", not the plain name, as the next
        ' line proves by decrypting it.
        Assert.AreNotEqual(expected, stored)
        Assert.AreEqual(expected, modSettingEnc.DecryptStr(stored, "OM"))
    End Sub

    <Test>
    Public Sub ListShowsLocalAndRemoteCountsAndStatus()
        Dim gID = AddGroup(NewName("G"))
        ' Two local users are shared by the first two links, so the selected link shows "Local:
        ' 2".
        Dim u1 = AddUser(gID), u2 = AddUser(gID)
        ' Selected users, logged in: a is accepted and shared, b accepted but no longer shared, c not accepted.
        Dim selected = AddLink("S", False, u1, u2)
        SetServerState(selected, True, False)
        Dim a = AddRemoteUser(selected, NewName("a")), b = AddRemoteUser(selected, NewName("b"))
        AddRemoteUser(selected, NewName("c"))
        ' Of a, b and c, only a stays both accepted and shared once b is unshared below, giving
        ' "Remote: 1"; c was never accepted and is not counted.
        Accept(selected, gID, a, b)
        Using db As New OMLSEntities(ConnectionString)
            db.om_cluster_user.Single(Function(c) c.cluster_user_id = b).is_shared = False
            db.SaveChanges()
        End Using
        ' A link of type "A" that accepts all users shows "All" for both sides instead of counts.
        Dim all = AddLink("A", True, u1, u2)
        SetServerState(all, True, False)
        ' No SetServerState call, so this link never logged in and its row shows only the local
        ' count.
        Dim notLoggedIn = AddLink("S", False, u1)

        ' Set by hand so that LoadClusterLinkserver reads the server as running and shows each
        ' link's own status message.
        _main.ToolStripLSStatus.Text = "VeldaLor Server Status: RUNNING"
        Run(_main, "LoadClusterLinkserver")
        Assert.AreEqual("Local: 2, Remote: 1", Row(selected).SubItems(1).Text)
        Assert.AreEqual("Local: All, Remote: All", Row(all).SubItems(1).Text)
        Assert.AreEqual("Local: 1", Row(notLoggedIn).SubItems(1).Text)
        Assert.AreEqual("Connected", Row(selected).SubItems(2).Text)
        Assert.AreEqual("CONNECT_LS", Row(selected).ImageKey)

        ' While the server reads stopped, every row shows Disconnected.
        _main.ToolStripLSStatus.Text = Stopped
        Run(_main, "LoadClusterLinkserver")
        Assert.AreEqual("Disconnected", Row(selected).SubItems(2).Text)
        Assert.AreEqual("DISCONNECT_LS", Row(selected).ImageKey)
    End Sub

    <Test>
    Public Sub BadgeCountsTheLinksWithNewUsers()
        Dim first = AddLink("S", False)
        SetServerState(first, True, True)
        Run(_main, "SetNewClusterUserAvailableCount")
        ' Links from other tests may already carry the flag in the shared database, so the badge
        ' is read as a baseline and only its change is asserted.
        Dim count = CInt(_main.lblCLSNewUserCount.Text)

        Dim second = AddLink("S", False)
        SetServerState(second, True, True)
        Run(_main, "SetNewClusterUserAvailableCount")
        Assert.AreEqual(count + 1, CInt(_main.lblCLSNewUserCount.Text))

        ' Saving the dialog clears a link's flag.
        Dim cls = AlreNex.modCommon.gLS.GetClusterLinkserver(second)
        cls.AvailableNewUser = False
        AlreNex.modCommon.gLS.UpdateClusterLinkserver(cls)
        Run(_main, "SetNewClusterUserAvailableCount")
        Assert.AreEqual(count, CInt(_main.lblCLSNewUserCount.Text))
    End Sub

    <Test>
    Public Sub AnEmptyAddressStaysOpenForEditing()
        Using f As New AlreNex.frmLinkServer
            f.Tag = AddLink("S", False)
            f.LoadData()
            ' The form is shown because an unshown form's controls report Visible as False, which
            ' would hide what the edit button did.
            f.Show()
            ' The first click opens the address for editing; the second one, with the box emptied,
            ' must not save and must leave the edit controls open.
            Run(f, "btnEditLSIP_Click", Nothing, EventArgs.Empty)
            f.txtLinkserverIP.Text = ""
            Run(f, "btnEditLSIP_Click", Nothing, EventArgs.Empty)
            Assert.AreEqual("Update", f.btnEditLSIP.Text)
            Assert.IsTrue(f.txtLinkserverIP.Visible AndAlso f.btnCancelLSIP.Visible)
            Assert.IsFalse(f.lblLinkserverIP.Visible)
        End Using
    End Sub

    <Test>
    Public Sub DialogSaveSortsTheRemoteGridIntoTheFourLists()
        Dim g1 = AddGroup(NewName("G")), g2 = AddGroup(NewName("G"))
        Dim linkID = AddLink("S", False)
        SetServerState(linkID, True, True)
        Dim a = AddRemoteUser(linkID, NewName("a")), b = AddRemoteUser(linkID, NewName("b"))
        Dim c = AddRemoteUser(linkID, NewName("c")), d = AddRemoteUser(linkID, NewName("d"))
        Accept(linkID, g1, a, b)
        ' The local id of b is kept now, because after the save b's local user is gone and
        ' Remote(linkID, b) no longer points at it.
        Dim localB = Remote(linkID, b).UserID

        Using f As New AlreNex.frmLinkServer
            f.Tag = linkID
            f.LoadData()
            ' Grid rows are keyed by column 0, the cluster user id, so each remote user's row can
            ' be reached by the id AddRemoteUser returned.
            Dim rows = f.dgvClusterUsers.Rows.Cast(Of DataGridViewRow)().ToDictionary(Function(r) CInt(r.Cells(0).Value))
            Assert.AreEqual(4, rows.Count)
            ' a: member still accepted, renamed and moved (list); b: member unticked (unselected);
            ' c: accepted with a group (deleted); d: ticked without a group (selected).
            rows(a).Cells(6).Value = "Ann here"
            rows(a).Cells(7).Value = g2
            rows(b).Cells(4).Value = False
            rows(c).Cells(4).Value = True
            rows(c).Cells(7).Value = g1
            rows(d).Cells(4).Value = True
            ' The group warning appears on column 9 as soon as d is ticked without a group, before
            ' anything is saved.
            Assert.AreEqual("Group required!", rows(d).Cells(9).ToolTipText)
            Run(f, "SaveClusterUser")
        End Using

        Dim localA = AlreNex.modCommon.gLS.GetUser(Remote(linkID, a).UserID)
        Assert.AreEqual("Ann here", localA.DisplayName)
        Assert.AreEqual(g2, localA.GroupId)
        Assert.IsFalse(Remote(linkID, b).IsMemberUser)
        Assert.IsNull(AlreNex.modCommon.gLS.GetUser(localB))
        Assert.IsTrue(Remote(linkID, c).IsMemberUser)
        Assert.AreEqual(g1, AlreNex.modCommon.gLS.GetUser(Remote(linkID, c).UserID).GroupId)
        ' Ticked without a group, d is recorded as accepted but not made a member.
        Assert.IsFalse(Remote(linkID, d).IsMemberUser)
        Assert.IsTrue(Remote(linkID, d).IsAccept)
    End Sub

End Class
