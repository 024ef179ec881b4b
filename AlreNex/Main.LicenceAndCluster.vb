' Runs the main form's licence check, plugin port settings, menu shortcuts and the cluster server
' list. CheckVersionLicense chooses between a 30-day trial and a registration key checked by
' LSProKeyValidation, then may check a second key with KeyValidation; the outcome drives the
' status strip. The trial is tracked as install and last-run timestamps kept in the registry in
' the text form built by Encode and read back by Decode. The cluster section rebuilds
' lstvClusterLinkserver from gLS lists, with the New, Edit and Delete menus gated on an
' identification name stored in ConfigOpt. LoadIdentificationName runs before the list is built
' because it seeds and saves a default name that the gating reads.
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.ServiceProcess
Imports System.Net
Imports System.Resources
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports System.Net.Sockets
Imports System.Security
Imports System.Security.Cryptography
Imports BELREDOR.OMLSDB
Imports OM.OMLSDB.Models

Partial Public Class Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when the trial is still running or the registration key validates, and, if an
    ''' VeldaLor key was entered, that key also validates. OMKeyValid is set False only when that
    ''' second key is present and fails.
    ''' </summary>
    Private Function CheckVersionLicense(Optional ByRef OMKeyValid As Boolean = True) As Boolean
        ' The outer Catch swallows errors and falls off the end, so the function then returns
        ' whatever this variable holds; starting False makes an early failure report unlicensed.
        CheckVersionLicense = False

        Dim oKV As New KeyValidation()
        Dim oLS As New LSProKeyValidation()

        Dim sInstallDate As String = ""
        Dim sValideDt As String = ""
        ' Key text typed on the form takes priority; the registry and config fallbacks below are
        ' read only when these boxes are empty.
        Dim sLSD As String = txtLSRegID.Text
        Dim sOMD As String = txtOMRegID.Text
        Dim bExpired As Boolean
        Dim bInitTime As Boolean
        Dim iDays As Integer

        Dim companyName As String = txtCompanyName.Text
        Dim regKey As RegistryKey
        Try
            ' The status is cleared first so a message from an earlier check does not survive a
            ' branch that sets none.
            SetLSLicenseKeyStatus(Me, String.Empty)
            If companyName = "" Then
                companyName = DecryptStr(ConfigOpt.GetOption("CompanyName", ""), "OM")
            End If
            If sLSD = "" Then
                ' The stored key lives encrypted in value MTN of this subkey and is decrypted with
                ' the same "OM" key used for the company name.
                regKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Mtqsn", True)
                If Not regKey Is Nothing Then
                    sLSD = DecryptStr(regKey.GetValue("MTN", ""), "OM")
                End If
            End If

            regKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Rczse", True)
            If Not regKey Is Nothing Then
                ' ZCS holds the Encode form of the install time; an empty value marks a first run
                ' below.
                sInstallDate = regKey.GetValue("ZCS", "")
            End If

            regKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\MEBUD", True)
            If Not regKey Is Nothing Then
                ' DUB holds the Encode form of the last run time, rewritten on each non-expired
                ' trial run.
                sValideDt = regKey.GetValue("DUB", "")
            End If

            If Not regKey Is Nothing Then
                regKey.Close()
            End If
            ' The trial path is taken when either the key or the company name is missing, even if
            ' the other is present.
            If sLSD = "" Or companyName = "" Then
                'test version
                bInitTime = True
                If Len(sInstallDate) = 0 Then
                    'First time
                    regKey = Registry.LocalMachine.CreateSubKey("Software\Microsoft\Rczse")
                    regKey.SetValue("ZCS", Encode(Now))

                    regKey = Registry.LocalMachine.CreateSubKey("Software\Microsoft\MEBUD")
                    regKey.SetValue("DUB", Encode(Now()))
                    sInstallDate = Now()
                    sValideDt = Now()
                Else
                    If sValideDt = Nothing Or Len(sInstallDate) = 0 Then
                        bExpired = True
                    Else
                        ' Decode returns a Date, which is stored back into these strings by
                        ' implicit conversion so IsDate and CDate can check them next.
                        sInstallDate = Decode(sInstallDate)
                        sValideDt = Decode(sValideDt)
                        If IsDate(sValideDt) = False Or IsDate(sInstallDate) = False Then
                            bExpired = True
                        Else
                            ' A last run time earlier than the install time, or later than the
                            ' current time, marks the trial expired.
                            If CDate(sValideDt) < CDate(sInstallDate) Then
                                bExpired = True
                            End If
                            If sValideDt > Now() Then
                                bExpired = True
                            End If
                        End If
                    End If
                End If

                If Not bExpired Then
                    ' Rewriting DUB on every non-expired run moves the last run baseline forward
                    ' for the next check.
                    regKey = Registry.LocalMachine.CreateSubKey("Software\Microsoft\MEBUD")
                    regKey.SetValue("DUB", Encode(Now()))

                    ' The remaining days count calendar-day boundaries from now to install plus
                    ' 30. For example, an install ten days ago gives 20; an install 30 or more
                    ' days ago gives 0 or less and expires the trial.
                    iDays = DateDiff("d", Now, DateAdd(DateInterval.Day, 30, CDate(sInstallDate)))
                    If Val(iDays) <= 0 Then
                        bExpired = True
                    End If
                End If
                If bExpired Then
                    SetLSLicenseKeyStatus(Me, "LinkServerPro Expired!")
                ElseIf bInitTime Then
                    SetLSLicenseKeyStatus(Me, "Trial Version, " & iDays & " Days Remaining.")
                    MaxUsers = -1
                    CheckVersionLicense = True
                Else
                    SetLSLicenseKeyStatus(Me, "Invalid.")
                End If
            Else
                Try
                    ' The validator may throw; its message becomes the status and the result stays
                    ' False.
                    If oLS.IsRegistrationValid(companyName, sLSD) Then
                        ToolStripLSProStatus.Visible = False
                        ToolStripSeparator3.Visible = False
                        CheckVersionLicense = True
                    Else
                        SetLSLicenseKeyStatus(Me, "Invalid VeldaLor Server Registration Key!")
                    End If
                Catch ex As Exception
                    SetLSLicenseKeyStatus(Me, ex.Message)
                End Try
            End If
            If CheckVersionLicense Then
                ' The second key is checked only after the first check passed. An empty VeldaLor
                ' key leaves the result unchanged.
                If Not String.IsNullOrEmpty(sOMD) Then
                    If oKV.IsRegistrationValid(companyName, sOMD) Then
                        CheckVersionLicense = True
                    Else
                        CheckVersionLicense = False
                        OMKeyValid = False
                        SetLSLicenseKeyStatus(Me, "Invalid VeldaLor Registration Key!")
                    End If
                End If
            End If
            ' Any failed outcome makes the licence status item visible again, reversing the hide
            ' done on success.
            If Not CheckVersionLicense Then
                ToolStripLSProStatus.Visible = True
                ToolStripSeparator1.Visible = True
            End If
            Return CheckVersionLicense
        Catch e As Exception

        End Try
    End Function


    ''' <summary>
    ''' Builds "&lt;days since a fixed reference date&gt;Z&lt;HHmmss&gt;". For example, a time 100
    ''' days after the reference at 14:05:09 gives "100Z140509", and earlier dates give a negative
    ''' day count. On error it logs and returns Nothing.
    ''' </summary>
    Private Function Encode(ByVal pDate As Date) As String
        Try
            Dim iDay As Integer
            iDay = DateDiff("d", CDate("Dec/05/2011"), pDate)
            Encode = iDay & "Z" & pDate.ToString("HH") & pDate.ToString("mm") & pDate.ToString("ss")
        Catch ex As Exception
            AppendFile("*** Error in Encode: " & ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reverses Encode: Val reads the digits before the first Z as the day offset, and the next six
    ''' characters are split into HH:mm:ss. "100Z140509" becomes the reference date plus 100 days at
    ''' 14:05:09. On error it logs and returns the default Date value.
    ''' </summary>
    Private Function Decode(ByVal pCode As String) As Date
        Try
            Dim iDay As Integer
            iDay = Val(Mid(pCode, 1, InStr(1, pCode, "Z") - 1))
            Dim sTime As String = Mid(pCode, InStr(1, pCode, "Z") + 1, 2) & ":"
            sTime = sTime & Mid(pCode, InStr(1, pCode, "Z") + 3, 2) & ":"
            sTime = sTime & Mid(pCode, InStr(1, pCode, "Z") + 5, 2)

            Decode = CDate(DateAdd(DateInterval.Day, iDay, CDate("Dec/05/2011")) & " " & sTime)
        Catch ex As Exception
            AppendFile("*** Error in Decode: " & ex.Message)
        End Try
    End Function

    Private Sub ClearPasswordToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ClearPasswordToolStripMenuItem.Click
        ' The saved password is blanked in the per-user settings store under this product name,
        ' section "Screen", key "Passw".
        SaveSetting(Application.ProductName, "Screen", "Passw", String.Empty)
        ClearPasswordToolStripMenuItem.Enabled = False
    End Sub

    Private Sub lnkSwitchDatabase_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkSwitchDatabase.LinkClicked
        Dim f As New frmDatabaseSettings
        Try
            Cursor = Cursors.WaitCursor

            ' The caption is refreshed only on OK. Because the Catch swallows errors, the cursor
            ' reset and Dispose below still run after a failure.
            Dim result As DialogResult = f.ShowDialog(Me)
            If result = DialogResult.OK Then
                SetDBCaption()
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Cursor = Cursors.Default()
        'clear the form data
        f.Dispose()
        f = Nothing
    End Sub

    Private Sub ServicesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ServicesToolStripMenuItem.Click
        ' Each menu item reuses the matching toolbar button handler, passing Nothing for both the
        ' sender and the event arguments.
        btnServices_Click(Nothing, Nothing)
    End Sub

    Private Sub GroupsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GroupsToolStripMenuItem.Click
        btnGroups_Click(Nothing, Nothing)
    End Sub

    Private Sub UsersToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UsersToolStripMenuItem.Click
        btnUsers_Click(Nothing, Nothing)
    End Sub

    Private Sub PluginsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PluginsToolStripMenuItem.Click
        btnPlugin_Click(Nothing, Nothing)
    End Sub

    Private Sub LinkServerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LinkServerToolStripMenuItem.Click
        btnLinkServer_Click(Nothing, Nothing)
    End Sub

    Private Sub chkADAuthentication_CheckedChanged(sender As Object, e As EventArgs) Handles chkADAuthentication.CheckedChanged
        ' The LDAP host box is editable only while AD authentication is ticked.
        txtLDAPHostName.Enabled = chkADAuthentication.Checked
    End Sub

    Private Sub btnSavePluginSettings_Click(sender As Object, e As EventArgs) Handles btnSavePluginSettings.Click
        Try
            Dim portNumber As Integer = 0
            Dim oldPortNumber As Integer = 0
            ' The stored port defaults to 14220, as shown by btnPlugin_Click. A blank or non-numeric
            ' entry parses as 0 and ends in the invalid-port message; an unchanged port saves nothing.
            Integer.TryParse(ConfigOpt.GetOption("PLUGINPORTNO", "14220"), oldPortNumber)
            Integer.TryParse(txtPluginPortNo.Text, portNumber)

            ' For example, with 14220 stored and 14230 entered, the new port is checked as free,
            ' then written into m_services(0, 3) as "TCP:14221, 14230" and persisted, and a
            ' restart is requested.
            If oldPortNumber <> portNumber Then
                If portNumber > 0 Then
                    If CheckPortNumberBusy(portNumber) = False Then
                        m_services(0, 3) = "TCP:14221, " & portNumber
                        ConfigOpt.SetOption("PLUGINPORTNO", portNumber)
                        ConfigOpt.Store()
                        MsgBox(RestartLinkServerMsg, vbInformation, "VeldaLor Server Promanager")
                    Else
                        btnSavePluginSettings.Enabled = False
                        ' Setting the text fires TextChanged, which re-enables the button; the
                        ' Finally block then disables it again.
                        txtPluginPortNo.Text = oldPortNumber
                        MsgBox("Port number """ & portNumber & """ is busy.", vbInformation, "VeldaLor Server Promanager")
                    End If
                Else
                    MsgBox("Invalid Port No", vbCritical, "VeldaLor Server Promanager")
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, vbCritical, "VeldaLor Server Promanager")
        Finally
            ' The button is disabled after every outcome, including an unchanged or invalid port;
            ' the next edit re-enables it through TextChanged.
            btnSavePluginSettings.Enabled = False
        End Try
    End Sub

    Private Sub txtPluginPortNo_TextChanged(sender As Object, e As EventArgs) Handles txtPluginPortNo.TextChanged
        btnSavePluginSettings.Enabled = Not String.IsNullOrEmpty(txtPluginPortNo.Text)
    End Sub

    ''' <summary>
    ''' Probes the port by binding a TCP listener on all IPv4 interfaces. Any exception, whether the
    ''' port is in use, access is denied or the number is out of range, returns True. Success leaves
    ''' the default False, and the socket is closed in Finally so the probe does not hold the port.
    ''' </summary>
    Private Function CheckPortNumberBusy(portNumber As Integer) As Boolean
        Dim sCheck As Socket = Nothing
        Try

            sCheck = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
            sCheck.Bind(New IPEndPoint(IPAddress.Any, portNumber))
            sCheck.Listen(1)
        Catch ex As Exception
            CheckPortNumberBusy = True
        Finally
            If sCheck IsNot Nothing Then
                sCheck.Close()
                sCheck.Dispose()
            End If
        End Try
    End Function

    Private Sub txtPluginPath_TextChanged(sender As Object, e As EventArgs) Handles txtPluginPath.TextChanged
        ' Install is offered only while a plugin path is entered.
        btnInstallPlugin.Enabled = Not String.IsNullOrEmpty(txtPluginPath.Text)
    End Sub

    Private Sub ContentsToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Dim cman As String = Path.Combine(GetCurDir, "VeldaLorServerPro.chm")
        ' If the help file is not in the current directory, nothing happens and no message is
        ' shown.
        If File.Exists(cman) Then
            Func.OpenWithDesktop(cman)
        End If
    End Sub

#Region "ClusterLinkserver"
    Private Sub LoadClusterLinkserver()
        Try
            Dim cg As DTO.ClusterLinkServer
            Dim lvItem As ListViewItem
            Dim sUserCount As String

            Cursor.Current = Cursors.WaitCursor

            ' When no name is stored, this saves a default built from the host name, so the check
            ' below normally finds a name.
            LoadIdentificationName()

            If String.IsNullOrEmpty(ConfigOpt.GetOption("IdentificationName", "")) Then
                mnuClusterLinkserverNew.Enabled = False
            Else
                mnuClusterLinkserverNew.Enabled = True
            End If
            mnuClusterLinkserverEdit.Enabled = False
            mnuClusterLinkserverDelete.Enabled = False

            ResetTBButtons()

            lstvClusterLinkserver.Items.Clear()
            lstvClusterLinkserver.Columns.Clear()
            lstvClusterLinkserver.Sorting = SortOrder.None
            lstView.Tag = "CLUSTERLINKSERVER"

            lstvClusterLinkserver.ContextMenuStrip = cmsClusterLinkserver

            lstvClusterLinkserver.Columns.Add("Remote VeldaLor Server IP", 200, HorizontalAlignment.Left)
            lstvClusterLinkserver.Columns.Add("Shared Users", 200, HorizontalAlignment.Left)
            lstvClusterLinkserver.Columns.Add("Status", 200, HorizontalAlignment.Left)

            ' Both lists are fetched once; the user list is filtered per server inside the loop.
            Dim cls() As DTO.ClusterLinkServer = gLS.GetClusterLinkserverList()
            Dim cus() As DTO.ClusterUser = gLS.GetClusterUserList()


            For Each cg In cls
                ' Null fields are normalised so that the exact "Connected" test that picks the
                ' icon, and the bold test, work on every row.
                If cg.StatusMessage Is Nothing Then
                    cg.StatusMessage = String.Empty
                End If
                If cg.AvailableNewUser Is Nothing Then
                    cg.AvailableNewUser = False
                End If
                'check if this icon status has changed
                lvItem = lstvClusterLinkserver.Items.Add(cg.LinkserverIP, IIf(cg.StatusMessage = "Connected", "CONNECT_LS", "DISCONNECT_LS"))
                ' The item Tag carries the server ID that the Edit and Delete handlers pass on to
                ' the dialog and to gLS.
                lvItem.Tag = cg.ClusterLinkserverID
                If cg.AvailableNewUser = True Then
                    lvItem.Font = New Font(lvItem.Font, FontStyle.Bold)
                End If

                ' The shared users column reads, for example, "Local: All, Remote: 3" when
                ' UserType is "A", login succeeded, AcceptAllUsers is False and three cluster
                ' users carry this server's ID. An empty UserType leaves the column blank, and a
                ' failed login shows the local part only.
                sUserCount = String.Empty
                If Not String.IsNullOrEmpty(cg.UserType) Then
                    sUserCount = String.Format("Local: {0}", cg.ShareUser.Count)
                    If cg.UserType = "A" Then
                        sUserCount = "Local: All"
                    Else
                        sUserCount = String.Format("Local: {0}", cg.ShareUser.Count)
                    End If
                    If cg.LoginSuccess = True Then
                        If cg.AcceptAllUsers = True Then
                            sUserCount = String.Format("{0}, Remote: All", sUserCount)
                        Else
                            sUserCount = String.Format("{0}, Remote: {1}", sUserCount, cus.Where(Function(uu) uu.ClusterLinkserverID = cg.ClusterLinkserverID).Count())
                        End If
                    End If
                End If

                lvItem.SubItems.Add(sUserCount)
                lvItem.SubItems.Add(cg.StatusMessage)
            Next

            dispCount()

            Cursor.Current = Cursors.Default

            ' When servers exist but New is disabled because no name is stored, saving the
            ' identification enables New. An empty name box shows the required-name message
            ' instead.
            If mnuClusterLinkserverNew.Enabled = False And cls.Count > 0 Then
                btnSaveIdentification_Click(Nothing, Nothing)
            End If

            ' This runs after the rows are built so that a stopped server overrides each stored
            ' status.
            ResetClusterLinkserverStatus()

            dispCount()
        Catch ex As Exception
            Cursor.Current = Cursors.Default
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnClusterLinkServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClusterLinkServer.Click
        ' The order matters: the panel is highlighted and shown, the new-user badge is refreshed
        ' and the list is resized before it is loaded.
        resetButtons()

        lblBtnClusterLinkServer.BorderStyle = BorderStyle.FixedSingle

        If pnlClusterLinkserver.Visible = False Then
            pnlClusterLinkserver.Visible = True
        End If
        SetNewClusterUserAvailableCount()
        ResizeClusterLinkserverCtrl()
        LoadClusterLinkserver()
    End Sub

    Private Sub mnuClusterLinkserverNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClusterLinkserverNew.Click
        Dim f As New frmLinkServer

        Try
            Cursor = Cursors.WaitCursor
            With f
                ' The dialog gets Tag 0 here. After OK, its Tag is copied to the new row, which
                ' starts with the disconnected icon and no status text until the next reload.
                .Tag = 0

                .LoadData()
                Dim result As DialogResult = .ShowDialog(Me)
                If result = DialogResult.OK Then
                    Dim lvItem As ListViewItem
                    lvItem = lstvClusterLinkserver.Items.Add(.txtLinkserverIP.Text, "DISCONNECT_LS")
                    lvItem.Tag = .Tag
                    lvItem.SubItems.Add(.SHAREUSER)

                    dispCount()
                End If
            End With
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Cursor = Cursors.Default()
        'clear the form data
        f.Dispose()
        f = Nothing
    End Sub

    Private Sub mnuClusterLinkserverEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClusterLinkserverEdit.Click
        If lstvClusterLinkserver.Items.Count = 0 Then Exit Sub
        If lstvClusterLinkserver.SelectedItems.Count = 0 Then Exit Sub
        Dim f As New frmLinkServer
        Dim lvItem As ListViewItem = lstvClusterLinkserver.SelectedItems(0)
        Try
            Cursor = Cursors.WaitCursor
            With f
                ' The selected row's ID is passed in through Tag. After OK, the row is updated in
                ' place, bold text marking new users is cleared and the badge is recounted from
                ' the server list.
                .Tag = lstvClusterLinkserver.SelectedItems(0).Tag
                .LoadData()

                Dim result As DialogResult = .ShowDialog(Me)
                If result = DialogResult.OK Then
                    lvItem.Text = .txtLinkserverIP.Text
                    lvItem.SubItems(1).Text = .SHAREUSER
                    If lvItem.Font.Bold = True Then
                        lvItem.Font = New Font(lvItem.Font, FontStyle.Regular)
                    End If
                    SetNewClusterUserAvailableCount()
                End If
            End With
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Cursor = Cursors.Default()
        'clear the form data
        f.Dispose()
        f = Nothing
    End Sub

    Public Sub UpdateClusterLinkserver(ByVal clusterLinkserverID As Long, ByVal clusterLinkserverIP As String)
        ' Requires a selected row, since SelectedItems(0) throws on an empty selection; only the
        ' row text changes.
        Dim lvItem As ListViewItem = lstvClusterLinkserver.SelectedItems(0)
        If Not lvItem Is Nothing Then
            lvItem.Text = clusterLinkserverIP
        End If
    End Sub

    Private Sub mnuClusterLinkserverDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClusterLinkserverDelete.Click
        If lstvClusterLinkserver.Items.Count = 0 Then Exit Sub
        If lstvClusterLinkserver.SelectedItems.Count = 0 Then Exit Sub
        Try
            If MsgBox("Are you sure to delete this cluster veldalor server ?", vbYesNo, "Cluster VeldaLor Server") = vbYes Then
                ' The row is removed only when the server-side delete reports success; otherwise
                ' the list stays unchanged.
                If gLS.DeleteClusterLinkserver(lstvClusterLinkserver.SelectedItems(0).Tag) Then
                    lstvClusterLinkserver.SelectedItems(0).Remove()
                    dispCount()
                    SetNewClusterUserAvailableCount()
                    dispCount()
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, vbOKOnly, "Cluster VeldaLor Server")
        End Try
    End Sub

    Private Sub mnuClusterLinkserverRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClusterLinkserverRefresh.Click
        SetNewClusterUserAvailableCount()
        LoadClusterLinkserver()
    End Sub

    Private Sub ResetClusterLinkserverStatus()
        ' This depends on an exact match with the status strip text. When it matches, every row is
        ' forced to the disconnected icon and the text "Disconnected".
        If ToolStripLSStatus.Text.Equals("VeldaLor Server Status: STOPPED!") Then
            For Each item As ListViewItem In lstvClusterLinkserver.Items
                item.ImageKey = "DISCONNECT_LS"
                item.SubItems(2).Text = "Disconnected"
            Next
        End If
    End Sub


    Private Sub SetNewClusterUserAvailableCount()
        Dim cls() As DTO.ClusterLinkServer = gLS.GetClusterLinkserverList()
        ' A null AvailableNewUser counts as no. For example, two flagged servers out of five show
        ' a badge of "2", and none hides the badge.
        Dim serversWithNewUsers As Integer = cls.Where(Function(ls) ls.AvailableNewUser.HasValue AndAlso ls.AvailableNewUser).Count
        If serversWithNewUsers > 0 Then
            lblCLSNewUserCount.Visible = True
            lblCLSNewUserCount.Text = serversWithNewUsers
        Else
            lblCLSNewUserCount.Visible = False
        End If
    End Sub

    Private Sub btnSaveIdentification_Click(sender As System.Object, e As System.EventArgs) Handles btnSaveIdentification.Click
        ' Whitespace-only names are rejected. The restart prompt below appears only when the text
        ' differs from Tag, which holds the last loaded or saved name.
        If Trim(txtIdentificationName.Text).Length = 0 Then
            MsgBox("Identification Name is required!")
            txtIdentificationName.Focus()
            Return
        End If

        Cursor = Cursors.WaitCursor

        SaveIdentificationName()
        mnuClusterLinkserverNew.Enabled = True

        If txtIdentificationName.Tag.ToString.Equals(txtIdentificationName.Text) = False Then
            MsgBox(RestartLinkServerMsg, vbInformation, "VeldaLor Server Promanager")
            txtIdentificationName.Tag = txtIdentificationName.Text
        End If

        Cursor = Cursors.Default
    End Sub

    Private Sub SaveIdentificationName()
        ' The name is encrypted with the same "OM" key that LoadIdentificationName decrypts with.
        ConfigOpt.SetOption("IdentificationName", EncryptStr(txtIdentificationName.Text, "OM"))
        ConfigOpt.Store()
    End Sub

    Public Sub LoadIdentificationName()
        txtIdentificationName.Select()
        txtIdentificationName.Text = DecryptStr(ConfigOpt.GetOption("IdentificationName", ""), "OM")
        If String.IsNullOrEmpty(txtIdentificationName.Text) Then
            ' The default name is the host name cut to 12 characters to match MaxLength, so a
            ' 15-character host name keeps its first 12. It is saved at once so later checks of
            ' the option see a value.
            txtIdentificationName.Text = Dns.GetHostName()
            If Len(txtIdentificationName.Text) > 12 Then
                txtIdentificationName.Text = Mid(txtIdentificationName.Text, 1, 12)
            End If
            SaveIdentificationName()
        End If
        ' Tag records the baseline name that btnSaveIdentification_Click compares against to
        ' decide whether a restart is needed.
        txtIdentificationName.Tag = txtIdentificationName.Text
        txtIdentificationName.MaxLength = 12
        txtIdentificationName.SelectAll()
    End Sub

    Private Sub ResizeClusterLinkserverCtrl()
        ' The list is sized to the panel minus fixed margins, with the height measured from the
        ' list's own top.
        lstvClusterLinkserver.Width = pnlClusterLinkserver.Width - 35
        lstvClusterLinkserver.Height = pnlClusterLinkserver.Height - lstvClusterLinkserver.Top - 15
    End Sub

    Private Sub lstvClusterLinkserver_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lstvClusterLinkserver.ColumnClick
        SortingListView(lstvClusterLinkserver, e)
    End Sub

    Private Sub lstvClusterLinkserver_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstvClusterLinkserver.DoubleClick
        mnuClusterLinkserverEdit_Click(Nothing, Nothing)
    End Sub

    Private Sub lstvClusterLinkserver_ItemSelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles lstvClusterLinkserver.ItemSelectionChanged
        ' With no stored name, all three menus are disabled. Otherwise Edit and Delete follow the
        ' selection, and New keeps its current state.
        Dim bEnabled As Boolean = (lstvClusterLinkserver.SelectedItems.Count > 0)

        If String.IsNullOrEmpty(ConfigOpt.GetOption("IdentificationName", "")) Then
            mnuClusterLinkserverNew.Enabled = False
            mnuClusterLinkserverEdit.Enabled = False
            mnuClusterLinkserverDelete.Enabled = False
        Else
            mnuClusterLinkserverEdit.Enabled = bEnabled
            mnuClusterLinkserverDelete.Enabled = bEnabled
        End If

    End Sub
#End Region

End Class
