' Stand-in for the chat server's web service (the "VeldaLor Server Pro" service's IWebAction
' endpoint), which this project does not hold. It serves the library's own contract and answers
' from what it is told: logins it checks against the user database, the packets it was sent, the
' options file the manager writes and its own settings. Program.vb hosts it; tests may host it.
Imports System.ServiceModel
Imports BELREDOR
Imports BELREDOR.LinkServerPro

<ServiceBehavior(InstanceContextMode:=InstanceContextMode.Single, ConcurrencyMode:=ConcurrencyMode.Multiple)>
Public Class WebActionService
    Implements IWebAction

    ''' <summary>The key the library reads access tokens with; the server makes its sessions' tokens with it.</summary>
    Private Const TokenKey As String = "TOKEN_KEY_PLACEHOLDER"

    Private ReadOnly _linkServerID As Long
    ''' <summary>The users logged in through this server, by the access token it gave them.</summary>
    Private ReadOnly _online As New Dictionary(Of String, OnlineUser)

    ''' <summary>The packets sent to ProcessMessage (and ProcessB), oldest first.</summary>
    Public ReadOnly Property Received As New List(Of Message)
    ''' <summary>The ChangeUser notices, as "State id,id".</summary>
    Public ReadOnly Property Changes As New List(Of String)

    Private Class OnlineUser
        Public UserID As Integer
        Public DisplayName, Gender, GroupName As String
        Public Status As String = "O"
        Public PersonalStatus As String = ""
    End Class

    Public Sub New(ByVal linkServerID As Long)
        _linkServerID = linkServerID
    End Sub

    Public Function Process(ByVal key As String, ByVal flag As UShort, ByVal dest As String, ByVal data As String) As String Implements IWebAction.Process
        Console.WriteLine($"Process flag {flag}")
        Select Case flag
            Case 61
                Return Login(Split(data, "^"))
            Case Commands.LS_PROTOCAL.UserList
                Return UserList(data)
            Case Commands.LS_PROTOCAL.GetOnlineUserCount
                SyncLock _online
                    Return _online.Count.ToString()
                End SyncLock
            Case Commands.LS_PROTOCAL.LogOut
                Return LogOut(key)
        End Select
        Return "0"
    End Function

    ''' <summary>Login packet: Data13 user name, Data14 password. Replies token^userID^login^display name^group^gender, or "0".</summary>
    Private Function Login(ByVal fields As String()) As String
        If fields.Length < 14 Then Return "0"
        Dim userName = Unescape(fields(12))
        ' Checked against the user database as the library stores passwords.
        Dim hash = LSPro.Md5AddSecret(Unescape(fields(13)))
        Dim user As New OnlineUser
        Using db As New OMLSEntities
            Dim row = db.om_user_master.FirstOrDefault(Function(u) u.login_name = userName And u.active And u.password = hash)
            If row Is Nothing Then Return "0"
            row.is_online = True
            db.SaveChanges()
            user.UserID = row.user_id
            user.DisplayName = row.display_name
            user.Gender = row.gender
            user.GroupName = db.om_group_master.Where(Function(g) g.group_id = row.group_id).Select(Function(g) g.name).FirstOrDefault()
        End Using
        ' Session type 0: a session of this server (the library's own database sessions are type 1).
        Dim token = MobiFunc.Encrypt($"OM^{_linkServerID}^{user.UserID}^{Now:hhmmss}^0", TokenKey)
        SyncLock _online
            _online(token) = user
        End SyncLock
        Console.WriteLine($"Login {userName}")
        Return String.Join("^", token, $"{_linkServerID}_{user.UserID}", userName, user.DisplayName, user.GroupName, user.Gender)
    End Function

    ''' <summary>One line per user online: USERID^DISPLAYNAME^GENDER^GROUP_NAME^STATUS^PERSONAL_STATUS, USERID as
    ''' serverID_userID (what the library's user keys hold); data "page^size" pages them (from 1).</summary>
    Private Function UserList(ByVal data As String) As String
        Dim users As IEnumerable(Of OnlineUser)
        SyncLock _online
            users = _online.Values.OrderBy(Function(u) u.DisplayName).ToList()
        End SyncLock
        Dim page = Split(data, "^")
        If page.Length = 2 Then users = users.Skip((CInt(Val(page(0))) - 1) * CInt(Val(page(1)))).Take(CInt(Val(page(1))))
        Return String.Join(vbLf, users.Select(Function(u) String.Join("^", $"{_linkServerID}_{u.UserID}", u.DisplayName, u.Gender, u.GroupName, u.Status, u.PersonalStatus)))
    End Function

    Private Function LogOut(ByVal token As String) As String
        Dim user As OnlineUser = Nothing
        SyncLock _online
            If Not _online.TryGetValue(token, user) Then Return "0"
            _online.Remove(token)
        End SyncLock
        Dim userID = user.UserID
        Using db As New OMLSEntities
            Dim row = db.om_user_master.FirstOrDefault(Function(u) u.user_id = userID)
            If row IsNot Nothing Then row.is_online = False : db.SaveChanges()
        End Using
        Console.WriteLine($"LogOut user {userID}")
        Return "1"
    End Function

    Public Function ProcessMessage(ByVal key As String, ByVal flag As UShort, ByVal dest As String, ByVal data As String) As String Implements IWebAction.ProcessMessage
        data = If(data, "")
        SyncLock Received
            Received.Add(New Message(key, flag, dest, data))
        End SyncLock
        Console.WriteLine($"ProcessMessage flag {flag} to '{dest}': command {If(data = "", -1, AscW(data))} '{If(data = "", "", data.Substring(1))}'")
        ' Status packets (command 6): sender^status code, or sender^personal status^C.
        If AscW(data & " ") = 6 Then
            Dim f = Split(data.Substring(1).TrimEnd(";"c), "^")
            SyncLock _online
                For Each u In _online.Values.Where(Function(o) $"{_linkServerID}_{o.UserID}" = f(0))
                    If f.Length > 2 AndAlso f(2) = "C" Then u.PersonalStatus = Unescape(f(1)) Else u.Status = f(1)
                Next
            End SyncLock
        End If
        Return "1"
    End Function

    Public Function ProcessB(ByVal key As String, ByVal flag As UShort, ByVal dest As String, ByVal data() As Byte) As String Implements IWebAction.ProcessB
        Return ProcessMessage(key, flag, dest, Convert.ToBase64String(If(data, {})))
    End Function

    Public Function GetLinkserverID() As Long Implements IWebAction.GetLinkserverID
        Return _linkServerID
    End Function

    ''' <summary>CompanyName from the options file, stored by the manager encrypted under "OM".</summary>
    Public Function GetCompanyName() As String Implements IWebAction.GetCompanyName
        ConfigOpt.Reload()
        Return modSettingEnc.DecryptStr(ConfigOpt.GetOption("CompanyName", ""), "OM")
    End Function

    Public Sub ChangeUser(ByVal uState As UserState, ByVal userID() As Integer) Implements IWebAction.ChangeUser
        Dim ids = If(userID, {})
        SyncLock Changes
            Changes.Add($"{uState} {String.Join(",", ids)}")
        End SyncLock
        Console.WriteLine($"ChangeUser {uState} {String.Join(",", ids)}")
        If uState = UserState.DeleteUser Then
            SyncLock _online
                For Each gone In _online.Where(Function(o) ids.Contains(o.Value.UserID)).ToList()
                    _online.Remove(gone.Key)
                Next
            End SyncLock
        End If
    End Sub

    ''' <summary>This stand-in gives out no plugin tokens, so none is valid.</summary>
    Public Function ValidatePluginToken(ByVal pluginToken As String, ByRef userkey As String, ByRef accessToken As String) As Boolean Implements IWebAction.ValidatePluginToken
        Return False
    End Function

    Public Function Refresh(ByVal key As String, ByVal data As String, ByVal details As String) As Boolean Implements IWebAction.Refresh
        Console.WriteLine($"Refresh {data} {details}")
        Return True
    End Function

    ''' <summary>No chat publisher is connected to this stand-in.</summary>
    Public Function CSStatus(ByVal key As String, ByVal flag As String, ByVal data As String) As String Implements IWebAction.CSStatus
        Return ""
    End Function

    Public Sub RefreshClusterLinkserver(ByVal clusterLinkserverID As Integer, ByVal linkserverUniqueID As Integer, ByVal cLinkserverState As ClusterLinkserverState) Implements IWebAction.RefreshClusterLinkserver
        Console.WriteLine($"RefreshClusterLinkserver {clusterLinkserverID} {linkserverUniqueID} {cLinkserverState}")
    End Sub

    ''' <summary>Undoes the packet escapes of '^' and ';'.</summary>
    Private Shared Function Unescape(ByVal s As String) As String
        Return s.Replace(">Z>", "^").Replace(">H>", ";")
    End Function
End Class
