' Replacement for the plugin web server library (OM.WSHosting), which can't be had: to be filled in.
Public Class Server
    Public Sub New(ByVal port As Integer, ByVal virtualPath As String, ByVal physicalPath As String, ByVal address As System.Net.IPAddress, ByVal hostName As String, ByVal timeout As Integer, ByVal requireAuthentication As Boolean, ByVal disableDirectoryListing As Boolean)
    End Sub

    Public Sub Start()
    End Sub

    Public Sub ShutDown()
    End Sub
End Class
