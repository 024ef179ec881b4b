Imports System.Security.Cryptography

''' <summary>
''' Once per run, before any LSPro call (the library asks the service for its id once per process):
''' hosts the chat server's stand-in in this process, seeds the users and group the tests share and
''' answers the program's dialogs (Dialogs).
''' </summary>
<SetUpFixture>
Public Class SetUpRun
    Friend Const ServerID As Long = 7
    Friend Shared Service As LinkServer.WebActionService
    Friend Shared Host As IDisposable
    Friend Shared SalesID As Integer

    <OneTimeSetUp>
    Public Sub StartServerAndSeed()
        KeepLdapReaders()
        Dialogs.Patch()
        Call New OMLSDB.InstallService().Initialize(ProviderEnum.SqlServer)
        Service = New LinkServer.WebActionService(ServerID)
        Host = LinkServer.Program.Open(Service)
        Using db As New OMLSEntities
            Dim sales As New om_group_master With {.name = "Sales", .filter_type = ""}
            db.om_group_master.Add(sales)
            db.SaveChanges()
            SalesID = sales.group_id
        End Using
        AddUser("admin", "A", 0)
        AddUser("mgr", "M", SalesID)
        AddUser("plain", "U", SalesID)
    End Sub

    <OneTimeTearDown>
    Public Sub StopServer()
        Host.Dispose()
        Dialogs.Unpatch()
    End Sub

    ''' <summary>
    ''' Mono's LDAP client aborts a connection's reader thread when it closes the connection, also
    ''' from the finalizer, where the reader's Thread may be finalized already: the runtime then
    ''' aborts the test process (about one directory run in ten). With the field cleared, closing
    ''' the socket ends the reader. Kept until the process ends, for the finalizers that run then.
    ''' </summary>
    Friend Shared Sub KeepLdapReaders()
        Call New HarmonyLib.Harmony("tests.ldapreader").Patch(HarmonyLib.AccessTools.Method(Type.GetType("Novell.Directory.Ldap.Connection, Novell.Directory.Ldap, Version=4.0.0.0, Culture=neutral, PublicKeyToken=0738eb9f132ed756", True), "shutdown"),
            prefix:=New HarmonyLib.HarmonyMethod(GetType(SetUpRun), NameOf(KeepReader)))
    End Sub

    Private Shared Sub KeepReader(ByRef ___reader As Threading.Thread)
        ___reader = Nothing
    End Sub

    ''' <summary>A user row whose password is its login name, stored as the library stores it.</summary>
    Friend Shared Function AddUser(login As String, role As String, groupID As Integer, Optional active As Boolean = True) As Integer
        Dim hash = BitConverter.ToString(MD5.Create().ComputeHash(Text.Encoding.Default.GetBytes(login)))
        Using db As New OMLSEntities
            Dim u As New om_user_master With {.login_name = login, .display_name = login.ToUpper(), .password = hash, .role = role,
                .gender = "F", .group_id = groupID, .active = active, .created_date = Now}
            db.om_user_master.Add(u)
            db.SaveChanges()
            Return u.user_id
        End Using
    End Function

    ''' <summary>A database session's access token (password = login name).</summary>
    Friend Shared Function Token(login As String) As String
        Return LSPro.ValidateUser(login, login).AccessToken
    End Function

    Friend Shared Function IdOf(login As String) As Integer
        Using db As New OMLSEntities
            Return db.om_user_master.Single(Function(u) u.login_name = login).user_id
        End Using
    End Function

    Friend Shared Function Key(login As String) As String
        Return LSPro.ValidateUser(login, login).UserKey
    End Function
End Class
