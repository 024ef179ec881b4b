Option Strict Off
Option Explicit On

Imports System.ServiceModel

Namespace LinkServerPro
''' <summary>
''' Client proxy for IWebAction. Each method forwards its arguments unchanged to ClientBase's
''' Channel, which is opened on first use, and DebuggerStepThrough makes the debugger skip stepping
''' into these wrappers.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
Public Class WebActionClient
    Inherits System.ServiceModel.ClientBase(Of BELREDOR.LinkServerPro.IWebAction)
    Implements BELREDOR.LinkServerPro.IWebAction
    
    ''' <summary>
    ''' Uses the one endpoint in configuration whose contract is LinkServerPro.IWebAction;
    ''' ClientBase throws if there is no such endpoint or more than one.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Selects the named endpoint element from configuration when more than one exists for this
    ''' contract.
    ''' </summary>
    Public Sub New(ByVal endpointConfigurationName As String)
        MyBase.New(endpointConfigurationName)
    End Sub
    
    ''' <summary>
    ''' Keeps the binding from the named configuration entry but replaces its address with the one
    ''' given.
    ''' </summary>
    Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
        MyBase.New(endpointConfigurationName, remoteAddress)
    End Sub
    
    Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(endpointConfigurationName, remoteAddress)
    End Sub
    
    ''' <summary>
    ''' Needs no configuration file; ProxyHelper.GetBinding and ProxyHelper.GetEndpoint build
    ''' exactly these two arguments.
    ''' </summary>
    Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(binding, remoteAddress)
    End Sub
    
    ''' <summary>
    ''' Faults and communication errors from the channel propagate to the caller unchanged; nothing
    ''' here catches them.
    ''' </summary>
    Public Function Process(ByVal key As String, ByVal flag As UShort, ByVal dest As String, ByVal data As String) As String Implements BELREDOR.LinkServerPro.IWebAction.Process
        Return MyBase.Channel.Process(key, flag, dest, data)
    End Function
    
    ''' <summary>
    ''' The byte array is serialized into the message, so its size counts against the binding's
    ''' received-message and array-length quotas.
    ''' </summary>
    Public Function ProcessB(ByVal key As String, ByVal flag As UShort, ByVal dest As String, ByVal data() As Byte) As String Implements BELREDOR.LinkServerPro.IWebAction.ProcessB
        Return MyBase.Channel.ProcessB(key, flag, dest, data)
    End Function
    
    Public Function ProcessMessage(ByVal key As String, ByVal flag As UShort, ByVal dest As String, ByVal data As String) As String Implements BELREDOR.LinkServerPro.IWebAction.ProcessMessage
        Return MyBase.Channel.ProcessMessage(key, flag, dest, data)
    End Function
    
    Public Function Refresh(ByVal key As String, ByVal data As String, ByVal details As String) As Boolean Implements BELREDOR.LinkServerPro.IWebAction.Refresh
        Return MyBase.Channel.Refresh(key, data, details)
    End Function
    
    Public Function CSStatus(ByVal key As String, ByVal flag As String, ByVal data As String) As String Implements BELREDOR.LinkServerPro.IWebAction.CSStatus
        Return MyBase.Channel.CSStatus(key, flag, data)
    End Function
    
    Public Function GetLinkserverID() As Long Implements BELREDOR.LinkServerPro.IWebAction.GetLinkserverID
        Return MyBase.Channel.GetLinkserverID
    End Function
    
    ''' <summary>
    ''' After the call returns, userkey and accessToken hold the values sent back by the service.
    ''' </summary>
    Public Function ValidatePluginToken(ByVal pluginToken As String, ByRef userkey As String, ByRef accessToken As String) As Boolean Implements BELREDOR.LinkServerPro.IWebAction.ValidatePluginToken
        Return MyBase.Channel.ValidatePluginToken(pluginToken, userkey, accessToken)
    End Function
    
    Public Function GetCompanyName() As String Implements BELREDOR.LinkServerPro.IWebAction.GetCompanyName
        Return MyBase.Channel.GetCompanyName
    End Function
    
    ''' <summary>
    ''' Blocks until the service's empty reply arrives.
    ''' </summary>
    Public Sub ChangeUser(ByVal uState As BELREDOR.LinkServerPro.UserState, ByVal userID() As Integer) Implements BELREDOR.LinkServerPro.IWebAction.ChangeUser
        MyBase.Channel.ChangeUser(uState, userID)
    End Sub
    
    Public Sub RefreshClusterLinkserver(ByVal clusterLinkserverID As Integer, ByVal linkserverUniqueID As Integer, ByVal cLinkserverState As BELREDOR.LinkServerPro.ClusterLinkserverState) Implements BELREDOR.LinkServerPro.IWebAction.RefreshClusterLinkserver
        MyBase.Channel.RefreshClusterLinkserver(clusterLinkserverID, linkserverUniqueID, cLinkserverState)
    End Sub
End Class
End Namespace
