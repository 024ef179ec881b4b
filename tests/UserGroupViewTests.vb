''' <summary>
''' The Groups and Users views (jobs A6, A7) through the code the window and its dialogs run, on the
''' test database: frmGroup and frmUser are filled as a user fills them and their OK handler is run
''' without showing them; the view's handlers run on a window that is not shown. Message boxes are
''' answered Yes and dialogs Cancel (Dialogs). Every test makes its own rows.
''' </summary>
<TestFixture>
Public Class UserGroupViewTests
    Private Shared ReadOnly ProfilePath As String = Path.Combine(Path.GetDirectoryName(GetType(AlreNex.frmUser).Assembly.Location), "Profile")
    Private Shared ReadOnly Pictures As String = Path.Combine(Path.GetTempPath(), "usergroupviewtests_" & Guid.NewGuid().ToString("N"))
    Private _main As AlreNex.Main

    <OneTimeTearDown>
    Public Sub RemovePictures()
        If Directory.Exists(Pictures) Then Directory.Delete(Pictures, True)
    End Sub

    <SetUp>
    Public Sub NewWindow()
        AlreNex.modCommon.gLS = New LSDb(ConnectionString)
        Dialogs.Clear()
        _main = New AlreNex.Main()
        ' Mono's list keeps a selection only once its window exists; the form stays hidden.
        Dim handle = _main.lstView.Handle
    End Sub

    <TearDown>
    Public Sub CloseWindow()
        _main.Dispose()
    End Sub

#Region "Helpers"
    Private Shared Function AddUser(ByVal groupID As Integer, Optional ByVal password As String = "pw") As Integer
        Dim login = NewName("u")
        Return AlreNex.modCommon.gLS.AddUser(New DTO.User With {.LoginName = login, .DisplayName = login, .GroupId = groupID, .Role = "U", .Gender = "M",
                                                               .Password = AlreNex.modCommon.gLS.Md5AddSecret(password)})
    End Function

    ''' <summary>The user dialog as the view opens it (Tag 0 for a new user); its photo is read at once.</summary>
    Private Shared Function OpenUser(ByVal id As Integer) As AlreNex.frmUser
        Dim f As New AlreNex.frmUser With {.Tag = id}
        f.picbUserPhoto.WaitOnLoad = True
        f.LoadData()
        Return f
    End Function

    Private Shared Sub PressOk(ByVal dialog As Form)
        Run(dialog, "btnOk_Click", Nothing, Nothing)
        Assert.AreEqual(DialogResult.OK, dialog.DialogResult, "the dialog accepted its inputs")
    End Sub

    ''' <summary>What picbUserPhoto_Click does once the file dialog returns the picture.</summary>
    Private Shared Sub ChoosePhoto(ByVal f As AlreNex.frmUser, ByVal source As String)
        Dim resized = Path.Combine(ProfilePath, "temp", Path.GetFileName(source))
        Call New SX_ResizeImage.SX_ResizeImage().Resize_Image(source, resized, 50, 50)
        f.picbUserPhoto.ImageLocation = resized
        f.picbUserPhoto.Tag = source
        f.picDeleteUPhoto.Tag = False
    End Sub

    Private Shared Function NewPicture(ByVal extension As String) As String
        Dim file = Path.Combine(Directory.CreateDirectory(Pictures).FullName, NewName("pic") & extension)
        Using b As New Bitmap(200, 120)
            b.Save(file, If(extension = ".png", Imaging.ImageFormat.Png, Imaging.ImageFormat.Jpeg))
        End Using
        Return file
    End Function

    Private Sub ShowView(ByVal handler As String)
        Run(_main, handler, Nothing, Nothing)
    End Sub

    Private Function Row(ByVal id As Integer) As ListViewItem
        Return _main.lstView.Items.Cast(Of ListViewItem)().SingleOrDefault(Function(i) CInt(i.Tag) = id)
    End Function

    Private Sub SelectOnly(ByVal ParamArray ids As Integer())
        For Each item As ListViewItem In _main.lstView.Items
            item.Selected = ids.Contains(CInt(item.Tag))
        Next
        Run(_main, "lstView_ItemSelectionChanged", Nothing, Nothing)
    End Sub
#End Region

