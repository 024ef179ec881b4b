' Lets a user create or edit one cluster link server record: its address, its identification name,
' which local users are shared with it, and which remote users are accepted and placed in which
' local group. The caller sets Tag to the record ID (0 for a new record) and then calls LoadData,
' which fills both grids from gLS. OK builds a ClusterLinkServer from the controls and either adds
' it or saves the remote user choices and then updates it, leaving a summary in SHAREUSER. The Tag
' of each grid doubles as a flag: while it is non-empty, that grid's DataBindingComplete styling
' is skipped. The enums give column positions, so they must follow the order in which the columns
' are created.
Imports BELREDOR.OMLSDB
Imports BELREDOR.OMLSDB.DTO

Public Class frmLinkServer

    ''' <summary>
    ''' Shown as the error icon tooltip when an accepted remote row has group 0 and no server error
    ''' message of its own.
    ''' </summary>
    Private NO_GROUP_MESSAGE As String = "Group required!"

    ''' <summary>
    ''' Ordinals match the column order built in LoadLocalShareUsers (UserID 0, IsAccepted 1, Select
    ''' 2, User 3, Group 4), and cells are read by these values, so reordering columns means
    ''' updating this enum.
    ''' </summary>
    Enum LOCAL_SHARE_USER
        UserId = 0
        IsAccepted
        Checkbox
        DisplayName
        GroupName
    End Enum

    ''' <summary>
    ''' Ordinals match the column order built in LoadClusterUsers: Accept (4) is the checkbox bound
    ''' to IsAccept, Group (7) is the combo bound to GroupID, and ErrorImage (9) is the unbound icon
    ''' column.
    ''' </summary>
    Enum REMOTE_SHARE_USER
        ClusterUserID = 0
        UserId
        GroupName
        IsMemberUser
        Accept
        LoginName
        DisplayName
        Group
        ErrorMessage
        ErrorImage
    End Enum

    ''' <summary>
    ''' Positions in SmallIconImageList; only ERROR_IMG (2) is read in this form.
    ''' </summary>
    Enum IMAGE
        GROUP
        USER
        ERROR_IMG
    End Enum

    Dim PREVIOUS_SORT_ORDER As SortOrder
    Dim PREVIOUS_COLUMN As DataGridViewColumn

    ''' <summary>
    ''' Filled on the first GetGroupList call. LoadClusterUsers inserts a blank group with ID 0 into
    ''' this same list, so later callers see that entry too.
    ''' </summary>
    Private GROUPS_LIST As List(Of DTO.Group)
    ''' <summary>
    ''' Reset to empty on each OK click and filled only when a user type is chosen, e.g. "Local:
    ''' All" or "Local: 3, Remote: 2".
    ''' </summary>
    Public SHAREUSER As String

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim hasError As Boolean = False
        SHAREUSER = String.Empty

        ' The name check below runs even when the address fails, so both error markers can show at
        ' once.
        hasError = Not ValidateLinkserverIP()
        If Trim(txtIdentificationName.Text).Length = 0 Then
            Me.errP.SetError(txtIdentificationName, "Required!")
            hasError = True
        Else
            Me.errP.SetError(txtIdentificationName, "")
        End If

        If hasError = False Then

            Try
                Me.Cursor = Cursors.WaitCursor
                Dim cls As New DTO.ClusterLinkServer

                ' Commas become spaces in the textbox itself, e.g. "a,b" becomes "a b", so the
                ' changed text stays visible if saving then fails.
                If txtLinkserverIP.Text.Contains(",") Then
                    txtLinkserverIP.Text = Replace(txtLinkserverIP.Text, ",", " ")
                End If

                With cls
                    ' Tag carries the record ID; 0 means the record is new.
                    .ClusterLinkserverID = CType(Me.Tag, Integer)
                    .LinkserverIP = txtLinkserverIP.Text
                    .UniqueIdentificationName = txtIdentificationName.Text
                    ' The ID is derived from the identification name, so changing the name changes
                    ' UniqueID.
                    .UniqueID = modSettingEnc.GenerateUniqueNumber(txtIdentificationName.Text)
                    .UserType = GetUserType()
                    .AvailableNewUser = False
                    .AcceptAllUsers = chkAllUserAccept.Checked
                End With

                ' UserType is empty when neither option is checked; then ShareUser is not set and
                ' SHAREUSER stays empty.
                If String.IsNullOrEmpty(cls.UserType) = False Then
                    cls.ShareUser = CollectShareUser(cls.UserType)
                    ' For "A", CollectShareUser takes every row and the summary shows "All"
                    ' instead of a count; for "S" with 3 checked rows it reads "Local: 3".
                    If cls.UserType = "A" Then
                        SHAREUSER = "Local: All"
                    Else
                        SHAREUSER = String.Format("Local: {0}", cls.ShareUser.Count)
                    End If
                End If

                ' New record: the ID returned by AddClusterLinkserver goes into Tag, and no remote
                ' user choices are saved.
                If Me.Tag = 0 Then

                    Me.Tag = gLS.AddClusterLinkserver(cls)

                Else
                    ' Remote choices are sent before the user list is fetched and before the
                    ' record update.
                    SaveClusterUser()

                    ' The label is visible only when the record loaded with LoginSuccess, so the
                    ' remote part of the summary is added only then.
                    If Me.lblLinkserverIP.Visible = True Then
                        Dim userList As DTO.ClusterUser() = gLS.GetClusterUserList(cls.ClusterLinkserverID)

                        'get number of accepted clusterUser
                        If cls.AcceptAllUsers.GetValueOrDefault Then
                            SHAREUSER = String.Format("{0}, Remote: All", SHAREUSER)
                        Else
                            ' Counts rows where both IsMemberUser and ClusterUser are True; with 2
                            ' such rows the text becomes "Local: 3, Remote: 2".
                            SHAREUSER = String.Format("{0}, Remote: {1}", SHAREUSER, userList.Where(Function(u) u.IsMemberUser = True AndAlso u.ClusterUser = True).Count)
                        End If

                    End If
                    gLS.UpdateClusterLinkserver(cls)
                End If

                Me.Cursor = Cursors.Default

                Me.DialogResult = DialogResult.OK

                Me.Close()


            Catch ex As Exception
                ' On failure the dialog stays open; the inner exception text, when present, is
                ' appended after "-".
                Me.Cursor = Cursors.Default
                If ex.InnerException Is Nothing Then
                    MsgBox(ex.Message)
                Else
                    MsgBox(ex.Message & "-" & ex.InnerException.Message)
                End If

            End Try

        End If
    End Sub

    ''' <summary>
    ''' Address is valid when it is non-blank after trimming; the error marker is set or cleared to
    ''' match. Also used by the address Update button.
    ''' </summary>
    Private Function ValidateLinkserverIP() As Boolean
        Dim validated As Boolean = False

        If Trim(txtLinkserverIP.Text).Length = 0 Then
            Me.errP.SetError(txtLinkserverIP, "Required!")
        Else
            Me.errP.SetError(txtLinkserverIP, "")
            validated = True
        End If

        Return validated
    End Function

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Tag must be set before this is called. A Tag above 0 loads the stored record. The grids are
    ''' loaded last, and the local grid gets the ShareUser of a fresh DTO when the record is new.
    ''' </summary>
    Public Sub LoadData()
        Dim cls As New DTO.ClusterLinkServer

        Dim isValid As Boolean = False

        Me.LinkserverTabControl.SelectedIndex = 0
        Me.txtLinkserverIP.Select()

        ' The remote group box is shown only for existing records.
        gboxRemoteShareUser.Visible = False
        'display textbox
        ShowTextbox(True)

        If Val(Me.Tag) > 0 Then

            gboxRemoteShareUser.Visible = True

            ' The ID is converted to Short, so IDs above 32767 throw OverflowException.
            cls = gLS.GetClusterLinkserver(CShort(Me.Tag))

            Me.txtLinkserverIP.Text = cls.LinkserverIP
            ' The textbox Tag keeps the last saved address; btnCancelLSIP restores it from here.
            Me.txtLinkserverIP.Tag = Me.txtLinkserverIP.Text
            Me.txtLinkserverIP.MaxLength = 100
            Me.txtLinkserverIP.SelectAll()

            Me.txtIdentificationName.Text = cls.UniqueIdentificationName

            Me.lblLinkserverIP.Text = txtLinkserverIP.Text
            Me.lblIdentificationName.Text = txtIdentificationName.Text

            ' Checking this box runs chkAllUserAccept_CheckedChanged before LoadClusterUsers has
            ' bound this record's remote rows.
            Me.chkAllUserAccept.Checked = cls.AcceptAllUsers

            ' Any other UserType leaves both options as they were.
            Select Case cls.UserType
                Case "A"
                    optAllUser.Checked = True
                Case "S"
                    optSelectedUser.Checked = True
            End Select

            ' A successful login shows read-only labels and the Edit button; otherwise the
            ' textboxes stay editable.
            isValid = cls.LoginSuccess

            If isValid = True Then
                btnEditLSIP.Visible = True
                ChangeLSIPEditPosition()
            End If

            ShowTextbox(Not isValid)

            gboxRemoteShareUser.Text = String.Format("Remote VeldaLor Server ({0})  Shared Users", cls.LinkserverIP.Split(":"c)(0))
        End If
        ResizeWindow(isValid)

        LoadLocalShareUsers(cls.ShareUser)
        LoadClusterUsers()
    End Sub

    ''' <summary>
    ''' Acts only when isValid is False: Height 474, tab control 474 - 74 = 400, and both buttons at
    ''' Top 408. Otherwise the designer sizes are kept.
    ''' </summary>
    Private Sub ResizeWindow(ByVal isValid As Boolean)
        If Not isValid Then
            Me.Height = 404 + 70
            Me.LinkserverTabControl.Height = Me.Height - 74
            Me.btnOk.Top = LinkserverTabControl.Height + 8
            Me.btnCancel.Top = btnOk.Top
        End If
    End Sub

    ''' <summary>
    ''' Returns "A", "S", or an empty string when neither option is checked.
    ''' </summary>
    Public Function GetUserType() As String
        Dim type As String = String.Empty
        If Me.optAllUser.Checked = True Then
            type = "A"
        ElseIf Me.optSelectedUser.Checked = True Then
            type = "S"
        End If
        Return type
    End Function

    ''' <summary>
    ''' The labels always show the opposite of the textboxes, so exactly one form of address and
    ''' name is visible.
    ''' </summary>
    Private Sub ShowTextbox(ByVal isShow As Boolean)
        Me.txtLinkserverIP.Visible = isShow
        Me.txtIdentificationName.Visible = isShow
        Me.lblLinkserverIP.Visible = Not isShow
        Me.lblIdentificationName.Visible = Not isShow
    End Sub

    ''' <summary>
    ''' Builds the local-user grid. A row is checked when sharedUsers has an entry with the same
    ''' UserID. sharedUsers may be Nothing, and then every row is unchecked.
    ''' </summary>
    Private Sub LoadLocalShareUsers(ByVal sharedUsers As List(Of ShareUser))
        Dim uRow As DataRow
        Dim sUser As DTO.ShareUser

        ' Only local users without a link server (ClusterLinkserverID Nothing or 0) are listed,
        ' ordered by display name.
        Dim usList = gLS.GetUserList
        'Remove users which are mapped to a linkserver
        Dim arrUserList As DTO.User() = (From ul In usList Where ul.ClusterLinkserverID Is Nothing OrElse ul.ClusterLinkserverID = 0 Select ul Order By ul.DisplayName).ToArray
        Dim dtUserList As New DataTable

        'give a value to tag in case the rows are updated automatic by datagrid
        dgvUsers.Tag = String.Empty

        dtUserList.Columns.Add("UserID", GetType(Int32))
        dtUserList.Columns.Add("IsAccepted", GetType(Boolean))
        dtUserList.Columns.Add("Checkbox", GetType(Boolean))
        dtUserList.Columns.Add("DisplayName", GetType(String))
        dtUserList.Columns.Add("GroupName", GetType(String))

        For Each ru As DTO.User In arrUserList
            uRow = dtUserList.NewRow
            uRow(0) = ru.UserID
            ' Rows start unchecked and not accepted; a match in sharedUsers sets both.
            uRow(1) = False
            uRow(2) = False
            uRow(3) = ru.DisplayName
            uRow(4) = ru.GroupName

            'If shared
            If sharedUsers IsNot Nothing Then
                sUser = sharedUsers.Where(Function(s) s.UserID = ru.UserID).FirstOrDefault
                If sUser IsNot Nothing Then
                    uRow(2) = True
                    uRow(1) = sUser.IsAccepted
                End If
            End If
            dtUserList.Rows.Add(uRow)
        Next

        ' Columns are created by hand in enum order, and Clear drops any from an earlier load.
        dgvUsers.AutoGenerateColumns = False
        dgvUsers.Columns.Clear()

        Dim colID As New DataGridViewTextBoxColumn()
        colID.DataPropertyName = "UserID"
        colID.Name = "UserID"
        colID.Visible = False
        dgvUsers.Columns.Add(colID)

        Dim colAccepted As New DataGridViewTextBoxColumn()
        colAccepted.DataPropertyName = "IsAccepted"
        colAccepted.Name = "IsAccepted"
        colAccepted.Visible = False
        dgvUsers.Columns.Add(colAccepted)

        Dim colCheckbox As New DataGridViewCheckBoxColumn()
        colCheckbox.DataPropertyName = "Checkbox"
        colCheckbox.Name = "Select"
        colCheckbox.HeaderText = " "
        colCheckbox.Visible = True
        colCheckbox.Width = 50
        colCheckbox.SortMode = DataGridViewColumnSortMode.NotSortable
        dgvUsers.Columns.Add(colCheckbox)

        Dim colDisplayName As New DataGridViewTextBoxColumn()
        colDisplayName.DataPropertyName = "DisplayName"
        colDisplayName.HeaderText = "Display Name"
        colDisplayName.Name = "User"
        colDisplayName.Width = 285
        colDisplayName.ReadOnly = True
        colDisplayName.SortMode = DataGridViewColumnSortMode.Automatic
        dgvUsers.Columns.Add(colDisplayName)

        Dim colGroup As New DataGridViewTextBoxColumn()
        colGroup.DataPropertyName = "GroupName"
        colGroup.HeaderText = "Group"
        colGroup.Name = "Group"
        colGroup.ReadOnly = True
        colGroup.Width = 250
        colDisplayName.SortMode = DataGridViewColumnSortMode.Automatic
        dgvUsers.Columns.Add(colGroup)

        ' Checked rows come first, then rows by name: a checked "Zed" sorts above an unchecked
        ' "Amy". The grid is bound to a ToTable copy, not to dtUserList.
        dtUserList.DefaultView.Sort = " Checkbox DESC, DisplayName ASC"
        dgvUsers.DataSource = Nothing
        dgvUsers.DataSource = dtUserList.DefaultView.ToTable
    End Sub

    ''' <summary>
    ''' Reads dgvUsers by enum position. For "A", every row is taken whatever its checkbox says;
    ''' GroupID is always 0, and IsAccepted is copied from the hidden column.
    ''' </summary>
    Private Function CollectShareUser(ByVal userType As String) As List(Of DTO.ShareUser)
        Dim frow As DataGridViewRow
        Dim isAll As Boolean
        Dim shareUsers As New List(Of DTO.ShareUser)

        If userType = "A" Then
            isAll = True
        Else
            isAll = False
        End If

        For i As Integer = 0 To dgvUsers.RowCount - 1
            frow = dgvUsers.Rows(i)
            If isAll OrElse CBool(frow.Cells(LOCAL_SHARE_USER.Checkbox).Value) Then
                shareUsers.Add(New DTO.ShareUser With {.UserID = CInt(frow.Cells(LOCAL_SHARE_USER.UserId).Value), .DisplayName = CStr(frow.Cells(LOCAL_SHARE_USER.DisplayName).Value), .GroupID = 0, .IsAccepted = CType(frow.Cells(LOCAL_SHARE_USER.IsAccepted).Value, Boolean?)})
            End If
        Next
        Return shareUsers
    End Function

    ''' <summary>
    ''' Tag "OPT_CHANGE" marks that cells are being changed here rather than bound. In All mode
    ''' every row is greyed, checked, bolded and locked. Otherwise only the colour and lock are
    ''' reset, and checkbox values stay as they were.
    ''' </summary>
    Private Sub EnableShareUser()
        dgvUsers.Tag = "OPT_CHANGE"
        If optAllUser.Checked Then
            For Each frow As DataGridViewRow In dgvUsers.Rows
                frow.DefaultCellStyle.BackColor = Color.FromKnownColor(KnownColor.ControlLight)
                ' Setting the value also raises CellValueChanged, which applies the bold font
                ' again.
                frow.Cells(LOCAL_SHARE_USER.Checkbox).Value = True
                frow.Cells(LOCAL_SHARE_USER.DisplayName).Style.Font = New Font(Me.dgvUsers.Font, FontStyle.Bold)
                frow.Cells(LOCAL_SHARE_USER.GroupName).Style.Font = New Font(Me.dgvUsers.Font, FontStyle.Bold)
                frow.Cells(LOCAL_SHARE_USER.Checkbox).ReadOnly = True
            Next
        Else
            For Each frow As DataGridViewRow In dgvUsers.Rows
                frow.DefaultCellStyle.BackColor = Color.FromKnownColor(KnownColor.White)
                frow.Cells(LOCAL_SHARE_USER.Checkbox).ReadOnly = False
            Next
        End If

        dgvUsers.Tag = String.Empty
    End Sub

    ''' <summary>
    ''' Commits the checkbox on click so CellValueChanged fires at once instead of when the cell is
    ''' left.
    ''' </summary>
    Private Sub dgvUsers_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvUsers.CellContentClick
        If e.ColumnIndex = LOCAL_SHARE_USER.Checkbox Then
            dgvUsers.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    ''' <summary>
    ''' Name and group cells turn bold when the row is checked and regular when it is not.
    ''' </summary>
    Private Sub dgvUsers_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvUsers.CellValueChanged
        If e.ColumnIndex = LOCAL_SHARE_USER.Checkbox Then
            Dim frow As DataGridViewRow = dgvUsers.Rows(e.RowIndex)
            frow.Cells(LOCAL_SHARE_USER.DisplayName).Style.Font = New Font(Me.dgvUsers.Font, IIf(CBool(frow.Cells(e.ColumnIndex).Value), FontStyle.Bold, FontStyle.Regular))
            frow.Cells(LOCAL_SHARE_USER.GroupName).Style.Font = New Font(Me.dgvUsers.Font, IIf(CBool(frow.Cells(e.ColumnIndex).Value), FontStyle.Bold, FontStyle.Regular))
        End If
    End Sub

    ''' <summary>
    ''' Runs on every paint, so the grey or white colour follows the current option whatever the row
    ''' styles say.
    ''' </summary>
    Private Sub dgvUsers_CellFormatting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dgvUsers.CellFormatting
        If optAllUser.Checked = True Then
            e.CellStyle.BackColor = Color.FromKnownColor(KnownColor.ControlLight)
        Else
            e.CellStyle.BackColor = Color.FromKnownColor(KnownColor.White)
        End If
    End Sub


    ''' <summary>
    ''' Skipped while Tag is non-empty. Checked rows are bolded, and in All mode their checkbox is
    ''' locked; unchecked rows keep the default font.
    ''' </summary>
    Private Sub dgvUsers_DataBindingComplete(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewBindingCompleteEventArgs) Handles dgvUsers.DataBindingComplete
        If String.IsNullOrEmpty(dgvUsers.Tag) = True Then
            For Each frow As DataGridViewRow In dgvUsers.Rows
                If CBool(frow.Cells(LOCAL_SHARE_USER.Checkbox).Value) = True Then
                    frow.Cells(LOCAL_SHARE_USER.DisplayName).Style.Font = New Font(Me.dgvUsers.Font, FontStyle.Bold)
                    frow.Cells(LOCAL_SHARE_USER.GroupName).Style.Font = New Font(Me.dgvUsers.Font, FontStyle.Bold)
                    If optAllUser.Checked = True Then
                        frow.Cells(LOCAL_SHARE_USER.Checkbox).ReadOnly = True
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' CheckedChanged fires both when the option is checked and when it is unchecked, so this one
    ''' handler covers switching to Selected as well.
    ''' </summary>
    Private Sub optAllUser_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAllUser.CheckedChanged
        EnableShareUser()
    End Sub

    ''' <summary>
    ''' Lists only rows with ClusterUser True, ordered by Name. A blank group with ID 0 is put first
    ''' in the combo list so rows with GroupID 0 show an empty choice.
    ''' </summary>
    Private Sub LoadClusterUsers()
        Dim usList As DTO.ClusterUser() = gLS.GetClusterUserList(CShort(Me.Tag))
        Dim arrUserList As DTO.ClusterUser() = (From ul In usList Where ul.ClusterUser = True Order By ul.Name).ToArray
        Dim groupList As List(Of DTO.Group) = GetGroupList()
        Dim dtUserList As New DataTable
        groupList.Insert(0, New DTO.Group With {.GroupID = 0, .GroupName = " ", .FilterType = "", .HideOffline = False, .RestrictionGroups = Nothing})

        Dim uRow As DataRow

        ' Order must match REMOTE_SHARE_USER. GroupName (2) holds the remote side's group name,
        ' which chkAllUserAccept matches by name; GroupID (7) feeds the combo.
        dtUserList.Columns.Add("ClusterUserID", GetType(Int32))
        dtUserList.Columns.Add("UserID", GetType(Int32))
        dtUserList.Columns.Add("GroupName", GetType(String))
        dtUserList.Columns.Add("IsMemberUser", GetType(Boolean))
        dtUserList.Columns.Add("IsAccept", GetType(Boolean))
        dtUserList.Columns.Add("LoginName", GetType(String))
        dtUserList.Columns.Add("DisplayName", GetType(String))
        dtUserList.Columns.Add("GroupID", GetType(Int32))
        dtUserList.Columns.Add("ErrorMessage", GetType(String))

        For Each ru As DTO.ClusterUser In arrUserList
            uRow = dtUserList.NewRow
            uRow(0) = ru.ClusterUserID
            uRow(1) = ru.UserID
            uRow(2) = ru.GroupName
            uRow(3) = ru.IsMemberUser
            uRow(4) = ru.IsAccept
            uRow(5) = ru.LoginName
            uRow(6) = ru.DisplayName
            uRow(7) = ru.GroupID
            ' No message is kept as empty text: the grid's readers CStr it, and DBNull would throw.
            uRow(8) = If(ru.ErrorMessage, String.Empty)
            dtUserList.Rows.Add(uRow)
        Next

        dgvClusterUsers.AutoGenerateColumns = False
        dgvClusterUsers.Columns.Clear()

        Dim colID As New DataGridViewTextBoxColumn()
        colID.DataPropertyName = "ClusterUserID"
        colID.Name = "ClusterUserID"
        colID.Visible = False
        dgvClusterUsers.Columns.Add(colID)

        Dim colUserID As New DataGridViewTextBoxColumn()
        colUserID.DataPropertyName = "UserID"
        colUserID.Name = "UserID"
        colUserID.Visible = False
        dgvClusterUsers.Columns.Add(colUserID)

        Dim colGroupName As New DataGridViewTextBoxColumn()
        colGroupName.DataPropertyName = "GroupName"
        colGroupName.Name = "GroupName"
        colGroupName.Visible = False
        dgvClusterUsers.Columns.Add(colGroupName)

        Dim colClusterUser As New DataGridViewTextBoxColumn()
        colClusterUser.DataPropertyName = "IsMemberUser"
        colClusterUser.Name = "IsMemberUser"
        colClusterUser.Visible = False
        dgvClusterUsers.Columns.Add(colClusterUser)

        Dim colAccept As New DataGridViewCheckBoxColumn()
        colAccept.DataPropertyName = "IsAccept"
        colAccept.Name = "Accept"
        colAccept.HeaderText = " "
        colAccept.Visible = True
        colAccept.Width = 50
        colAccept.SortMode = DataGridViewColumnSortMode.NotSortable
        dgvClusterUsers.Columns.Add(colAccept)

        Dim colLoginName As New DataGridViewTextBoxColumn()
        colLoginName.DataPropertyName = "LoginName"
        colLoginName.HeaderText = "Login Name"
        colLoginName.Name = "LoginName"
        colLoginName.ReadOnly = True
        colLoginName.Width = 170
        colLoginName.SortMode = DataGridViewColumnSortMode.Automatic
        dgvClusterUsers.Columns.Add(colLoginName)

        Dim colDisplayName As New DataGridViewTextBoxColumn()
        colDisplayName.DataPropertyName = "DisplayName"
        colDisplayName.HeaderText = "Display Name"
        colDisplayName.Name = "DisplayName"
        colDisplayName.Width = 170
        colDisplayName.ReadOnly = False
        colDisplayName.SortMode = DataGridViewColumnSortMode.NotSortable
        dgvClusterUsers.Columns.Add(colDisplayName)


        ' The combo stores GroupID and shows GroupName from the cached group list.
        Dim cmb As New DataGridViewComboBoxColumn
        cmb.DataSource = groupList
        cmb.DataPropertyName = "GroupID"
        cmb.DisplayMember = "GroupName"
        cmb.ValueMember = "GroupID"
        cmb.HeaderText = "Group"
        cmb.Name = "Group"
        cmb.Width = 170
        cmb.ReadOnly = False
        colDisplayName.SortMode = DataGridViewColumnSortMode.NotSortable
        dgvClusterUsers.Columns.Add(cmb)

        Dim colErrorMsg As New DataGridViewTextBoxColumn()
        colErrorMsg.DataPropertyName = "ErrorMessage"
        colErrorMsg.HeaderText = "Error Message"
        colErrorMsg.Name = "ErrorMessage"
        colErrorMsg.ReadOnly = True
        colErrorMsg.Visible = False
        dgvClusterUsers.Columns.Add(colErrorMsg)

        ' Unbound: DataBindingComplete and the change handlers set its icon and tooltip.
        Dim colErrorIMG As New DataGridViewImageColumn()
        colErrorIMG.HeaderText = ""
        colErrorIMG.Name = "ErrorImage"
        colErrorIMG.Width = 30
        colDisplayName.SortMode = DataGridViewColumnSortMode.NotSortable
        dgvClusterUsers.Columns.Add(colErrorIMG)

        dgvClusterUsers.DataSource = Nothing
        dgvClusterUsers.DataSource = dtUserList.DefaultView.ToTable

    End Sub

    ''' <summary>
    ''' Sorts each remote row into one of four lists for UpdateClusterUser, passed in that order. A
    ''' row counts as accepted only if it is checked and has a group other than 0. Members: accepted
    ''' go to acceptedMembers, others to releasedMembers. Non-members: accepted go to newlyAccepted,
    ''' others to notAccepted.
    ''' </summary>
    Private Sub SaveClusterUser()
        Dim acceptedMembers As New List(Of DTO.User)
        Dim notAccepted As New List(Of DTO.User)
        Dim releasedMembers As New List(Of DTO.User)
        Dim newlyAccepted As New List(Of DTO.User)
        Dim usr As DTO.User
        Dim row As DataGridViewRow
        ' Example: a member row with group 5 left unchecked goes to releasedMembers; a non-member
        ' row checked but with group 0 goes to notAccepted.
        For i As Integer = 0 To dgvClusterUsers.RowCount - 1
            row = dgvClusterUsers.Rows(i)
            usr = New DTO.User
            usr.ClusterUserID = CType(row.Cells(REMOTE_SHARE_USER.ClusterUserID).Value, Integer?)
            usr.UserID = CInt(row.Cells(REMOTE_SHARE_USER.UserId).Value)
            usr.DisplayName = CStr(row.Cells(REMOTE_SHARE_USER.DisplayName).Value)
            usr.GroupId = CInt(row.Cells(REMOTE_SHARE_USER.Group).Value)
            usr.IsAccept = CBool(row.Cells(REMOTE_SHARE_USER.Accept).Value)
            If CBool(row.Cells(REMOTE_SHARE_USER.IsMemberUser).Value) Then
                If usr.GroupId = 0 Then
                    releasedMembers.Add(usr)
                ElseIf usr.IsAccept = True Then
                    acceptedMembers.Add(usr)
                Else
                    releasedMembers.Add(usr)
                End If
            Else
                If usr.GroupId = 0 Then
                    notAccepted.Add(usr)
                ElseIf usr.IsAccept = True Then
                    newlyAccepted.Add(usr)
                Else
                    notAccepted.Add(usr)
                End If
            End If
        Next

        ' The record ID from Tag is passed as Short.
        gLS.UpdateClusterUser(CShort(Me.Tag), acceptedMembers, notAccepted, releasedMembers, newlyAccepted)
    End Sub

    ''' <summary>
    ''' Commits the Accept checkbox on click so ChangeErrorImage runs straight away.
    ''' </summary>
    Private Sub dgvClusterUsers_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvClusterUsers.CellContentClick
        If e.ColumnIndex = REMOTE_SHARE_USER.Accept Then
            dgvClusterUsers.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    ''' <summary>
    ''' Only Accept changes refresh the icon here; group changes reach GroupSelectionChanged through
    ''' the editing combo.
    ''' </summary>
    Private Sub dgvClusterUsers_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvClusterUsers.CellValueChanged
        If e.ColumnIndex = REMOTE_SHARE_USER.Accept Then
            ChangeErrorImage(e.RowIndex)
        End If
    End Sub

    ''' <summary>
    ''' Switches to programmatic editing and opens the editor as soon as a cell is entered, so one
    ''' click opens the combo or text box with its contents selected.
    ''' </summary>
    Private Sub dgvClusterUsers_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvClusterUsers.CellEnter
        dgvClusterUsers.EditMode = DataGridViewEditMode.EditProgrammatically
        dgvClusterUsers.CurrentCell = dgvClusterUsers.CurrentCell
        dgvClusterUsers.BeginEdit(True)
    End Sub

    ''' <summary>
    ''' Login names get a grey background; error messages, in a hidden column, get red text.
    ''' </summary>
    Private Sub dgvClusterUsers_CellFormatting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dgvClusterUsers.CellFormatting
        Select Case e.ColumnIndex
            Case REMOTE_SHARE_USER.LoginName
                e.CellStyle.BackColor = Color.FromKnownColor(KnownColor.ControlLight)
            Case REMOTE_SHARE_USER.ErrorMessage
                e.CellStyle.ForeColor = Color.FromKnownColor(KnownColor.Red)
        End Select
    End Sub

    ''' <summary>
    ''' Skipped while Tag is non-empty. A server message takes priority; with none and group 0, the
    ''' no-group message is used. The icon is set only on accepted rows: an accepted row with group
    ''' 0 and no message shows an icon with "Group required!".
    ''' </summary>
    Private Sub dgvClusterUsers_DataBindingComplete(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewBindingCompleteEventArgs) Handles dgvClusterUsers.DataBindingComplete
        Dim errorImageCell As DataGridViewCell
        Dim errMsg As String
        If String.IsNullOrEmpty(dgvClusterUsers.Tag) = True Then
            For Each frow As DataGridViewRow In dgvClusterUsers.Rows
                errMsg = CStr(frow.Cells(REMOTE_SHARE_USER.ErrorMessage).Value)

                If String.IsNullOrEmpty(errMsg) AndAlso frow.Cells(REMOTE_SHARE_USER.Group).Value = 0 Then
                    errMsg = NO_GROUP_MESSAGE
                End If

                errorImageCell = frow.Cells(REMOTE_SHARE_USER.ErrorImage)
                If CBool(frow.Cells(REMOTE_SHARE_USER.Accept).Value) AndAlso Not String.IsNullOrEmpty(errMsg) Then
                    errorImageCell.Value = SmallIconImageList.Images(IMAGE.ERROR_IMG)
                    errorImageCell.ToolTipText = errMsg
                Else
                    errorImageCell.Style.NullValue = Nothing
                End If
            Next
        End If


    End Sub

    ''' <summary>
    ''' The grid reuses one editing ComboBox across cells. Removing before adding keeps a single
    ''' SelectedValueChanged and a single Leave handler on it.
    ''' </summary>
    Private Sub dgvClusterUsers_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles dgvClusterUsers.EditingControlShowing
        If dgvClusterUsers.CurrentCell.ColumnIndex = REMOTE_SHARE_USER.Group AndAlso TypeOf e.Control Is ComboBox Then
            Dim cb As ComboBox = CType(e.Control, ComboBox)
            RemoveHandler cb.SelectedValueChanged, AddressOf GroupSelectionChanged
            AddHandler cb.SelectedValueChanged, AddressOf GroupSelectionChanged
            RemoveHandler cb.Leave, AddressOf RemoveGroupSelectionChangedHandler
            AddHandler cb.Leave, AddressOf RemoveGroupSelectionChangedHandler
        End If
    End Sub

    ''' <summary>
    ''' The row comes from the first selected cell, not from the combo. Any exception here is caught
    ''' and ignored, leaving the icon as it was.
    ''' </summary>
    Private Sub GroupSelectionChanged(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim cb As ComboBox = CType(sender, ComboBox)
            Dim rowIndex As Integer
            If cb Is Nothing Then
                Exit Sub
            End If

            ' SelectedValue is Nothing while the combo is still filling, and then nothing changes.
            If cb.SelectedValue Is Nothing Then
                Exit Sub
            End If
            rowIndex = dgvClusterUsers.SelectedCells(0).RowIndex
            Dim acceptCell As DataGridViewCheckBoxCell = CType(dgvClusterUsers.Rows(rowIndex).Cells(REMOTE_SHARE_USER.Accept), DataGridViewCheckBoxCell)
            Dim errMsg As String = CStr(dgvClusterUsers.Rows(rowIndex).Cells(REMOTE_SHARE_USER.ErrorMessage).Value)
            Dim errorImageCell As DataGridViewCell = dgvClusterUsers.Rows(rowIndex).Cells(REMOTE_SHARE_USER.ErrorImage)

            ' Example: an accepted row moved to group 3 keeps its icon if it has a server message,
            ' and loses it if it has none; moving it to 0 shows the icon.
            If CBool(acceptCell.Value) AndAlso (CBool(cb.SelectedValue = 0) OrElse Not String.IsNullOrEmpty(errMsg)) Then
                errorImageCell.Value = SmallIconImageList.Images(IMAGE.ERROR_IMG)
                errorImageCell.ToolTipText = IIf(String.IsNullOrEmpty(errMsg), NO_GROUP_MESSAGE, errMsg)
            Else
                errorImageCell.Value = Nothing
                errorImageCell.Style.NullValue = Nothing
                errorImageCell.ToolTipText = String.Empty
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reads the committed group cell. The icon shows only when the row is accepted and the group
    ''' is 0, so unlike DataBindingComplete, a server message alone does not show it; the message is
    ''' used only as the tooltip.
    ''' </summary>
    Private Sub ChangeErrorImage(ByVal rowIndex As Integer)
        Dim acceptCell As DataGridViewCheckBoxCell = CType(dgvClusterUsers.Rows(rowIndex).Cells(REMOTE_SHARE_USER.Accept), DataGridViewCheckBoxCell)
        Dim groupCell As DataGridViewComboBoxCell = CType(dgvClusterUsers.Rows(rowIndex).Cells(REMOTE_SHARE_USER.Group), DataGridViewComboBoxCell)
        Dim errMsg As String = CStr(dgvClusterUsers.Rows(rowIndex).Cells(REMOTE_SHARE_USER.ErrorMessage).Value)
        Dim errorImageCell As DataGridViewCell = dgvClusterUsers.Rows(rowIndex).Cells(REMOTE_SHARE_USER.ErrorImage)

        If CBool(acceptCell.Value) AndAlso groupCell.Value = 0 Then
            errorImageCell.Value = SmallIconImageList.Images(IMAGE.ERROR_IMG)
            errorImageCell.ToolTipText = IIf(String.IsNullOrEmpty(errMsg), NO_GROUP_MESSAGE, errMsg)
        Else
            errorImageCell.Value = Nothing
            errorImageCell.Style.NullValue = Nothing
            errorImageCell.ToolTipText = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' Unhooks the value handler when the shared combo loses focus, so its later use in other cells
    ''' does not run GroupSelectionChanged. EditingControlShowing hooks it again.
    ''' </summary>
    Private Sub RemoveGroupSelectionChangedHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        If TypeOf sender Is ComboBox Then
            Dim cb As ComboBox = CType(sender, ComboBox)
            RemoveHandler cb.SelectedValueChanged, AddressOf GroupSelectionChanged
        End If
    End Sub

    ''' <summary>
    ''' Acts only when the box is checked; unchecking leaves the rows as they are. Tag "AUTO_ACCEPT"
    ''' keeps DataBindingComplete from restyling during the loop.
    ''' </summary>
    Private Sub chkAllUserAccept_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAllUserAccept.CheckedChanged
        If Me.chkAllUserAccept.Checked Then

            Dim groupList As List(Of DTO.Group) = GetGroupList()

            dgvClusterUsers.Tag = "AUTO_ACCEPT"
            For i As Integer = 0 To dgvClusterUsers.RowCount - 1

                Dim r = dgvClusterUsers.Rows(i)

                ' Setting Accept raises CellValueChanged, so rows that end up with no group still
                ' get the error icon from ChangeErrorImage.
                CType(r.Cells(REMOTE_SHARE_USER.Accept), DataGridViewCheckBoxCell).Value = True

                Dim groupName As String = CStr(r.Cells(REMOTE_SHARE_USER.GroupName).Value)
                ' Exact name match against the cached list, which includes the blank group " "
                ' with ID 0. Only rows still at group 0 take the matched ID.
                Dim gr As DTO.Group = groupList.Where(Function(g) g.GroupName = groupName).FirstOrDefault
                If gr IsNot Nothing Then
                    Dim groupCell = r.Cells(REMOTE_SHARE_USER.Group)
                    If CInt(groupCell.Value) = 0 Then
                        groupCell.Value = gr.GroupID
                        Dim errorImageCell As DataGridViewCell = r.Cells(REMOTE_SHARE_USER.ErrorImage)
                        errorImageCell.Value = Nothing
                        errorImageCell.Style.NullValue = Nothing
                        errorImageCell.ToolTipText = String.Empty
                    End If
                End If

            Next

            dgvClusterUsers.Tag = String.Empty

        End If
    End Sub

    Private Sub frmLinkServer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        IdentificationNameToolTip.SetToolTip(Me.txtIdentificationName, "This identification name should match with the Remote VeldaLor Server.")
    End Sub

    ''' <summary>
    ''' Fetched once per form instance. The same list object is returned each time, so changes to it
    ''' persist.
    ''' </summary>
    Private Function GetGroupList() As List(Of DTO.Group)
        If GROUPS_LIST Is Nothing Then
            GROUPS_LIST = gLS.GetGroupList.ToList
        End If
        Return GROUPS_LIST
    End Function

    ''' <summary>
    ''' A two-state button driven by its Text. "Edit" shows the textbox and Cancel and becomes
    ''' "Update". "Update" validates, stores the address at once through gLS (apart from OK), and
    ''' tells Main.
    ''' </summary>
    Private Sub btnEditLSIP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditLSIP.Click

        Try
            ' Visibility is set before branching; the Update branch then overrides it.
            Dim isEdit As Boolean = btnEditLSIP.Text.Equals("Edit")
            Me.btnCancelLSIP.Visible = isEdit
            Me.txtLinkserverIP.Visible = isEdit
            Me.lblLinkserverIP.Visible = Not isEdit

            If isEdit = False Then
                If ValidateLinkserverIP() Then
                    btnEditLSIP.Visible = False
                    Me.btnCancelLSIP.Visible = False
                    lblLinkserverIP.ForeColor = Color.Gray
                    lblLinkserverIP.Text = "Updating..."
                    lblLinkserverIP.Visible = True
                    ' Lets "Updating..." paint before the update call runs.
                    Application.DoEvents()

                    gLS.UpdateClusterLinkserverIP(CShort(Me.Tag), txtLinkserverIP.Text)

                    ' The backup in Tag changes only after a successful update, so Cancel restores
                    ' the last saved address.
                    txtLinkserverIP.Tag = txtLinkserverIP.Text
                    lblLinkserverIP.Text = txtLinkserverIP.Text
                    lblLinkserverIP.ForeColor = Color.Black
                    btnEditLSIP.Text = "Edit"
                    Main.UpdateClusterLinkserver(Me.Tag, txtLinkserverIP.Text)
                Else
                    ' An empty address stays open for editing, with Cancel.
                    Me.btnCancelLSIP.Visible = True
                    Me.txtLinkserverIP.Visible = True
                    Me.lblLinkserverIP.Visible = False
                End If
            Else
                txtLinkserverIP.Focus()
                btnEditLSIP.Text = "Update"
            End If

            ChangeLSIPEditPosition()
        Catch ex As Exception
            ' After an error the textbox and both buttons show so the user can retry or cancel;
            ' the button text stays "Update".
            lblLinkserverIP.Visible = False
            txtLinkserverIP.Visible = True
            btnEditLSIP.Visible = True
            btnCancelLSIP.Visible = True
            If ex.InnerException Is Nothing Then
                MsgBox(ex.Message)
            Else
                MsgBox(ex.Message & "-" & ex.InnerException.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Places the button 20 px right of the label in the Edit state and 8 px right of the textbox
    ''' otherwise; a label at Left 120 and Width 90 puts it at 230.
    ''' </summary>
    Private Sub ChangeLSIPEditPosition()
        If btnEditLSIP.Visible = False Then btnEditLSIP.Visible = True

        Dim pos As Int16

        If btnEditLSIP.Text.Equals("Edit") Then
            pos = lblLinkserverIP.Left + lblLinkserverIP.Width + 20
        Else
            pos = txtLinkserverIP.Left + txtLinkserverIP.Width + 8
        End If

        btnEditLSIP.Left = pos
    End Sub

    ''' <summary>
    ''' Restores the address from the textbox Tag backup and returns to the Edit state.
    ''' </summary>
    Private Sub btnCancelLSIP_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancelLSIP.Click
        btnEditLSIP.Text = "Edit"
        btnCancelLSIP.Visible = False
        txtLinkserverIP.Visible = False
        lblLinkserverIP.ForeColor = Color.Black
        lblLinkserverIP.Visible = True

        txtLinkserverIP.Text = CStr(txtLinkserverIP.Tag)
        lblLinkserverIP.Text = txtLinkserverIP.Text

        ChangeLSIPEditPosition()
    End Sub

End Class
