Imports System.Data.Entity
Imports System.Data.SqlClient
Imports BELREDOR.Model

Friend Class AfterCreateDatabaseIfNotExists(Of TContext As DbContext)
    Inherits CreateDatabaseIfNotExists(Of OMLSEntities)
 End Class
