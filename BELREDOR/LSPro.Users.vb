Imports System.ServiceModel
Imports System.Configuration.ConfigurationManager
Imports System.DirectoryServices
Imports System.DirectoryServices.AccountManagement
Imports System.Text
Imports EL.Common
Imports System.ServiceModel.Description
Imports BELREDOR.LinkServerPro
Imports System.Security.Cryptography
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports BELREDOR.LinkServerPro.DACO

Partial Public Class LSPro
    ''' <summary>
    ''' Get user ID list từ list User Key
    ''' </summary>
    ''' <param name="userskey"></param>
    ''' <returns></returns>
    Friend Shared Function GetUserIDs(ByVal userskey As String) As String
        Dim result As String = Nothing
        Try
            Dim arrUserKeys() As String = Split(userskey, ",")
            Dim strUserIDs As New StringBuilder
            Dim userkey As String
            Using olsContext As New OMLSEntities
                For Each userkey In arrUserKeys
                    If Not String.IsNullOrEmpty(userkey) Then
                        strUserIDs.Append(DecryptUserKey(userkey) & ",")
                    End If
                Next
                If strUserIDs.Length > 0 Then
                    strUserIDs.Remove(strUserIDs.Length - 1, 1)
                End If
                result = strUserIDs.ToString
            End Using
        Catch ex As Exception
            WriteLog("GetUserIDs: " & ex.Message)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Kiểm tra user có thuộc license hay không?
    ''' Phải kiểm tra xem user này có trong hệ thống không, vì có thể user này đã bị xóa
    ''' Hoặc user thuộc license của doanh nghiệp khác
    ''' </summary>
    ''' <param name="userID"></param>
    ''' <returns></returns>
    Friend Shared Function CheckUserExists(ByVal userID As Integer) As Boolean
        Dim result As Boolean
        Try
            Using olsContext As New OMLSEntities
                result = IIf(olsContext.om_user_master.Where(Function(u) u.user_id = userID).Count > 0, True, False)
            End Using
        Catch ex As Exception
            WriteLog("CheckUserExists: " & ex.Message)
        End Try
        Return result
    End Function

    ''' <summary>
    '''  Lấy tên hiển thị của user
    ''' </summary>
    ''' <param name="userID"></param>
    ''' <returns></returns>
    Friend Shared Function GetUserDisplayName(ByVal userid As Integer) As String
        Dim result As String = Nothing
        Try
            Using olsContext As New OMLSEntities
                result = olsContext.om_user_master.Where(Function(u) u.user_id = userid).Select(Function(u) u.display_name).FirstOrDefault()
            End Using
        Catch ex As Exception
            WriteLog("GetUserDisplayName: " & ex.Message)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Lấy toàn bộ user theo quyền
    ''' 1. Nếu là admin: lấy toàn bộ user
    ''' 2. Nếu là manager: lấy toàn bộ user thuộc group của mình và các group con
    ''' </summary>
    ''' <returns>Danh sách user</returns>
    Public Shared Function GetAllUsers(ByVal accessToken As String) As User()
        Dim result() As User
        Dim userid As Integer
        '-- Kiem tra Access token
        If Not ValidateAccessToken(accessToken, userid, False) Then Return Nothing
        '-- Get nguoi dung
        Dim user As User = GetUser(userid)
        Using olsContext As New OMLSEntities
            Dim allUsers = ((From u In olsContext.om_user_master
                             Join g In olsContext.om_group_master On u.group_id Equals g.group_id
                             Where u.group_id > 0
                             Select New User With {
                                 .UserID = u.user_id,
                                 .DisplayName = u.display_name,
                                 .GroupId = u.group_id,
                                 .GroupName = g.name,
                                 .UserName = u.login_name,
                                 .GenderName = u.gender,
                                 .Email = u.email,
                                 .Phone = u.mobile_phone,
                                 .TempFilterType = g.filter_type,
                                 .RoleName = u.role,
                                 .CreatedDate = u.created_date,
                                 .ClusterLinkserverID = If(u.cluster_linkserver_id IsNot Nothing, u.cluster_linkserver_id, 0)
                             }).Union(
                             From uu In olsContext.om_user_master
                                 Where uu.group_id = 0
                                 Select New User With {
                                     .UserID = uu.user_id,
                                     .DisplayName = uu.display_name,
                                     .GroupId = uu.group_id,
                                     .GroupName = "",
                                     .UserName = uu.login_name,
                                     .GenderName = uu.gender,
                                     .Email = uu.email,
                                     .Phone = uu.mobile_phone,
                                     .TempFilterType = "",
                                     .RoleName = uu.role,
                                     .CreatedDate = uu.created_date,
                                     .ClusterLinkserverID = If(uu.cluster_linkserver_id IsNot Nothing, uu.cluster_linkserver_id, 0)
                                 }
                            )).OrderBy(Function(u) u.DisplayName)
            Dim allUserList() As User = allUsers.ToArray()
            result = GetFilterUsers(user, allUserList)
        End Using
        Return result
    End Function

    '''<summary>
    ''' Update user: 
    ''' Chỉ có các user có quyền ADMIN hoặc MANAGER mới được quyền tạo mới hoặc chỉnh sửa
    ''' Nếu là MANAGER, thì chỉ được thay đổi user thuộc group của mình và group con
    ''' </summary>
    Public Shared Sub UpdateUser(ByVal accessToken As String, ByVal userKey As String, user As User)
        '-- Kiem tra Access token
        If Not IsAdminOrManagerUser(accessToken) OrElse Not IsCallersUser(accessToken, userKey) Then
            Throw New LSProException("Invalid Authentication")
        End If
        UpdateUser(userKey, user)
    End Sub
    Public Shared Function ChangePassword(ByVal accessToken As String, ByVal userKey As String, password As String) As Boolean
        '-- Kiem tra Access token
        If Not IsAdminOrManagerUser(accessToken) OrElse Not IsCallersUser(accessToken, userKey) Then
            Throw New LSProException("Invalid Authentication")
        End If
        Return ChangePassword(userKey, password)
    End Function

    ''' <summary>
    ''' An admin may handle every user; a manager only the users of his group and its subgroups,
    ''' those that GetAllUsers lists for him.
    ''' </summary>
    Private Shared Function IsCallersUser(ByVal accessToken As String, ByVal userKey As String) As Boolean
        Dim userid As Integer = GetUserID(userKey)
        Return IsAdminUser(accessToken) OrElse If(GetAllUsers(accessToken), {}).Any(Function(u) u.UserID = userid)
    End Function
    '-----------------------------------------------------------------------------------------------

    ''' <summary>
    ''' Delete user
    ''' Chỉ có các user có quyền ADMIN hoặc MANAGER mới được xóa user
    ''' Nếu là MANAGER, thì chỉ được xóa user thuộc group của mình và group con
    ''' </summary>
    Public Shared Function DeleteUser(ByVal accessToken As String, ByVal userKey As String) As Boolean
        Dim result As Boolean
        Try
            Dim userid As Integer
            ' Kiem tra Access token
            If Not IsAdminOrManagerUser(accessToken) OrElse Not IsCallersUser(accessToken, userKey) Then
                Throw New LSProException("Invalid Authentication")
            End If
            userid = GetUserID(userKey)
            Using olsContext As New OMLSEntities
                ' Lấy user theo key
                Dim delUser = olsContext.om_user_master.Where(Function(u) u.user_id = userid).FirstOrDefault
                If delUser IsNot Nothing Then
                    ' Cannot delete ADMIN user
                    If delUser.role = "A" Then
                        Throw New LSProException("Admin role user can not be deleted.")
                    End If
                    olsContext.om_user_master.Remove(delUser)
                    olsContext.SaveChanges()
                    ' Gửi message thông báo cho tất cả các user và client admin
                    OLSPROSERVICE.ChangeUser(LinkServerPro.UserState.DeleteUser, delUser.user_id)
                    result = True
                End If
            End Using
        Catch ex As Exception
            WriteLog("DeleteUser: " & ex.Message)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Lấy thông tin user
    ''' </summary>
    Public Shared Function GetUser(ByVal accessToken As String, ByVal userKey As String) As User
        Dim result As User = Nothing
        Try
            Dim userid As String = ""
            '-- Kiem tra Access token
            If Not ValidateAccessToken(accessToken, userid, False) Then Return Nothing
            '-- Get User
            result = GetUser(GetUserID(userKey))
        Catch ex As Exception
            WriteLog("GetUser: " & ex.Message)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Lấy toàn bộ user online
    ''' 1. Nếu là admin: lấy toàn bộ user online
    ''' 2. Nếu là manager: lấy toàn bộ user online thuộc group của mình và các group con
    ''' </summary>
    ''' <returns>Danh sách user online</returns>
    Public Shared Function GetOnlineUsers(ByVal accessToken As String) As User()
        Dim result() As User = Nothing
        Dim strUsers As String = Nothing
        Dim userid As Integer
        Dim online As Boolean = True
        Dim decodeDataLines() As String
        Try
            '-- Kiem tra Access token
            If Not ValidateAccessToken(accessToken, userid, online) Then Return Nothing
            If online Then
                '-- Get all user online
                strUsers = OLSPROSERVICE.Process(New Message(accessToken, Commands.LS_PROTOCAL.UserList, "", ""))
                If Not String.IsNullOrEmpty(strUsers) Then
                    '-- Duyệt từng dòng để cập nhật thuộc tính IsOnline
                    decodeDataLines = Split(strUsers, vbLf)
                    ReDim result(decodeDataLines.Length - 1)
                    For i As Int16 = 0 To decodeDataLines.Length - 1
                        Try
                            If Not String.IsNullOrEmpty(decodeDataLines(i)) Then
                                'dataline format: "USERID^DISPLAYNAME^GENDER(M/F)^GROUP_NAME^STATUS^PERSONAL_STATUS"
                                Dim datalinedetails() As String = Split(decodeDataLines(i), "^")
                                Dim userkey As String = EncryptUserKey(datalinedetails(0).ToString())
                                result(i) = New User With {.UserKey = userkey,
                                                           .DisplayName = datalinedetails(1),
                                                           .Gender = IIf(datalinedetails(2) = "M", Gender.Male, Gender.Female),
                                                           .GroupName = datalinedetails(3),
                                                           .UserStatus = GetStatus(datalinedetails(4)),
                                                           .PersonalStatus = datalinedetails(5)}
                            End If
                        Catch ex As Exception
                            WriteLog("GetOnlineUsers For: " & ex.Message & " :: " & decodeDataLines(i))
                        End Try
                    Next
                    result = result.Where(Function(u) u IsNot Nothing).ToArray()
                End If
            Else
                '-- Lấy danh sách user filter theo quyền
                '-- Get nguoi dung
                Dim user As User = GetUser(userid)
                '-- Lấy tất cả các user có thể get
                Dim allusers() As User = GetUsers(True)
                '-- Lấy danh sách user hợp lệ
                result = GetFilterUsers(user, allusers)
            End If
        Catch ex As Exception
            WriteLog("GetOnlineUsers: " & ex.Message)
        End Try
        Return result
    End Function

End Class
