' Creates or edits one group record and its optional filter against other groups. The caller sets
' Tag to a group ID (0 for new) and calls LoadData, which fills the name and filter option and
' lists every group as a checkable item. The option buttons enable that list only when a filter is
' chosen. On OK, the name is checked, the Group is built and added or updated, and the chosen
' group names are left in RESTRICTIONGROUPS for the caller.
Imports BELREDOR.OMLSDB.DTO
Public Class frmGroup
    ''' <summary>
    ''' Cleared on each OK click and filled only when a filter is chosen, for example "Admin,
    ''' Staff".
    ''' </summary>
    Public RESTRICTIONGROUPS As String
    ''' <summary>
    ''' Indexes into the list view's image list; only GROUP is used here.
    ''' </summary>
    Enum IMAGE
        GROUP = 0
        USER = 1
    End Enum

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        RESTRICTIONGROUPS = String.Empty
        If Not (Trim(txtGroupName.Text).Length = 0) Then
            errP.SetError(txtGroupName, "")
            Try
                Me.Cursor = Cursors.WaitCursor
                ' A name such as "Sales,East" is saved as "Sales East".
                If (txtGroupName.Text.Contains(",")) Then txtGroupName.Text = Replace(txtGroupName.Text, ",", " ")
                Dim o As New Group With {
                    .GroupID = Me.Tag,
                    .GroupName = txtGroupName.Text,
                    .FilterType = GetFilterType()}
                ' Restrictions are collected only for the GG or DG filter; with no filter they
                ' stay unset.
                If Not String.IsNullOrEmpty(o.FilterType) Then
                    o.RestrictionGroups = CollectGroupRestriction()
                    RESTRICTIONGROUPS = String.Join(", ", o.RestrictionGroups.Select(Function(r) r.DisplayName).ToArray)
                End If
                ' Tag 0 means a new group; the ID returned by AddGroup is stored back so the
                ' caller can read it.
                If Me.Tag = 0 Then
                    Me.Tag = gLS.AddGroup(o)
                Else
                    gLS.UpdateGroup(o)
                End If
                Me.Cursor = Cursors.Default
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            Catch ex As Exception
                Me.Cursor = Cursors.Default
                If ex.InnerException Is Nothing Then
                    MsgBox(ex.Message)
                Else
                    MsgBox(ex.Message & "-" & ex.InnerException.Message)
                End If
            End Try
        Else
            errP.SetError(txtGroupName, "Required!")
        End If
    End Sub

    ''' <summary>
    ''' The ID comes from the item Tag that LoadListView set.
    ''' </summary>
    Private Function CollectGroupRestriction() As List(Of GroupRestriction)
        If optNoneGroup.Checked Then
            Return Nothing
        End If
        Dim l As New List(Of GroupRestriction)
        Dim ckItems As ListView.CheckedListViewItemCollection = lstUsers.CheckedItems
        Dim item As ListViewItem
        For Each item In ckItems
            l.Add(New GroupRestriction() With {.RestrictionGroupID = item.Tag, .DisplayName = item.Text})
        Next
        Return l
    End Function

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public Function GetFilterType() As String
        If optGrandGroup.Checked Then
            Return "GG"
        ElseIf optDeniedGroup.Checked Then
            Return "DG"
        Else
            Return String.Empty
        End If
    End Function

    Public Sub LoadData()

        Dim grp As New Group
        GroupTabControl.SelectedIndex = 0
        txtGroupName.Select()
        ' Only a positive Tag loads a stored group; the 30-character limit is set only on this
        ' path.
        If Val(Me.Tag) > 0 Then
            grp = gLS.GetGroup(CShort(Me.Tag))
            txtGroupName.Text = grp.GroupName
            txtGroupName.MaxLength = 30
            txtGroupName.SelectAll()
            ' Any stored code other than GG or DG shows as no filter.
            Select Case grp.FilterType
                Case "GG"
                    optGrandGroup.Checked = True
                Case "DG"
                    optDeniedGroup.Checked = True
                Case Else
                    optNoneGroup.Checked = True
            End Select
        End If
        LoadListView(grp.RestrictionGroups)
    End Sub

    Private Sub LoadListView(ByVal gr As List(Of GroupRestriction))


        Dim grp As Group() = gLS.GetGroupList()
        lstUsers.Columns.Clear()
        lstUsers.Columns.Add("Group", (lstUsers.Width - 4), HorizontalAlignment.Left)
        lstUsers.Sorting = SortOrder.None
        lstUsers.Items.Clear()
        For Each g As Group In grp
            Dim item As ListViewItem = lstUsers.Items.Add(g.GroupName, IMAGE.GROUP)
            item.Tag = g.GroupID
            If gr Is Nothing = False Then
                ' A group is checked when its ID appears in the restriction list; checking it
                ' fires ItemChecked, which bolds it.
                If gr.Where(Function(r) r.RestrictionGroupID = g.GroupID).Count > 0 Then
                    item.Checked = True
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' One handler serves all three options, so any change re-evaluates whether the list is
    ''' enabled.
    ''' </summary>
    Private Sub optGrandGroup_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optGrandGroup.CheckedChanged, optDeniedGroup.CheckedChanged, optNoneGroup.CheckedChanged
        EnableRestriction()
    End Sub

    Private Sub EnableRestriction()
        If optNoneGroup.Checked Then
            lstUsers.Enabled = False
        Else
            lstUsers.Enabled = True
        End If
    End Sub

    Private Sub lstUsers_ItemChecked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lstUsers.ItemChecked
        ' Bold marks checked items, and regular type marks unchecked ones.
        e.Item.Font = New Font(lstUsers.Font, IIf(e.Item.Checked, FontStyle.Bold, FontStyle.Regular))
    End Sub

End Class
