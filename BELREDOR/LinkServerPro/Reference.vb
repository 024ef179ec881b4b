Option Strict On
Option Explicit On

Namespace LinkServerPro
    
    ''' <summary>
    ''' Service contract for the remote web action service. ConfigurationName is the contract name
    ''' that client endpoint entries in configuration must use, and Namespace is the prefix of every
    ''' Action string below.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute([Namespace]:="http://BELREDOR.OMLinkServerPro", ConfigurationName:="LinkServerPro.IWebAction")>  _
    Public Interface IWebAction
        
        ''' <summary>
        ''' Request-reply call whose Action and ReplyAction strings must match the service's
        ''' exactly, or the message is not dispatched or the reply is not recognised.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://BELREDOR.OMLinkServerPro/IWebAction/Process", ReplyAction:="http://BELREDOR.OMLinkServerPro/IWebAction/ProcessResponse")>  _
        Function Process(ByVal key As String, ByVal flag As UShort, ByVal dest As String, ByVal data As String) As String
        
        ''' <summary>
        ''' Takes the same arguments as Process except that data is a byte array, which the
        ''' serializer sends as base64 text inside the message.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://BELREDOR.OMLinkServerPro/IWebAction/ProcessB", ReplyAction:="http://BELREDOR.OMLinkServerPro/IWebAction/ProcessBResponse")>  _
        Function ProcessB(ByVal key As String, ByVal flag As UShort, ByVal dest As String, ByVal data() As Byte) As String
        
        ''' <summary>
        ''' Has the same signature as Process but a distinct Action, so the service routes it to a
        ''' different operation.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://BELREDOR.OMLinkServerPro/IWebAction/ProcessMessage", ReplyAction:="http://BELREDOR.OMLinkServerPro/IWebAction/ProcessMessageResponse")>  _
        Function ProcessMessage(ByVal key As String, ByVal flag As UShort, ByVal dest As String, ByVal data As String) As String
        
        ''' <summary>
        ''' Returns only a success flag rather than a reply string.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://BELREDOR.OMLinkServerPro/IWebAction/Refresh", ReplyAction:="http://BELREDOR.OMLinkServerPro/IWebAction/RefreshResponse")>  _
        Function Refresh(ByVal key As String, ByVal data As String, ByVal details As String) As Boolean
        
        ''' <summary>
        ''' Unlike Process, flag here is a String, not a UShort.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://BELREDOR.OMLinkServerPro/IWebAction/CSStatus", ReplyAction:="http://BELREDOR.OMLinkServerPro/IWebAction/CSStatusResponse")>  _
        Function CSStatus(ByVal key As String, ByVal flag As String, ByVal data As String) As String
        
        ''' <summary>
        ''' Takes no arguments, so the reply carries the whole result as a 64-bit number.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://BELREDOR.OMLinkServerPro/IWebAction/GetLinkserverID", ReplyAction:="http://BELREDOR.OMLinkServerPro/IWebAction/GetLinkserverIDResponse")>  _
        Function GetLinkserverID() As Long
        
        ''' <summary>
        ''' The ByRef parameters are sent with the request, and the values in the reply overwrite
        ''' the caller's variables, so the caller gets userkey and accessToken back.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://BELREDOR.OMLinkServerPro/IWebAction/ValidatePluginToken", ReplyAction:="http://BELREDOR.OMLinkServerPro/IWebAction/ValidatePluginTokenResponse")>  _
        Function ValidatePluginToken(ByVal pluginToken As String, ByRef userkey As String, ByRef accessToken As String) As Boolean
        
        ''' <summary>
        ''' Takes no arguments and returns a single string from the service.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://BELREDOR.OMLinkServerPro/IWebAction/GetCompanyName", ReplyAction:="http://BELREDOR.OMLinkServerPro/IWebAction/GetCompanyNameResponse")>  _
        Function GetCompanyName() As String
        
        ''' <summary>
        ''' Returns nothing but is not marked one-way, so the caller still waits for an empty reply
        ''' and receives any fault the service raises.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://BELREDOR.OMLinkServerPro/IWebAction/ChangeUser", ReplyAction:="http://BELREDOR.OMLinkServerPro/IWebAction/ChangeUserResponse")>  _
        Sub ChangeUser(ByVal uState As BELREDOR.LinkServerPro.UserState, ByVal userID() As Integer)
        
        ''' <summary>
        ''' Takes two integer ids and a state value; like ChangeUser, it waits for an empty reply.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://BELREDOR.OMLinkServerPro/IWebAction/RefreshClusterLinkserver", ReplyAction:="http://BELREDOR.OMLinkServerPro/IWebAction/RefreshClusterLinkserverResponse")>  _
        Sub RefreshClusterLinkserver(ByVal clusterLinkserverID As Integer, ByVal linkserverUniqueID As Integer, ByVal cLinkserverState As BELREDOR.LinkServerPro.ClusterLinkserverState)
    End Interface
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="UserState", [Namespace]:="http://schemas.datacontract.org/2004/07/BELREDOR.OMLinkServerPro")>  _
    Public Enum UserState
        
        ''' <summary>
        ''' Enum members are serialized by name, not by number, so each name here must match the
        ''' service's data contract exactly.
        ''' </summary>
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        NewUser = 0
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        UpdateUser = 1
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        DeleteUser = 2
        
        ''' <summary>
        ''' A fourth state that the shown code does not use.
        ''' </summary>
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Other = 3
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ClusterLinkserverState", [Namespace]:="http://schemas.datacontract.org/2004/07/BELREDOR.OMLinkServerPro")>  _
    Public Enum ClusterLinkserverState
        
        ''' <summary>
        ''' Like UserState, these members travel by name under the DataContract Name and Namespace
        ''' above.
        ''' </summary>
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        NewClusterLinkserver = 0
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        UpdateClusterLinkserver = 1
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        DeleteClusterLinkserver = 2
        
        ''' <summary>
        ''' This member is the only one that does not name a single record's change.
        ''' </summary>
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        RestartClusterLinkservers = 3
    End Enum
    
End Namespace
