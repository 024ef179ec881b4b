Imports System.Configuration
Imports System.Data.Entity.ModelConfiguration.Conventions
Imports MySql.Data.MySqlClient

''' <summary>
''' The user/group database. The parameterless constructor reads the caller's "OMLSEntities"
''' connection string, as a library's caller configures it.
''' </summary>
<DbConfigurationType(GetType(MySql.Data.Entity.MySqlEFConfiguration))>
Public Class OMLSEntities
    Inherits DbContext

    Shared Sub New()
        MySqlCompat.MariaDbCompat.Apply()
    End Sub

    Public Sub New()
        Me.New(ConfigurationManager.ConnectionStrings("OMLSEntities").ConnectionString)
    End Sub

    Public Sub New(ByVal connectionString As String)
        MyBase.New(New MySqlConnection(connectionString), True)
    End Sub

    Public Overridable Property om_user_master As DbSet(Of om_user_master)
    Public Overridable Property om_group_master As DbSet(Of om_group_master)
    Public Overridable Property om_group_restriction As DbSet(Of om_group_restriction)
    Public Overridable Property om_user_status As DbSet(Of om_user_status)

    Public Sub AddToom_user_master(ByVal entity As om_user_master)
        om_user_master.Add(entity)
    End Sub

    Public Sub AddToom_group_master(ByVal entity As om_group_master)
        om_group_master.Add(entity)
    End Sub

    Public Sub AddToom_group_restriction(ByVal entity As om_group_restriction)
        om_group_restriction.Add(entity)
    End Sub

    Protected Overrides Sub OnModelCreating(ByVal modelBuilder As DbModelBuilder)
        modelBuilder.Conventions.Remove(Of PluralizingTableNameConvention)()
        modelBuilder.Entity(Of om_user_master)().HasKey(Function(u) u.user_id)
        modelBuilder.Entity(Of om_group_master)().HasKey(Function(g) g.group_id)
        modelBuilder.Entity(Of om_group_restriction)().HasKey(Function(r) New With {r.group_id, r.restriction_group_id})
        modelBuilder.Entity(Of om_user_status)().HasKey(Function(s) New With {s.user_id, s.status_date})
    End Sub
End Class

Public Class om_user_master
    Public Property user_id As Integer
    Public Property login_name As String
    Public Property display_name As String
    Public Property password As String
    Public Property gender As String
    Public Property role As String
    Public Property email As String
    Public Property mobile_phone As String
    Public Property business_phone As String
    Public Property fax As String
    Public Property notes As String
    Public Property photo As String
    Public Property group_id As Integer
    Public Property created_date As DateTime
    Public Property last_logged_in As DateTime?
    Public Property local_time_zone As String
    Public Property time_zone_value As Double?
    Public Property ml As String
    Public Property active As Boolean
    Public Property is_online As Boolean
    Public Property is_activedirectoryuser As Boolean
    Public Property cluster_linkserver_id As Integer?
    Public Property hideoffline As Boolean?
End Class

Public Class om_group_master
    Public Property group_id As Integer
    Public Property name As String
    Public Property filter_type As String
    Public Property hideoffline As Boolean?
End Class

Public Class om_group_restriction
    Public Property group_id As Integer
    Public Property restriction_group_id As Integer
    Public Property temp_id As String
End Class

Public Class om_user_status
    Public Property user_id As Integer
    Public Property status As String
    Public Property status_date As DateTime
End Class
