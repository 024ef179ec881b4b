' Holds application-wide database state: gLS is the shared LSDb that OpenDBConnection creates from
' the ConfigOpt options. DatabaseType "D", which is also the default when the option is absent,
' selects a local SQL CE file. Any other value selects SQL Server, using the connection, database,
' user and decrypted password options. Because GetOption returns its defaults when ConfigOpt was
' never initialized, an uninitialized configuration leads to the SQL CE path.
Imports BELREDOR.OMLSDB
Imports BELREDOR.OMLSDB.DTO

Module modCommon
    ''' <summary>
    ''' Stays Nothing, or keeps its previous instance, if OpenDBConnection fails or is never called.
    ''' </summary>
    Public gLS As LSDb
    Public Const RestartLinkServerMsg As String = "You will need to restart VeldaLor Server Pro Service for the changes to take effect."

    Public Sub ClearDbCompiledModelCache()
        Try
            ' Uses reflection to reach Entity Framework's static cache of compiled models and call
            ' Clear on it, so the next context builds its model again. Any failure, such as the
            ' type or field not being found, is silently ignored.
            Dim cache As Object = Type.[GetType]("System.Data.Entity.Internal.LazyInternalContext, EntityFramework, Version=6.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089").GetField("_cachedModels", System.Reflection.BindingFlags.[Static] Or System.Reflection.BindingFlags.[Public] Or System.Reflection.BindingFlags.NonPublic).GetValue(Nothing)
            cache.[GetType]().InvokeMember("Clear", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.[Public] Or System.Reflection.BindingFlags.InvokeMethod, Nothing, cache, Nothing)
        Catch ex1 As Exception
        End Try
    End Sub

    Public Sub OpenDBConnection()
        Try
            ' SQL Server is the default, and only "D" switches the provider to SQL CE before
            ' InstallService is initialized.
            Dim p As ProviderEnum = ProviderEnum.SQLServer
            Dim idb As New InstallService()
            Dim dbType As String = ConfigOpt.GetOption("DatabaseType", "D")
            If dbType = "D" Then p = ProviderEnum.SQLCe
            idb.Initialize(p)
            ' Reads the same option a second time, so this branch always matches the provider
            ' chosen above.
            If ConfigOpt.GetOption("DatabaseType", "D") = "D" Then
                gLS = New LSDb(Config.GetSqlCePath())
            Else
                Dim sqlcn As String = ConfigOpt.GetOption("SQLConnection", "")
                Dim sqldb As String = ConfigOpt.GetOption("Database", "")
                Dim sqluid As String = ConfigOpt.GetOption("Username", "")
                ' The stored password is decrypted by modSettingEnc before it is passed to LSDb.
                Dim sqlpid As String = modSettingEnc.DecryptStr(ConfigOpt.GetOption("Passw", ""), "SETTINGS_ENCRYPTION_KEY")
                gLS = New LSDb(sqlcn, sqldb, sqluid, sqlpid)
            End If
        Catch ex As Exception
            ' Logs the message and stack trace, then shows them to the user; gLS is not reassigned
            ' on failure.
            Func.AppendFile("*** Error in OpenDBConnection: " & ex.Message)
            If Not ex.StackTrace Is Nothing Then Func.AppendFile(ex.StackTrace)
            MsgBox("OpenDBConnection: " & ex.Message, MsgBoxStyle.Critical, "VeldaLor Server Promanager")
        End Try
    End Sub

    Public Function GetCurDir() As String
        Return System.Environment.CurrentDirectory
    End Function
End Module
