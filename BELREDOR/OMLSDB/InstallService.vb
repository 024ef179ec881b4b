Namespace OMLSDB
    ''' <summary>
    ''' Prepares the database before the first LSDb call: a database that doesn't exist yet is
    ''' created with all its tables on first use.
    ''' </summary>
    Public Class InstallService
        Implements Global.BELREDOR.IDatabaseInitializer

        ''' <summary>
        ''' Both providers (SQL Server and SQL Server Compact in the original) go to MariaDB here, so
        ''' both get the same initializer.
        ''' </summary>
        Public Sub Initialize(ByVal provider As ProviderEnum)
            SetDatabaseInitializer()
        End Sub

        Private Sub SetDatabaseInitializer() Implements Global.BELREDOR.IDatabaseInitializer.SetDatabaseInitializer
            Database.SetInitializer(Of OMLSEntities)(New AfterCreateDatabaseIfNotExists(Of OMLSEntities)())
        End Sub
    End Class
End Namespace
