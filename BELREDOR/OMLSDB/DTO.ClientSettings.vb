Namespace OMLSDB.DTO
    ''' <summary>
    ''' The settings handed to the chat clients: voice server address, idle status after
    ''' IdleMinutes when Idle is set, and whether users may change their password.
    ''' </summary>
    Public Class ClientSettings
        Public Property ClientSettingId() As Integer
        Public Property VoiceServerIp() As String
        Public Property Idle() As Boolean
        Public Property IdleMinutes() As Integer
        Public Property ChangePassword() As Boolean
    End Class
End Namespace
