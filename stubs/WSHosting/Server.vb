' Replacement for the plugin web server library (OM.WSHosting), which can't be had here: it serves the
' plugin folder over HTTP for real and runs its .aspx pages through ASP.NET (Mono's System.Web, the
' runtime xsp uses). Debian's xsp4 (mono-xsp4 4.2) can't be handed on to: under Mono 6.8 it stops at
' start with a TypeLoadException (Mono.Security.Protocol.Tls.PrivateKeySelectionCallback is gone).
' The program passes timeout 0 and requireAuthentication False: requests are served anonymously with
' no idle time-out, and the host name is not checked.
Imports System.Collections.Generic
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading
Imports System.Web
Imports System.Web.Hosting

Public Class Server
    Private ReadOnly _port As Integer
    Private ReadOnly _virtualPath As String
    Private ReadOnly _physicalPath As String
    Private ReadOnly _address As IPAddress
    Private ReadOnly _disableDirectoryListing As Boolean
    Private _host As Host
    ''' <summary>
    ''' One ASP.NET application per folder, made at its first start and never unloaded: under Mono
    ''' 6.8 unloading an application domain can hang or abort the whole process.
    ''' </summary>
    Private Shared ReadOnly Applications As New Dictionary(Of String, Host)(StringComparer.Ordinal)

    Public Sub New(ByVal port As Integer, ByVal virtualPath As String, ByVal physicalPath As String, ByVal address As System.Net.IPAddress, ByVal hostName As String, ByVal timeout As Integer, ByVal requireAuthentication As Boolean, ByVal disableDirectoryListing As Boolean)
        _port = port
        _virtualPath = If(String.IsNullOrEmpty(virtualPath), "/", virtualPath)
        _physicalPath = Path.GetFullPath(physicalPath)
        _address = address
        _disableDirectoryListing = disableDirectoryListing
    End Sub

    ''' <summary>Opens the ASP.NET application on the folder and starts listening on the port.</summary>
    Public Sub Start()
        If _host IsNot Nothing Then Exit Sub
        Dim hostPart As String = "+"
        If _address IsNot Nothing AndAlso Not _address.Equals(IPAddress.Any) AndAlso Not _address.Equals(IPAddress.IPv6Any) Then
            hostPart = If(_address.AddressFamily = Sockets.AddressFamily.InterNetworkV6, "[" & _address.ToString() & "]", _address.ToString())
        End If
        Dim key As String = _virtualPath & "|" & _physicalPath
        Dim host As Host = Nothing
        SyncLock Applications
            Applications.TryGetValue(key, host)
        End SyncLock
        If host IsNot Nothing Then
            Try
                host.Start(Prefix(hostPart), _virtualPath, _physicalPath, _disableDirectoryListing)
                _host = host
                Exit Sub
            Catch ex As AppDomainUnloadedException
                ' ASP.NET let the application go: a new one is made below.
            End Try
        End If
        ' ASP.NET makes the host object in the application's own domain, which finds this assembly
        ' only in the folder's bin (the plugin list skips that folder).
        Dim source As String = GetType(Server).Assembly.Location
        Dim target As String = Path.Combine(_physicalPath, "bin", Path.GetFileName(source))
        If Not File.Exists(target) OrElse Not File.ReadAllBytes(target).SequenceEqual(File.ReadAllBytes(source)) Then
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            ' Deleted first: a copy loaded earlier keeps its own file.
            If File.Exists(target) Then File.Delete(target)
            File.Copy(source, target)
        End If
        ' Mono's inotify file watcher blocks its thread in a read that a domain unload can't abort.
        ' Changed pages are found by ForgetChangedPage instead.
        Environment.SetEnvironmentVariable("MONO_MANAGED_WATCHER", "disabled")
        host = CType(ApplicationHost.CreateApplicationHost(GetType(Host), _virtualPath, _physicalPath), Host)
        SyncLock Applications
            Applications(key) = host
        End SyncLock
        host.Start(Prefix(hostPart), _virtualPath, _physicalPath, _disableDirectoryListing)
        _host = host
    End Sub

    Private Function Prefix(ByVal hostPart As String) As String
        Return String.Format("http://{0}:{1}{2}", hostPart, _port, _virtualPath.TrimEnd("/"c) & "/")
    End Function

    ''' <summary>Stops listening. The ASP.NET application stays loaded for the next start on the folder.</summary>
    Public Sub ShutDown()
        If _host Is Nothing Then Exit Sub
        Try
            _host.Stop()
        Catch ex As Exception
        End Try
        _host = Nothing
    End Sub
