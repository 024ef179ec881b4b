' Looks up users and groups through the OMLSEntities context and checks the user behind an access
' token against role codes "A" and "M". Each role check first calls ValidateAccessToken, which
' fills in a user id, then counts om_user_master rows with that id and role. An invalid token
' returns False without querying. Every lookup opens its own context in a Using block, and most of
' them log failures through Func.WriteLog.
Imports System.Runtime.Caching

Partial Public Class LSPro

#Region "Login Screen"

    ''' <summary>
    ''' Login screen: the login screen shall ask the user for a username and password to log in as a admin/standard user
    ''' </summary>
    Private Shared Function FindUser(ByVal userName As String) As User
        Try
            Using ctx As New OMLSEntities
                ' Matches login_name exactly against userName and takes the first such row, or
                ' Nothing if there is none.
                FindUser = (From u In ctx.om_user_master
                    Select New User With {
                         .UserID = u.user_id,
                         .DisplayName = u.display_name,
                         .GroupId = u.group_id,
                         .GenderName = u.gender,
                         .UserName = u.login_name,
                         .Password = u.password,
                         .RoleName = u.role,
                         .CreatedDate = u.created_date
                    }).FirstOrDefault(Function(u) u.UserName = userName)
                ' Gender and role are filled in only when a user was found, so an unknown name
                ' returns Nothing.
                If Not IsNothing(FindUser) Then AssignGenderAndRole(FindUser)
            End Using
        Catch ex As Exception
            Func.WriteLog("FindUser: " + ex.Message)
            Return Nothing
        End Try

    End Function

    Private Shared Function IsAdminOrManagerUser(ByVal accessToken As String) As Boolean
        Dim userID As Integer
        If ValidateAccessToken(accessToken, userID, False) Then
            Using ctx As New OMLSEntities
                ' Role "A" or "M" counts as admin-or-manager, and at least one matching row gives
                ' True.
                Return IIf(ctx.om_user_master.Where(Function(u) u.user_id = userID And (u.role = "A" Or u.role = "M")).Count() > 0, True, False)
            End Using
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The system shall only allow administrative functions after admin has logged in
    ''' </summary>
    Public Shared Function IsAdminUser(ByVal accessToken As String) As Boolean
        Dim userID As Integer
        If ValidateAccessToken(accessToken, userID, False) Then
            Using ctx As New OMLSEntities
                Return IIf(ctx.om_user_master.Where(Function(u) u.user_id = userID And u.role = "A").Count > 0, True, False)
            End Using
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Manager user
    ''' </summary>
    Public Shared Function IsManagerUser(ByVal accessToken As String) As Boolean
        Dim userID As Integer
        If ValidateAccessToken(accessToken, userID, False) Then
            Using ctx As New OMLSEntities
                Return IIf(ctx.om_user_master.Where(Function(u) u.user_id = userID And u.role = "M").Count > 0, True, False)
            End Using
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Unlike the one-argument overload, this one also requires the user id inside the decrypted
    ''' userkey to equal the token's user id before the admin role is checked.
    ''' </summary>
    Public Shared Function IsAdminUser(ByVal accessToken As String, ByVal userkey As String) As Boolean
        Dim decryptedKey = DecryptUserKey(userkey)
        Dim userID As Integer
        ' The decrypted key is split on "_" and the second part is the user id. For example,
        ' "x_42" gives 42. Val yields 0 for non-numeric text; an empty key or one with no "_"
        ' leaves 0.
        If Not String.IsNullOrEmpty(decryptedKey) AndAlso decryptedKey.Contains("_") Then userID = Val(decryptedKey.Split("_")(1))
        Dim tokenUserID As Integer
        If Not ValidateAccessToken(accessToken, tokenUserID, False) Then
            Return False
        ElseIf tokenUserID <> userID Then
            Return False
        Else
            Using ctx As New OMLSEntities
                Return IIf(ctx.om_user_master.Where(Function(u) u.user_id = tokenUserID And u.role = "A").Count > 0, True, False)
            End Using
        End If
    End Function

    ''' <summary>
    ''' Get company name 
    ''' </summary>
    Public Shared Function GetCompanyName(ByVal accessToken As String) As String
        Try
            Dim fromUser = ""
            ' A token that fails validation returns "", and any exception is also turned into an
            ' empty string.
            If Not ValidateAccessToken(accessToken, fromUser, False) Then Return ""
            ' The company name comes from OLSPROSERVICE and does not depend on which user the
            ' token belongs to.
            Return OLSPROSERVICE.GetCompanyname()
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Private Shared Function GetChatLogPath() As String
        ' Reads the "ChatLogPath" option and passes "" as its default.
        Return ConfigOpt.GetOption("ChatLogPath", "")
    End Function

    ''' <summary>
    ''' Get group info based on group id
    ''' </summary>
    Private Shared Function GetGroup(ByVal groupID As Integer) As Group
        Try
            Using ctx As New OMLSEntities
                ' The group join collects all om_group_restriction rows for the group. A group
                ' with no restrictions still matches and gets an empty RestrictionGroups.
                Dim query = (From g In ctx.om_group_master
                    Group Join r In ctx.om_group_restriction On g.group_id Equals r.group_id
                    Into Group
                    Where g.group_id = groupID
                    Select New Group With {
                        .GroupID = g.group_id,
                        .GroupName = g.name,
                        .TempFilterType = g.filter_type,
                        .RestrictionGroups = Group
                    }).FirstOrDefault
                If Not IsNothing(query) Then
                    ' The raw filter_type is converted with GetGroupFilterType only after the
                    ' query has returned a row.
                    query.FilterGroupType = GetGroupFilterType(query.TempFilterType)
                    ' Each restriction row is joined back to om_group_master, so only restriction
                    ' ids that exist as groups yield a key, made by EncryptGroupKey from that
                    ' group id.
                    query.RestrictionGroupKeys = query.RestrictionGroups.Join(ctx.om_group_master, Function(r) r.restriction_group_id, Function(g) g.group_id, Function(r, g) EncryptGroupKey(g.group_id)).ToArray()
                End If

                Return query
            End Using
        Catch ex As Exception
            Func.WriteLog("GetGroup: " + ex.Message)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Get group ID by group name
    ''' </summary>
    Private Shared Function GetGroupID(ByVal groupname As String) As Integer
        Try
            Using ctx As New OMLSEntities
                ' ToList loads every group before filtering in memory, and the name must match
                ' exactly. The first match wins, and no match gives 0.
                Return ctx.om_group_master.ToList.Where(Function(g) g.name = groupname).Select(Function(g) g.group_id).FirstOrDefault
            End Using
        Catch ex As Exception
            ' After logging, the function ends without a Return, so it yields its default, 0.
            Func.WriteLog("GetGroupID: " + ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Get group name
    ''' </summary>
    Private Shared Function GetGroupName(ByVal groupID As Integer) As String
        Try
            Using ctx As New OMLSEntities
                ' An unknown id gives Nothing, and so does a logged exception.
                Return ctx.om_group_master.Where(Function(g) g.group_id = groupID).Select(Function(g) g.name).FirstOrDefault
            End Using
        Catch ex As Exception
            Func.WriteLog("GetGroupName: " + ex.Message)
        End Try

    End Function

#End Region

End Class
