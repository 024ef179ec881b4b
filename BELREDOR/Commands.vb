''' <summary>
''' Packet layout and the modes and protocol flags exchanged with the chat server.
''' </summary>
Public Module Commands

    ''' <summary>
    ''' A one-character command plus up to sixteen text fields; Func.SerializePacket writes only the
    ''' first packetLen of them, joined by "&lt;D&lt;".
    ''' </summary>
    Public Structure DataPacket
        Public Command As String
        Public Data1 As String
        Public Data2 As String
        Public Data3 As String
        Public Data4 As String
        Public Data5 As String
        Public Data6 As String
        Public Data7 As String
        Public Data8 As String
        Public Data9 As String
        Public Data10 As String
        Public Data11 As String
        Public Data12 As String
        Public Data13 As String
        Public Data14 As String
        Public Data15 As String
        Public Data16 As String
    End Structure

    ''' <summary>
    ''' Members take the implicit values 0 to 16, and FormatMessage.LSFormat and Func.GetFlag both
    ''' select their behavior by these modes.
    ''' </summary>
    Public Enum LS_MODE
        NoOperation
        ChangeStatus
        ChangePersonalStatus
        ChangeGroup
        ChangeName
        Chat
        GroupChat
        GroupChatInvite
        GroupUserAdd
        GroupUserRemove
        Announcement
        Mail
        OfflineAnnouncement
        OfflineMail
        OfflineMessage
        Buzz
        Logout
    End Enum

    ''' <summary>
    ''' These values are explicit and unsigned, unlike LS_MODE, whose values follow declaration
    ''' order.
    ''' </summary>
    Public Enum LS_PROTOCAL As UShort
        UserList = 112
        GetOnlineUserCount = 113
        LogOut = 114
    End Enum

End Module
