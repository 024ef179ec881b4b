''' <summary>
''' The settings jobs: the LinkServer settings view (A3), the Database Settings dialog (A4), the
''' Client Settings and Hide Offline Users dialogs (A5), through the forms' own methods on forms that
''' are made but never shown. Message boxes are answered Ok in this process (Dialogs), so no test waits on one; the
''' options file is put back after every test.
''' </summary>
<TestFixture>
Public Class SettingsTests
    ''' <summary>
    ''' Drives the settings code on forms that are built but never shown: each test sets controls,
    ''' calls the private handlers through Run, then checks the stored options, the status strip,
    ''' LSPro's answers and the messages captured by Dialogs. DefaultDatabase runs before each test:
    ''' it keeps the options file's text, selects the default database ("D") and reconnects, and
    ''' empties the message record. PutOptionsBack restores or deletes that file and reloads the
    ''' options. The database tests take server, user and password from the test connection string.
    ''' The hide-offline test adds its own users next to SetUpRun's seeded Sales group.
    ''' </summary>
    Private ReadOnly Messages As List(Of String) = Dialogs.Shown
    ''' <summary>
    ''' Options file text from before the test, or Nothing when there was no file, in which case
    ''' teardown deletes the file the test made.
    ''' </summary>
    Private _savedOptions As String

    <SetUp>
    Public Sub DefaultDatabase()
        OpenOptions()
        ' Read before SetOption writes, so the saved text is the state before the test and not the
        ' one it starts from.
        _savedOptions = If(File.Exists(ConfigOpt.ConfigFileName), File.ReadAllText(ConfigOpt.ConfigFileName), Nothing)
        ConfigOpt.SetOption("DatabaseType", "D")
        ' Reconnecting after setting "D" puts gLS back on the default database, even when an
        ' earlier test left the custom server selected.
        AlreNex.modCommon.OpenDBConnection()
        Dialogs.Clear(MsgBoxResult.Ok)
    End Sub

    <TearDown>
    Public Sub PutOptionsBack()
        ' With no file before the test, deleting is how the starting state comes back; writing the
        ' saved text back would not do it.
        If _savedOptions Is Nothing Then File.Delete(ConfigOpt.ConfigFileName) Else File.WriteAllText(ConfigOpt.ConfigFileName, _savedOptions)
        ' Reloading makes the options held in memory match the restored file before the next test
        ' reads them.
        ConfigOpt.Reload()
    End Sub

#Region "A3 LinkServer settings view"
    <Test>
    Public Sub LinkServerSettingsAreSavedAndLoadedBack()
        ' The temp folder exists, so the log path check passes; the refusal test gives a missing
        ' subfolder of it instead.
        Dim logPath = Path.GetTempPath()
        Using main As New AlreNex.Main
            main.txtCompanyName.Text = "Acme"
            main.chkLog.Checked = True
            main.txtLogPath.Text = logPath
            main.chkEncryption.Checked = True
            main.optCustomKey.Checked = True
            main.txtCustomKey.Text = "k3y"
            main.chkCSConnect.Checked = True
            main.txtChatServer.Text = "chat.example.com"
            main.txtAccessKey.Text = "access"
            main.chkProxy.Checked = True
            main.txtProxyServer.Text = "proxy.example.com"
            main.txtProxyPort.Text = "8080"
            main.txtProxyUser.Text = "puser"
            main.txtProxyPassword.Text = "ppw"
            main.chkADAuthentication.Checked = True
            ' The padding is deliberate: the stored host name is checked below without it, so
            ' SaveSettings trims it.
            main.txtLDAPHostName.Text = " ldap.example.com "
            ' The failure text joins the captured messages, so a refused save reports which
            ' validation refused it.
            Assert.IsTrue(CBool(Run(main, "SaveSettings")), String.Join(" | ", Messages))
        End Using
        Assert.AreEqual("ldap.example.com", ConfigOpt.GetOption("LDAPHOSTNAME"))

        Using main As New AlreNex.Main
            Run(main, "LoadLS")
            Assert.AreEqual("Acme", main.txtCompanyName.Text)
            Assert.IsTrue(main.chkLog.Checked AndAlso main.txtLogPath.Enabled AndAlso main.btnLogBrowse.Enabled)
            Assert.AreEqual(logPath, main.txtLogPath.Text)
            Assert.IsTrue(main.optCustomKey.Checked AndAlso main.gbEncrypt.Enabled AndAlso main.txtCustomKey.Enabled)
            Assert.AreEqual("k3y", main.txtCustomKey.Text)
            Assert.IsTrue(main.txtChatServer.Enabled AndAlso main.chkProxy.Enabled AndAlso main.gbProxy.Enabled)
            Assert.AreEqual({"chat.example.com", "access", "proxy.example.com", "8080", "puser", "ppw"},
                            {main.txtChatServer.Text, main.txtAccessKey.Text, main.txtProxyServer.Text, main.txtProxyPort.Text, main.txtProxyUser.Text, main.txtProxyPassword.Text})
            Assert.IsTrue(main.chkADAuthentication.Checked AndAlso main.txtLDAPHostName.Enabled)
            ' The "D" set up before each test is shown here as the SQL Compact database.
            Assert.AreEqual("Current Database: Microsoft SQL Compact Edition", main.lblDatabase.Text)
            main.chkProxy.Checked = False
            ' The second save turns the proxy off while its four fields still hold text.
            Assert.IsTrue(CBool(Run(main, "SaveSettings")))
        End Using
        ' Switched off, the proxy keeps its details through a load and a save.
        Using main As New AlreNex.Main
            Run(main, "LoadLS")
            Assert.IsFalse(main.chkProxy.Checked)
            Assert.AreEqual({"proxy.example.com", "8080", "puser", "ppw"}, {main.txtProxyServer.Text, main.txtProxyPort.Text, main.txtProxyUser.Text, main.txtProxyPassword.Text})
            Assert.IsTrue(CBool(Run(main, "SaveSettings")))
        End Using
        ' Once the third save has run, the stored proxy server is still there with the proxy
        ' switched off.
        Assert.AreEqual("proxy.example.com", ConfigOpt.GetOption("ProxyServer"))
        ' No message box came up in any of the three saves.
        Assert.IsEmpty(Messages)
    End Sub

    <Test>
    Public Sub SaveSettingsShowsEachValidationMessage()
        Dim storedCompany = ConfigOpt.GetOption("CompanyName")
        Using main As New AlreNex.Main
            ' Each call clears the record, expects SaveSettings to return False and expects
            ' exactly one message, the given one. Every fix below uncovers the next check, so the
            ' steps must stay in this order.
            Dim refused = Sub(expected As String)
                              Messages.Clear()
                              Assert.IsFalse(CBool(Run(main, "SaveSettings")), expected)
                              Assert.AreEqual({expected}, Messages)
                          End Sub
            ' A client registration ID with no company name still gets the company message, so the
            ' company check comes first.
            main.txtOMRegID.Text = "OM-1"
            refused("Company Name is required!")
            main.txtOMRegID.Text = ""
            main.txtCompanyName.Text = "Acme"
            main.chkLog.Checked = True
            ' A fresh GUID under the temp folder names a folder that does not exist, which the log
            ' path check refuses.
            main.txtLogPath.Text = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
            refused("Please provide a valid Path")
            main.txtLogPath.Text = Path.GetTempPath()
            main.chkEncryption.Checked = True
            main.optCustomKey.Checked = True
            refused("Custom Key is required!")
            main.txtCustomKey.Text = "k3y"
            main.chkCSConnect.Checked = True
            refused("Server is required!")
            main.txtChatServer.Text = "chat.example.com"
            refused("Access Key is required!")
        End Using
        ' None of the refused saves wrote the company name.
        Assert.AreEqual(storedCompany, ConfigOpt.GetOption("CompanyName"))
    End Sub

    <Test>
    Public Sub SaveSettingsKeepsTheLicenceCheck()
        Dim storedCompany = ConfigOpt.GetOption("CompanyName")
        Using main As New AlreNex.Main
            main.txtCompanyName.Text = "Acme"
            ' The refusing validators: a server registration ID can't be saved ...
            main.txtLSRegID.Text = "LS-1"
            ' A server registration ID refuses with a message and also sets the status strip.
            Assert.IsFalse(CBool(Run(main, "SaveSettings")))
            Assert.AreEqual({"VeldaLor Registration ID is required!"}, Messages)
            Assert.AreEqual("Invalid VeldaLor Server Registration Key!", main.ToolStripLSProStatus.Text)
            ' ... nor a client registration ID (no message: the tool strip says it) ...
            Messages.Clear()
            main.txtLSRegID.Text = ""
            main.txtOMRegID.Text = "OM-1"
            Assert.IsFalse(CBool(Run(main, "SaveSettings")))
            Assert.IsEmpty(Messages)
            Assert.AreEqual("Invalid VeldaLor Registration Key!", main.ToolStripLSProStatus.Text)
            Assert.AreEqual(storedCompany, ConfigOpt.GetOption("CompanyName"))
            ' ... the trial can.
            main.txtOMRegID.Text = ""
            ' With both registration IDs empty the save succeeds as the trial.
            Assert.IsTrue(CBool(Run(main, "SaveSettings")))
            StringAssert.StartsWith("Trial Version", main.ToolStripLSProStatus.Text)
        End Using
        ' The company name is stored encrypted with the key "OM"; decrypting it gives back what
        ' was typed.
        Assert.AreEqual("Acme", modSettingEnc.DecryptStr(ConfigOpt.GetOption("CompanyName"), "OM"))
    End Sub

    <Test>
    Public Sub SaveAndRestartGoesThroughTheServicesAndStaysOnThisView()
        Using main As New AlreNex.Main
            Run(main, "LoadLS")
            ' The click handler is called with no sender and no event arguments, as the other
            ' handlers here are.
            Run(main, "btnLSSave_Click", Nothing, Nothing)
            ' The restart loaded the services list (hidden) to stop and start the first service.
            Assert.AreEqual(1, main.lstView.Items.Count)
            Assert.IsFalse(main.lstView.Visible)
            ' Reset and Refresh reload this view, not the services list.
            Assert.AreEqual("LS", main.lstView.Tag)
        End Using
    End Sub
#End Region

#Region "A4 Database Settings dialog"
    <Test>
    Public Sub SwitchToTheCustomServerAndBackReconnects()
        Dim server = TestServer()
        Dim before = AlreNex.modCommon.gLS
        Using f As New AlreNex.frmDatabaseSettings
            f.rdoCustomServer.Checked = True
            ' FillCustom writes the server as "server:port", taken from the test connection
            ' string.
            FillCustom(f, server("database"), server("pwd"))
            Run(f, "btnCSSave_Click", Nothing, Nothing)
            Assert.AreEqual(DialogResult.OK, f.DialogResult)
        End Using
        ' Exactly one message, the restart notice, is expected.
        Assert.AreEqual({AlreNex.modCommon.RestartLinkServerMsg}, Messages)
        Assert.AreEqual("C", ConfigOpt.GetOption("DatabaseType"))
        ' The assembly's compiled model cache is read by reflection; zero means it was emptied
        ' before the new connection was made.
        Assert.AreEqual(0, CachedModelCount(), "EF's compiled models are cleared before the reconnect")
        ' A different gLS instance shows that a new connection object replaced the old one.
        Assert.AreNotSame(before, AlreNex.modCommon.gLS)
        ' Reconnected with the password read back with the key it was stored with.
        Assert.DoesNotThrow(Sub() AlreNex.modCommon.gLS.GetHideOfflineCount())

        ' Changed details of the custom server reconnect too.
        Messages.Clear()
        before = AlreNex.modCommon.gLS
        Using f As New AlreNex.frmDatabaseSettings
            Run(f, "LoadClientSettings")
            Assert.IsTrue(f.rdoCustomServer.Checked)
            ' The password reloads as it was typed, so it was stored and read back with matching
            ' keys.
            Assert.AreEqual(server("pwd"), f.txtPassw.Text)
            ' The comma form differs from the stored "server:port" text, so this save counts as a
            ' change to the details.
            f.txtSQLConn.Text = server("server") & "," & server("port")
            Run(f, "btnCSSave_Click", Nothing, Nothing)
        End Using
        Assert.AreEqual({AlreNex.modCommon.RestartLinkServerMsg}, Messages)
        Assert.AreNotSame(before, AlreNex.modCommon.gLS)

        Messages.Clear()
        before = AlreNex.modCommon.gLS
        Using f As New AlreNex.frmDatabaseSettings
            Run(f, "LoadClientSettings")
            f.rdoDefaultServer.Checked = True
            Run(f, "btnCSSave_Click", Nothing, Nothing)
        End Using
        Assert.AreEqual({AlreNex.modCommon.RestartLinkServerMsg}, Messages)
        Assert.AreEqual("D", ConfigOpt.GetOption("DatabaseType"))
        Assert.AreNotSame(before, AlreNex.modCommon.gLS)
    End Sub

    ''' <summary>An existing database with no tables, saved as the custom server, gets the default database's tables.</summary>
    <Test>
    Public Sub AnEmptyCustomDatabaseGetsItsTables()
        ' The new database is created through the default connection and has no tables.
        Dim database = NewName("omls_empty")
        Using db As New OMLSEntities
            db.Database.ExecuteSqlCommand("CREATE DATABASE " & database)
        End Using
        Try
            Using f As New AlreNex.frmDatabaseSettings
                f.rdoCustomServer.Checked = True
                FillCustom(f, database, TestServer()("pwd"))
                Run(f, "btnCSSave_Click", Nothing, Nothing)
            End Using
            ' Saving the custom server created the tables, so the group list is empty rather than
            ' failing.
            CollectionAssert.IsEmpty(AlreNex.modCommon.gLS.GetGroupList())
            Fixtures.AddGroup("Custom")
            Assert.AreEqual({"Custom"}, AlreNex.modCommon.gLS.GetGroupList().Select(Function(g) g.GroupName).ToArray())
        Finally
            ' Switching back and reconnecting first leaves gLS on the default database before the
            ' empty one is dropped.
            ConfigOpt.SetOption("DatabaseType", "D")
            AlreNex.modCommon.OpenDBConnection()
            Using db As New OMLSEntities
                db.Database.ExecuteSqlCommand("DROP DATABASE " & database)
            End Using
        End Try
    End Sub

    <Test>
    Public Sub CustomServerFieldsAreRequired()
        Dim storedServer = ConfigOpt.GetOption("SQLConnection")
        Using f As New AlreNex.frmDatabaseSettings
            f.rdoCustomServer.Checked = True
            ' Each call clears the record, clicks Save, expects exactly the given message and
            ' expects the dialog not to close with OK.
            Dim refused = Sub(expected As String)
                              Messages.Clear()
                              Run(f, "btnCSSave_Click", Nothing, Nothing)
                              Assert.AreEqual({expected}, Messages)
                              Assert.AreNotEqual(DialogResult.OK, f.DialogResult)
                          End Sub
            refused("SQL Server is required!")
            f.txtSQLConn.Text = "db.example.com"
            refused("Database is required!")
            f.txtDatabase.Text = "omls"
            refused("Username is required!")
            ' The refusals leave the Save button enabled.
            Assert.IsTrue(f.btnCSSave.Enabled)
        End Using
        Assert.AreEqual("D", ConfigOpt.GetOption("DatabaseType"))
        ' The stored database type and server are unchanged by the refused saves.
        Assert.AreEqual(storedServer, ConfigOpt.GetOption("SQLConnection"))
    End Sub

    <Test>
    Public Sub ConnectionTestMapsTheServersErrors()
        Dim server = TestServer()
        Dim storedDatabase = ConfigOpt.GetOption("Database")
        Using f As New AlreNex.frmDatabaseSettings
            f.rdoCustomServer.Checked = True
            ' Each call refills the custom fields, clicks the test link and expects exactly one
            ' message.
            Dim tested = Sub(database As String, password As String, expected As String)
                             Messages.Clear()
                             FillCustom(f, database, password)
                             Run(f, "lblTestConnection_LinkClicked", Nothing, Nothing)
                             Assert.AreEqual({expected}, Messages)
                         End Sub
            ' A database that does not exist, a wrong password and good details each map to their
            ' own message.
            tested("omls_no_such_database", server("pwd"), "Invalid Database")
            tested(server("database"), server("pwd") & "-wrong", "Login Failed")
            tested(server("database"), server("pwd"), "Test Connection Succeeded.")
            ' Save tests the connection first and stores nothing when it fails.
            FillCustom(f, "omls_no_such_database", server("pwd"))
            Messages.Clear()
            Run(f, "btnCSSave_Click", Nothing, Nothing)
            Assert.AreEqual({"Invalid Database"}, Messages)
            Assert.AreNotEqual(DialogResult.OK, f.DialogResult)
        End Using
        Assert.AreEqual("D", ConfigOpt.GetOption("DatabaseType"))
        Assert.AreEqual(storedDatabase, ConfigOpt.GetOption("Database"))
    End Sub

    ''' <summary>The test database's server, database, user and password, from the test's settings.</summary>
    Private Shared Function TestServer() As DbConnectionStringBuilder
        ' Connection string keys are looked up without regard to case, so callers can read
        ' "server", "port", "uid", "pwd" and "database" whatever case the settings use.
        Return New DbConnectionStringBuilder() With {.ConnectionString = ConnectionString}
    End Function

    Private Shared Sub FillCustom(f As AlreNex.frmDatabaseSettings, database As String, password As String)
        Dim server = TestServer()
        f.txtSQLConn.Text = server("server") & ":" & server("port")
        f.txtDatabase.Text = database
        f.txtUsername.Text = server("uid")
        f.txtPassw.Text = password
    End Sub

    Private Shared Function CachedModelCount() As Integer
        ' Reads a private static field of the assembly's internal context type by reflection; the
        ' lookup fails if that type or field does not exist.
        Dim cache = GetType(Data.Entity.DbContext).Assembly.GetType("System.Data.Entity.Internal.LazyInternalContext").
            GetField("_cachedModels", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
        Return CType(cache, ICollection).Count
    End Function
#End Region

#Region "A5 Client Settings and Hide Offline Users dialogs"
    <Test>
    Public Sub ClientSettingsAreSavedAndLoadedBack()
        Using f As New AlreNex.frmClientSettings
            ' LoadData fills the form, including the idle combo's choices, before any control is
            ' changed.
            f.LoadData()
            f.txtVoiceServerIP.Text = "voice.example.com"
            f.chkIdle.Checked = True
            ' The value 15 is chosen by value; the reload checks both the value and the text "15".
            f.cboIdle.SelectedValue = 15
            f.chkChangePassword.Checked = True
            f.chkHideOfflineUsers.Checked = False
            Run(f, "OK_Button_Click", Nothing, Nothing)
            Assert.AreEqual(DialogResult.OK, f.DialogResult)
        End Using
        Using f As New AlreNex.frmClientSettings
            f.LoadData()
            Assert.AreEqual("voice.example.com", f.txtVoiceServerIP.Text)
            Assert.IsTrue(f.chkIdle.Checked AndAlso f.cboIdle.Enabled)
            Assert.AreEqual(15, f.cboIdle.SelectedValue)
            Assert.AreEqual("15", f.cboIdle.Text)
            Assert.IsTrue(f.chkChangePassword.Checked)
            ' With hiding unticked, its Options button is disabled after the reload.
            Assert.IsFalse(f.chkHideOfflineUsers.Checked OrElse f.btnHideOffilneUsers.Enabled)
        End Using
    End Sub

    <Test>
    Public Sub HideOfflineChoicesReachLSPro()
        ' The 8-character GUID suffix gives each run fresh names, since these users and this group
        ' stay in the shared database.
        Dim id = Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim hiddenGroup = "hidden_" & id
        Dim groupID = AddGroup(hiddenGroup)
        Dim viewer = "viewer_" & id, hiddenUser = "hideme_" & id, member = "member_" & id
        SetUpRun.AddUser(viewer, "U", SetUpRun.SalesID)
        SetUpRun.AddUser(hiddenUser, "U", SetUpRun.SalesID)
        SetUpRun.AddUser(member, "U", groupID)
        Dim token = SetUpRun.Token(viewer)
        ' The lambda asks LSPro again on every call, so each use sees the current hide settings.
        Dim offline = Function() LSPro.GetOfflineUsers(token).Select(Function(u) u.UserName).ToArray()
        ' Before anything is hidden, the viewer's offline list holds both the hidden-to-be user
        ' and the group member.
        CollectionAssert.IsSupersetOf(offline(), {hiddenUser, member})
        Try
            Using settings As New AlreNex.frmClientSettings, dialog As New AlreNex.frmHideOfflineUsers
                settings.LoadData()
                ' What the Options button hands the dialog: with nothing hidden yet, every box is ticked.
                Run(settings, "LoadHideOfflineUsers")
                ' The list that LoadHideOfflineUsers built is read from a private field and handed
                ' to the dialog, as the Options button does.
                dialog._HideOfflineUsers = CType(Field(settings, "_HideOfflineUsers"), List(Of AlreNex.HideOfflineUsers))
                dialog.LoadHideOfflineUsersList()
                ' A click on a column header changes nothing.
                Run(dialog, "HideOfflineUsersList_CellContentClick", Nothing, New DataGridViewCellEventArgs(0, -1))
                Dim rows = dialog.HideOfflineUsersList.Rows.Cast(Of DataGridViewRow)().ToList()
                ' Finds the one row whose name cell equals the given name and returns its
                ' HideOffline cell; Single throws when no row or several rows match.
                Dim hide = Function(name As String) rows.Single(Function(r) CStr(r.Cells(AlreNex.frmHideOfflineUsers.GridColHideOfflineUsers.Name).Value) = name).Cells(AlreNex.frmHideOfflineUsers.GridColHideOfflineUsers.HideOffline)
                Assert.IsTrue(rows.All(Function(r) CBool(r.Cells(AlreNex.frmHideOfflineUsers.GridColHideOfflineUsers.HideOffline).Value)))
                ' "All" unticks every box; then one group and one user are ticked.
                hide("All").Value = False
                Assert.IsFalse(rows.Any(Function(r) CBool(r.Cells(AlreNex.frmHideOfflineUsers.GridColHideOfflineUsers.HideOffline).Value)))
                hide(hiddenGroup).Value = True
                ' User rows show the display name, which AddUser sets to the login in upper case.
                hide(hiddenUser.ToUpper()).Value = True
                Run(dialog, "OK_Button_Click", Nothing, Nothing)
                Assert.AreEqual(DialogResult.OK, dialog.DialogResult)
                ' The dialog's edited list goes back into the settings form's private field before
                ' the settings are saved.
                SetField(settings, "_HideOfflineUsers", dialog._HideOfflineUsers)
                settings.chkHideOfflineUsers.Checked = True
                Run(settings, "OK_Button_Click", Nothing, Nothing)
            End Using
            ' The viewer still appears, while the ticked user and the member of the ticked group
            ' are gone from the offline list.
            Dim names = offline()
            CollectionAssert.Contains(names, viewer)
            CollectionAssert.DoesNotContain(names, hiddenUser)
            CollectionAssert.DoesNotContain(names, member)

            ' Unticking "Hide Offline Users" shows everyone again.
            Using settings As New AlreNex.frmClientSettings
                settings.LoadData()
                Assert.IsTrue(settings.chkHideOfflineUsers.Checked AndAlso settings.btnHideOffilneUsers.Enabled)
                settings.chkHideOfflineUsers.Checked = False
                Run(settings, "OK_Button_Click", Nothing, Nothing)
            End Using
            CollectionAssert.IsSupersetOf(offline(), {hiddenUser, member})
        Finally
            ' Clearing every hide setting keeps this test's choices out of any test that runs
            ' after it.
            AlreNex.modCommon.gLS.RemoveAllHideOffline()
        End Try
    End Sub

    ''' <summary>
    ''' Adds a group row the same way SetUpRun seeds Sales and returns the id the database gave it
    ''' on SaveChanges.
    ''' </summary>
    Private Shared Function AddGroup(name As String) As Integer
        Using db As New OMLSEntities
            Dim g As New om_group_master With {.name = name, .filter_type = ""}
            db.om_group_master.Add(g)
            db.SaveChanges()
            Return g.group_id
        End Using
    End Function
#End Region
End Class
