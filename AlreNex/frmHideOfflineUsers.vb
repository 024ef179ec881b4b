''' <summary>
''' A dialog that lists HideOfflineUsers entries in a grid, lets the user tick which to hide when
''' offline, and on OK builds a new list from the grid. The caller assigns _HideOfflineUsers before
''' the form loads, Load binds it, and after OK the rebuilt list is read back from the same field.
''' _WindowLoaded is set only after binding, so the click and value-change handlers ignore events
''' raised while the grid fills. A row named "All" sets every row's checkbox to its own value.
''' </summary>
Public Class frmHideOfflineUsers
    Public _WindowLoaded As Boolean
    Public _HideOfflineUsers As List(Of HideOfflineUsers)

    ''' <summary>
    ''' Members are used as cell indexes, so their order must match the grid's column order:
    ''' HideOffline is column 0 and ID is column 5.
    ''' </summary>
    Public Enum GridColHideOfflineUsers
        'Grid Columns
        HideOffline
        Image
        Name
        IsGroup
        IsFeMale
        ID
    End Enum

    Public Sub LoadHideOfflineUsersList()
        Cursor = Cursors.WaitCursor
        ' Clearing the source first makes the grid rebind even when the same list object is
        ' assigned again.
        HideOfflineUsersList.DataSource = Nothing
        ' Keeps the designer's columns, so the enum indexes stay valid.
        HideOfflineUsersList.AutoGenerateColumns = False

        HideOfflineUsersList.DataSource = _HideOfflineUsers
        _WindowLoaded = True
        Cursor = Cursors.Default
    End Sub

    Private Sub OK_Button_Click(sender As System.Object, e As System.EventArgs) Handles OK_Button.Click
        Dim lstHideOfflineUsers As List(Of HideOfflineUsers) = New List(Of HideOfflineUsers)
        Cursor = Cursors.WaitCursor

        ' Reads the cell values rather than the bound objects; the Image column is not copied
        ' back.
        For Each rw As DataGridViewRow In HideOfflineUsersList.Rows
            lstHideOfflineUsers.Add(New HideOfflineUsers With {.ID = rw.Cells(GridColHideOfflineUsers.ID).Value,
                                            .Name = rw.Cells(GridColHideOfflineUsers.Name).Value,
                                            .IsGroup = rw.Cells(GridColHideOfflineUsers.IsGroup).Value,
                                            .HideOffline = rw.Cells(GridColHideOfflineUsers.HideOffline).Value,
                                            .IsFemale = rw.Cells(GridColHideOfflineUsers.IsFeMale).Value})
        Next

        ' Replaces the reference rather than editing the old list; the caller reads it after
        ' DialogResult OK.
        _HideOfflineUsers = lstHideOfflineUsers

        Cursor = Cursors.Default
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub HideOfflineUsersList_CellContentClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles HideOfflineUsersList.CellContentClick
        ' A click on a column header comes with row index -1.
        If _WindowLoaded AndAlso e.RowIndex >= 0 Then
            Dim rw As DataGridViewRow = HideOfflineUsersList.Rows(e.RowIndex)

            If rw.Cells(GridColHideOfflineUsers.Name).Value = "All" Then
                ' Moving focus to the OK button ends the edit of the clicked checkbox, committing
                ' its value so CellValueChanged can spread it.
                OK_Button.Focus()
            End If
        End If
    End Sub

    Private Sub HideOfflineUsersList_CellValueChanged(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles HideOfflineUsersList.CellValueChanged
        If _WindowLoaded Then
            Dim rw As DataGridViewRow = HideOfflineUsersList.Rows(e.RowIndex)

            ' Only a row named exactly "All" sets every box. Boxes that already hold the value
            ' are left alone: Mono's grid raises CellValueChanged even for an unchanged value,
            ' so writing the "All" box again would recurse until the stack overflows.
            If rw.Cells(GridColHideOfflineUsers.Name).Value = "All" Then
                ' The "All" row already holds this value, so the check below skips it.
                Dim hideAll As Boolean = rw.Cells(GridColHideOfflineUsers.HideOffline).Value
                For Each rwAll As DataGridViewRow In HideOfflineUsersList.Rows
                    If rwAll.Cells(GridColHideOfflineUsers.HideOffline).Value <> hideAll Then rwAll.Cells(GridColHideOfflineUsers.HideOffline).Value = hideAll
                Next
            End If
        End If
    End Sub

    Private Sub HideOfflineUsersList_RowsAdded(sender As Object, e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles HideOfflineUsersList.RowsAdded
        ' Every add event redraws the icons of all rows. A group icon takes precedence over the
        ' female and male icons.
        For Each rw As DataGridViewRow In HideOfflineUsersList.Rows
            If rw.Cells(GridColHideOfflineUsers.IsGroup).Value Then
                rw.Cells(GridColHideOfflineUsers.Image).Value = My.Resources.group
            Else
                If rw.Cells(GridColHideOfflineUsers.IsFeMale).Value Then
                    rw.Cells(GridColHideOfflineUsers.Image).Value = My.Resources.female
                Else
                    rw.Cells(GridColHideOfflineUsers.Image).Value = My.Resources.male
                End If
            End If
        Next
    End Sub

    Private Sub frmHideOfflineUsers_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        LoadHideOfflineUsersList()
    End Sub
End Class
