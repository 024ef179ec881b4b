Imports System.Data.Entity
Imports System.Data.SqlClient
Imports BELREDOR.Model
Imports System.Data.Entity.Core.Metadata.Edm
Imports System.Data.Entity.Infrastructure

Friend Class AfterCreateDatabaseIfNotExists(Of TContext As DbContext)
    Inherits CreateDatabaseIfNotExists(Of OMLSEntities)

    ''' <summary>
    ''' As CreateDatabaseIfNotExists on SQL Server: an existing database that holds none of the
    ''' model's tables gets them, from the context's own create script. MySQL's provider takes any
    ''' existing database as set up.
    ''' </summary>
    Public Overrides Sub InitializeDatabase(ByVal context As OMLSEntities)
        MyBase.InitializeDatabase(context)
        Dim objectContext = DirectCast(context, IObjectContextAdapter).ObjectContext
        Dim modelTables = objectContext.MetadataWorkspace.GetItems(Of EntityContainer)(DataSpace.SSpace).Single().BaseEntitySets.Select(Function(s) s.Table)
        Dim tables = context.Database.SqlQuery(Of String)("SELECT table_name FROM information_schema.tables WHERE table_schema = DATABASE()").ToList()
        If Not modelTables.Intersect(tables, StringComparer.OrdinalIgnoreCase).Any() Then
            context.Database.ExecuteSqlCommand(objectContext.CreateDatabaseScript())
        End If
    End Sub
End Class
