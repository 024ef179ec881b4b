' Drives the main form's list pane, which is one shared ListView that is rebuilt to show either
' the configured services or the user groups, plus the toolbar, menu and status-bar handlers
' around it. The ListView's Tag string ("SERVICE", "GROUP", "USER", "LS", ...) records which
' content is loaded, and refresh, double-click and selection handlers branch on it. The service
' rows keep their index into m_services in each item's Tag, so start and stop can map a row back
' to the service name, display name, description and executable columns. Group rows keep the group
' ID in their Tag for the edit and delete dialogs. Starting or stopping a service goes through
' Service.InstallService and UninstallService, then refreshes button states, starts the
' status-polling thread and stretches the refresh timer.
Imports AlreNex.modCommon
Imports AlreNex.Helper
Imports System.IO.Pipes
Partial Public Class Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Header that currently carries the "&gt; " or "&lt; " sort prefix; it is shared by every list
    ''' sorted through SortingListView, so its prefix is removed before another column is marked.
    ''' </summary>
    Private m_SortingColumn As ColumnHeader
    ''' <summary>
    ''' Background thread running PollServerStatus; RefreshStatusText starts a new one only when
    ''' this one is no longer alive, so it must already hold a thread before that method is called.
    ''' </summary>
    Private _pipeThread As Threading.Thread
    ''' <summary>
    ''' Timer whose Interval is raised to 10000 ms after a service start or stop.
    ''' </summary>
    Private _refreshTimer As System.Timers.Timer

    Friend WithEvents tStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents FoldersToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolBarToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusBarToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FoldersToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents lstView As System.Windows.Forms.ListView
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel As System.Windows.Forms.ToolStripStatusLabel

    ''' <summary>
    ''' Rebuilds the list as the services view from m_services, with one row per first-dimension
    ''' index; visibleListView = False refreshes the rows without showing the list, which
    ''' mnuServiceStop_Click relies on.
    ''' </summary>
    Private Sub LoadServices(Optional ByVal visibleListView As Boolean = True)
        If visibleListView AndAlso Not lstView.Visible Then
            lstView.Visible = True
        End If
        Try
            Cursor.Current = Cursors.WaitCursor
            lstView.Items.Clear()
            lstView.Columns.Clear()
            lstView.Sorting = SortOrder.None
            lstView.Tag = "SERVICE"
            lstView.ContextMenuStrip = cmsServices
            lstView.Columns.Add("Service Name", 150, HorizontalAlignment.Left)
            lstView.Columns.Add("Status", 70, HorizontalAlignment.Left)
            lstView.Columns.Add("Port(s)", 200, HorizontalAlignment.Left)
            lstView.Columns.Add("Description", 230, HorizontalAlignment.Left)
            Dim li As ListViewItem
            Dim sc As ServiceProcess.ServiceController = Nothing
            ' Columns of m_services used here: 0 is the name passed to ServiceController, 1 the
            ' row text, 3 the Port(s) cell and 2 the Description cell.
            For i = 0 To UBound(m_services)
                li = lstView.Items.Add(m_services(i, 1), "SERVICE")
                ' The row keeps its array index, not the service name, so sorting the list does
                ' not break the lookup in start and stop.
                li.Tag = i
                Try
                    sc = New ServiceProcess.ServiceController(m_services(i, 0))
                    li.SubItems.Add(sc.Status.ToString)
                    ' Any status other than Running (Stopped, Paused, a pending state) gets the
                    ' "SERVICE_S" image.
                    If sc.Status.ToString.ToUpperInvariant <> "RUNNING" Then
                        li.ImageKey = "SERVICE_S"
                    End If
                Catch ex As Exception
                    ' When the controller cannot be created or queried, the status cell is left
                    ' blank; the selection handler treats "" like Stopped, so Run stays available.
                    li.ImageKey = "SERVICE_S"
                    li.SubItems.Add("")
                End Try
                li.SubItems.Add(m_services(i, 3))
                li.SubItems.Add(m_services(i, 2))
                ' Disposed and cleared on every pass, so a constructor failure on the next row
                ' leaves sc as Nothing instead of disposing an old controller twice.
                If sc IsNot Nothing Then sc.Dispose()
                sc = Nothing
            Next
            ' Selecting the first row fires ItemSelectionChanged, which sets Run/Stop for that
            ' service; an exception here falls to the outer Catch and is shown in a message box.
            lstView.Items(0).Selected = True
            dispCount()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' The record count follows whichever list is visible, checked in order: the plugin panel
    ''' first, then the shared list, then the cluster link-server list; with none visible the label
    ''' is emptied.
    ''' </summary>
    Private Sub dispCount()
        Dim loStr As String
        If pnlPlugin.Visible Then
            loStr = lstvPlugin.Items.Count & " Records"
        ElseIf lstView.Visible Then
            loStr = lstView.Items.Count & " Records"
        ElseIf lstvClusterLinkserver.Visible Then
            loStr = lstvClusterLinkserver.Items.Count & " Records"
        Else : loStr = String.Empty
        End If
        ToolStripStatusLabel.Text = loStr
    End Sub

#Region "Status"
    Private Sub ClearStatusText()
        ToolStripLSStatus.Text = ""
        ToolStripLSStatus.ForeColor = Color.Black
        ToolStripCSStatus.Text = ""
        ToolStripCSStatus.ForeColor = Color.Black
    End Sub

    ''' <summary>
    ''' Always sets the status label to the stopped text in red, then makes sure a polling thread is
    ''' running; the label is not set to any other value in this method.
    ''' </summary>
    Private Sub RefreshStatusText()
        ' show current LS status
        ClearStatusText()

        ToolStripLSStatus.Text = "VeldaLor Server Status: STOPPED!"
        ToolStripLSStatus.ForeColor = Color.Red

        ToolStripCSStatus.Text = ""
        ToolStripCSStatus.ForeColor = Color.Black

        ' IsAlive is read without a null check, so _pipeThread must be assigned before the first
        ' refresh.
        If Not _pipeThread.IsAlive Then
            _pipeThread = New Threading.Thread(AddressOf PollServerStatus)
            _pipeThread.Start()
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Restart is a stop followed by a start of whichever row is selected, so the first row is
    ''' selected first; errors are written to the log file instead of being shown.
    ''' </summary>
    Private Sub RestartLSservice()
        Try
            If lstView.Items.Count > 0 Then
                lstView.Items(0).Selected = True
            End If
            tsbStop_Click(Nothing, Nothing)
            tsbRun_Click(Nothing, Nothing)
        Catch ex As Exception
            Func.AppendFile("RestartLSservice: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Hides and disables Run/Stop for views that do not manage services; separator 1 is hidden
    ''' only when the pro status label is not showing either.
    ''' </summary>
    Private Sub ResetTBButtons()
        tsbRun.Enabled = False
        tsbStop.Enabled = False
        tsbRun.Visible = False
        tsbStop.Visible = False
        ToolStripSeparator3.Visible = False
        If Not ToolStripLSProStatus.Visible Then ToolStripSeparator1.Visible = False
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.Close()
    End Sub

    Private Sub ToolBarToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        ToolBarToolStripMenuItem.Checked = Not ToolBarToolStripMenuItem.Checked
        tStrip.Visible = ToolBarToolStripMenuItem.Checked
    End Sub

    Private Sub StatusBarToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        StatusBarToolStripMenuItem.Checked = Not StatusBarToolStripMenuItem.Checked
        StatusStrip.Visible = StatusBarToolStripMenuItem.Checked
    End Sub

    Private Sub ToggleFoldersVisible()
        FoldersToolStripMenuItem.Checked = Not FoldersToolStripMenuItem.Checked
        FoldersToolStripButton.Checked = FoldersToolStripMenuItem.Checked
        SplitContainer.Panel1Collapsed = Not FoldersToolStripMenuItem.Checked
    End Sub

    Private Sub FoldersToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        ToggleFoldersVisible()
    End Sub

    ''' <summary>
    ''' The toolbar button also reruns the resize handler, because collapsing Panel1 changes the
    ''' space the right-hand panels get.
    ''' </summary>
    Private Sub FoldersToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        ToggleFoldersVisible()
        Main_Resize(Nothing, Nothing)
    End Sub

    'Sorting process:
    Private Sub lstView_ColumnClick(ByVal sender As Object, ByVal e As ColumnClickEventArgs)
        SortingListView(lstView, e)
    End Sub

    ' sorting of ListView and add up and down arrowheads to show sorting column and order
    Private Sub SortingListView(ByVal lst As ListView, ByVal e As ColumnClickEventArgs)
        Dim newSortingColumn As ColumnHeader = lst.Columns(e.Column)
        Dim newOrder As SortOrder

        If m_SortingColumn Is Nothing Then
            newOrder = SortOrder.Ascending
        Else
            If newSortingColumn.Equals(m_SortingColumn) Then
                If m_SortingColumn.Text.StartsWith("> ") Then
                    newOrder = SortOrder.Descending
                Else
                    newOrder = SortOrder.Ascending
                End If
            Else
                newOrder = SortOrder.Ascending
            End If
            ' Drops the two-character prefix ("> " or "< ") from the previously marked header
            ' before the new header is marked.
            m_SortingColumn.Text = m_SortingColumn.Text.Substring(2)
        End If
        m_SortingColumn = newSortingColumn

        If newOrder = SortOrder.Ascending Then
            m_SortingColumn.Text = "> " & m_SortingColumn.Text
        Else
            m_SortingColumn.Text = "< " & m_SortingColumn.Text
        End If

        ' A new comparer is installed on every click, so the ListView sorts with the chosen column
        ' and order even though its Sorting property was set to None when the view was loaded.
        lst.ListViewItemSorter = New ListViewComparer(e.Column, newOrder)
        lst.Sort()
    End Sub

    Private Sub lstView_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
        Select Case lstView.Tag
            Case "GROUP" : mnuGroupEdit_Click(Nothing, Nothing)
            Case "USER" : mnuUserEdit_Click(Nothing, Nothing)
        End Select
    End Sub

    ''' <summary>
    ''' Reads only lstView, never sender or e, which is why the start and stop handlers can call it
    ''' with Nothing to resync buttons after changing a row.
    ''' </summary>
    Private Sub lstView_ItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs)
        Dim selCount As Integer = lstView.SelectedItems.Count
        Dim selected As Boolean = (selCount > 0)
        Select Case lstView.Tag
            Case "GROUP"
                mnuGroupEdit.Enabled = selected
                mnuGroupDelete.Enabled = selected
            Case "USER"
                mnuUserEdit.Enabled = selected
                mnuUserDelete.Enabled = selected
                ' Edit menu should not be enabled if more than 1 item is selected
                If selCount > 1 Then
                    mnuUserEdit.Enabled = False
                End If
                ' A single selected row with the "ADMIN" image cannot be deleted, even though
                ' Delete was enabled just above.
                If selected AndAlso selCount = 1 AndAlso lstView.SelectedItems(0).ImageKey = "ADMIN" Then mnuUserDelete.Enabled = False
            Case "LS"
                mnuLsEdit.Enabled = selected
                mnuLsDelete.Enabled = selected
            Case "SERVICE"
                If selected Then
                    mnuServiceProperties.Enabled = True
                    ' Run/Stop follow the status text in column 1: Running allows only Stop,
                    ' Paused allows both, Stopped or blank allows only Run, and any other state
                    ' (such as a pending one) disables both.
                    Select Case lstView.SelectedItems(0).SubItems(1).Text.ToUpperInvariant
                        Case "RUNNING"
                            tsbRun.Enabled = False
                            tsbStop.Enabled = True
                        Case "PAUSED"
                            tsbRun.Enabled = True
                            tsbStop.Enabled = True
                        Case "STOPPED", ""
                            tsbRun.Enabled = True
                            tsbStop.Enabled = False
                        Case Else
                            tsbRun.Enabled = False
                            tsbStop.Enabled = False
                    End Select
                Else
                    tsbRun.Enabled = False
                    tsbStop.Enabled = False
                    mnuServiceProperties.Enabled = False
                End If
                ' The context menu items copy the toolbar buttons' state, so both stay in step.
                mnuServiceStart.Enabled = tsbRun.Enabled
                mnuServiceStop.Enabled = tsbStop.Enabled
        End Select
    End Sub

    Private Sub btnLinkServer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLinkServer.Click
        resetButtons()
        lblBtnLinkServer.BorderStyle = BorderStyle.FixedSingle
        ResetTBButtons()
        LoadLS()
    End Sub

    ''' <summary>
    ''' Service buttons are shown after the generic reset hides them; when the pro status label is
    ''' hidden, separator 1 is shown in place of separator 3.
    ''' </summary>
    Private Sub btnServices_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnServices.Click
        resetButtons()
        lblBtnServices.BorderStyle = BorderStyle.FixedSingle
        ResetTBButtons()
        LoadServices(True)
        tsbRun.Visible = True
        tsbStop.Visible = True
        ToolStripSeparator3.Visible = True
        If Not ToolStripLSProStatus.Visible Then
            ToolStripSeparator3.Visible = False
            ToolStripSeparator1.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Clears every navigation highlight and hides all right-hand panels; each click handler then
    ''' highlights its own label and shows one panel.
    ''' </summary>
    Private Sub resetButtons()
        lblBtnLinkServer.BorderStyle = BorderStyle.None
        lblBtnServices.BorderStyle = BorderStyle.None
        lblBtnGroups.BorderStyle = BorderStyle.None
        lblBtnUsers.BorderStyle = BorderStyle.None
        lblBtnPlugin.BorderStyle = BorderStyle.None
        lblBtnClusterLinkServer.BorderStyle = BorderStyle.None

        lstView.MultiSelect = False
        If lstView.Visible Then lstView.Visible = False
        If pnlLS.Visible Then pnlLS.Visible = False
        If pnlPlugin.Visible Then pnlPlugin.Visible = False
        If Me.pnlCentralLog.Visible Then pnlCentralLog.Visible = False
        If pnlClusterLinkserver.Visible Then pnlClusterLinkserver.Visible = False
    End Sub

    ''' <summary>
    ''' Reloads the view named by the list's Tag, then always resets the server status text and
    ''' ensures the polling thread is running.
    ''' </summary>
    Private Sub tsbRefresh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsbRefresh.Click
        Select Case lstView.Tag
            Case "SERVICE" : LoadServices(True)
            Case "GROUP" : LoadGroups()
            Case "USER" : LoadUsers()
            Case "PLUGIN" : LoadPlugin()
            Case "LS" : LoadLS()
            Case "CLUSTERLINKSERVER" : SetNewClusterUserAvailableCount() : LoadClusterLinkserver()
        End Select
        RefreshStatusText()
    End Sub
    ''' <summary>
    ''' Starts the selected service by installing it from the executable named in column 4 of
    ''' m_services, resolved against GetCurDir(). A missing file is thrown as an exception so it
    ''' goes through the same Catch path as an install failure.
    ''' </summary>
    Private Sub mnuServiceStart_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuServiceStart.Click
        If lstView.SelectedItems.Count = 0 Then Exit Sub
        Dim CanInstall As Boolean = False
        Me.Cursor = Cursors.WaitCursor
        Dim i As Integer = CInt(lstView.SelectedItems(0).Tag)
        Dim ApplicationPath As String = IO.Path.Combine(GetCurDir(), m_services(i, 4))
        Try
            If Not IO.File.Exists(ApplicationPath) Then
                Throw New Exception("This application is not properly installed!" & vbNewLine & vbNewLine &
                                    "The following file is missing:" & vbNewLine &
                                    ApplicationPath & vbNewLine & vbNewLine &
                                    "Please reinstall!")
            End If
            Dim isForce As Boolean = True
            ' When the license check fails, Exit Try skips the install with CanInstall still
            ' False, so the status refresh below is skipped too.
            If Not CheckVersionLicense(isForce) Then Exit Try
            CanInstall = True
            If Service.InstallService(m_services(i, 0), m_services(i, 1), m_services(i, 2), ApplicationPath) Then
                ' The row is marked Running only when InstallService returns True; otherwise the
                ' row keeps its earlier text.
                lstView.SelectedItems(0).SubItems(1).Text = "Running"
                lstView.SelectedItems(0).ImageKey = "SERVICE"
            End If
        Catch ex As Exception
            ' error occured during start service...
            Service.UninstallService(m_services(i, 0))
            lstView.SelectedItems(0).SubItems(1).Text = ""
            lstView.SelectedItems(0).ImageKey = "SERVICE_S"
            Dim msg As String = ex.Message
            ' Adds the run-as-administrator hint only when the error text contains the
            ' service-start failure wording.
            If msg.Contains("Unable to start this service") Then
                msg &= vbNewLine & "For permission related issues, Try running AlreNex.exe by right click > Run as Administrator."
            End If
            MsgBox(msg, MsgBoxStyle.Critical)
        End Try
        ' Recomputes Run/Stop from the updated status cell.
        lstView_ItemSelectionChanged(Nothing, Nothing)
        Me.Cursor = Cursors.Default
        If CanInstall Then
            RefreshStatusText()
        End If
        _refreshTimer.Interval = 10000 ' give more time to start service first
    End Sub

    ''' <summary>
    ''' Stops the selected service by uninstalling it. If another view is loaded, services are
    ''' reloaded without being shown, and the first row, which LoadServices selects, becomes the
    ''' target.
    ''' </summary>
    Private Sub mnuServiceStop_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuServiceStop.Click
        If lstView.Tag <> "SERVICE" Then LoadServices(False)
        If lstView.SelectedItems.Count = 0 Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        Try
            Dim i As Integer = CInt(lstView.SelectedItems(0).Tag)
            Service.UninstallService(m_services(i, 0))
            ' A blank status makes the selection handler enable Run and disable Stop.
            lstView.SelectedItems(0).SubItems(1).Text = ""
            lstView.SelectedItems(0).ImageKey = "SERVICE_S"
        Catch ex As Exception

            MsgBox(ex.Message)
        End Try
        lstView_ItemSelectionChanged(Nothing, Nothing)
        Me.Cursor = Cursors.Default
        RefreshStatusText()
        _refreshTimer.Interval = 10000 ' give more time to start service first

    End Sub
    ''' <summary>
    ''' The toolbar Run and Stop buttons share the menu handlers, so both paths run the same checks.
    ''' </summary>
    Private Sub tsbRun_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsbRun.Click
        mnuServiceStart_Click(Nothing, Nothing)
    End Sub
    Private Sub tsbStop_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsbStop.Click
        mnuServiceStop_Click(Nothing, Nothing)
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        frmAbout.ShowDialog()
    End Sub

    Private Sub optLSPro_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    ''' <summary>
    ''' Opens the folder picker at the current log path when one is typed, and replaces the text
    ''' only when the user confirms with OK.
    ''' </summary>
    Private Sub btnLogBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLogBrowse.Click
        Dim oFBrowse As New FolderBrowserDialog()
        oFBrowse.RootFolder = Environment.SpecialFolder.Desktop
        If txtLogPath.Text <> "" Then oFBrowse.SelectedPath = txtLogPath.Text
        oFBrowse.Description = "Select the directory to write Log"
        If oFBrowse.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtLogPath.Text = oFBrowse.SelectedPath
        End If
        oFBrowse = Nothing
    End Sub

    ''' <summary>
    ''' Opens the fixed product page with the desktop's default handler.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Func.OpenWithDesktop("http://www.vendor.example/corporate-messenger.aspx")
    End Sub

    ''' <summary>
    ''' Rebuilds the list as the groups view from gLS.GetGroupList, starting with New enabled and
    ''' Edit/Delete disabled until a row is selected.
    ''' </summary>
    Private Sub LoadGroups()
        Try
            Cursor.Current = Cursors.WaitCursor
            mnuGroupNew.Enabled = True
            mnuGroupEdit.Enabled = False
            mnuGroupDelete.Enabled = False
            ResetTBButtons()

            lstView.Items.Clear()
            lstView.Columns.Clear()
            lstView.Sorting = SortOrder.None
            lstView.Tag = "GROUP"
            lstView.ContextMenuStrip = cmsGroup
            lstView.Columns.Add("Group Name", 200, HorizontalAlignment.Left)
            lstView.Columns.Add("Restrictions", 350, HorizontalAlignment.Left)

            Dim LI As ListViewItem

            Dim ss As String
            For Each grp As BELREDOR.OMLSDB.DTO.Group In gLS.GetGroupList
                LI = lstView.Items.Add(grp.GroupName, "GROUP")
                ' The group ID kept here is what the edit and delete handlers pass on.
                LI.Tag = grp.GroupID

                ss = String.Empty
                ' Restrictions are listed only when the group has a filter type. Example:
                ' FilterType "GG" with restriction names A and B gives "Grant: A, B".
                If Not String.IsNullOrEmpty(grp.FilterType) Then
                    ss = String.Join(", ", grp.RestrictionGroups.Select(Function(r) r.DisplayName).ToArray)

                End If

                If ss.Length > 0 Then
                    LI.SubItems.Add(getFilterCaption(grp.FilterType) + ss)
                Else : LI.SubItems.Add("")
                End If
            Next

            dispCount()
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            Cursor.Current = Cursors.Default
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the group dialog with Tag 0 and, after OK, appends a row using the dialog's name, Tag
    ''' and restriction text; the list is not reloaded.
    ''' </summary>
    Private Sub mnuGroupNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuGroupNew.Click
        Dim f As New frmGroup()
        Try
            Cursor = Cursors.WaitCursor
            With f
                .Tag = 0
                .LoadData()
                If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    Dim LI As ListViewItem = lstView.Items.Add(.txtGroupName.Text, "GROUP")
                    LI.Tag = .Tag
                    If Not String.IsNullOrEmpty(.RESTRICTIONGROUPS) Then
                        LI.SubItems.Add(getFilterCaption(.GetFilterType) + .RESTRICTIONGROUPS)
                    Else : LI.SubItems.Add("")
                    End If
                    dispCount()
                End If
            End With
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Cursor = Cursors.Default
        ' The dialog is disposed whether it was confirmed, cancelled or failed.
        f.Dispose()
        f = Nothing
    End Sub

    ''' <summary>
    ''' Opens the dialog with the selected row's group ID and, after OK, updates that row's name and
    ''' restriction cell in place.
    ''' </summary>
    Private Sub mnuGroupEdit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuGroupEdit.Click
        If lstView.Items.Count = 0 Then Exit Sub
        If lstView.SelectedItems.Count = 0 Then Exit Sub
        Dim f As New frmGroup()
        Try
            Cursor = Cursors.WaitCursor
            With f
                .Tag = lstView.SelectedItems(0).Tag
                .LoadData()
                If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    Dim LI As ListViewItem = lstView.SelectedItems(0)
                    LI.Text = .txtGroupName.Text
                    If Not String.IsNullOrEmpty(.RESTRICTIONGROUPS) Then
                        LI.SubItems(1).Text = getFilterCaption(.GetFilterType) + .RESTRICTIONGROUPS
                    Else
                        LI.SubItems(1).Text = ""
                    End If
                End If
            End With
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Cursor = Cursors.Default
        f.Dispose()
        f = Nothing
    End Sub

    ''' <summary>
    ''' The row is removed only after the user confirms and DeleteGroup returns True; a False result
    ''' leaves the list unchanged without a message.
    ''' </summary>
    Private Sub mnuGroupDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuGroupDelete.Click
        If lstView.Items.Count = 0 Then Exit Sub
        If lstView.SelectedItems.Count = 0 Then Exit Sub
        Try
            If MsgBox("Are you sure to delete this item ?", MsgBoxStyle.YesNo, "Group") <> MsgBoxResult.Yes Then Exit Sub
            If gLS.DeleteGroup(CInt(lstView.SelectedItems(0).Tag)) Then
                lstView.SelectedItems(0).Remove()
                dispCount()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Group")
        End Try
    End Sub

    Private Sub btnGroups_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGroups.Click
        resetButtons()
        lblBtnGroups.BorderStyle = BorderStyle.FixedSingle
        If Not lstView.Visible Then lstView.Visible = True
        LoadGroups()
    End Sub

    ''' <summary>
    ''' Loads the groups view only if it is not already shown, so the new row is appended to the
    ''' groups list and not to another view.
    ''' </summary>
    Private Sub mnuFileNewGroup_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFileNewGroup.Click
        resetButtons()
        lblBtnGroups.BorderStyle = BorderStyle.FixedSingle
        If Not lstView.Visible Then lstView.Visible = True
        If lstView.Tag <> "GROUP" Then LoadGroups()
        mnuGroupNew_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Maps a filter type code to its caption prefix; any other code, including empty, gives no
    ''' prefix.
    ''' </summary>
    Private Function getFilterCaption(ByVal f As String) As String
        Select Case f
            Case "GG"
                Return "Grant: "
            Case "DG"
                Return "Deny: "
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Joins the display names of the restrictions that belong to groupID with ";". Example: names
    ''' X and Y give "X;Y", and no matches give an empty string.
    ''' </summary>
    Private Function getFilters(ByVal pUserRestriction() As BELREDOR.OMLSDB.DTO.GroupRestriction, ByVal groupID As Long) As String
        Dim UR() As BELREDOR.OMLSDB.DTO.GroupRestriction = pUserRestriction.Where(Function(u) u.GroupID = groupID).ToArray
        Dim sb As New System.Text.StringBuilder

        For Each ur2 As BELREDOR.OMLSDB.DTO.GroupRestriction In UR
            sb.Append(ur2.DisplayName + ";")
        Next
        ' Drops the trailing separator added after the last name.
        If sb.Length > 0 Then
            sb.Remove(sb.Length - 1, 1)
        End If
        Return sb.ToString()
    End Function

End Class
