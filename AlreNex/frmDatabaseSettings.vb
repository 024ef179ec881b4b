' Lets the user choose between the default database server ("D") and a custom server ("C"), and
' edit the custom server's address, database, username and password. LoadClientSettings fills the
' form from the stored options and copies each loaded value into its text box's Tag. Saving
' compares the text boxes against those Tags to detect edits. A custom server must pass validation
' and a live connection test through CheckDBConnection before its options are written and
' persisted with Store. A change of type or details then clears the model cache and reconnects.
Imports BELREDOR.ConfigOpt
Imports BELREDOR.OMLSDB
Imports MySql.Data.MySqlClient


Public Class frmDatabaseSettings

    Private Sub frmDatabaseSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadClientSettings()
    End Sub

    ''' <summary>
    ''' Every exit, including the early Exit Sub after failed validation or a failed connection,
    ''' passes through Finally, which re-enables the button and calls Store. The form closes with OK
    ''' only when isSuccess is True, so a failed check keeps the dialog open for correction.
    ''' </summary>
    Private Sub btnCSSave_Click(sender As Object, e As EventArgs) Handles btnCSSave.Click
        Dim isSuccess As Boolean
        Try
            Dim dbType As String
            Dim prevDbType As String
            Dim isDbChanged As Boolean

            btnCSSave.Enabled = False
            dbType = "D"
            ' This is read before any option is written, so the later comparison sees the type
            ' that was stored before this save.
            prevDbType = getOption("DatabaseType", "D")

            If rdoCustomServer.Checked Then
                dbType = "C"
            End If

            If dbType = "C" Then

                If Not ValidateDBConfig() Then
                    Exit Sub
                End If

                If prevDbType <> dbType Then
                    isDbChanged = True
                End If

                ' Each field is compared with the Tag set at load or at the last save, and the
                ' chain stops at the first difference. For example, an edited database name with
                ' an unchanged server sets the flag at the database check.
                If Not isDbChanged Then
                    If txtSQLConn.Text <> txtSQLConn.Tag Then
                        isDbChanged = True
                    End If
                End If

                If Not isDbChanged Then
                    If txtDatabase.Text <> txtDatabase.Tag Then
                        isDbChanged = True
                    End If
                End If

                If Not isDbChanged Then
                    If txtUsername.Text <> txtUsername.Tag Then
                        isDbChanged = True
                    End If
                End If

                If Not isDbChanged Then
                    If txtPassw.Text <> txtPassw.Tag Then
                        isDbChanged = True
                    End If
                End If

                ' False suppresses the success box, but a failure still shows its message inside
                ' CheckDBConnection. Exiting here leaves isSuccess False, so Finally keeps the
                ' form open.
                isSuccess = CheckDBConnection(txtSQLConn.Text, txtDatabase.Text, txtUsername.Text, txtPassw.Text, False)

                If Not isSuccess Then
                    Exit Sub
                End If

                SetOption("SQLConnection", txtSQLConn.Text)
                SetOption("Database", txtDatabase.Text)
                SetOption("Username", txtUsername.Text)
                ' The password is stored encrypted and is decrypted with the same key string in
                ' LoadClientSettings, so the two calls must keep matching keys.
                SetOption("Passw", modSettingEnc.EncryptStr(txtPassw.Text, "SETTINGS_ENCRYPTION_KEY"))

                ' These Tags become the new baseline, so saving again without edits does not count
                ' as a change.
                txtSQLConn.Tag = txtSQLConn.Text
                txtDatabase.Tag = txtDatabase.Text
                txtUsername.Tag = txtUsername.Text
                txtPassw.Tag = txtPassw.Text
            Else
                ' The default server needs no validation or connection test, and the stored custom
                ' fields are left untouched.
                isSuccess = True
            End If

            'set the database type
            SetOption("DatabaseType", dbType)

            'save changes
            Store()

            ' The cache clear, reconnect and restart warning run when the type switches between
            ' D and C or the details of the custom server were changed.
            If isDbChanged OrElse prevDbType <> dbType Then
                modCommon.ClearDbCompiledModelCache()
                modCommon.OpenDBConnection()
                MsgBox(RestartLinkServerMsg, MsgBoxStyle.Information, "VeldaLor Server Promanager")
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        Finally
            btnCSSave.Enabled = True
            Store()

            If isSuccess Then
                DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        End Try
    End Sub

    Private Sub rdoCustomServer_CheckedChanged(sender As Object, e As EventArgs) Handles rdoCustomServer.CheckedChanged
        ' Both radio handlers set the group box, so the custom fields are enabled only while the
        ' custom option is checked.
        gbCustomServer.Enabled = rdoCustomServer.Checked
        If rdoCustomServer.Checked Then
            txtSQLConn.Focus()
        End If
    End Sub

    Private Sub rdoDefaultServer_CheckedChanged(sender As Object, e As EventArgs) Handles rdoDefaultServer.CheckedChanged
        gbCustomServer.Enabled = Not rdoDefaultServer.Checked
    End Sub

    Private Sub btnCSReset_Click(sender As Object, e As EventArgs) Handles btnCSReset.Click
        LoadClientSettings()
    End Sub

    Private Sub lblTestConnection_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblTestConnection.LinkClicked
        ' The link stays disabled while the connection attempt blocks, which stops repeated clicks
        ' from starting another test.
        lblTestConnection.Enabled = False
        If ValidateDBConfig() Then
            CheckDBConnection(txtSQLConn.Text, txtDatabase.Text, txtUsername.Text, txtPassw.Text, True)
        End If
        lblTestConnection.Enabled = True
    End Sub

    ''' <summary>
    ''' Checks the required fields in order, stops at the first blank one and focuses it. Exit
    ''' Function returns the default False, and the password may be empty. Text made only of spaces
    ''' counts as blank because of Trim.
    ''' </summary>
    Private Function ValidateDBConfig() As Boolean
        If Trim(txtSQLConn.Text).Length = 0 Then
            MsgBox("SQL Server is required!")
            txtSQLConn.Focus()
            Exit Function
        End If

        If Trim(txtDatabase.Text).Length = 0 Then
            MsgBox("Database is required!")
            txtDatabase.Focus()
            Exit Function
        End If

        If Trim(txtUsername.Text).Length = 0 Then
            MsgBox("Username is required!")
            txtUsername.Focus()
            Exit Function
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns True only when the connection opened. Every failure shows a message box and yields
    ''' False, including the outer Catch, which falls off the end of the function and returns the
    ''' default False.
    ''' </summary>
    Function CheckDBConnection(sqlConn As String, dbName As String, uName As String, passW As String, isShowSuccessMessage As Boolean) As Boolean
        Try
            Dim msg As String
            Dim isConnected As Boolean

            msg = String.Empty

            Try
                ' The custom server is reached through the data layer's MariaDB provider, with the
                ' connection string LSDb builds from the same values.
                MySqlCompat.MariaDbCompat.Apply()
                Using con As New MySqlConnection(LSDb.CustomConnectionString(sqlConn, dbName, uName, passW))
                    con.Open()
                    isConnected = True
                    con.Close()
                End Using
            Catch ex As MySqlException
                ' The driver reports the server's refusal as Number 0 with the server's error
                ' inside: 1049 reports "Invalid Database" and 1045 reports "Login Failed"; any
                ' other error (1042: no server listening) shows the driver's own message.
                Dim number As Integer = ex.Number
                If number = 0 AndAlso TypeOf ex.InnerException Is MySqlException Then number = CType(ex.InnerException, MySqlException).Number
                Select Case number
                    Case MySqlErrorCode.UnknownDatabase
                        msg = "Invalid Database"
                    Case MySqlErrorCode.AccessDenied
                        msg = "Login Failed"
                    Case Else
                        msg = ex.Message
                End Select
            End Try

            If isConnected Then
                If isShowSuccessMessage Then
                    MsgBox("Test Connection Succeeded.", MsgBoxStyle.Information, "VeldaLor Server Promanager")
                End If
            Else
                If Not String.IsNullOrEmpty(msg) Then
                    MsgBox(msg, MsgBoxStyle.Information, "VeldaLor Server Promanager")
                End If
            End If
            Return isConnected

        Catch ex As Exception
            ' Reached for exceptions other than MySqlException; the message and any inner message
            ' are shown and the function returns False.
            Dim msg As String

            msg = ex.Message
            If Not ex.InnerException Is Nothing Then
                msg &= vbNewLine & ex.InnerException.Message
            End If

            MsgBox(msg, MsgBoxStyle.Critical, "VeldaLor Server Promanager")
        End Try
    End Function

    ''' <summary>
    ''' Restores the form from the stored options and discards unsaved edits; it runs on load and on
    ''' Reset. Any DatabaseType other than D selects the custom server.
    ''' </summary>
    Private Sub LoadClientSettings()
        Dim dbType As String

        dbType = getOption("DatabaseType", "D")

        If dbType = "D" Then
            Me.rdoDefaultServer.Checked = True
            Me.rdoCustomServer.Checked = False
        Else
            Me.rdoDefaultServer.Checked = False
            Me.rdoCustomServer.Checked = True
        End If

        txtSQLConn.Text = getOption("SQLConnection", "")
        txtSQLConn.Tag = txtSQLConn.Text
        txtDatabase.Text = getOption("Database", "")
        txtDatabase.Tag = txtDatabase.Text
        txtUsername.Text = getOption("Username", "")
        txtUsername.Tag = txtUsername.Text
        ' The password is decrypted before it is shown, so the Tag holds plain text, which matches
        ' what Save compares and re-encrypts.
        txtPassw.Text = modSettingEnc.DecryptStr(getOption("Passw", ""), "SETTINGS_ENCRYPTION_KEY")
        txtPassw.Tag = txtPassw.Text
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        ' Closes without saving, so edits made only in the text boxes are not written.
        Me.Close()
    End Sub
End Class
