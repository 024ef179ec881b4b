' Builds one outgoing command line for a given LS_MODE. It picks a command character, fills
' numbered DataPacket fields from the sender, message, group key and subject, serializes them up
' to packetLen through Func.SerializePacket and Func.ReplaceData, then appends a semicolon.
' Helpers parse the sender string to look up names through LSPro, map status words to one-letter
' codes and format offline message text.
Imports OM.Commands


Friend Class FormatMessage
    ''' <summary>
    ''' Field order differs by mode. Chat puts the text first and the sender second, so "hi" from
    ''' "u_5" gives Data1 "hi" and Data2 "u_5" with packetLen 2. Status and name changes put the
    ''' sender first.
    ''' </summary>
    Public Shared Function LSFormat(ByVal fromUser As String, touser As String, ByVal mode As LS_MODE, ByVal message As String, ByVal groupKey As String, Optional ByVal subject As String = "") As String
        Dim dp As New DataPacket()
        ' packetLen is the highest field index filled, not how many were filled, so any fields in
        ' between are serialized unset. A mode not listed leaves it at 0.
        Dim packetLen As Short

        ' A mode that matches no case also leaves dp.Command at its default.
        Select Case mode
            Case LS_MODE.NoOperation
                dp.Command = Convert.ToChar(121)
                packetLen = 0
                'Status change
            Case LS_MODE.ChangeStatus
                dp.Command = Convert.ToChar(6)
                dp.Data1 = fromUser
                ' Status words are reduced to one letter, for example "Busy" becomes "B".
                dp.Data2 = GetStatusCode(message)
                packetLen = 2
                'ChangePersonal status
            Case LS_MODE.ChangePersonalStatus
                ' Shares command 6 with ChangeStatus. The extra Data3 "C" and packetLen 3 set it
                ' apart.
                dp.Command = Convert.ToChar(6)
                dp.Data1 = fromUser
                dp.Data2 = message
                dp.Data3 = "C" ''COMMAND
                packetLen = 3
                'Change group
            Case LS_MODE.ChangeGroup
                dp.Command = Convert.ToChar(54)
                dp.Data1 = fromUser
                dp.Data2 = message
                packetLen = 2
                'Change display name
            Case LS_MODE.ChangeName
                dp.Command = Convert.ToChar(8)
                dp.Data1 = fromUser
                dp.Data2 = message
                packetLen = 2
                'Chat message
            Case LS_MODE.Chat
                dp.Command = Convert.ToChar(1)
                dp.Data1 = message
                dp.Data2 = fromUser
                packetLen = 2
                'Groupchat message
            Case LS_MODE.GroupChat
                dp.Command = Convert.ToChar(58)
                dp.Data1 = message
                dp.Data2 = fromUser
                dp.Data3 = groupKey
                packetLen = 3
                'Groupchat invite
            Case LS_MODE.GroupChatInvite
                dp.Command = Convert.ToChar(64)
                ' The message holds users to invite and is converted by LSPro.GetUserIDs before it
                ' is stored.
                dp.Data1 = LSPro.GetUserIDs(message)
                dp.Data2 = fromUser
                dp.Data3 = groupKey
                packetLen = 3

                'Groupchat useradd
            Case LS_MODE.GroupUserAdd
                dp.Command = Convert.ToChar(96)
                dp.Data1 = groupKey
                dp.Data2 = fromUser
                packetLen = 2
                'GroupUserRemove
            Case LS_MODE.GroupUserRemove
                dp.Command = Convert.ToChar(97)
                dp.Data1 = LSPro.GetUserIDs(message)
                dp.Data2 = fromUser
                dp.Data3 = groupKey
                packetLen = 3
                'Announcement
            Case LS_MODE.Announcement
                dp.Command = Convert.ToChar(52)
                dp.Data1 = message ''Message header
                ' The timestamp is taken when the packet is built, not when it is sent.
                dp.Data2 = Now()
                dp.Data3 = fromUser ''AM
                ' Data4 and Data5 are left unset here yet still fall within packetLen 7.
                dp.Data6 = "A" ''Command
                dp.Data7 = GetNickName(fromUser) ''DisplayName
                packetLen = 7
                'Mail
            Case LS_MODE.Mail
                ' Same command as Announcement. Data6 "M", the subject in Data4 and Data9 "L"
                ' distinguish it, and packetLen 9 covers the unset Data5 and Data8.
                dp.Command = Convert.ToChar(52)
                dp.Data1 = message ''Message header
                dp.Data2 = Now()
                dp.Data3 = fromUser ''AM
                dp.Data4 = subject ''MM
                dp.Data6 = "M" ''Command
                dp.Data7 = GetNickName(fromUser) ''DisplayName
                dp.Data9 = "L" ''LM
                packetLen = 9

            Case LS_MODE.OfflineAnnouncement
                ' Offline variants move the type letter to Data12 and the timestamp to Data11.
                dp.Command = Convert.ToChar(53)
                dp.Data1 = message
                dp.Data2 = fromUser
                dp.Data8 = GetNickName(fromUser)
                dp.Data11 = Now()
                dp.Data12 = "A"
                packetLen = 12
            Case LS_MODE.OfflineMail
                dp.Command = Convert.ToChar(53)
                dp.Data1 = message
                dp.Data2 = fromUser
                dp.Data3 = "LinkServer"
                dp.Data5 = subject
                ' Parses the numeric ID after the first underscore, as GetNickName does, but looks
                ' up the user name instead of the display name.
                dp.Data7 = LSPro.GetUserName(CInt(fromUser.Split("_"c)(1)))
                dp.Data8 = GetNickName(fromUser)
                dp.Data10 = "L" ''LM
                dp.Data11 = Now()
                dp.Data12 = "M" ''Type A/M
                packetLen = 12
                'OfflineMessage 
            Case LS_MODE.OfflineMessage
                dp.Command = Convert.ToChar(60)
                dp.Data2 = fromUser
                dp.Data5 = GetNickName(fromUser)
                ' Data5 must be set before this line because the display name is read back from it
                ' to build the text.
                dp.Data1 = FormatOfflineMessage(dp.Data5, message) ''PM'Message header
                packetLen = 5
            Case LS_MODE.Buzz
                dp.Command = Convert.ToChar(78)
                ' The empty first field keeps the sender in Data2.
                dp.Data1 = String.Empty
                dp.Data2 = fromUser ''AM
                packetLen = 2
            Case LS_MODE.Logout
                dp.Command = Convert.ToChar(82)
                packetLen = 0
        End Select

        ' ReplaceData runs before the semicolon is appended, so that final character is never
        ' altered by it.
        Return Func.ReplaceData(Func.SerializePacket(dp, packetLen)) & ";"
    End Function
    ''' <summary>
    ''' No return type is declared, so the result is typed Object. The text is three CRLF-separated
    ''' parts: "Offline Message from : Ann", "Posted Date : " with the current time, then the
    ''' message.
    ''' </summary>
    Private Shared Function FormatOfflineMessage(ByVal displayName As String, message As String)
        Return String.Format("Offline Message from : {0}{1}Posted Date : {2}{3}{4}", displayName, vbCrLf, Now(), vbCrLf, message)
    End Function
    Private Shared Function GetNickName(ByVal fromUser As String) As String
        ' fromUser must hold an underscore followed by an integer. "abc_42" splits into "abc" and
        ' "42", giving ID 42. Without an underscore the index throws, and a non-numeric part makes
        ' CInt throw.
        Return LSPro.GetUserDisplayName(CInt(fromUser.Split("_"c)(1)))
    End Function
    Private Shared Function GetStatusCode(msg As String) As String
        Dim statusValue As String

        ' Matching is case-insensitive. "online" and any unknown word both give an empty code, and
        ' a Nothing msg throws.
        Select Case msg.ToLower
            Case "idle"
                statusValue = "I"
            Case "online"
                statusValue = ""
            Case "meeting"
                statusValue = "M"
            Case "lunch"
                statusValue = "L"
            Case "busy"
                statusValue = "B"
            Case "away"
                statusValue = "S"
            Case "mobile"
                statusValue = "E"
            Case Else
                statusValue = ""
        End Select

        Return statusValue
    End Function
End Class
