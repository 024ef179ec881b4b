Imports Microsoft.VisualBasic
Imports System
Imports System.ServiceModel
Imports System.ServiceModel.Channels

''' <summary>
''' Builds the binding and address in code, so WebActionClient can be created through its (binding,
''' address) constructor without a configuration file.
''' </summary>
Friend Class ProxyHelper
    ''' <summary>
    ''' Returns a new, separately configured binding on each call.
    ''' </summary>
    Friend Shared Function GetBinding() As Binding
        Dim binding As New BasicHttpBinding()
        ' A three-minute span, used for all four timeouts.
        Dim span As New TimeSpan(0, 3, 0)
        binding.Name = "NoConfigBinding"
        binding.CloseTimeout = span
        binding.OpenTimeout = span
        binding.ReceiveTimeout = span
        binding.SendTimeout = span
        binding.AllowCookies = False
        binding.BypassProxyOnLocal = False
        binding.HostNameComparisonMode = HostNameComparisonMode.StrongWildcard
        ' In Buffered mode, MaxBufferSize must equal MaxReceivedMessageSize, so both are 65536;
        ' larger replies are rejected.
        binding.MaxBufferSize = 65536
        binding.MaxBufferPoolSize = 524288
        binding.MaxReceivedMessageSize = 65536
        binding.MessageEncoding = WSMessageEncoding.Text
        binding.TextEncoding = System.Text.Encoding.UTF8
        binding.TransferMode = TransferMode.Buffered
        binding.UseDefaultWebProxy = True
        binding.ReaderQuotas = New System.Xml.XmlDictionaryReaderQuotas()
        binding.ReaderQuotas.MaxDepth = 32
        ' Strings in a message longer than 8192 characters, and arrays longer than 16384 elements,
        ' fail to deserialize.
        binding.ReaderQuotas.MaxStringContentLength = 8192
        binding.ReaderQuotas.MaxArrayLength = 16384
        binding.ReaderQuotas.MaxBytesPerRead = 4096
        binding.ReaderQuotas.MaxNameTableCharCount = 16384
        ' With security mode None, the transport and message credential settings below are not
        ' applied.
        binding.Security.Mode = BasicHttpSecurityMode.None
        binding.Security.Transport.ClientCredentialType = HttpClientCredentialType.None
        binding.Security.Transport.ProxyCredentialType = HttpProxyCredentialType.None
        binding.Security.Transport.Realm = String.Empty
        binding.Security.Message.ClientCredentialType = BasicHttpMessageCredentialType.UserName
        binding.Security.Message.AlgorithmSuite = System.ServiceModel.Security.SecurityAlgorithmSuite.Default
        Return binding
    End Function


    ''' <summary>
    ''' Returns a new address on each call, always pointing at the local machine on port 8012.
    ''' </summary>
    Friend Shared Function GetEndpoint() As EndpointAddress
        Dim endpoint As New EndpointAddress("http://localhost:8012/LinkServer/service/")
        Return endpoint
    End Function

End Class
