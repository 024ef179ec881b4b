' Runs a wizard that exports users to CSV, imports users from a CSV file, or imports them from one
' or more Active Directory hosts, writing results through gLS. The current step is kept as a
' WizardEnum in Me.Tag. btnNext_Click first validates the step with LoadImportUsersFromCSV or
' LoadActiveDirectoryUsers, then ChangeNextSection switches panels and fills _ImportUsers, which
' the grid shows sorted. btnImport_Click then passes the entries whose IsSelect is set to the
' parameterless ImportUsers, which counts new, overwritten and skipped users. Exports are written
' to a file under the current directory, and SaveFile copies that file to a path the user picks.
Imports System.DirectoryServices.AccountManagement
Imports System.IO
Imports BELREDOR.OMLSDB
Public Class frmUserImportExport
    ''' <summary>
    ''' Reset at the start of each ImportUsers run and shown on the import success panel. Which of
    ''' the last two is shown depends on rdoOverwrite.
    ''' </summary>
    Private _newUsers As Integer
    Private _overwrittenUsers As Integer
    Private _skippedUsers As Integer

    ''' <summary>
    ''' Created in AddHeaderCheckBox and moved over the header cell of column 0 on every header
    ''' paint. Clicking it sets the dcSelect cell of every grid row.
    ''' </summary>
    Private HeaderCheckBox As System.Windows.Forms.CheckBox = Nothing
    ''' <summary>
    ''' Set by LoadImportUsersFromCSV, and Nothing when that load fails. ChangeNextSection reads it
    ''' only after a successful load.
    ''' </summary>
    Private _CSVDataTable As DataTable 'Holds the datatable to imported
    ''' <summary>
    ''' Cleared and refilled by ImportADUsers or ImportUsers(dt). The grid binds to a sorted copy of
    ''' this list.
    ''' </summary>
    Private _ImportUsers As New List(Of ImportUser) 'Holds the user details from the import file.
    ''' <summary>
    ''' Summed over all hosts in LoadActiveDirectoryUsers, and used by ImportADUsers as the progress
    ''' bar maximum.
    ''' </summary>
    Private _activeDirectoryImportUsersCount As Integer ' Holds the count of import user for active directory.
    ''' <summary>
    ''' Set only through Show_Dialog. When the form is opened another way it stays Nothing, and the
    ''' host list is not copied back to Main.
    ''' </summary>
    Private _parent As Main ' Hold the reference of Main form.

    Private Delegate Sub HeaderCheckBoxMouseClick()

    ''' <summary>
    ''' The value is boxed into Me.Tag by the Show* methods and read back with CType by the Next and
    ''' Prev logic.
    ''' </summary>
    Enum WizardEnum
        Main
        Export
        ActiveDirectoryImport
        UsersList
        Done
    End Enum

    ''' <summary>
    ''' Stores the parent before showing the form, so LoadActiveDirectoryUsers can later write the
    ''' accepted host list back to it. The result is the DialogResult set by btnClose or btnDone.
    ''' </summary>
    Public Function Show_Dialog(ByVal parent As Main) As DialogResult
        _parent = parent
        Return Me.ShowDialog(_parent)
    End Function
    Private Sub frmUserImportExport_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The option may hold several hosts separated by ";": the box shows them all, as Next stores them.
        txtLDAPHostName.Text = ConfigOpt.GetOption("LDAPHOSTNAME", "")
        ' The header checkbox must exist before the grid paints, because
        ' ResetHeaderCheckBoxLocation uses its size.
        AddHeaderCheckBox()
        ' The Show* methods only switch things on, so every panel is hidden first.
        ResetPanel()
        ShowMainSection()
    End Sub
    Private Sub ShowMainSection()
        pnlMain.Visible = True
        btnNext.Enabled = True
        Me.Tag = WizardEnum.Main
    End Sub
    ''' <summary>
    ''' Hides every panel and disables Prev and Next. btnPrev.Visible is never restored here, so
    ''' after a success section hides Prev, it stays hidden.
    ''' </summary>
    Private Sub ResetPanel()
        pnlMain.Visible = False
        pnlImportSuccess.Visible = False
        pnlExportSuccess.Visible = False
        pnlADImportMain.Visible = False
        pnlACDirectoryUserList.Visible = False
        btnPrev.Enabled = False
        btnNext.Enabled = False
        btnNext.Visible = True
        btnExport.Visible = False
        btnImport.Visible = False
        btnDone.Visible = False
    End Sub

    Private Sub ShowADImportSection()
        pnlADImportMain.Visible = True
        btnPrev.Enabled = True
        btnNext.Visible = True
        btnNext.Enabled = True
        btnImport.Visible = False
        txtLDAPHostName.Focus()
        Me.Tag = WizardEnum.ActiveDirectoryImport
    End Sub
    ''' <summary>
    ''' The user list is the last step before importing. Next is hidden and Import takes its place.
    ''' </summary>
    Private Sub ShowImportUsersList()
        pnlACDirectoryUserList.Visible = True
        btnPrev.Enabled = True
        btnNext.Visible = False
        btnNext.Enabled = False
        btnImport.Visible = True
        btnImport.Enabled = True
        Me.Tag = WizardEnum.UsersList
    End Sub
    ''' <summary>
    ''' Resets the panels itself and then hides Prev, so the only ways out are Done and Close.
    ''' </summary>
    Private Sub ShowImportSuccessSection()
        ResetPanel()
        pnlImportSuccess.Visible = True
        btnPrev.Visible = False
        btnNext.Visible = False
        btnExport.Visible = False
        btnImport.Visible = False
        btnDone.Visible = True
        Me.Tag = WizardEnum.Done
    End Sub
    Private Sub ShowExportSuccessSection()
        ResetPanel()
        pnlExportSuccess.Visible = True
        btnPrev.Visible = False
        btnNext.Visible = False
        btnExport.Visible = False
        btnImport.Visible = False
        btnDone.Visible = True
        Me.Tag = WizardEnum.Done
    End Sub
    ''' <summary>
    ''' Moves forward from the current step after btnNext_Click has validated it. From Main, the
    ''' checked radio decides between exporting at once, going to the AD host step, or listing the
    ''' users from the CSV.
    ''' </summary>
    Private Sub ChangeNextSection()
        Select Case CType(Me.Tag, WizardEnum)
            Case WizardEnum.Main
                ' Export runs straight from Main. Me.Tag stays Main unless ExportUsers succeeds
                ' and shows the export success section.
                If rdoUserExport.Checked Then btnExport_Click(Nothing, Nothing) : Return
                If rdoADUserImport.Checked Then ResetPanel() : ShowADImportSection() : Return
                If rdoUserImport.Checked Then
                    ResetPanel()
                    ShowImportUsersList()
                    ' btnNext_Click returns early when LoadImportUsersFromCSV fails, so the table
                    ' is set when this line is reached.
                    ImportUsers(_CSVDataTable)
                End If
            Case WizardEnum.ActiveDirectoryImport
                ResetPanel()
                ShowImportUsersList()
                ' Reads the hosts again and enumerates their users. LoadActiveDirectoryUsers has
                ' already counted those users for the progress maximum.
                ImportADUsers()
        End Select
    End Sub
    ''' <summary>
    ''' From the user list, goes back to the AD step or to Main, depending on which source radio is
    ''' checked. Export and AD both go back to Main.
    ''' </summary>
    Private Sub ChangePrevSection()
        ResetPanel()
        Select Case CType(Me.Tag, WizardEnum)
            Case WizardEnum.Export, WizardEnum.ActiveDirectoryImport
                ShowMainSection()
            Case WizardEnum.UsersList
                If rdoADUserImport.Checked Then
                    ShowADImportSection()
                ElseIf rdoUserImport.Checked Then
                    ShowMainSection()
                End If
        End Select
    End Sub
    Private Sub lnkDownloadTemplate_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkDownloadTemplate.LinkClicked
        DownloadSampleTemplate()
    End Sub
    ''' <summary>
    ''' Writes two example users to a file and lets the user save a copy. The property names match,
    ''' case aside, the column names that ImportUsers(dt) picks out. Returns True after the save
    ''' dialog closes, whether or not a copy was saved. After an exception it returns the default
    ''' False.
    ''' </summary>
    Private Function DownloadSampleTemplate() As Boolean
        Try
            Dim sampleUsers As Object() = {New With {.DisplayName = "John", .GroupName = "Administrator", .Gender = "M", .LoginName = "admin", .Password = "admin", .Role = "A", .Email = "admin@sample.example", .Phone = "005550100101"},
                                  New With {.DisplayName = "Sam", .GroupName = "Accounts", .Gender = "M", .LoginName = "sam", .Password = "1234", .Role = "U", .Email = "sam@sample.example", .Phone = "105550100102"}}

            ' The file is rebuilt on each download, so any old copy in the current directory is
            ' deleted first.
            Dim fileName As String = Path.Combine(GetCurDir(), "UserTemplate.csv")
            If File.Exists(fileName) Then
                File.Delete(fileName)
            End If

            ' The maximum is the two sample rows. The exporter's ExportProgress event is wired to
            ' UpdateProgress, so the bar steps as rows are written.
            ShowProgress(sampleUsers.Count)

            Dim exporter As New CSVImportExport
            AddHandler exporter.ExportProgress, AddressOf UpdateProgress
            Using writer As New StreamWriter(fileName)
                writer.Write(exporter.CsvFromObjects(sampleUsers))
            End Using

            HideProgress()
            SaveFile(fileName)
            Return True
        Catch ex As Exception
            MsgBox("DownloadSampleTemplate: " & ex.Message, MsgBoxStyle.Critical, "VeldaLor Server Promanager")
        End Try
    End Function
    'Save the Sample Template which is the List of Templates
    Private Function SaveFile(ByVal fileName As String, Optional ByRef destFile As String = "") As Boolean
        Dim saveDlg As New SaveFileDialog
        saveDlg.AddExtension = True
        saveDlg.CheckPathExists = True
        saveDlg.ValidateNames = True
        saveDlg.ShowHelp = True
        saveDlg.DefaultExt = "csv"
        saveDlg.FileName = fileName
        saveDlg.Filter = "CSV files(*.csv)|*.csv"

        If saveDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' The whole file is read into memory and then written out with a new StreamWriter.
            Dim data As String = My.Computer.FileSystem.ReadAllText(fileName)
            destFile = saveDlg.FileName
            Using writer As New StreamWriter(saveDlg.FileName)
                writer.Write(data)
            End Using
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Next is disabled while the step is validated, to stop a second click. The Finally block
    ''' re-enables it even after an early Return. On the user-list step, Next is already hidden, so
    ''' enabling it does not show it.
    ''' </summary>
    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        btnNext.Enabled = False
        Try
            Select Case CType(Me.Tag, WizardEnum)
                Case WizardEnum.Main
                    If rdoUserImport.Checked Then
                        ' A failed load leaves the wizard on Main.
                        If LoadImportUsersFromCSV() = False Then Return
                    End If
                Case WizardEnum.ActiveDirectoryImport
                    If Not LoadActiveDirectoryUsers() Then Return
            End Select
            ChangeNextSection()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "VeldaLor Server Promanager")
        Finally
            btnNext.Enabled = True
        End Try
    End Sub
    Private Sub btnPrev_Click(sender As Object, e As EventArgs) Handles btnPrev.Click
        ChangePrevSection()
    End Sub
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub btnDone_Click(sender As Object, e As EventArgs) Handles btnDone.Click
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    ''' <summary>
    ''' The link gets the destination path only when ExportUsers returns True. After a failure or a
    ''' cancelled save dialog, the form stays on Main.
    ''' </summary>
    Private Sub btnExport_Click(sender As Object, e As EventArgs) Handles btnExport.Click
        Dim exportFilePath As String = String.Empty
        btnExport.Enabled = False
        lnkExportFile.Text = String.Empty

        If ExportUsers(exportFilePath) Then
            lnkExportFile.Text = exportFilePath
            btnExport.Enabled = True
            ShowExportSuccessSection()
        End If

    End Sub
    ''' <summary>
    ''' Only fills the path box. The file is read when Next is clicked.
    ''' </summary>
    Private Sub btnImportBrowse_Click(sender As Object, e As EventArgs) Handles btnImportBrowse.Click
        Dim openDlg As New OpenFileDialog
        openDlg.Filter = "CSV files(*.csv)|*.csv"
        If openDlg.ShowDialog() = DialogResult.OK Then
            txtImportPath.Text = openDlg.FileName
        End If
        openDlg = Nothing
    End Sub
    ''' <summary>
    ''' Writes all users from gLS.GetExportUserList to a temporary CSV under Temp, then hands it to
    ''' SaveFile. The file name holds today's date in yyyyMMdd form, so a second export on the same
    ''' day replaces the temp file. With no users, or after an exception, it returns the default
    ''' False. Otherwise it returns SaveFile's result.
    ''' </summary>
    Private Function ExportUsers(ByRef exportFilePath As String) As Boolean
        Try
            Dim usersToExport As Object() = gLS.GetExportUserList()

            If usersToExport.Count <= 0 Then
                MsgBox("No Users to export!")
                Exit Function
            End If
            ShowProgress(usersToExport.Count)
            Dim fileName As String = String.Format("LSproUsers_{0}", Now.ToString("yyyyMMdd"))
            Dim userDir = Path.Combine(GetCurDir(), "Temp")
            fileName = Path.Combine(userDir, String.Format("{0}.csv", fileName))
            ' Temp is created on first use.
            If Not Directory.Exists(userDir) Then Directory.CreateDirectory(userDir)
            If File.Exists(fileName) Then File.Delete(fileName)

            Dim exporter As New CSVImportExport
            AddHandler exporter.ExportProgress, AddressOf UpdateProgress
            Using writer As New StreamWriter(fileName)
                writer.Write(exporter.CsvFromObjects(usersToExport))
            End Using
            HideProgress()
            Return SaveFile(fileName, exportFilePath)
        Catch ex As Exception
            MsgBox("ExportUsers: " & ex.Message, MsgBoxStyle.Critical, "VeldaLor Server Promanager")
        End Try
    End Function
    ''' <summary>
    ''' Requires at least one selected entry before importing. When ImportUsers fails, the form
    ''' stays on the list and Import is re-enabled so the run can be retried.
    ''' </summary>
    Private Sub btnImport_Click(sender As Object, e As EventArgs) Handles btnImport.Click
        Dim userCount As Integer = 0
        If _ImportUsers.Count > 0 Then
            userCount = _ImportUsers.Where(Function(u) u.IsSelect).Count
        End If
        If userCount = 0 Then
            MsgBox("Select any one user", MsgBoxStyle.Critical, "VeldaLor Server Promanager")
            Return
        End If

        btnImport.Enabled = False
        If ImportUsers() Then
            ShowImportSuccessSection()
            lblNewUsers.Text = _newUsers
            ' Reads the same radio that ImportUsers used to choose between update and skip.
            If rdoOverwrite.Checked Then
                lblProcessUser.Text = "Updated Users:"
                lblProcessUserCount.Text = _overwrittenUsers
            Else
                lblProcessUser.Text = "Skipped Users:"
                lblProcessUserCount.Text = _skippedUsers
            End If
        End If
        btnImport.Enabled = True
    End Sub
    Private Function LoadImportUsersFromCSV() As Boolean
        ' Cleared first, so a table from an earlier file is never reused after a failed load.
        _CSVDataTable = Nothing
        ' Only an empty path is caught here. CsvToDataTable reports a missing file and returns
        ' Nothing; an unreadable file surfaces through the handler below, which also clears the box.
        If String.IsNullOrEmpty(txtImportPath.Text.Trim) Then
            MsgBox("CSV file is required", MsgBoxStyle.Critical, "VeldaLor Server Promanager")
            Return False
        End If
        Try
            _CSVDataTable = New CSVImportExport().CsvToDataTable(txtImportPath.Text)
            ' True only when CsvToDataTable returned a table. The Catch path falls through to the
            ' default False.
            Return _CSVDataTable IsNot Nothing
        Catch ex As Exception
            txtImportPath.Text = String.Empty
            MsgBox(ex.Message, MsgBoxStyle.Critical, "VeldaLor Server Promanager")
        End Try
    End Function
    ''' <summary>
    ''' Builds a password with RandomKeyGenerator from lowercase letters and digits, with KeyChars
    ''' set to 20. The value returned is that of the last Generate call in the loop.
    ''' </summary>
    Private Function RandomPassword() As String
        Dim passwordString As String = String.Empty
        Dim RandomPasswordLength As Integer = 20
        Dim randomKey As New RandomKeyGenerator

        randomKey.KeyLetters = "abcdefghijklmnopqrstuvwxyz"
        randomKey.KeyNumbers = "0123456789"
        randomKey.KeyChars = RandomPasswordLength
        For i As Integer = 1 To RandomPasswordLength
            passwordString = randomKey.Generate()
        Next
        Return passwordString
    End Function
    ''' <summary>
    ''' Treats a string that splits on "-" into exactly 16 parts as already hashed, so it is stored
    ''' as given. For example, "abc" gives 1 part. With no explicit return on that path, the
    ''' function yields False, and the caller hashes the value with Md5AddSecret.
    ''' </summary>
    Private Function CheckMD5HashPassword(ByVal password As String) As Boolean
        Dim words() As String = Split(password, "-")
        If words.Length = 16 Then
            Return True
        End If
    End Function

    ''' <summary>
    ''' Saves every selected entry as a new, updated or skipped user. When the login already exists,
    ''' the stored record is loaded first, so fields not set here keep their values. Validation
    ''' errors are gathered per user and the loop goes on. Any other exception ends the loop, and
    ''' the Catch returns the default False.
    ''' </summary>
    Private Function ImportUsers() As Boolean
        Dim validationInfo As New System.Text.StringBuilder
        Try
            _newUsers = 0
            _overwrittenUsers = 0
            _skippedUsers = 0
            'Filter Users from Grid
            Dim _filteredUserRows As List(Of ImportUser) = _ImportUsers.Where(Function(u) u.IsSelect).ToList

            ShowProgress(_filteredUserRows.Count)
            For Each userItem In _filteredUserRows
                Try
                    Dim user As New BELREDOR.OMLSDB.DTO.User
                    ' Login names are cut to 100 characters before the lookup, so two longer names
                    ' that share the first 100 characters resolve to the same user.
                    user.LoginName = Strings.Left(userItem.LoginName, 100)
                    If gLS.CheckUserNameExists(user.LoginName) Then
                        user = gLS.GetUser(user.LoginName)
                    End If
                    ' An entry with an empty login is passed over without counting or stepping the
                    ' progress bar.
                    If String.IsNullOrEmpty(user.LoginName) Then
                        Continue For
                    End If
                    user.Active = True
                    user.DisplayName = Strings.Left(userItem.DisplayName, 50)
                    If String.IsNullOrEmpty(user.DisplayName) Then user.DisplayName = user.LoginName
                    user.GroupName = userItem.GroupName
                    ' Gender defaults to "M" when empty.
                    user.Gender = IIf(String.IsNullOrEmpty(userItem.Gender), "M", userItem.Gender)
                    user.Email = userItem.Email
                    ' Only "M" is kept, compared case-sensitively. Anything else becomes "U". For
                    ' example, the template's "A" row imports as "U", and so does "m".
                    If userItem.Role = "M" Then
                        user.Role = "M"
                    Else
                        user.Role = "U"
                    End If
                    user.IsActiveDirectoryUser = userItem.IsActiveDirectoryUser
                    ' An empty password is replaced by a random one. The random value has no
                    ' dashes, so the next check hashes it.
                    If String.IsNullOrEmpty(userItem.Password) Then
                        userItem.Password = RandomPassword()
                    End If
                    If CheckMD5HashPassword(userItem.Password) Then
                        user.Password = userItem.Password
                    Else
                        user.Password = gLS.Md5AddSecret(userItem.Password)
                    End If
                    ' The single phone column fills both the mobile and the business number.
                    user.MobilePhone = userItem.Phone
                    user.BusinessPhone = userItem.Phone
                    ' A group name that is not found creates a new group with GroupID 0 and a name
                    ' cut to 100 characters. The user gets the id returned by AddGroup. This
                    ' happens before the add, update or skip decision, so a skipped user can still
                    ' create a group.
                    If Not String.IsNullOrEmpty(userItem.GroupName) Then
                        Dim userGroup As BELREDOR.OMLSDB.DTO.Group = gLS.GetGroup(userItem.GroupName)
                        If userGroup IsNot Nothing Then
                            user.GroupId = userGroup.GroupID
                        Else
                            userGroup = New BELREDOR.OMLSDB.DTO.Group
                            userGroup.GroupID = 0
                            userGroup.GroupName = Strings.Left(userItem.GroupName, 100)
                            user.GroupId = gLS.AddGroup(userGroup)
                        End If
                    End If
                    ' The final check decides the outcome: a new login is added with a creation
                    ' date, an existing one is updated only when Overwrite is checked, and
                    ' otherwise it is counted as skipped.
                    If Not gLS.CheckUserNameExists(user.LoginName) Then
                        user.CreatedDate = Now()
                        gLS.AddUser(user)
                        _newUsers += 1
                    ElseIf rdoOverwrite.Checked Then
                        gLS.UpdateUser(user, True)
                        _overwrittenUsers += 1
                    Else
                        _skippedUsers += 1
                    End If
                    ' Reached only when no exception occurred, so failed entries do not advance
                    ' the bar.
                    UpdateProgress()
                Catch ex As Data.Entity.Validation.DbEntityValidationException
                    validationInfo.AppendFormat("Username: {0}{1}", userItem.LoginName, vbNewLine)
                    validationInfo.AppendFormat("Displayname: {0}{1}", userItem.DisplayName, vbNewLine)
                    For Each validationResult As Data.Entity.Validation.DbEntityValidationResult In ex.EntityValidationErrors
                        validationInfo.AppendFormat("Entity of type ""{0}"" in state ""{1}"" has the following validation errors: {2}", validationResult.Entry.Entity.[GetType]().Name, validationResult.Entry.State, vbNewLine)
                        For Each validationError As Data.Entity.Validation.DbValidationError In validationResult.ValidationErrors
                            validationInfo.AppendFormat("- Property: ""{0}"", Error: ""{1}"" {2}", validationError.PropertyName, validationError.ErrorMessage, vbNewLine)
                        Next
                    Next
                    validationInfo.Append(vbNewLine).Append(vbNewLine)
                End Try
            Next
            HideProgress()

            ' Any validation error shows the collected report and returns False, so the success
            ' panel is not shown, even though other entries were processed.
            If validationInfo.Length > 0 Then
                MsgBox(validationInfo.ToString, MsgBoxStyle.Critical, "VeldaLor Server Promanager")
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "VeldaLor Server Promanager")
        End Try
    End Function

    ''' <summary>
    ''' Display status 
    ''' </summary>
    ''' <param name="maxVal">Total Count</param>
    ''' <remarks></remarks>
    Private Sub ShowProgress(ByVal maxVal As Integer)
        ProgressBar1.Visible = True
        ProgressBar1.Maximum = maxVal
        ProgressBar1.Step = 1
    End Sub
    ''' <summary>
    ''' After load successfully then reset status.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub HideProgress()
        ' Zeroed so the next ShowProgress starts from an empty bar.
        ProgressBar1.Value = 0
        ProgressBar1.Visible = False
    End Sub
    ''' <summary>
    ''' Process status
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateProgress()
        ' DoEvents lets the form repaint and handle input during long loops. PerformStep stops at
        ' Maximum, so extra steps do not overflow the bar.
        Windows.Forms.Application.DoEvents()
        ProgressBar1.PerformStep()
    End Sub

    ''' <summary>
    ''' Checks the host list and counts the users each host returns, without listing them yet.
    ''' Returns True when at least one host could be searched.
    ''' </summary>
    Private Function LoadActiveDirectoryUsers() As Boolean
        Dim ldapHostName As String = txtLDAPHostName.Text.Trim()
        Dim importUsersStatus As Boolean = False
        Dim message As String = String.Empty
        Dim currentHost As String = String.Empty
        ' Commas and spaces become ";". For example, "dc1, dc2" becomes "dc1;;dc2", which splits
        ' into "dc1", "" and "dc2".
        ldapHostName = ldapHostName.Replace(",", ";").Replace(" ", ";") 'Replace invalid separators to assigned.
        Try
            ClearUserList()
            ' When checked, the login ID and password boxes supply the credentials. Otherwise the
            ' context is opened without them.
            Dim IsSpecified As Boolean = rdoADSpecifiedAccount.Checked ' Check the user entered user name and password.
            Dim isValid As Boolean = True

            ' The check runs after trimming and normalising, so a box holding only spaces is
            ' rejected.
            If String.IsNullOrEmpty(ldapHostName) Then
                MsgBox("LDAP Host Name is required", MsgBoxStyle.Critical, "AlreNex")
                Return False
            End If
            If IsSpecified Then
                Dim errMessage As String = String.Empty
                If String.IsNullOrEmpty(txtADLoginID.Text.Trim) Then
                    isValid = False
                    errMessage &= "Login ID is required" & System.Environment.NewLine
                    txtADLoginID.Focus()
                End If
                If String.IsNullOrEmpty(txtADPassword.Text.Trim) Then
                    isValid = False ' Set valid as False wheh the password is null
                    errMessage &= "Password is required" & System.Environment.NewLine
                    ' The password box gets the focus unless the login box, empty too, took it.
                    If Not String.IsNullOrEmpty(txtADLoginID.Text.Trim) Then txtADPassword.Focus()
                End If
                If Not isValid Then
                    MsgBox(errMessage, MsgBoxStyle.Critical, "AlreNex")
                    Return False
                End If
            End If

            Dim adHostNames As String() = Split(ldapHostName, ";")

            Dim context As PrincipalContext
            'Resets the active directory users count.
            _activeDirectoryImportUsersCount = 0

            For Each adHostName In adHostNames
                Try
                    adHostName = adHostName.Trim
                    currentHost = adHostName
                    If IsSpecified Then  ' Validate AD server using domain, login ID, password
                        context = New PrincipalContext(ContextType.Domain, adHostName, txtADLoginID.Text, txtADPassword.Text)
                    Else
                        context = New PrincipalContext(ContextType.Domain, adHostName)
                    End If
                    Using searcher As New PrincipalSearcher(New UserPrincipal(context))
                        ' The total feeds the progress maximum in ImportADUsers. A host that fails
                        ' is logged and the remaining hosts are still tried.
                        _activeDirectoryImportUsersCount += searcher.FindAll().Count()
                        importUsersStatus = True ' When Find the active directory user then user import status is true.
                    End Using
                    ' Reached only when the search succeeded.
                    context.Dispose()
                Catch ex As Exception
                    'Message to be shown when the error occures during importing users from active directory.
                    message = ex.Message
                    Func.AppendFile(String.Format("*** Error in LoadActiveDirectory: {0} - {1}", currentHost, message))
                End Try
            Next
        Catch ex As Exception
            ' Catches failures outside the per-host loop. currentHost then holds the last host
            ' tried, or is empty.
            message = ex.Message
            Func.AppendFile(String.Format("*** Error in LoadActiveDirectory: {0} - {1}", currentHost, message))
        End Try
        ' Settings are saved only when at least one host answered. The whole normalised list is
        ' stored.
        If importUsersStatus Then
            'Change LDAP Host name from Form to save the variable Config Option table and local variable in Main form.
            ConfigOpt.SetOption("LDAPHOSTNAME", ldapHostName)
            ConfigOpt.Store()
            If _parent IsNot Nothing Then
                ' Keeps Main's host box in step with the stored option.
                _parent.txtLDAPHostName.Text = ldapHostName
            End If
        Else
            ' When every host failed, only the last host's error is shown. The others are in the
            ' log.
            If Not String.IsNullOrEmpty(message) Then
                MsgBox(message, MsgBoxStyle.Critical, "AlreNex")
            End If
        End If
        Return importUsersStatus
    End Function

    Private Sub ClearUserList()
        dgvADUsersList.DataSource = Nothing
    End Sub
    ''' <summary>
    ''' AutoGenerateColumns is off, so the grid uses its designed columns, including dcSelect. The
    ''' bound list is a copy of _ImportUsers ordered by login name.
    ''' </summary>
    Private Sub SetUserList()
        dgvADUsersList.AutoGenerateColumns = False
        dgvADUsersList.DataSource = _ImportUsers.OrderBy(Function(u) u.LoginName).ToList
    End Sub
    ''' <summary>
    ''' Lists the users of every host into _ImportUsers. It splits the host box text the same way
    ''' LoadActiveDirectoryUsers does and reads the credentials again. A failure on one user or one
    ''' host is logged and skipped, and the function returns True in all cases.
    ''' </summary>
    Private Function ImportADUsers() As Boolean
        'Clear Existing Users
        _ImportUsers.Clear()
        ClearUserList()

        Dim ldapHostName As String = txtLDAPHostName.Text.Trim
        Dim importUserObj As ImportUser
        Dim IsSpecified As Boolean = rdoADSpecifiedAccount.Checked ' Check user entered Server full name.
        Dim adHostNames As String() = Split(ldapHostName.Replace(",", ";").Replace(" ", ";"), ";")

        ' The maximum is the earlier count. Users skipped for an empty account name do not step
        ' the bar, so it may stop short of full.
        ShowProgress(_activeDirectoryImportUsersCount)
        Windows.Forms.Application.DoEvents()

        Dim context As PrincipalContext
        Dim currentHost As String

        For Each adHostName In adHostNames
            Try
                currentHost = adHostName.Trim()
                If IsSpecified Then 'Validate AD server using domain, login ID, password
                    context = New PrincipalContext(ContextType.Domain, currentHost, txtADLoginID.Text, txtADPassword.Text)
                Else
                    context = New PrincipalContext(ContextType.Domain, currentHost)
                End If
                Using searcher As New PrincipalSearcher(New UserPrincipal(context))
                    For Each result As UserPrincipal In searcher.FindAll()
                        Try
                            ' Get the LDAP Directory Entry 
                            Dim deUser As System.DirectoryServices.DirectoryEntry = TryCast(result.GetUnderlyingObject(), System.DirectoryServices.DirectoryEntry)
                            importUserObj = New ImportUser
                            importUserObj.LoginName = GetLDAPPropertyValue(deUser, "samaccountname")
                            If String.IsNullOrEmpty(importUserObj.LoginName) Then Continue For
                            importUserObj.DisplayName = GetLDAPPropertyValue(deUser, "displayname")
                            importUserObj.Email = GetLDAPPropertyValue(deUser, "mail")
                            ' The directory attribute is used when present. Otherwise the gender
                            ' defaults to "M".
                            importUserObj.Gender = GetLDAPPropertyValue(deUser, "gender")
                            If String.IsNullOrEmpty(importUserObj.Gender) Then importUserObj.Gender = "M"
                            ' Directory users always get the plain user role.
                            importUserObj.Role = "U"
                            importUserObj.Phone = GetLDAPPropertyValue(deUser, "telephonenumber")
                            If String.IsNullOrEmpty(importUserObj.Phone) Then
                                ' The mobile number is used only when there is no telephone
                                ' number.
                                importUserObj.Phone = GetLDAPPropertyValue(deUser, "mobile")
                            End If
                            ' The department becomes the group name, which ImportUsers looks up or
                            ' creates on import.
                            importUserObj.GroupName = GetLDAPPropertyValue(deUser, "department")
                            importUserObj.IsActiveDirectoryUser = True
                            ' The random password has no dashes, so it is hashed on import.
                            importUserObj.Password = RandomPassword()
                            If String.IsNullOrEmpty(importUserObj.DisplayName) Then
                                importUserObj.DisplayName = importUserObj.LoginName
                            End If

                            _ImportUsers.Add(importUserObj)
                            UpdateProgress()
                            Windows.Forms.Application.DoEvents()
                        Catch ex As Exception
                            Func.AppendFile("ImportUsers-For", ex)
                        End Try
                    Next
                End Using
                context.Dispose()
            Catch ex As Exception
                Func.AppendFile("ImportUsers-For2", ex)
            End Try
        Next
        HideProgress()
        SetUserList()
        Return True
    End Function


    ''' <summary>
    ''' Import user from CSV and used to list user to import.
    ''' </summary>
    ''' <param name="dt">CSV Datatable</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ImportUsers(ByVal dt As DataTable) As Boolean
        'Clear Existing Users
        _ImportUsers.Clear()
        ClearUserList()
        ShowProgress(dt.Rows.Count)
        For Each dr As DataRow In dt.Rows
            Dim importUserObj As New ImportUser

            For Each dc As DataColumn In dt.Columns
                Select Case dc.ColumnName.ToLower
                    Case "displayname"
                        ' Convert.ToString turns a DBNull cell into "".
                        importUserObj.DisplayName = Convert.ToString(dr(dc.ColumnName))
                    Case "groupname"
                        importUserObj.GroupName = Convert.ToString(dr(dc.ColumnName))
                    Case "gender"
                        importUserObj.Gender = Convert.ToString(dr(dc.ColumnName))
                    Case "loginname"
                        importUserObj.LoginName = Convert.ToString(dr(dc.ColumnName))
                    Case "password"
                        importUserObj.Password = Convert.ToString(dr(dc.ColumnName))
                    Case "email"
                        importUserObj.Email = Convert.ToString(dr(dc.ColumnName))
                    Case "role"
                        importUserObj.Role = Convert.ToString(dr(dc.ColumnName))
                    Case "phone"
                        importUserObj.Phone = Convert.ToString(dr(dc.ColumnName))
                End Select
            Next
            ' Rows without a login are dropped, but still step the progress bar. An empty display
            ' name falls back to the login.
            If Not String.IsNullOrEmpty(importUserObj.LoginName) Then
                If String.IsNullOrEmpty(importUserObj.DisplayName) Then
                    importUserObj.DisplayName = importUserObj.LoginName
                End If
                _ImportUsers.Add(importUserObj)
            End If
            UpdateProgress()
        Next
        HideProgress()
        SetUserList()
        Return True
    End Function
    Private Function GetLDAPPropertyValue(ByVal de As System.DirectoryServices.DirectoryEntry, ByVal keyword As String) As String
        Try
            ' A missing attribute gives Nothing. A multi-valued attribute gives an array, whose
            ' conversion to String throws and is caught, so callers get "". Callers test with
            ' IsNullOrEmpty, which covers both cases.
            Return de.Properties(keyword).Value
        Catch ex As Exception
            Return ""
        End Try
    End Function
    Private Sub rdoADSpecifiedAccount_CheckedChanged(sender As Object, e As EventArgs) Handles rdoADSpecifiedAccount.CheckedChanged
        ' The credential boxes are usable only when explicit credentials are chosen.
        txtADLoginID.Enabled = rdoADSpecifiedAccount.Checked
        txtADPassword.Enabled = rdoADSpecifiedAccount.Checked
    End Sub
    Private Sub dgvADUsersList_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles dgvADUsersList.CellPainting
        'If the Current Cell is Header Caption then Add CheckBox in That Particular Header Cell
        If e.RowIndex = -1 AndAlso e.ColumnIndex = 0 Then
            ResetHeaderCheckBoxLocation(e.ColumnIndex, e.RowIndex)
        End If
    End Sub
    Private Sub ResetHeaderCheckBoxLocation(ByVal ColumnIndex As Integer, ByVal RowIndex As Integer)
        'Get the Cell Position and Size in rectangle object
        Dim r As Rectangle = dgvADUsersList.GetCellDisplayRectangle(ColumnIndex, RowIndex, True)
        'Place and Size the Checkbox Accordingly to fit in the Header Cell
        Dim checkBoxLocation As New Point()
        ' Centres the box in the cell. For example, with a cell width of 50 and a box width of 15,
        ' (50 - 15) / 2 + 1 = 18.5, which rounds to even as 18 when stored in the Integer X.
        checkBoxLocation.X = r.Location.X + (r.Width - HeaderCheckBox.Width) / 2 + 1
        checkBoxLocation.Y = r.Location.Y + (r.Height - HeaderCheckBox.Height) / 2 + 1
        ' assign the checkbox location to set the location.
        HeaderCheckBox.Location = checkBoxLocation
    End Sub
    ''' <summary>
    ''' The 15 by 15 checkbox is added to the grid's own controls, so it draws over the header cell.
    ''' Its Click event drives the row selection.
    ''' </summary>
    Private Sub AddHeaderCheckBox()
        ' Add the CheckBox into the DataGridView.
        HeaderCheckBox = New CheckBox()

        'Assign Default size to the HeaderCheckBox
        HeaderCheckBox.Size = New Size(15, 15)
        ' Attach Event Handler to Event Click of HeaderCheckBox
        ' this will fire when ever the Header CheckBox is clicked
        AddHandler HeaderCheckBox.Click, AddressOf HeaderCheckBox_MouseClick
        'Add HeaderCheckBox into The Grid
        dgvADUsersList.Controls.Add(HeaderCheckBox)
    End Sub
    'SUB THAT FIRES WHEN THE USER CLICKS ON THE HEADER CHECK BOX
    ' Click carries a MouseEventArgs only from .NET's mouse path (not from the keyboard, nor on Mono).
    Private Sub HeaderCheckBox_MouseClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Only the sender is used, so the kind of event args does not matter.
        HeaderCheckBoxClick(DirectCast(sender, CheckBox))
    End Sub
    'FUNCTION THAT HANDLES THE HEADER CHECKBOX CLICK EVENT
    Private Sub HeaderCheckBoxClick(ByVal HCheckBox As CheckBox)
        For Each rw As DataGridViewRow In dgvADUsersList.Rows
            DirectCast(rw.Cells("dcSelect"), DataGridViewCheckBoxCell).Value = HCheckBox.Checked
        Next

        dgvADUsersList.RefreshEdit()
    End Sub

    Private Sub rdoUserImport_CheckedChanged(sender As Object, e As EventArgs) Handles rdoUserImport.CheckedChanged
        ' The path box and the browse button are usable only when CSV import is chosen.
        txtImportPath.Enabled = rdoUserImport.Checked
        btnImportBrowse.Enabled = rdoUserImport.Checked
    End Sub

    Private Sub lnkExportFile_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkExportFile.LinkClicked
        ' Opens the saved export file with the program associated with its extension.
        Process.Start(lnkExportFile.Text)
    End Sub
End Class