#Region "Groups"
    ''' <summary>
    ''' The dialog's restriction text and the list's column agree ("Deny: A, B"); No Restriction drops
    ''' the list even with groups left checked; a comma in the name becomes a space.
    ''' </summary>
    <Test>
    Public Sub GroupDialogSavesRestrictionsAsTheListShowsThem()
        Dim a = NewName("A"), b = NewName("B"), other = NewName("C")
        Dim aID = AddGroup(a), bID = AddGroup(b), otherID = AddGroup(other)
        Dim name = NewName("Sales,East"), braced = NewName("{West}")
        AddGroup(braced)

        Dim f As New AlreNex.frmGroup With {.Tag = 0}
        f.LoadData()
        Assert.IsTrue(f.lstUsers.Items.Cast(Of ListViewItem)().Any(Function(i) i.Text = braced))
        f.txtGroupName.Text = name
        f.optDeniedGroup.Checked = True
        For Each item As ListViewItem In f.lstUsers.Items
            item.Checked = {aID, bID}.Contains(CInt(item.Tag))
        Next
        PressOk(f)
        Dim id = CInt(f.Tag)

        Assert.AreEqual(a & ", " & b, f.RESTRICTIONGROUPS)
        ShowView("btnGroups_Click")
        Assert.AreEqual(name.Replace(",", " "), Row(id).Text)
        Assert.AreEqual("Deny: " & a & ", " & b, Row(id).SubItems(1).Text)
        Assert.AreEqual("", Row(otherID).SubItems(1).Text)

        Dim edit As New AlreNex.frmGroup With {.Tag = id}
        edit.LoadData()
        Assert.IsTrue(edit.optDeniedGroup.Checked)
        CollectionAssert.AreEquivalent({aID, bID}, edit.lstUsers.CheckedItems.Cast(Of ListViewItem)().Select(Function(i) CInt(i.Tag)))
        edit.optNoneGroup.Checked = True
        PressOk(edit)
        Assert.AreEqual("", edit.RESTRICTIONGROUPS)
        Dim saved = AlreNex.modCommon.gLS.GetGroup(id)
        Assert.AreEqual("", saved.FilterType)
        CollectionAssert.IsEmpty(saved.RestrictionGroups)
    End Sub

    <Test>
    Public Sub GroupInUseStaysInTheListWhenDeleted()
        Dim usedID = AddGroup(NewName("used")), freeID = AddGroup(NewName("free"))
        AddUser(usedID)
        ShowView("btnGroups_Click")

        SelectOnly(usedID)
        Run(_main, "mnuGroupDelete_Click", Nothing, Nothing)
        Assert.IsNotNull(Row(usedID))
        Assert.IsNotNull(AlreNex.modCommon.gLS.GetGroup(usedID))

        SelectOnly(freeID)
        Run(_main, "mnuGroupDelete_Click", Nothing, Nothing)
        Assert.IsNull(Row(freeID))
        Assert.IsNull(AlreNex.modCommon.gLS.GetGroup(freeID))
    End Sub
#End Region

