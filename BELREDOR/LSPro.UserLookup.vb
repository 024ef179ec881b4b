' Looks up users in om_user_master through OMLSEntities and returns them as User objects, or
' Nothing when none matches. The login-name overload only resolves the name to an id and hands off
' to the id overload. That overload fills in the group name and filter type, sets UserKey from the
' id, and then calls AssignGenderAndRole.
Imports System.Web
Imports System.Security
Imports System.Security.Cryptography
Imports System.Data.SqlClient
Imports System.Data.Entity
Imports System.ServiceModel
Imports System.Runtime.Caching

Partial Public Class LSPro

#Region "Get user by username from DB"
    Private Shared Function GetUser(ByVal userName As String) As User
        Dim result As User = Nothing
        Try
            Dim userId As Integer
            ' The context is closed before the id lookup, which opens its own.
            Using db As New OMLSEntities()
                ' When no row matches, the integer default 0 comes back, and the check below
                ' treats it as not found; if a login name is duplicated, the first row returned
                ' wins.
                userId = (From u In db.om_user_master Where u.login_name = userName Select u.user_id).FirstOrDefault()
            End Using
            If userId > 0 Then
                result = GetUser(userId)
            End If
        Catch ex As Exception
            ' Errors are logged and swallowed, so the caller gets Nothing for both a failure and
            ' an unknown user.
            WriteLog("GetUser: " & ex.Message)
        End Try
        Return result
    End Function
#End Region

#Region "Get user by user id from DB"
    Private Shared Function GetUser(ByVal userid As Integer) As User
        Dim foundUser As User
        Using db As New OMLSEntities()
            foundUser = (From uu In db.om_user_master
                         Where uu.user_id = userid
                         Select New User With {.UserID = uu.user_id,
                                               .DisplayName = uu.display_name,
                                               .GroupId = uu.group_id,
                                               .UserName = uu.login_name,
                                               .Password = uu.password,
                                               .GenderName = uu.gender,
                                               .Email = uu.email,
                                               .Phone = uu.mobile_phone,
                                               .RoleName = uu.role,
                                               .CreatedDate = uu.created_date,
                                               .ClusterLinkserverID = If(uu.cluster_linkserver_id.HasValue, uu.cluster_linkserver_id, 0)}).FirstOrDefault()
            If Not foundUser Is Nothing Then
                If foundUser.GroupId > 0 Then
                    Dim userGroup As Group = GetGroup(foundUser.GroupId)
                    ' If no group is found, GroupName and FilterType stay unset.
                    If Not userGroup Is Nothing Then
                        foundUser.GroupName = userGroup.GroupName
                        foundUser.FilterType = userGroup.FilterGroupType
                    End If
                End If
                foundUser.UserKey = EncryptUserKey(foundUser.UserID)
                AssignGenderAndRole(foundUser)
            End If
        End Using
        Return foundUser
    End Function
#End Region

End Class
