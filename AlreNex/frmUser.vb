Imports BELREDOR.OMLSDB.DTO
''' <summary>
''' Creates or edits one user record and its profile photo. Me.Tag holds the user id, where zero
''' means a new user, and LoadData must run before the form is used because it sets PHOTOPATH, fills
''' the group list and, for a nonzero id, loads the stored user. The photo pick and delete handlers
''' only record pending state in control Tags: picbUserPhoto.Tag holds the picked source path,
''' picDeleteUPhoto.Tag holds the delete flag, and lblPhotoCaption.Tag holds the stored file name.
''' btnOk_Click reads those Tags to copy files, remove the old photo and save everything through
''' gLS.
''' </summary>
Public Class frmUser

    Enum IMAGE As Integer
        GROUP = 0
        USER = 1
    End Enum
    ''' <summary>
    ''' Root "Profile" folder under the application directory, set only by CreatePhotoDir; the photo
    ''' handlers and save logic build paths from it, so they depend on LoadData having run.
    ''' </summary>
    Private PHOTOPATH As String

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' bEr accumulates across every check so all empty fields are flagged at once rather than
        ' stopping at the first.
        Dim bEr As Boolean = False
        Dim photoFileName As String = String.Empty
        Dim blPhotoChanged As Boolean = False
        If Trim(txtDisplayName.Text).Length = 0 Then
            errP.SetError(txtDisplayName, "Required!")
            bEr = True
        Else
            errP.SetError(txtDisplayName, "")
        End If
        ' The placeholder entry inserted by LoadData has id 0, so 0 means no group was chosen.
        If CInt(cboGroup.SelectedValue) = 0 Then
            errP.SetError(cboGroup, "Required!")
            bEr = True
        Else
            errP.SetError(cboGroup, "")
        End If
        If Trim(txtLoginname.Text).Length = 0 Then
            errP.SetError(txtLoginname, "Required!")
            bEr = True
        Else
            errP.SetError(txtLoginname, "")
        End If
        If Trim(txtPassword.Text).Length = 0 Then
            errP.SetError(txtPassword, "Required!")
            bEr = True
        Else
            errP.SetError(txtPassword, "")
        End If
        If Trim(txtCPassword.Text).Length = 0 Then
            errP.SetError(txtCPassword, "Required!")
            bEr = True
        Else
            errP.SetError(txtCPassword, "")
        End If
        If Not bEr Then
            ' The match is checked only after all required fields pass.
            If txtPassword.Text <> txtCPassword.Text Then
                MsgBox("Password & Confirm Password are not matching!")
                Exit Sub
            End If
            Try
                Me.Cursor = Cursors.WaitCursor

                Dim sPassword As String
                ' txtPassword.Tag holds the stored hash loaded by LoadData, so unchanged text is
                ' saved as-is rather than hashed a second time; for a new user the Tag is unset,
                ' so any entered text gets hashed.
                If txtPassword.Tag <> txtPassword.Text Then
                    sPassword = gLS.Md5AddSecret(txtPassword.Text)
                Else
                    sPassword = txtPassword.Text
                End If

                Dim objUser As New User
                With objUser
                    .UserID = CType(Me.Tag, Integer)
                    .DisplayName = txtDisplayName.Text
                    .Email = txtEmail.Text
                    .GroupId = CInt(cboGroup.SelectedValue)
                    .GroupName = IIf(.GroupId > 0, cboGroup.Text, "")
                    .LoginName = txtLoginname.Text
                    .Password = sPassword
                    .Gender = IIf(optMale.Checked = True, "M", "F")
                    .MobilePhone = txtMobilePhone.Text
                    ' The checkbox is disabled only for an Administrator loaded in LoadData, so
                    ' that role stays "A"; otherwise checked gives "M" and unchecked gives "U".
                    .Role = IIf(chkManager.Enabled, IIf(chkManager.Checked, "M", "U"), "A")
                End With
                ' For a new user the id returned by AddUser is stored in Me.Tag, so the photo file
                ' name and UpdatePhoto below use the new id.
                If Me.Tag = 0 Then
                    objUser.CreatedDate = Now
                    objUser.LastLoggedIN = Now
                    Me.Tag = gLS.AddUser(objUser)
                Else
                    gLS.UpdateUser(objUser)
                End If

                'Update Photo
                If String.IsNullOrEmpty(CType(picbUserPhoto.Tag, String)) Then
                    ' No new file was picked, so only a pending delete counts as a change; it
                    ' records an empty file name.
                    If Convert.ToBoolean(picDeleteUPhoto.Tag) Then
                        photoFileName = ""
                        blPhotoChanged = True
                    End If

                Else
                    blPhotoChanged = True
                    ' The name joins the id, "U", a 14-digit timestamp and the source extension,
                    ' e.g. user 12 with a .jpg gives "12U" plus the digits plus ".jpg", so each
                    ' save yields a fresh name.
                    photoFileName = CStr(Me.Tag) & "U" & Now.ToString("yyyyMMddHHmmss") & IO.Path.GetExtension(CStr(picbUserPhoto.Tag))
                    IO.File.Copy(CType(picbUserPhoto.Tag, String), IO.Path.Combine(PHOTOPATH, photoFileName))  ' Copy new photo for user
                    ' ImageLocation points at the 50x50 preview in the temp folder; it is kept in
                    ' "mini" under the same name as the full-size copy, and LoadData shows that
                    ' mini file.
                    IO.File.Copy(picbUserPhoto.ImageLocation, IO.Path.Combine(IO.Path.Combine(PHOTOPATH, "mini"), photoFileName))  ' Copy new photo for user
                End If
                'Update Photo in DB
                If blPhotoChanged Then
                    ' lblPhotoCaption.Tag holds the previously stored file name; both its
                    ' full-size and mini copies are removed once the photo changes.
                    If Not String.IsNullOrEmpty(CType(lblPhotoCaption.Tag, String)) Then
                        Dim p As String = IO.Path.Combine(PHOTOPATH, CType(lblPhotoCaption.Tag, String))
                        If IO.File.Exists(p) Then
                            IO.File.Delete(IO.Path.Combine(PHOTOPATH, CType(lblPhotoCaption.Tag, String)))
                        End If
                        p = IO.Path.Combine(IO.Path.Combine(PHOTOPATH, "mini"), CType(lblPhotoCaption.Tag, String))
                        If IO.File.Exists(p) Then
                            IO.File.Delete(p)
                        End If
                    End If

                    ' An empty name here clears the user's photo.
                    gLS.UpdatePhoto(CLng(Me.Tag), photoFileName)
                End If
                Me.Cursor = Cursors.Default
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            Catch ex As Exception
                ' The success path's cursor reset was skipped, so it is restored here; the form
                ' stays open so the user can retry.
                Me.Cursor = Cursors.Default
                If ex.InnerException Is Nothing Then
                    MsgBox(ex.Message)
                Else
                    MsgBox(ex.Message & "-" & ex.InnerException.Message)
                End If
            End Try
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Me.Tag must already hold the user id (0 for new) before this call; it throws if a nonzero id
    ''' finds no user.
    ''' </summary>
    Public Sub LoadData()
        ' Check if directory for avatar photos is existed.
        CreatePhotoDir()

        Dim aoGroups() As Group = gLS.GetGroupList
        Dim lsoGroups As New List(Of Group)(aoGroups)
        ' The placeholder sits at index 0 with id 0, the value btnOk_Click rejects as missing.
        lsoGroups.Insert(0, New Group With {.GroupID = 0, .GroupName = "-- Select One --"})

        cboGroup.DisplayMember = "GroupName"
        cboGroup.ValueMember = "GroupId"
        cboGroup.DataSource = lsoGroups
        cboGroup.SelectedIndex = 0

        UserTabControl.SelectedIndex = 0
        txtDisplayName.Select()

        If Me.Tag <> 0 Then
            'Get User Info
            Dim oUser As User = gLS.GetUser(Me.Tag)
            If oUser Is Nothing Then
                Throw New Exception("Load User Failed!")
            End If

            With oUser
                txtDisplayName.Text = .DisplayName
                txtEmail.Text = .Email
                cboGroup.SelectedValue = .GroupId
                ' A stored GroupId that matches no list item leaves the selection Nothing, so it
                ' falls back to the placeholder.
                If cboGroup.SelectedValue Is Nothing Then
                    cboGroup.SelectedValue = 0
                End If
                txtLoginname.Text = .LoginName

                ' The stored hash fills both boxes so the confirm check passes, and the Tag copy
                ' lets btnOk_Click detect an unchanged password.
                txtPassword.Text = .Password
                txtCPassword.Text = .Password
                txtPassword.Tag = .Password
                txtMobilePhone.Text = .MobilePhone

                If .Gender = "M" Then
                    optMale.Checked = True
                Else
                    optFemale.Checked = True
                End If

                ' Load user photo 
                If Not String.IsNullOrEmpty(.Photo) Then
                    picbUserPhoto.ImageLocation = IO.Path.Combine(IO.Path.Combine(PHOTOPATH, "mini"), .Photo)
                    lblPhotoCaption.Tag = .Photo
                    lblPhotoCaption.Visible = False
                    picDeleteUPhoto.Visible = True
                End If

                Select Case .Role
                    Case "A"
                        chkManager.Text = "Administrator"
                        chkManager.Checked = True
                        ' Locking the checkbox is what makes btnOk_Click keep the "A" role.
                        chkManager.Enabled = False
                    Case "M"
                        chkManager.Text = "Manager"
                        chkManager.Checked = True
                    Case Else
                        chkManager.Checked = False
                End Select

            End With
        End If
    End Sub

    Private Sub picbUserPhoto_Click(sender As Object, e As EventArgs) Handles picbUserPhoto.Click, lblPhotoCaption.Click
        Dim f As New OpenFileDialog()

        f.Filter = "All Files|*.*|Bitmaps|*.bmp|GIFs|*.gif|JPEGs|*.jpg"
        ' FilterIndex is 1-based, so 4 selects the JPEGs filter.
        f.FilterIndex = 4
        If f.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim rzImage As New SX_ResizeImage.SX_ResizeImage
            Dim sImagePath As String = f.FileName
            ' The preview goes into the temp folder under the source's file name; CreatePhotoDir
            ' empties that folder on each LoadData.
            Dim sImagePath_Resize As String = IO.Path.Combine(IO.Path.Combine(PHOTOPATH, "temp"), IO.Path.GetFileName(sImagePath))
            rzImage.Resize_Image(sImagePath, sImagePath_Resize, 50, 50)
            picbUserPhoto.ImageLocation = sImagePath_Resize
            picbUserPhoto.SizeMode = PictureBoxSizeMode.CenterImage

            ' The original path is kept so btnOk_Click can copy the full-size file.
            picbUserPhoto.Tag = sImagePath
            lblPhotoCaption.Visible = False
            picDeleteUPhoto.Visible = True
            ' A new pick cancels any pending delete.
            picDeleteUPhoto.Tag = False

        End If
        f.Dispose()
    End Sub

    Private Sub picDeleteUPhoto_Click(sender As Object, e As EventArgs) Handles picDeleteUPhoto.Click
        ' Only pending state changes here; stored files are removed when OK is pressed.
        picbUserPhoto.ImageLocation = ""
        picbUserPhoto.Tag = ""
        lblPhotoCaption.Visible = True
        picDeleteUPhoto.Visible = False
        picDeleteUPhoto.Tag = True
    End Sub

    ''' <summary>
    ''' Makes sure "Profile" and "mini" exist and recreates "temp" empty, deleting any previous
    ''' previews recursively.
    ''' </summary>
    Private Sub CreatePhotoDir()
        PHOTOPATH = IO.Path.Combine(My.Application.Info.DirectoryPath, "Profile")


        If Not IO.Directory.Exists(PHOTOPATH) Then
            IO.Directory.CreateDirectory(PHOTOPATH)
        End If
        If Not IO.Directory.Exists(IO.Path.Combine(PHOTOPATH, "mini")) Then
            IO.Directory.CreateDirectory(IO.Path.Combine(PHOTOPATH, "mini"))
        End If
        If IO.Directory.Exists(IO.Path.Combine(PHOTOPATH, "temp")) Then
            IO.Directory.Delete(IO.Path.Combine(PHOTOPATH, "temp"), True)
        End If
        If Not IO.Directory.Exists(IO.Path.Combine(PHOTOPATH, "temp")) Then
            IO.Directory.CreateDirectory(IO.Path.Combine(PHOTOPATH, "temp"))
        End If

    End Sub
End Class