End Class

''' <summary>Lives in the ASP.NET application domain: takes the requests and hands them to HttpRuntime.</summary>
Friend NotInheritable Class Host
    Inherits MarshalByRefObject

    Private Shared ReadOnly DefaultDocuments() As String = {"Default.aspx", "default.aspx", "index.aspx", "index.html", "index.htm", "default.htm", "default.html"}
    Private _listener As HttpListener
    Private _listenThread As Thread
    Private _virtualPath As String
    Private _physicalPath As String
    Private _disableDirectoryListing As Boolean
    Private ReadOnly _pageHashes As New Dictionary(Of String, String)(StringComparer.Ordinal)

    Public Overrides Function InitializeLifetimeService() As Object
        ' The server object holds this proxy for as long as it runs.
        Return Nothing
    End Function

    Public Sub Start(ByVal prefix As String, ByVal virtualPath As String, ByVal physicalPath As String, ByVal disableDirectoryListing As Boolean)
        _virtualPath = virtualPath.TrimEnd("/"c) & "/"
        _physicalPath = physicalPath
        _disableDirectoryListing = disableDirectoryListing
        _listener = New HttpListener()
        _listener.Prefixes.Add(prefix)
        _listener.Start()
        _listenThread = New Thread(AddressOf Listen)
        _listenThread.IsBackground = True
        _listenThread.Start()
    End Sub

    Public Sub [Stop]()
        Try
            _listener.Close()
        Catch ex As Exception
        End Try
        _listenThread.Join(5000)
    End Sub

    Private Sub Listen()
        While _listener.IsListening
            Try
                Dim ctx As HttpListenerContext = _listener.GetContext()
                ThreadPool.QueueUserWorkItem(AddressOf Serve, ctx)
            Catch ex As Exception
                Exit While
            End Try
        End While
    End Sub

    Private Sub Serve(ByVal state As Object)
        Dim ctx As HttpListenerContext = CType(state, HttpListenerContext)
        Try
            Dim urlPath As String = Uri.UnescapeDataString(ctx.Request.Url.AbsolutePath)
            If Not urlPath.StartsWith(_virtualPath, StringComparison.OrdinalIgnoreCase) AndAlso urlPath & "/" <> _virtualPath Then
                SendText(ctx, 404, "Not Found")
                Exit Sub
            End If
            Dim page As String = If(urlPath.Length > _virtualPath.Length, urlPath.Substring(_virtualPath.Length), "")
            Dim folder As String = Path.GetFullPath(Path.Combine(_physicalPath, page.Replace("/"c, Path.DirectorySeparatorChar)))
            If Not (folder & Path.DirectorySeparatorChar).StartsWith(_physicalPath.TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar) Then
                ' Nothing outside the served folder is answered.
                SendText(ctx, 404, "Not Found")
                Exit Sub
            End If
            If Directory.Exists(folder) Then
                ' A folder is answered by its default document, else by a listing.
                If Not urlPath.EndsWith("/") Then
                    ctx.Response.Redirect(ctx.Request.Url.GetLeftPart(UriPartial.Authority) & ctx.Request.Url.AbsolutePath & "/" & ctx.Request.Url.Query)
                    ctx.Response.Close()
                    Exit Sub
                End If
                Dim doc As String = DefaultDocuments.FirstOrDefault(Function(d) File.Exists(Path.Combine(folder, d)))
                If doc Is Nothing Then
                    If _disableDirectoryListing Then
                        SendText(ctx, 403, "Forbidden")
                    Else
                        SendListing(ctx, urlPath, folder)
                    End If
                    Exit Sub
                End If
                page = page & doc
            End If
            Dim fileTranslated As String = Path.Combine(_physicalPath, page.Replace("/"c, Path.DirectorySeparatorChar))
            ForgetChangedPage(_virtualPath & page, fileTranslated)
            HttpRuntime.ProcessRequest(New ListenerWorkerRequest(_virtualPath & page, fileTranslated, ctx))
        Catch ex As Exception
            Try
                SendText(ctx, 500, ex.Message)
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' ASP.NET drops a page's compiled type when its file watcher reports a change, which can come after
    ''' the next request for a page copied in a moment ago (each update step brings its own Install.aspx).
    ''' A page whose content differs from when it was last served is dropped here first, under the key
    ''' Mono's BuildManager files it by.
    ''' </summary>
    Private Sub ForgetChangedPage(ByVal virtualPath As String, ByVal fileName As String)
        If Not fileName.EndsWith(".aspx", StringComparison.OrdinalIgnoreCase) OrElse Not File.Exists(fileName) Then Exit Sub
        Dim hash As String
        Using md5 As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create()
            hash = Convert.ToBase64String(md5.ComputeHash(File.ReadAllBytes(fileName)))
        End Using
        SyncLock _pageHashes
            Dim last As String = Nothing
            If _pageHashes.TryGetValue(virtualPath, last) AndAlso last <> hash Then
                Dim internalCache As Reflection.PropertyInfo = GetType(HttpRuntime).GetProperty("InternalCache", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
                If internalCache IsNot Nothing Then CType(internalCache.GetValue(Nothing, Nothing), Caching.Cache).Remove("@@Build_Manager@@" & virtualPath)
            End If
            _pageHashes(virtualPath) = hash
        End SyncLock
    End Sub

    Private Sub SendListing(ByVal ctx As HttpListenerContext, ByVal urlPath As String, ByVal folder As String)
        Dim html As New StringBuilder()
        html.AppendFormat("<html><head><title>{0}</title></head><body><h1>{0}</h1><ul>", HttpUtility.HtmlEncode(urlPath))
        For Each d As String In Directory.GetDirectories(folder).OrderBy(Function(x) x)
            html.AppendFormat("<li><a href=""{0}/"">{1}/</a></li>", Uri.EscapeDataString(Path.GetFileName(d)), HttpUtility.HtmlEncode(Path.GetFileName(d)))
        Next
        For Each f As String In Directory.GetFiles(folder).OrderBy(Function(x) x)
            html.AppendFormat("<li><a href=""{0}"">{1}</a></li>", Uri.EscapeDataString(Path.GetFileName(f)), HttpUtility.HtmlEncode(Path.GetFileName(f)))
        Next
        html.Append("</ul></body></html>")
        SendText(ctx, 200, html.ToString(), "text/html")
    End Sub

    Private Shared Sub SendText(ByVal ctx As HttpListenerContext, ByVal status As Integer, ByVal text As String, Optional ByVal contentType As String = "text/plain")
        Dim data() As Byte = Encoding.UTF8.GetBytes(text)
        ctx.Response.StatusCode = status
        ctx.Response.ContentType = contentType & "; charset=utf-8"
        ctx.Response.ContentLength64 = data.Length
        ctx.Response.OutputStream.Write(data, 0, data.Length)
        ctx.Response.Close()
    End Sub
End Class

''' <summary>One request of the listener, as ASP.NET asks for it; the answer goes back through the listener.</summary>
Friend NotInheritable Class ListenerWorkerRequest
    Inherits SimpleWorkerRequest

    Private ReadOnly _ctx As HttpListenerContext
    Private ReadOnly _filePath As String
    Private ReadOnly _fileTranslated As String
    Private _closed As Boolean

    ''' <param name="filePath">The file's virtual path, from the root.</param>
    ''' <param name="fileTranslated">The file's physical path.</param>
    Public Sub New(ByVal filePath As String, ByVal fileTranslated As String, ByVal ctx As HttpListenerContext)
        MyBase.New(filePath.TrimStart("/"c), ctx.Request.Url.Query.TrimStart("?"c), TextWriter.Null)
        _filePath = filePath
        _fileTranslated = fileTranslated
        _ctx = ctx
    End Sub

    ' The base class takes a page as a file of the root followed by path info; these answer for a
    ' file in any folder.
    Public Overrides Function GetUriPath() As String
        Return _filePath
    End Function

    Public Overrides Function GetFilePath() As String
        Return _filePath
    End Function

    Public Overrides Function GetFilePathTranslated() As String
        Return _fileTranslated
    End Function

    Public Overrides Function GetPathInfo() As String
        Return String.Empty
    End Function

    Public Overrides Function GetHttpVerbName() As String
        Return _ctx.Request.HttpMethod
    End Function

    Public Overrides Function GetRawUrl() As String
        Return _ctx.Request.RawUrl
    End Function

    Public Overrides Function GetRemoteAddress() As String
        Return _ctx.Request.RemoteEndPoint.Address.ToString()
    End Function

    Public Overrides Function GetRemotePort() As Integer
        Return _ctx.Request.RemoteEndPoint.Port
    End Function

    Public Overrides Function GetLocalAddress() As String
        Return _ctx.Request.LocalEndPoint.Address.ToString()
    End Function

    Public Overrides Function GetLocalPort() As Integer
        Return _ctx.Request.LocalEndPoint.Port
    End Function

    Public Overrides Function GetServerName() As String
        Return _ctx.Request.Url.Host
    End Function

    Public Overrides Function GetKnownRequestHeader(ByVal index As Integer) As String
        Return _ctx.Request.Headers(GetKnownRequestHeaderName(index))
    End Function

    Public Overrides Function GetUnknownRequestHeader(ByVal name As String) As String
        Return _ctx.Request.Headers(name)
    End Function

    Public Overrides Function GetUnknownRequestHeaders() As String()()
        Return (From name As String In _ctx.Request.Headers.AllKeys
                Where GetKnownRequestHeaderIndex(name) < 0
                Select New String() {name, _ctx.Request.Headers(name)}).ToArray()
    End Function

    Public Overrides Function ReadEntityBody(ByVal buffer() As Byte, ByVal size As Integer) As Integer
        Return _ctx.Request.InputStream.Read(buffer, 0, size)
    End Function

    Public Overrides Sub SendStatus(ByVal statusCode As Integer, ByVal statusDescription As String)
        _ctx.Response.StatusCode = statusCode
        _ctx.Response.StatusDescription = statusDescription
    End Sub

    Public Overrides Sub SendKnownResponseHeader(ByVal index As Integer, ByVal value As String)
        SendUnknownResponseHeader(GetKnownResponseHeaderName(index), value)
    End Sub

    Public Overrides Sub SendUnknownResponseHeader(ByVal name As String, ByVal value As String)
        Select Case name.ToLowerInvariant()
            Case "content-length"
                _ctx.Response.ContentLength64 = Long.Parse(value)
            Case "content-type"
                _ctx.Response.ContentType = value
            Case "transfer-encoding", "connection", "keep-alive", "server", "date"
                ' The listener writes these itself.
            Case Else
                _ctx.Response.AppendHeader(name, value)
        End Select
    End Sub

    Public Overrides Sub SendResponseFromMemory(ByVal data() As Byte, ByVal length As Integer)
        If length > 0 Then _ctx.Response.OutputStream.Write(data, 0, length)
    End Sub

    Public Overrides Sub SendResponseFromFile(ByVal filename As String, ByVal offset As Long, ByVal length As Long)
        Using fs As New FileStream(filename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            SendFromStream(fs, offset, length)
        End Using
    End Sub

    Public Overrides Sub SendResponseFromFile(ByVal handle As IntPtr, ByVal offset As Long, ByVal length As Long)
        Using fs As New FileStream(New Microsoft.Win32.SafeHandles.SafeFileHandle(handle, False), FileAccess.Read)
            SendFromStream(fs, offset, length)
        End Using
    End Sub

    Private Sub SendFromStream(ByVal fs As Stream, ByVal offset As Long, ByVal length As Long)
        If length < 0 Then length = fs.Length - offset
        fs.Seek(offset, SeekOrigin.Begin)
        Dim buffer(65535) As Byte
        While length > 0
            Dim n As Integer = fs.Read(buffer, 0, CInt(Math.Min(buffer.Length, length)))
            If n <= 0 Then Exit While
            _ctx.Response.OutputStream.Write(buffer, 0, n)
            length -= n
        End While
    End Sub

    Public Overrides Sub FlushResponse(ByVal finalFlush As Boolean)
        If Not _closed Then _ctx.Response.OutputStream.Flush()
    End Sub

    Public Overrides Sub EndOfRequest()
        If _closed Then Exit Sub
        _closed = True
        Try
            _ctx.Response.Close()
        Catch ex As Exception
        End Try
    End Sub
End Class
