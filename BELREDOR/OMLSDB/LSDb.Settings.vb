Namespace OMLSDB
    Partial Public Class LSDb

#Region "Client settings"
        ''' <summary>
        ''' The connection string New LSDb(server, database, user, password) connects with, so that
        ''' the Database Settings dialog tests the connection the program will use.
        ''' </summary>
        Public Shared Function CustomConnectionString(ByVal server As String, ByVal database As String, ByVal user As String, ByVal password As String) As String
            Return BuildConnectionString(server, database, user, password)
        End Function

        ''' <summary>
        ''' The stored client settings. With none stored yet: the dialog's starting values (no voice
        ''' server, idle off at 5 minutes, no password change), never Nothing, so the dialog still
        ''' shows the stored hide-offline state.
        ''' </summary>
        Public Function GetClientSettings() As DTO.ClientSettings
            Using db = NewContext()
                Dim settings = db.om_client_settings.OrderBy(Function(s) s.client_setting_id).FirstOrDefault()
                If settings Is Nothing Then
                    Return New DTO.ClientSettings With {.VoiceServerIp = String.Empty, .IdleMinutes = 5}
                End If
                Return New DTO.ClientSettings With {
                    .ClientSettingId = settings.client_setting_id,
                    .VoiceServerIp = settings.voice_server_ip,
                    .Idle = settings.idle,
                    .IdleMinutes = settings.idle_minutes,
                    .ChangePassword = settings.change_password}
            End Using
        End Function

        ''' <summary>
        ''' Stores the settings under settings.ClientSettingId, adding the record the first time.
        ''' </summary>
        Public Function SaveClientSettings(ByVal settings As DTO.ClientSettings) As Boolean
            Using db = NewContext()
                Dim settingID As Integer = settings.ClientSettingId
                Dim stored = db.om_client_settings.FirstOrDefault(Function(s) s.client_setting_id = settingID)
                If stored Is Nothing Then
                    stored = New om_client_settings With {.client_setting_id = settingID}
                    db.om_client_settings.Add(stored)
                End If
                stored.voice_server_ip = settings.VoiceServerIp
                stored.idle = settings.Idle
                stored.idle_minutes = settings.IdleMinutes
                stored.change_password = settings.ChangePassword
                db.SaveChanges()
                Return True
            End Using
        End Function

        ''' <summary>
        ''' users and groups are ids joined with commas ("3,7"). The users and groups listed are
        ''' hidden while offline (LSPro.GetOfflineUsers leaves them out); all others are shown.
        ''' </summary>
        Public Function HideOfflineUsersOrGroups(ByVal users As String, ByVal groups As String) As Boolean
            Dim userIDs As HashSet(Of Integer) = ParseIDs(users)
            Dim groupIDs As HashSet(Of Integer) = ParseIDs(groups)
            Using db = NewContext()
                For Each userMaster In db.om_user_master.ToList()
                    ' Only rows whose value changes are written.
                    userMaster.hideoffline = userIDs.Contains(userMaster.user_id)
                Next
                For Each groupMaster In db.om_group_master.ToList()
                    groupMaster.hideoffline = groupIDs.Contains(groupMaster.group_id)
                Next
                db.SaveChanges()
                Return True
            End Using
        End Function

        ''' <summary>
        ''' Shows every user and group while offline.
        ''' </summary>
        Public Function RemoveAllHideOffline() As Boolean
            Return HideOfflineUsersOrGroups(String.Empty, String.Empty)
        End Function

        ''' <summary>
        ''' How many users and groups are hidden while offline.
        ''' </summary>
        Public Function GetHideOfflineCount() As Integer
            Using db = NewContext()
                Return db.om_user_master.Count(Function(u) u.hideoffline.HasValue AndAlso u.hideoffline.Value) +
                    db.om_group_master.Count(Function(g) g.hideoffline.HasValue AndAlso g.hideoffline.Value)
            End Using
        End Function

        ''' <summary>
        ''' "3,7" gives 3 and 7; empty parts and parts that aren't positive numbers are skipped.
        ''' </summary>
        Private Shared Function ParseIDs(ByVal ids As String) As HashSet(Of Integer)
            Dim result As New HashSet(Of Integer)
            Dim id As Integer
            For Each part In Split(If(ids, String.Empty), ",")
                If Integer.TryParse(part.Trim(), id) AndAlso id > 0 Then result.Add(id)
            Next
            Return result
        End Function
#End Region

    End Class
End Namespace
