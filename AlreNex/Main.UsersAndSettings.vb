' Runs the users view and the settings panel of the main window. Both views share lstView, and its
' Tag holds the name of the current view ("USER" or "LS"). User rows come from gLS and get an
' image key built from gender and role; the modal user dialog edits a row, and its fields are
' copied straight back into that row without a reload. Settings are read from ConfigOpt and the
' registry, with secret values passed through modSettingEnc. SaveSettings checks the form, writes
' every value back and calls ConfigOpt.Store. ResetNewMenu must run after any change to the row
' count, because it limits adding users to MaxUsers.
Imports System.Security.Cryptography
Imports System.Collections.Generic
Imports System.IO
Imports BELREDOR.OMLSDB.DTO
Imports OM.OMLSDB.Common
Imports OM.WSHosting.WCFHost
Imports System.Collections.Concurrent
Imports OM.WSHosting.Common
Imports OM.WSHosting.SignalRHost
Imports OM.WSHosting.Plugin

Partial Public Class Main
    Inherits System.Windows.Forms.Form

#Region "LS"

#Region "User"

    ''' <summary>
    ''' Rebuilds the users view from scratch. Edit and Delete start disabled because the rebuilt
    ''' list has no selection, while New starts enabled until ResetNewMenu checks the user limit.
    ''' </summary>
    Private Sub LoadUsers()
        Try
            Cursor.Current = Cursors.WaitCursor
            mnuUserNew.Enabled = True
            mnuUserEdit.Enabled = False
            mnuUserDelete.Enabled = False

            ResetTBButtons()

            lstView.Items.Clear()
            lstView.Columns.Clear()
            lstView.Sorting = SortOrder.None
            ' mnuFileNewUser_Click checks this tag so it does not reload a users view that is
            ' already showing.
            lstView.Tag = "USER"
            lstView.ContextMenuStrip = cmsUser

            lstView.Columns.Add("Display Name", 200, HorizontalAlignment.Left)
            lstView.Columns.Add("Login Name", 180, HorizontalAlignment.Left)
            lstView.Columns.Add("Group", 130, HorizontalAlignment.Left)
            lstView.Columns.Add("Phone", 130, HorizontalAlignment.Left)


            Dim users = gLS.GetUserList()
            ' Only users with no cluster link server ID, or with ID 0, are listed; a user with
            ' ClusterLinkserverID 5 is left out. ResetNewMenu counts rows, so only listed users
            ' count toward MaxUsers.
            For Each u As BELREDOR.OMLSDB.DTO.User In users.Where(Function(a) Not a.ClusterLinkserverID.HasValue OrElse a.ClusterLinkserverID = 0)
                ' The row's Tag holds the UserID. Edit hands it to the dialog through frmUser.Tag,
                ' and Delete collects it for gLS.DeleteUser.
                With lstView.Items.Add(u.DisplayName, GetGenderKey(u.Gender, u.Role))
                    .Tag = u.UserID
                    .SubItems.Add(u.LoginName)
                    .SubItems.Add(u.GroupName)
                    .SubItems.Add(u.MobilePhone)
                End With
            Next

            ' This runs after the rows are added because ResetNewMenu reads Items.Count; it may
            ' disable the New menu that was enabled above.
            ResetNewMenu()
            dispCount()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ' Placed after the Try block, so the cursor is restored after an error too.
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Gender "F" gives FEMALE and any other value gives MALE. Role "A" replaces this with ADMIN,
    ''' so "F","A" gives "ADMIN". Role "M" adds a suffix, so "F","M" gives "FEMALE_MANAGER". Other
    ''' roles keep the plain key. These strings are image keys, and Delete looks for "ADMIN" to
    ''' protect rows.
    ''' </summary>
    Private Function GetGenderKey(ByVal gender As String, ByVal role As String) As String
        Dim Ret As String = IIf(gender = "F", "FEMALE", "MALE")

        Select Case role
            Case "A"
                Ret = "ADMIN"
            Case "M"
                Ret = String.Format("{0}_MANAGER", Ret)
        End Select

        Return Ret
    End Function
    Private Sub mnuUserNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUserNew.Click
        ' File > New > User and Ctrl+N call this directly: the user limit (ResetNewMenu) holds there too.
        If Not mnuUserNew.Enabled Then Exit Sub
        Dim frmUser As New frmUser
        With frmUser
            Try
                Cursor = Cursors.WaitCursor
                ' Tag 0 tells LoadData this is a new user. After OK, the new row takes its Tag
                ' from frmUser.Tag, so whatever value the dialog leaves there becomes the ID that
                ' Edit and Delete use.
                .Tag = 0
                .Text = "Add New User"
                .LoadData()
                If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    ' The role passed here is only "M" or "U", so a newly added row never gets the
                    ' ADMIN image.
                    With lstView.Items.Add(.txtDisplayName.Text, GetGenderKey(IIf(.optMale.Checked, "M", "F"), IIf(.chkManager.Checked, "M", "U")))
                        .Tag = frmUser.Tag
                        .SubItems.Add(frmUser.txtLoginname.Text)
                        ' The group column stays blank unless the combo's SelectedValue is above
                        ' 0.
                        .SubItems.Add(IIf(frmUser.cboGroup.SelectedValue > 0, frmUser.cboGroup.Text, ""))
                        .SubItems.Add(frmUser.txtMobilePhone.Text)
                    End With

                    ResetNewMenu()
                    dispCount()
                End If
            Catch ex As Exception
                MsgBox(ex.Message)
            Finally

            End Try
            Cursor = Cursors.Default
        End With
    End Sub
    Private Sub mnuUserEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUserEdit.Click
        Dim frmUser As New frmUser
        With frmUser
            Try
                Cursor = Cursors.WaitCursor
                ' Only the first selected row is edited, even though the users view allows more
                ' than one selection.
                .Tag = lstView.SelectedItems(0).Tag
                .Text = "Edit User"
                .LoadData()
                If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    With lstView.SelectedItems(0)
                        .Text = frmUser.txtDisplayName.Text
                        ' A disabled manager checkbox passes role "A", which gives "ADMIN"; for
                        ' example, a female user with chkManager disabled gets "ADMIN". Otherwise
                        ' the checkbox picks manager or plain user.
                        .ImageKey = GetGenderKey(IIf(frmUser.optMale.Checked, "M", "F"), IIf(frmUser.chkManager.Enabled, IIf(frmUser.chkManager.Checked, "M", "U"), "A"))
                        .SubItems(1).Text = frmUser.txtLoginname.Text
                        .SubItems(2).Text = IIf(frmUser.cboGroup.SelectedValue > 0, frmUser.cboGroup.Text, "")
                        .SubItems(3).Text = frmUser.txtMobilePhone.Text
                    End With

                End If
            Catch ex As Exception
                MsgBox(ex.Message)
            Finally

            End Try
            Cursor = Cursors.Default
        End With
    End Sub
    Private Sub mnuUserDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUserDelete.Click
        If lstView.Items.Count = 0 OrElse lstView.SelectedItems.Count = 0 Then Exit Sub

        Try
            If MsgBox("Are you sure to delete this item(s) ?", MsgBoxStyle.YesNo, "Delete") = MsgBoxResult.Yes Then

                'delete from database
                Dim ids As New List(Of Integer)

                For Each i As ListViewItem In lstView.SelectedItems
                    ' Rows with the ADMIN image are skipped, so they are neither removed from the
                    ' view nor sent for deletion.
                    If Not i.ImageKey.Equals("ADMIN") Then
                        ids.Add(CInt(i.Tag))
                        i.Remove()
                    End If
                Next

                ' If every selected row is an admin, the list is empty and the database is not
                ' called.
                If ids.Count > 0 Then
                    gLS.DeleteUser(ids)
                End If

                'reset new menu
                ResetNewMenu()

                dispCount()
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Shows the users view; MultiSelect is turned on so Delete can act on several rows at once.
    ''' </summary>
    Private Sub btnUsers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUsers.Click
        resetButtons()
        Me.lblBtnUsers.BorderStyle = BorderStyle.FixedSingle

        lstView.MultiSelect = True
        If Not lstView.Visible Then lstView.Visible = True

        LoadUsers()
    End Sub
    Private Sub mnuFileNewUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileNewUser.Click
        resetButtons()
        Me.lblBtnUsers.BorderStyle = BorderStyle.FixedSingle
        ' The users view deletes several rows at once, as btnUsers_Click sets it.
        lstView.MultiSelect = True
        If Not lstView.Visible Then lstView.Visible = True
        If lstView.Tag <> "USER" Then
            LoadUsers()
        End If

        ' Called with Nothing arguments. Its Enabled guard sees the user limit that ResetNewMenu
        ' has just applied through LoadUsers, or the earlier state when the view was not reloaded.
        mnuUserNew_Click(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' A MaxUsers of -1 means no limit, and the menu is left as it is. With MaxUsers 10, ten rows
    ''' disable New and nine rows enable it.
    ''' </summary>
    Private Sub ResetNewMenu()
        If MaxUsers = -1 Then Exit Sub

        'reset new menu
        If lstView.Items.Count >= MaxUsers Then
            mnuUserNew.Enabled = False
        Else
            mnuUserNew.Enabled = True
        End If
    End Sub
#End Region

#Region "Settings"

    ''' <summary>
    ''' Opens the client settings dialog modally and ignores its result; any load error is shown in
    ''' a message box.
    ''' </summary>
    Private Sub btnClientSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClientSettings.Click
        Dim frmClientSettings As New frmClientSettings
        With frmClientSettings
            Try
                Cursor = Cursors.WaitCursor
                .Text = "Client Settings"
                .LoadData()
                .ShowDialog(Me)
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

            Cursor = Cursors.Default
        End With
    End Sub

#End Region

    ''' <summary>
    ''' Adds one line to cs.log. mutexFile serializes writers so their lines do not interleave.
    ''' Errors are swallowed after closing the writer, and the mutex is released in Finally.
    ''' </summary>
    Sub AppendFile(ByVal s As String)
        ' CurDir is read on each call, so the log follows the process's current directory at that
        ' moment.
        Dim s_file As String = CurDir() & "\cs.log"
        Dim FStream As System.IO.FileStream
        Dim Tw As StreamWriter = Nothing

        Try
            mutexFile.WaitOne()
            FStream = New System.IO.FileStream(s_file, IO.FileMode.Append, IO.FileAccess.Write)
            Tw = New StreamWriter(FStream)

            'go to the end
            Tw.BaseStream.Seek(0, SeekOrigin.End)
            ' Now and the product name are joined with no separator, then a colon and the message.
            Tw.WriteLine(Now & My.Application.Info.ProductName & ":" & s)
            Tw.Close()
        Catch ex As Exception
            If Tw IsNot Nothing Then
                Tw.Close()
            End If
        Finally
            mutexFile.ReleaseMutex()
        End Try
    End Sub

    ''' <summary>
    ''' Fills the settings panel from saved values. Secrets go through modSettingEnc.DecryptStr with
    ''' the same key argument that SaveSettings passes to EncryptStr.
    ''' </summary>
    Private Sub LoadLS()
        If Not Me.pnlLS.Visible Then Me.pnlLS.Visible = True

        lstView.Tag = "LS"
        'load MTN
        Dim reg As Microsoft.Win32.RegistryKey
        ' Opened for writing. A missing key leaves the registration field blank.
        reg = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Microsoft\Mtqsn", True)
        If reg IsNot Nothing Then
            Me.txtLSRegID.Text = modSettingEnc.DecryptStr(reg.GetValue("MTN", String.Empty), "OM")
            reg.Close()
        Else
            Me.txtLSRegID.Text = ""
        End If

        'load company name
        Me.txtCompanyName.Text = modSettingEnc.DecryptStr(ConfigOpt.GetOption("CompanyName", ""), "OM")

        'load OnlineMessenger Registration ID
        txtOMRegID.Text = modSettingEnc.DecryptStr(ConfigOpt.GetOption("OMRegID", ""), "OM")

        'load log
        chkLog.Checked = ConfigOpt.GetOption("ChatLog", "false")
        txtLogPath.Text = ConfigOpt.GetOption("ChatLogPath", "")

        'Chat Publisher Load configuration
        Dim isCS As String = ConfigOpt.GetOption("CS", "")
        ' Only the exact value "Y" counts as connected; an empty or any other value leaves it off.
        If isCS = "Y" Then
            chkCSConnect.Checked = True
        Else
            chkCSConnect.Checked = False
        End If

        ' Called directly because setting Checked to its current value does not raise
        ' CheckedChanged, which would leave the chat server fields out of sync.
        EnableChatServer()

        Me.txtChatServer.Text = ConfigOpt.GetOption("CSServer", "")
        Me.txtAccessKey.Text = modSettingEnc.DecryptStr(ConfigOpt.GetOption("Access", ""), "OM")

        'AD info
        Dim ldapDomain As String = ConfigOpt.GetOption("LDAPHOSTNAME", "")
        chkADAuthentication.Checked = False
        txtLDAPHostName.Text = String.Empty

        ' There is no separate on/off flag for AD authentication; a non-empty LDAPHOSTNAME is what
        ' turns it on.
        If Not String.IsNullOrEmpty(ldapDomain) Then
            chkADAuthentication.Checked = True
            txtLDAPHostName.Text = ldapDomain
        End If

        ' EncType "" means encryption is off, "S" means the system key, and any other value means
        ' a custom key, decrypted from EncText.
        Dim opt = ConfigOpt.GetOption("EncType", "")
        If opt = "" Then
            chkEncryption.Checked = False
            Me.gbEncrypt.Enabled = False
            txtCustomKey.Text = ""
            optSystemKey.Checked = True
            optCustomKey.Checked = False
        Else
            chkEncryption.Checked = True
            Me.gbEncrypt.Enabled = True
            If opt = "S" Then
                optSystemKey.Checked = True
                txtCustomKey.Text = ""
                txtCustomKey.Enabled = False
            Else
                optCustomKey.Checked = True

                txtCustomKey.Text = modSettingEnc.DecryptStr(ConfigOpt.GetOption("EncText", ""), "OM")
                txtCustomKey.Enabled = True
            End If
        End If

        'proxy
        opt = ConfigOpt.GetOption("Proxy", "")
        If opt = "" Then
            chkProxy.Checked = False
            Me.gbProxy.Enabled = False
        Else
            chkProxy.Checked = True
            Me.gbProxy.Enabled = True
        End If
        ' The details are loaded while the proxy is off too, as SaveSettings keeps them then.
        Me.txtProxyServer.Text = ConfigOpt.GetOption("ProxyServer", "")
        ' Val reads the leading number, so "abc" or "0" gives 0, and the next line changes that to
        ' the default 1180.
        txtProxyPort.Text = Val(ConfigOpt.GetOption("ProxyPort", "1180"))
        If Val(txtProxyPort.Text) = 0 Then txtProxyPort.Text = 1180
        Me.txtProxyUser.Text = ConfigOpt.GetOption("ProxyUser", "")
        Me.txtProxyPassword.Text = modSettingEnc.DecryptStr(ConfigOpt.GetOption("ProxyPw", ""), "OM")

        SetDBCaption()

        txtCompanyName.Focus()
        dispCount()
    End Sub

    ''' <summary>
    ''' Any DatabaseType other than "D" (including the "D" default) is shown as the server edition.
    ''' The switch link is moved so it sits right after the label at its current width.
    ''' </summary>
    Private Sub SetDBCaption()
        Dim dbType = ConfigOpt.GetOption("DatabaseType", "D")
        Dim s = "Current Database: "
        If dbType = "D" Then
            s &= "Microsoft SQL Compact Edition"
        Else
            s &= "Microsoft SQL Server"
        End If

        lblDatabase.Text = s
        lnkSwitchDatabase.Left = lblDatabase.Left + lblDatabase.Width
    End Sub

    ''' <summary>
    ''' Returns True only after every value is written and stored. Each failed check shows a
    ''' message, focuses the field and exits, which returns the Boolean default False. Most checks
    ''' run before any write; LDAPHOSTNAME is set before the license check.
    ''' </summary>
    Private Function SaveSettings() As Boolean
        Try
            Dim isManager = True
            ' A company name is needed as soon as either registration ID is filled in.
            If (Trim(txtLSRegID.Text).Length > 0 Or Trim(txtOMRegID.Text).Length > 0) _
            AndAlso Trim(txtCompanyName.Text).Length = 0 Then
                MsgBox("Company Name is required!")
                txtCompanyName.Focus()
                Exit Function
            End If

            If chkLog.Checked AndAlso Not Directory.Exists(txtLogPath.Text) Then
                MsgBox("Please provide a valid Path")
                txtLogPath.Focus()
                Exit Function
            End If

            If chkEncryption.Checked And optCustomKey.Checked And Trim(txtCustomKey.Text).Length = 0 Then
                MsgBox("Custom Key is required!")
                txtCustomKey.Focus()
                Exit Function
            End If

            If chkCSConnect.Checked Then
                If Trim(txtChatServer.Text).Length = 0 Then
                    MsgBox("Server is required!")
                    txtChatServer.Focus()
                    Exit Function
                End If
                If Trim(txtAccessKey.Text).Length = 0 Then
                    MsgBox("Access Key is required!")
                    txtAccessKey.Focus()
                    Exit Function
                End If
            End If

            'Update AD information
            Dim adDomain As String = String.Empty
            ' The LDAP host is kept only when AD authentication is checked; otherwise an empty
            ' value is saved, which LoadLS reads as off.
            If chkADAuthentication.Checked AndAlso Not String.IsNullOrEmpty(txtLDAPHostName.Text) Then
                adDomain = txtLDAPHostName.Text.Trim()
            End If
            ConfigOpt.SetOption("LDAPHOSTNAME", adDomain)

            ' If the license check fails, saving stops with False. When isManager is False it
            ' stops silently; otherwise it asks for whichever registration ID is empty, and it
            ' still stops when both are filled.
            If Not CheckVersionLicense(isManager) Then
                If Not isManager Then Exit Function

                If Trim(txtLSRegID.Text).Length = 0 Then
                    MsgBox("VeldaLor Server Registration ID is required!")
                    txtLSRegID.Focus()
                    Exit Function
                End If

                If Trim(txtOMRegID.Text).Length = 0 Then
                    MsgBox("VeldaLor Registration ID is required!")
                    txtOMRegID.Focus()
                    Exit Function
                End If

                Exit Function
            End If

            ' A server registration ID is accepted only together with an VeldaLor registration
            ' ID.
            If Trim(txtLSRegID.Text).Length > 0 AndAlso Trim(txtOMRegID.Text).Length = 0 Then
                MsgBox("VeldaLor Registration ID is required!")
                txtOMRegID.Focus()
                Exit Function
            End If

            'save mtn
            Dim t As Microsoft.Win32.RegistryKey
            ' CreateSubKey opens the key or creates it, and the value is written even when the ID
            ' is empty.
            t = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\Microsoft\Mtqsn")
            t.SetValue("MTN", modSettingEnc.EncryptStr(txtLSRegID.Text, "OM"))
            t.Close()

            'save company name
            ConfigOpt.SetOption("CompanyName", modSettingEnc.EncryptStr(txtCompanyName.Text, "OM"))

            'save veldalor registration id
            ConfigOpt.SetOption("OMRegID", modSettingEnc.EncryptStr(txtOMRegID.Text, "OM"))

            'save log
            ConfigOpt.SetOption("ChatLog", chkLog.Checked)
            ConfigOpt.SetOption("ChatLogPath", txtLogPath.Text)

            'chat server
            If chkCSConnect.Checked Then
                ConfigOpt.SetOption("CS", "Y")
            Else
                ConfigOpt.SetOption("CS", "")
            End If
            ConfigOpt.SetOption("CSServer", txtChatServer.Text.Trim)
            ' The server and access key are saved even when the connection is off, so LoadLS shows
            ' them again later.
            ConfigOpt.SetOption("Access", modSettingEnc.EncryptStr(Trim(txtAccessKey.Text), "OM"))


            'save enc
            If chkEncryption.Checked Then
                If optSystemKey.Checked Then
                    ' Choosing the system key clears EncText. Turning encryption off leaves
                    ' EncText as it was.
                    ConfigOpt.SetOption("EncType", "S")
                    ConfigOpt.SetOption("EncText", "")
                Else
                    ConfigOpt.SetOption("EncType", "C")
                    ConfigOpt.SetOption("EncText", modSettingEnc.EncryptStr(Trim(txtCustomKey.Text), "OM"))
                End If
            Else
                ConfigOpt.SetOption("EncType", "")
            End If

            'proxy
            If chkProxy.Checked Then
                ConfigOpt.SetOption("Proxy", "Y")
            Else
                ConfigOpt.SetOption("Proxy", "")
            End If

            ConfigOpt.SetOption("ProxyServer", Trim(txtProxyServer.Text))
            ConfigOpt.SetOption("ProxyPort", Val(txtProxyPort.Text))
            ConfigOpt.SetOption("ProxyUser", Trim(txtProxyUser.Text))
            ConfigOpt.SetOption("ProxyPw", modSettingEnc.EncryptStr(txtProxyPassword.Text.Trim(), "OM"))

            'store all values
            ConfigOpt.Store()

            ' These run only after a successful Store, so they see the newly saved options.
            ResetTBButtons()
            GetMaxUsers()

            Return True
        Catch ex As Exception
            ' An exception shows a critical message and returns False, so neither caller restarts
            ' the service or shows the restart notice.
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Function

    ''' <summary>
    ''' Restarts the service only when the save fully succeeded.
    ''' </summary>
    Private Sub btnLSSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLSSave.Click
        If SaveSettings() Then
            RestartLSservice()
            ' The restart reloads the service list behind this view; Reset and Refresh go by the
            ' Tag, so it names this view again.
            lstView.Tag = "LS"
        End If
    End Sub
    ''' <summary>
    ''' Saves without restarting and only tells the user a restart is needed.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        If SaveSettings() Then
            MsgBox(RestartLinkServerMsg, MsgBoxStyle.Information, "VeldaLor Server Promanager")
        End If
    End Sub

    Private Sub chkProxy_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkProxy.CheckedChanged
        gbProxy.Enabled = chkProxy.Checked
    End Sub
    Private Sub chkEncryption_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEncryption.CheckedChanged
        gbEncrypt.Enabled = chkEncryption.Checked
    End Sub
    Private Sub optCustomKey_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCustomKey.CheckedChanged
        txtCustomKey.Enabled = optCustomKey.Checked
    End Sub
    Private Sub chkLog_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLog.CheckedChanged
        txtLogPath.Enabled = chkLog.Checked
        btnLogBrowse.Enabled = chkLog.Checked
    End Sub

    ''' <summary>
    ''' Reset discards unsaved edits by reloading the view through the toolbar refresh handler.
    ''' </summary>
    Private Sub btnLSReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLSReset.Click
        tsbRefresh_Click(Nothing, Nothing)
    End Sub

