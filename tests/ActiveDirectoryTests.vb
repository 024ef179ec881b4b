''' <summary>
''' Active Directory against the directory stand-in (stubs/ldap/start.sh, started before the run;
''' LDAPHOSTNAME localhost): LSPro's login fallback and the import wizard's directory path, through
''' their own code. LDAPHOSTNAME is set for each test and put back afterwards; the users and groups
''' a test adds are removed.
''' </summary>
<TestFixture>
Public Class ActiveDirectoryTests
    Private _savedHost As String
    Private _savedDir As String
    Private ReadOnly _logins As New List(Of String)
    Private ReadOnly _groups As New List(Of String)

    <SetUp>
    Public Sub PointAtTheDirectory()
        OpenOptions(db:=True)
        _savedHost = ConfigOpt.GetOption("LDAPHOSTNAME", "")
        SetHost("localhost")
        ' The wizard logs a host it can't reach to AlreNex.log in the current directory.
        _savedDir = Environment.CurrentDirectory
        Environment.CurrentDirectory = Path.GetTempPath()
    End Sub

    <TearDown>
    Public Sub PutBack()
        Environment.CurrentDirectory = _savedDir
        SetHost(_savedHost)
        ImportExportTests.Remove(_logins, _groups)
    End Sub

    Private Shared Sub SetHost(host As String)
        ConfigOpt.SetOption("LDAPHOSTNAME", host)
        ConfigOpt.Store()
    End Sub

    <Test>
    Public Sub LoginWithTheDirectoryPassword()
        _logins.Add("bob")
        _groups.Add("Support")
        Assert.AreEqual(LoginStatus.InvalidLogin, LSPro.ValidateUser("bob", "Wrong#2024").Status)
        Assert.IsNull(ImportExportTests.Row("bob"))

        ' First login: the user is made from the directory, in a new group named by the department.
        Dim login = LSPro.ValidateUser("bob", "Bob#2024")
        Assert.AreEqual(LoginStatus.Success, login.Status)
        Assert.AreEqual("Bob Stone", login.DisplayName)
        Assert.AreEqual("Support", login.GroupName)
        Dim bob = ImportExportTests.Row("bob")
        Assert.IsTrue(bob.is_activedirectoryuser)
        Assert.AreEqual("+1 555 0192", bob.mobile_phone)

        ' Known user, database password differs: the directory decides.
        Assert.AreEqual(LoginStatus.Success, LSPro.ValidateUser("bob", "Bob#2024").Status)
        Assert.AreEqual(LoginStatus.InvalidLogin, LSPro.ValidateUser("bob", "Wrong#2024").Status)
        ' An empty password would bind anonymously, which the directory allows.
        Assert.AreEqual(LoginStatus.InvalidLogin, LSPro.ValidateUser("bob", "").Status)
        SetHost("localhost:1")
        Assert.AreEqual(LoginStatus.InvalidLogin, LSPro.ValidateUser("bob", "Bob#2024").Status)
    End Sub

    ''' <summary>
    ''' A program's first LSPro call reads the options file: a new application domain stands for a new
    ''' program, with the library's shared state not made yet.
    ''' </summary>
    <Test>
    Public Sub FirstCallOfAProgramLogsInWithTheDirectory()
        _logins.Add("carol")
        Dim program = AppDomain.CreateDomain("program", Nothing, AppDomain.CurrentDomain.SetupInformation)
        program.DoCallBack(AddressOf FirstCall)
        Assert.AreEqual(LoginStatus.Success, program.GetData("login"))
        Assert.IsTrue(ImportExportTests.Row("carol").is_activedirectoryuser)
    End Sub

    Private Shared Sub FirstCall()
        SetUpRun.KeepLdapReaders()
        AppDomain.CurrentDomain.SetData("login", LSPro.ValidateUser("carol", "Carol#2024").Status)
    End Sub

    ''' <summary>A wizard opened from the main window, moved on to its directory step.</summary>
    Private Shared Function OpenOnDirectoryStep(main As AlreNex.Main) As AlreNex.frmUserImportExport
        Dim wizard As New AlreNex.frmUserImportExport()
        SetField(wizard, "_parent", main)
        Run(wizard, "frmUserImportExport_Load", Nothing, EventArgs.Empty)
        wizard.rdoADUserImport.Checked = True
        Run(wizard, "btnNext_Click", Nothing, EventArgs.Empty)
        Return wizard
    End Function

    <Test>
    Public Sub WizardListsAndImportsDirectoryUsers()
        _logins.AddRange({"alice", "bob", "carol", "dbrown"})
        _groups.AddRange({"Support", "IT"})
        SetHost("")
        Using main As New AlreNex.Main()
            ' A host that can't be reached is passed over; the hosts are stored and shown in the main window.
            Using wizard = OpenOnDirectoryStep(main)
                wizard.txtLDAPHostName.Text = "localhost:1;localhost"
                Run(wizard, "btnNext_Click", Nothing, EventArgs.Empty)
                Assert.AreEqual("localhost:1;localhost", ConfigOpt.GetOption("LDAPHOSTNAME", ""))
                Assert.AreEqual("localhost:1;localhost", main.txtLDAPHostName.Text)
                Dim listed = wizard.dgvADUsersList.Rows.Cast(Of DataGridViewRow)().Select(Function(r) String.Join("|",
                    {"dcLoginName", "dcName", "dcEmail", "dcPhone", "dcGender", "dcRole", "dcGroupName"}.Select(Function(c) r.Cells(c).Value))).ToArray()
                Assert.AreEqual({"alice|Alice Walker|alice@example.local|+1 555 0101|F|U|Sales",
                                 "bob|Bob Stone|bob@example.local|+1 555 0192|M|U|Support",
                                 "carol|carol|carol@example.local|+1 555 0103|M|U|Sales",
                                 "dbrown|Dan Brown|dbrown@example.local||Male|U|IT"}, listed)
            End Using

            ' Opened again: every stored host is in the box; the specified account lists the same users
            ' and the header check box ticks them all.
            Using wizard = OpenOnDirectoryStep(main)
                Assert.AreEqual("localhost:1;localhost", wizard.txtLDAPHostName.Text)
                wizard.rdoADSpecifiedAccount.Checked = True
                wizard.txtADLoginID.Text = "alice"
                wizard.txtADPassword.Text = "Alice#2024"
                Run(wizard, "btnNext_Click", Nothing, EventArgs.Empty)
                Assert.AreEqual(4, wizard.dgvADUsersList.Rows.Count)
                Run(Field(wizard, "HeaderCheckBox"), "OnClick", EventArgs.Empty)
                Run(wizard, "btnImport_Click", Nothing, EventArgs.Empty)
                Assert.AreEqual("4", wizard.lblNewUsers.Text)
            End Using
        End Using
        ' A random password, hashed; a group made from the department.
        Dim dan = ImportExportTests.Row("dbrown")
        Assert.IsTrue(dan.is_activedirectoryuser)
        Assert.AreEqual(16, dan.password.Split("-"c).Length)
        Assert.AreNotEqual(AlreNex.modCommon.gLS.Md5AddSecret("Dan#2024"), dan.password)
        Using db As New OMLSEntities
            Assert.AreEqual("IT", db.om_group_master.Single(Function(g) g.group_id = dan.group_id).name)
        End Using
        Assert.AreEqual(SetUpRun.SalesID, ImportExportTests.Row("carol").group_id)
    End Sub
End Class
