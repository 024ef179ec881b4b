' A dialog that loads client settings and a per-group and per-user "hide offline" selection
' through gLS, lets the user edit them, and saves them on OK. LoadData fills the controls before
' the dialog is shown. The _HideOfflineUsers list is built from gLS once, handed to
' frmHideOfflineUsers for editing, and read again on OK. If the hide-offline box is ticked, OK
' sends comma-joined id lists; otherwise it clears all hide-offline entries.
Imports BELREDOR.OMLSDB.DTO
Imports System.Text

Public Class frmClientSettings
    ''' <summary>
    ''' Groups and users with their hide flags. Nothing until first built; once built and non-empty,
    ''' entry 0 is an "All" row with ID 0.
    ''' </summary>
    Private _HideOfflineUsers As List(Of HideOfflineUsers)
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.Cursor = Cursors.WaitCursor
        ' The settings record is always saved under id 1.
        Const ClientSettingId As Integer = 1
        Dim Result As Boolean
        Dim Settings As ClientSettings = New ClientSettings With {.ClientSettingId = ClientSettingId, _
        .VoiceServerIp = txtVoiceServerIP.Text, .Idle = chkIdle.Checked, .IdleMinutes = cboIdle.SelectedValue, _
        .ChangePassword = chkChangePassword.Checked}
        Result = gLS.SaveClientSettings(Settings)

        If chkHideOfflineUsers.Checked Then
            ' If the sub-dialog was never opened, the list is built from stored flags so they are
            ' sent again.
            If _HideOfflineUsers Is Nothing Then LoadHideOfflineUsers()
            Dim groupIds As StringBuilder = New StringBuilder
            Dim userIds As StringBuilder = New StringBuilder

            ' The "All" row has IsGroup False, so when it is flagged its ID 0 is added to the user
            ' list.
            For Each HideOffline As HideOfflineUsers In _HideOfflineUsers
                If HideOffline.HideOffline Then
                    If HideOffline.IsGroup Then
                        groupIds.Append(HideOffline.ID).Append(",")
                    Else
                        userIds.Append(HideOffline.ID).Append(",")
                    End If
                End If
            Next
            ' Drops the trailing comma, so "3,7," becomes "3,7". A builder with no ids stays an
            ' empty string.
            If userIds.Length > 0 Then
                userIds.Remove(userIds.Length - 1, 1)

            End If
            If groupIds.Length > 0 Then groupIds.Remove(groupIds.Length - 1, 1)

            Result = gLS.HideOfflineUsersOrGroups(userIds.ToString, groupIds.ToString)
        Else
            ' With the box unticked, the cached list is ignored and every entry is cleared.
            Result = gLS.RemoveAllHideOffline
        End If
        Me.Cursor = Cursors.Default
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    ''' <summary>
    ''' LoadIdle runs first so the combo has rows before SelectedValue is set. Ticking
    ''' chkHideOfflineUsers below fires its CheckedChanged handler, which enables the button again.
    ''' </summary>
    Public Sub LoadData()
        txtVoiceServerIP.Focus()
        LoadIdle()
        btnHideOffilneUsers.Enabled = False
        Dim Settings As ClientSettings = gLS.GetClientSettings
        If Settings IsNot Nothing Then
            txtVoiceServerIP.Text = Settings.VoiceServerIp
            chkIdle.Checked = Settings.Idle
            cboIdle.SelectedValue = Settings.IdleMinutes
            ' A stored minute count that is not 5, 10, 15 or 20 leaves SelectedValue as Nothing.
            If cboIdle.SelectedValue Is Nothing Then cboIdle.SelectedValue = 0
            chkChangePassword.Checked = Settings.ChangePassword
            If gLS.GetHideOfflineCount > 0 Then
                chkHideOfflineUsers.Checked = True

            Else
                chkHideOfflineUsers.Checked = False
            End If
        End If
    End Sub

    Private Sub LoadIdle()
        Dim dt As DataTable = New DataTable
        Dim Dr As DataRow
        dt.Columns.Add("V", GetType(Integer))
        dt.Columns.Add("T")

        ' Adds rows for 5, 10, 15 and 20. Column V is the integer value and column T is its
        ' display text.
        For i As Integer = 5 To 20 Step 5
            Dr = dt.NewRow
            Dr(0) = i
            Dr(1) = i
            dt.Rows.Add(Dr)
        Next
        cboIdle.DisplayMember = "T"
        cboIdle.ValueMember = "V"
        cboIdle.DataSource = dt

        cboIdle.SelectedValue = 5
    End Sub

    Private Sub chkIdle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkIdle.CheckedChanged
        cboIdle.Enabled = chkIdle.Checked
    End Sub

    Private Sub btnHideOffilneUsers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHideOffilneUsers.Click
        Dim frm As New frmHideOfflineUsers
        Me.Cursor = Cursors.WaitCursor
        Try
            ' The list is built only on the first click, so later clicks reopen the list as last
            ' accepted.
            LoadHideOfflineUsers()
            With frm
                ._HideOfflineUsers = _HideOfflineUsers
                ' The field takes the child's list only when the child returns OK.
                If .ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                    _HideOfflineUsers = ._HideOfflineUsers
                End If
            End With
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        frm = Nothing
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub LoadHideOfflineUsers()
        If _HideOfflineUsers Is Nothing Then
            _HideOfflineUsers = New List(Of HideOfflineUsers)
            Dim Groups() As BELREDOR.OMLSDB.DTO.Group = gLS.GetGroupList
            For Each Group As BELREDOR.OMLSDB.DTO.Group In Groups
                ' A missing HideOffline value counts as False.
                _HideOfflineUsers.Add(New HideOfflineUsers With {.ID = Group.GroupID, .Name = Group.GroupName, .IsGroup = True, _
                                                                 .HideOffline = IIf(IsNothing(Group.HideOffline), False, Group.HideOffline)})
            Next
            Dim Users() As BELREDOR.OMLSDB.DTO.User = gLS.GetUserList
            For Each User As BELREDOR.OMLSDB.DTO.User In Users
                _HideOfflineUsers.Add(New HideOfflineUsers With {.ID = User.UserID, .Name = User.DisplayName, .IsGroup = False, _
                                                                 .HideOffline = IIf(IsNothing(User.HideOffline), False, User.HideOffline), _
                                                                 .IsFemale = IIf(User.Gender = "F", True, False)})
            Next
            If _HideOfflineUsers.Count > 0 Then
                ' Worked example with three entries: none flagged marks All as True and then sets
                ' every entry, All included, to True. All three flagged also marks All as True.
                ' One flagged marks All as False.
                Dim c As Integer = _HideOfflineUsers.Where(Function(h) h.HideOffline).Count
                Dim allChecked As Boolean = False
                If (c = _HideOfflineUsers.Count OrElse c = 0) Then allChecked = True
                _HideOfflineUsers.Insert(0, New HideOfflineUsers With {.ID = 0, .Name = "All", .HideOffline = allChecked})
                If c = 0 Then
                    For Each HideOffline As HideOfflineUsers In _HideOfflineUsers
                        HideOffline.HideOffline = True
                    Next
                End If
            End If

        End If
    End Sub

    Private Sub chkHideOfflineUsers_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkHideOfflineUsers.CheckedChanged
        ' The edit button is usable only while hide-offline is ticked.
        btnHideOffilneUsers.Enabled = chkHideOfflineUsers.Checked
    End Sub
End Class
