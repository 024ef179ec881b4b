' Main form's partial class holding shared fields, plus the cluster handlers for a picture
' control. A click reuses the menu handler for adding a cluster link server, and hovering shows a
' tooltip.
Imports System.IO
Imports System.Threading
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports OM.OMLSDB.DAL
Imports BELREDOR.OMLSDB.DTO
Imports ICSharpCode.SharpZipLib.Zip

Imports System.Data.Entity


Imports SX_ResizeImage
Imports OM.WSHosting
Imports System.Xml.XPath
Imports System.Security.Permissions
Imports System.Data.SqlTypes
Partial Public Class Main
    Inherits System.Windows.Forms.Form

    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip

    ''' <summary>
    ''' Bounds (0, 4) give one row of five columns.
    ''' </summary>
    Dim m_services(,) As String = New String(0, 4) {}
    Dim _refreshInterval As Integer = 600000
    ''' <summary>
    ''' The mutex is named, so any process opening "LogMutex" shares it, and False means it is not
    ''' owned at creation.
    ''' </summary>
    Private mutexFile As New System.Threading.Mutex(False, "LogMutex")


    ''' <summary>
    ''' Resolved during field initialization, before the constructor runs.
    ''' </summary>
    Private PluginPhysicalPath As String = Path.Combine(modCommon.GetCurDir, "Plugins")
    Private MaxUsers As Long = 0
    Private PluginExtractPath As String = Path.Combine(modCommon.GetCurDir, "TempPlugins")
    Dim PluginUpdateServerPort As Integer = 14250
    Private Delegate Sub SetColorDelegate(ctl As Control, clr As Color)
    Private Delegate Sub SetTextDelegate(ctl As Control, text As String)

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Cluster"
    

    Private Sub picAddClusterLinkserver_Click(sender As System.Object, e As EventArgs) Handles picAddClusterLinkserver.Click
        ' Passes Nothing for sender and e, so the menu handler must not depend on them.
        Me.mnuClusterLinkserverNew_Click(Nothing, Nothing)
    End Sub

    Private Sub picAddClusterLinkserver_MouseHover(sender As Object, e As EventArgs) Handles picAddClusterLinkserver.MouseHover
        ' Static keeps one ToolTip created on the first hover and reused afterwards.
        Static ttp As New System.Windows.Forms.ToolTip
        ttp.SetToolTip(Me.picAddClusterLinkserver, "Add Cluster VeldaLor Server")
    End Sub
#End Region


End Class
