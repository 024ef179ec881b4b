' Stand-in for the chat server program (the "VeldaLor Server Pro" service): hosts WebActionService
' at the address the library calls, until stopped. Settings: LinkServer.exe.config (App.config);
' a first argument overrides the address.
Imports System.Configuration
Imports System.ServiceModel
Imports BELREDOR

Public Module Program
    Sub Main(ByVal args As String())
        ConfigOpt.Initialize(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Setting("OptionsFile")))
        Dim address = If(args.Length > 0, args(0), Setting("Address"))
        Using Open(New WebActionService(CLng(Setting("LinkServerID"))), address)
            Console.WriteLine($"LinkServer stand-in {Setting("LinkServerID")} listening at {address}")
            Threading.Thread.Sleep(Threading.Timeout.Infinite)
        End Using
    End Sub

    ''' <summary>Serves the service with BasicHttpBinding at the address (by default the Address setting); Dispose stops it.</summary>
    Public Function Open(ByVal service As WebActionService, Optional ByVal address As String = Nothing) As IDisposable
        Dim host As New ServiceHost(service, New Uri(If(address, Setting("Address"))))
        host.AddServiceEndpoint(GetType(LinkServerPro.IWebAction), New BasicHttpBinding(), "")
        host.Open()
        ' Mono's ServiceHost.Open leaves an open ambient transaction on the calling thread, and
        ' MySql.Data then refuses that thread's database connections: drop it.
        System.Transactions.Transaction.Current = Nothing
        Return host
    End Function

    ''' <summary>A setting of LinkServer.exe.config, also when another program hosts the service.</summary>
    Private Function Setting(ByVal name As String) As String
        Return ConfigurationManager.OpenExeConfiguration(GetType(Program).Assembly.Location).AppSettings.Settings(name).Value
    End Function
End Module