#End Region

    Private Sub chkCSConnect_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCSConnect.CheckedChanged
        EnableChatServer()
    End Sub

    ''' <summary>
    ''' Turning the chat server off also disables the proxy checkbox, but gbProxy keeps whatever
    ''' state chkProxy gave it.
    ''' </summary>
    Private Sub EnableChatServer()
        Dim isEnable = chkCSConnect.Checked
        txtChatServer.Enabled = isEnable
        txtAccessKey.Enabled = isEnable
        chkProxy.Enabled = isEnable
    End Sub

    Private Sub btnPlugin_Click(sender As System.Object, e As System.EventArgs) Handles btnPlugin.Click
        txtPluginPortNo.Text = ""

        Dim n As Integer = 0
        ' The default port is 14220. A value that does not parse leaves n at 0, so the box stays
        ' blank and the save button keeps its current state.
        Integer.TryParse(ConfigOpt.GetOption("PLUGINPORTNO", "14220"), n)
        If n > 0 Then
            ' A valid port is shown and its save button is disabled, so saving is not offered
            ' right after loading.
            txtPluginPortNo.Text = n
            btnSavePluginSettings.Enabled = False
        End If

        'load plugin
        resetButtons()
        Me.lblBtnPlugin.BorderStyle = BorderStyle.FixedSingle
        If Not pnlPlugin.Visible Then pnlPlugin.Visible = True
        ResizePluginCtrl()
        LoadPlugin()
    End Sub

    Private Sub ResizePluginCtrl()
        ' Keeps the plugin list 50 pixels narrower than its panel. It is called each time the
        ' plugin view is opened, so the list follows the panel's current width.
        lstvPlugin.Width = Me.pnlPlugin.Width - 50
    End Sub

End Class
