Imports System.Configuration

Namespace OMLSDB
    ''' <summary>
    ''' Where the default database is. SQL Server Compact can't be had here: the default database is
    ''' the program's own "OMLSEntities" connection string (its .config file), pointed at the local
    ''' MariaDB.
    ''' </summary>
    Public Class Config
        Public Shared Function GetSqlCePath() As String
            Dim setting As ConnectionStringSettings = ConfigurationManager.ConnectionStrings("OMLSEntities")
            If setting Is Nothing OrElse String.IsNullOrEmpty(setting.ConnectionString) Then
                Throw New LSProException("The connection string ""OMLSEntities"" is missing from the program's configuration file.")
            End If
            Return setting.ConnectionString
        End Function
    End Class
End Namespace