#Region "Users"
    ''' <summary>
    ''' A new user as the dialog stores it (password hashed, photo in Profile and a thumbnail in
    ''' Profile\mini), listed with its key; a user with no phone stored is listed too.
    ''' </summary>
    <Test>
    Public Sub UserDialogStoresTheUserAndItsPhoto()
        Dim groupName = NewName("G")
        Dim groupID = AddGroup(groupName)
        Dim noPhone = AddUser(groupID)
        Dim login = NewName("new")
        Dim picture = NewPicture(".png")

        Dim f = OpenUser(0)
        f.txtDisplayName.Text = "New " & login
        f.cboGroup.SelectedValue = groupID
        f.txtMobilePhone.Text = "0555"
        f.txtLoginname.Text = login
        f.txtPassword.Text = "secret" : f.txtCPassword.Text = "secret"
        f.optFemale.Checked = True
        f.chkManager.Checked = True
        ChoosePhoto(f, picture)
        PressOk(f)

        Dim u = AlreNex.modCommon.gLS.GetUser(CInt(f.Tag))
        Assert.AreEqual(AlreNex.modCommon.gLS.Md5AddSecret("secret"), u.Password)
        Assert.AreEqual({groupID.ToString(), "F", "M"}, {u.GroupId.ToString(), u.Gender, u.Role})
        Assert.IsTrue(File.Exists(Path.Combine(ProfilePath, u.Photo)))
        Using mini = Image.FromFile(Path.Combine(ProfilePath, "mini", u.Photo))
            Assert.AreEqual(New Size(50, 30), mini.Size)
        End Using

        ShowView("btnUsers_Click")
        CollectionAssert.IsEmpty(Dialogs.Shown)
        Dim listed = Row(u.UserID)
        Assert.AreEqual("FEMALE_MANAGER", listed.ImageKey)
        CollectionAssert.AreEqual({"New " & login, login, groupName, "0555"}, listed.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text))
        Assert.AreEqual("", Row(noPhone).SubItems(3).Text)
    End Sub

    ''' <summary>
    ''' The password box holds the stored hash (its Tag): left alone it is kept, typed over it is
    ''' hashed. A new photo replaces the old files; removing the photo deletes them.
    ''' </summary>
    <Test>
    Public Sub UserDialogKeepsOrHashesThePasswordAndReplacesThePhoto()
        Dim id = AddUser(AddGroup(NewName("G")), "old")
        Dim oldPhoto = NewName("old") & ".png"
        Directory.CreateDirectory(Path.Combine(ProfilePath, "mini"))
        File.Copy(NewPicture(".png"), Path.Combine(ProfilePath, oldPhoto))
        File.Copy(NewPicture(".png"), Path.Combine(ProfilePath, "mini", oldPhoto))
        AlreNex.modCommon.gLS.UpdatePhoto(id, oldPhoto)
        Dim stored = AlreNex.modCommon.gLS.GetUser(id).Password

        Dim f = OpenUser(id)
        Assert.AreEqual(stored, f.txtPassword.Tag)
        ChoosePhoto(f, NewPicture(".jpg"))
        PressOk(f)
        Dim u = AlreNex.modCommon.gLS.GetUser(id)
        Assert.AreEqual(stored, u.Password)
        Assert.IsFalse(File.Exists(Path.Combine(ProfilePath, oldPhoto)) OrElse File.Exists(Path.Combine(ProfilePath, "mini", oldPhoto)))
        Assert.IsTrue(File.Exists(Path.Combine(ProfilePath, "mini", u.Photo)))

        Dim again = OpenUser(id)
        again.txtPassword.Text = "new" : again.txtCPassword.Text = "new"
        Run(again, "picDeleteUPhoto_Click", Nothing, Nothing)
        PressOk(again)
        Dim changed = AlreNex.modCommon.gLS.GetUser(id)
        Assert.AreEqual(AlreNex.modCommon.gLS.Md5AddSecret("new"), changed.Password)
        Assert.AreEqual("", changed.Photo)
        Assert.IsFalse(File.Exists(Path.Combine(ProfilePath, u.Photo)) OrElse File.Exists(Path.Combine(ProfilePath, "mini", u.Photo)))
    End Sub

    ''' <summary>
    ''' Admin rows keep the ADMIN key: alone, Delete is not offered; among several chosen rows the
    ''' others go and the administrator stays. Its dialog doesn't offer the role.
    ''' </summary>
    <Test>
    Public Sub AdministratorStaysWhenSeveralUsersAreDeleted()
        Dim groupID = AddGroup(NewName("G"))
        Dim adminID = SetUpRun.AddUser(NewName("adm"), "A", groupID)
        Dim u1 = AddUser(groupID), u2 = AddUser(groupID)
        ShowView("btnUsers_Click")
        Assert.AreEqual("ADMIN", Row(adminID).ImageKey)

        SelectOnly(adminID)
        Assert.IsFalse(_main.mnuUserDelete.Enabled)
        SelectOnly(adminID, u1, u2)
        Assert.IsTrue(_main.mnuUserDelete.Enabled)
        Run(_main, "mnuUserDelete_Click", Nothing, Nothing)
        Assert.IsNotNull(Row(adminID))
        Assert.IsNull(Row(u1))
        Assert.IsNull(Row(u2))
        Assert.IsNotNull(AlreNex.modCommon.gLS.GetUser(adminID))
        Assert.IsNull(AlreNex.modCommon.gLS.GetUser(u1))

        Dim f = OpenUser(adminID)
        Assert.IsFalse(f.chkManager.Enabled)
        Assert.AreEqual("Administrator", f.chkManager.Text)
    End Sub

    ''' <summary>
    ''' With as many users listed as MaxUsers allows, New is off and File > New > User opens no
    ''' dialog either; it shows the users view, which deletes several rows at once.
    ''' </summary>
    <Test>
    Public Sub UserLimitHoldsForFileNewUser()
        SetField(_main, "MaxUsers", -1L)
        ShowView("btnUsers_Click")
        Assert.IsTrue(_main.mnuUserNew.Enabled, "no limit in the trial")
        Dim listed = _main.lstView.Items.Count

        SetField(_main, "MaxUsers", CLng(listed))
        ShowView("btnGroups_Click")
        ShowView("mnuFileNewUser_Click")
        Assert.AreEqual("USER", _main.lstView.Tag)
        Assert.IsTrue(_main.lstView.MultiSelect)
        Assert.IsFalse(_main.mnuUserNew.Enabled)
        CollectionAssert.IsEmpty(Dialogs.Shown)

        SetField(_main, "MaxUsers", CLng(listed + 1))
        ShowView("btnGroups_Click")
        ShowView("mnuFileNewUser_Click")
        CollectionAssert.AreEqual({"frmUser"}, Dialogs.Shown)
    End Sub
#End Region
End Class
