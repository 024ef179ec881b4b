Imports System.Configuration
Imports System.ComponentModel.DataAnnotations.Schema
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
    Public Overridable Property om_client_settings As DbSet(Of om_client_settings)
    Public Overridable Property om_cluster_linkserver As DbSet(Of om_cluster_linkserver)
    Public Overridable Property om_cluster_share_user As DbSet(Of om_cluster_share_user)
    Public Overridable Property om_cluster_user As DbSet(Of om_cluster_user)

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
        ' The client settings record's id is chosen by the caller (the dialog keeps one record, id 1).
        modelBuilder.Entity(Of om_client_settings)().HasKey(Function(s) s.client_setting_id) _
            .Property(Function(s) s.client_setting_id).HasDatabaseGeneratedOption(DatabaseGeneratedOption.None)
        modelBuilder.Entity(Of om_cluster_linkserver)().HasKey(Function(l) l.cluster_linkserver_id)
        modelBuilder.Entity(Of om_cluster_share_user)().HasKey(Function(s) New With {s.cluster_linkserver_id, s.user_id})
        modelBuilder.Entity(Of om_cluster_user)().HasKey(Function(c) c.cluster_user_id)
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

''' <summary>
''' The client settings the chat server hands to its clients: one record.
''' </summary>
Public Class om_client_settings
    Public Property client_setting_id As Integer
    Public Property voice_server_ip As String
    Public Property idle As Boolean
    Public Property idle_minutes As Integer
    Public Property change_password As Boolean
End Class

''' <summary>
''' A remote chat server this one is linked with. login_success, status_message and
''' available_new_user are written by the chat server when it talks to the remote server.
''' user_type: "A" all local users are shared, "S" the selected ones (om_cluster_share_user), "" none.
''' </summary>
Public Class om_cluster_linkserver
    Public Property cluster_linkserver_id As Integer
    Public Property linkserver_ip As String
    Public Property unique_identification_name As String
    Public Property unique_id As Integer
    Public Property user_type As String
    Public Property accept_all_users As Boolean
    Public Property available_new_user As Boolean
    Public Property login_success As Boolean
    Public Property status_message As String
End Class

''' <summary>
''' A local user shared with a linked server; is_accepted is written by the chat server once the
''' remote server has accepted the user.
''' </summary>
Public Class om_cluster_share_user
    Public Property cluster_linkserver_id As Integer
    Public Property user_id As Integer
    Public Property is_accepted As Boolean
End Class

''' <summary>
''' A user a linked server shares with this one. The chat server writes login_name, display_name,
''' group_name (the user's group on the remote server), is_shared (still shared by the remote
''' server) and error_message. The manager adds its choices: is_accept and group_id (a local group).
''' user_id is the local om_user_master row made for the accepted user (its cluster_linkserver_id
''' set); Nothing while the user is not accepted.
''' </summary>
Public Class om_cluster_user
    Public Property cluster_user_id As Integer
    Public Property cluster_linkserver_id As Integer
    Public Property login_name As String
    Public Property display_name As String
    Public Property group_name As String
    Public Property group_id As Integer
    Public Property is_accept As Boolean
    Public Property is_shared As Boolean
    Public Property user_id As Integer?
    Public Property error_message As String
End Class
