' STAND-IN: not part of the product. Replaces PrincipalContext and ContextType of Microsoft's
' System.DirectoryServices.AccountManagement (absent from Mono) with the members frmUserImportExport
' uses, on top of System.DirectoryServices. Only ContextType.Domain: name is a directory server
' ("host" or "host:port"), user name optional (login name, DOMAIN\login, login@domain or a DN).
' The user name and password are checked by a bind; the directory is then read anonymously (the
' stand-in directory allows it). Mono's LDAP client (Novell) races its own reader thread when it
' closes a connection bound with a password (NullReferenceException, or a runtime abort, in
' Connection.shutdown): so no such connection is left to Dispose or to the finalizer.
' No Namespace statement: the project's RootNamespace System.DirectoryServices.AccountManagement
' is the namespace of every type here.
Imports System.Security.Authentication
Imports Novell.Directory.Ldap

Public Enum ContextType
    Machine = 0
    Domain = 1
    ApplicationDirectory = 2
End Enum

Public Class PrincipalContext
    Implements IDisposable

    Private ReadOnly _type As ContextType
    Private ReadOnly _name As String
    Private ReadOnly _userName As String
    Private ReadOnly _password As String
    Private ReadOnly _container As String
    Private ReadOnly _bindDn As String

    Public Sub New(contextType As ContextType, name As String)
        Me.New(contextType, name, Nothing, Nothing)
    End Sub

    ''' <summary>Contacts the server, reads the domain's naming context and, when a user name is given,
    ''' checks the credentials (like the real class, a bad server or bad credentials fail here).</summary>
    Public Sub New(contextType As ContextType, name As String, userName As String, password As String)
        If contextType <> ContextType.Domain Then
            Throw New NotSupportedException("Only ContextType.Domain is available in this stand-in.")
        End If
        ' The real class falls back to the computer's own domain; this machine is in none.
        If String.IsNullOrWhiteSpace(name) Then
            Throw New PrincipalServerDownException("The server could not be contacted.")
        End If
        _type = contextType
        _name = name.Trim()
        _userName = userName
        _password = password
        _container = ReadNamingContext()
        If Not String.IsNullOrEmpty(userName) Then
            ' An empty password would make an anonymous bind, which proves nothing.
            If String.IsNullOrEmpty(password) Then Throw BadCredentials(Nothing)
            _bindDn = ResolveBindDn(userName)
            Run(Sub() CheckPassword())
        End If
    End Sub

    Public ReadOnly Property ContextType As ContextType
        Get
            Return _type
        End Get
    End Property

    Public ReadOnly Property Name As String
        Get
            Return _name
        End Get
    End Property

    Public ReadOnly Property UserName As String
        Get
            Return _userName
        End Get
    End Property

    ''' <summary>The domain's naming context, for example DC=local.</summary>
    Public ReadOnly Property Container As String
        Get
            Return _container
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Every DirectoryEntry made here is disposed by its user; nothing is held open.
    End Sub

    ''' <summary>An entry at dn (Nothing/empty: the server's root), read anonymously.</summary>
    Friend Function NewEntry(dn As String) As DirectoryEntry
        Return New DirectoryEntry("LDAP://" & _name & If(String.IsNullOrEmpty(dn), "", "/" & dn))
    End Function

    ''' <summary>Binds as the user (a wrong password throws), then anonymously again before closing, so
    ''' that the close sends no unbind and Novell's reader thread is still waiting when it is stopped.</summary>
    Private Sub CheckPassword()
        Dim url As New LdapUrl("ldap://" & _name & "/")
        Dim conn As New LdapConnection()
        Try
            conn.Connect(url.Host, url.Port)
            conn.Bind(_bindDn, _password)
            conn.Bind(Nothing, Nothing)
        Finally
            conn.Disconnect()
        End Try
    End Sub

    ''' <summary>The DN in an LDAP path such as ldap://host:389/CN=x,DC=y.</summary>
    Friend Shared Function DnFromPath(path As String) As String
        Dim afterScheme = path.IndexOf("://", StringComparison.Ordinal)
        Dim slash = path.IndexOf("/"c, If(afterScheme < 0, 0, afterScheme + 3))
        Return If(slash < 0, String.Empty, Uri.UnescapeDataString(path.Substring(slash + 1)))
    End Function

    ''' <summary>Escapes a value for an LDAP filter (RFC 4515).</summary>
    Friend Shared Function EscapeFilter(value As String) As String
        Return value.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(ChrW(0), "\00")
    End Function

    Private Function ReadNamingContext() As String
        Dim attrs = {"defaultNamingContext", "namingContexts"}
        Using root As New DirectoryEntry("LDAP://" & _name)
            Using searcher As New DirectorySearcher(root, "(objectClass=*)", attrs, SearchScope.Base)
                Dim result = Run(Function() searcher.FindOne())
                If result IsNot Nothing Then
                    For Each attr In attrs
                        If result.Properties.Contains(attr) AndAlso result.Properties(attr).Count > 0 Then
                            Return CStr(result.Properties(attr)(0))
                        End If
                    Next
                End If
            End Using
        End Using
        Throw New PrincipalServerDownException("The server could not be contacted: it names no domain.")
    End Function

    Private Function ResolveBindDn(userName As String) As String
        If userName.Contains("=") Then Return userName
        Dim login = userName
        If login.Contains("\") Then login = login.Substring(login.LastIndexOf("\"c) + 1)
        If login.Contains("@") Then login = login.Substring(0, login.IndexOf("@"c))
        Using root As New DirectoryEntry("LDAP://" & _name & "/" & _container)
            Using searcher As New DirectorySearcher(root, "(sAMAccountName=" & EscapeFilter(login) & ")", {"cn"}, SearchScope.Subtree)
                Dim result = Run(Function() searcher.FindOne())
                If result Is Nothing Then Throw BadCredentials(Nothing)
                Return DnFromPath(result.Path)
            End Using
        End Using
    End Function

    Private Shared Function BadCredentials(inner As Exception) As Exception
        Return New AuthenticationException("The user name or password is incorrect.", inner)
    End Function

    ''' <summary>Runs a directory call, turning LDAP errors into the exceptions the real class throws.</summary>
    Friend Shared Function Run(Of T)(action As Func(Of T)) As T
        Try
            Return action()
        Catch ex As Exception
            Dim mapped = Translate(ex)
            If mapped Is ex Then Throw
            Throw mapped
        End Try
    End Function

    Friend Shared Sub Run(action As Action)
        Run(Function()
                action()
                Return True
            End Function)
    End Sub

    Private Shared Function Translate(ex As Exception) As Exception
        If TypeOf ex Is PrincipalException OrElse TypeOf ex Is AuthenticationException Then Return ex
        Dim msg = If(ex.Message, String.Empty)
        If TypeOf ex Is Net.Sockets.SocketException OrElse
           msg.IndexOf("Connect Error", StringComparison.OrdinalIgnoreCase) >= 0 OrElse
           msg.IndexOf("server is not operational", StringComparison.OrdinalIgnoreCase) >= 0 Then
            Return New PrincipalServerDownException("The server could not be contacted.", ex)
        End If
        If msg.IndexOf("Invalid Credentials", StringComparison.OrdinalIgnoreCase) >= 0 OrElse
           msg.IndexOf("Invalid DN Syntax", StringComparison.OrdinalIgnoreCase) >= 0 Then
            Return BadCredentials(ex)
        End If
        Return ex
    End Function
End Class

Public MustInherit Class PrincipalException
    Inherits SystemException

    Protected Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
End Class

Public Class PrincipalServerDownException
    Inherits PrincipalException

    Public Sub New(message As String)
        MyBase.New(message, Nothing)
    End Sub

    Public Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
End Class
