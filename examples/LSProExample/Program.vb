' Example of the BELREDOR library: opens the user database (MariaDB, database omls) and calls
' LSPro's jobs in order, printing what comes back. Start the chat server (stubs/LinkServer) first.
Imports BELREDOR

Module Program
    Sub Main()
        ' The database is created with its tables on first use, as the manager sets it up. A new one
        ' has no admin to sign in with, so the example adds admin/admin when no user has the admin
        ' role; the password is stored as LSPro stores it.
        Call New OMLSDB.InstallService().Initialize(ProviderEnum.SqlServer)
        Using db As New OMLSEntities
            If Not db.om_user_master.Any(Function(u) u.role = "A") Then
                Dim hash = New OMLSDB.LSDb(OMLSDB.Config.GetSqlCePath()).Md5AddSecret("admin")
                db.om_user_master.Add(New om_user_master With {.login_name = "admin", .display_name = "Administrator", .password = hash,
                    .role = "A", .gender = "M", .active = True, .created_date = Now})
                db.SaveChanges()
                Console.WriteLine("Seeded the admin user admin/admin")
            End If
        End Using

        Dim admin = LSPro.ValidateUser("admin", "admin")
        Console.WriteLine($"ValidateUser admin: {admin.Status} {admin.DisplayName}")
        If admin.Status <> LoginStatus.Success Then Return

        Try
            LSPro.CreateGroup(admin.AccessToken, "Sales", FilterGroupType.None, Nothing)
            Console.WriteLine("CreateGroup Sales: done")
        Catch ex As Exception
            Console.WriteLine($"CreateGroup Sales: {ex.Message}")
        End Try
        Try
            Dim created = LSPro.CreateUser(admin.AccessToken, "alice", "alice", "alice@example.com", False, "Sales", "Alice", Gender.Female, "")
            Console.WriteLine($"CreateUser alice: key {created.UserKey}")
        Catch ex As Exception
            Console.WriteLine($"CreateUser alice: {ex.Message}")
        End Try

        Console.WriteLine("GetAllUsers:")
        For Each u In If(LSPro.GetAllUsers(admin.AccessToken), {})
            Console.WriteLine($"  {u.UserName} '{u.DisplayName}' group '{u.GroupName}' {u.Gender}")
        Next

        Dim alice = LSPro.Login("alice", "alice")
        Console.WriteLine($"Login alice through the server: {alice.Status} '{alice.DisplayName}' group '{alice.GroupName}' {alice.Gender}")
        If alice.Status <> LoginStatus.Success Then Return

        Console.WriteLine($"SendMessage chat alice -> admin: {LSPro.SendMessage(alice.AccessToken, Commands.LS_MODE.Chat, admin.UserKey, "Hello from the example")}")

        Console.WriteLine("GetOnlineUsers:")
        For Each u In If(LSPro.GetOnlineUsers(alice.AccessToken), {}).Where(Function(x) x IsNot Nothing)
            Console.WriteLine($"  '{u.DisplayName}' group '{u.GroupName}' {u.Gender} status '{u.UserStatus}'")
        Next

        Console.WriteLine($"Logout alice: {LSPro.Logout(alice.AccessToken)}")
    End Sub
End Module
