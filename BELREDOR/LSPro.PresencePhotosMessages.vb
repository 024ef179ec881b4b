Imports System.IO
Imports System.Data.SqlClient
Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports System.Text
Imports System.Security.Cryptography
Imports System.Drawing

Partial Public Class LSPro

    ''' <summary>
    ''' Two sources: when the token marks an LS connection, the list comes from the LinkServerPro
    ''' service; otherwise it is built from the database and filtered for the caller.
    ''' </summary>
    Public Shared Function GetOnlineUsers(ByVal accessToken As String, ByVal pageIndex As Integer, ByVal pageSize As Integer) As User()
        Dim userId As Integer
        Dim userKey As String
        Dim retVal() As User = Nothing

        Dim retStr As String = Nothing
        Dim isFromLS As Boolean = True

        Try
            ' ValidateAccessToken fills a String ByRef parameter; VB converts field 2 of the token
            ' back into the Integer userId here.
            If Not ValidateAccessToken(accessToken, userId, isFromLS) Then
                Return Nothing
            End If

            'connected to LS?
            If isFromLS Then
                ' The page request is sent as "pageIndex^pageSize", e.g. "2^10".
                retStr = OLSPROSERVICE.Process(New Message(accessToken, Commands.LS_PROTOCAL.UserList, String.Empty, pageIndex & "^" & pageSize))
                If Not String.IsNullOrEmpty(retStr) Then
                    ' Each reply line is one user in the form
                    ' key^displayName^gender^group^statusCode^personalStatus.
                    Dim lines() As String = Split(retStr, vbLf)
                    ReDim retVal(lines.Length - 1)

                    Dim splitted() As String
                    For i As Short = 0 To lines.Length - 1
                        Try
                            If Not String.IsNullOrEmpty(lines(i)) Then
                                splitted = Split(lines(i), "^")
                                userKey = EncryptUserKey(splitted(0).ToString())
                                ' Gender "M" maps to Male and any other value to Female; the
                                ' status code is turned into text by GetStatus.
                                retVal(i) = New User With {.UserKey = userKey, .DisplayName = splitted(1),
                                        .Gender = IIf(splitted(2) = "M", Gender.Male, Gender.Female),
                                        .GroupName = splitted(3), .UserStatus = GetStatus(splitted(4)), .PersonalStatus = splitted(5)}
                            End If
                        Catch ex As Exception
                            ' A malformed line is logged and skipped, leaving Nothing in its slot.
                            WriteLog("GetOnlineUsers For: " & ex.Message & " :: " & lines(i))
                        End Try
                    Next
                    ' Removes the slots left empty by blank or malformed lines, so the array may
                    ' be shorter than the number of lines.
                    retVal = retVal.Where(Function(u) u IsNot Nothing).ToArray()
                End If
            Else
                Dim user As User = GetUser(userId)
                Dim users() As User = GetUsers(True)
                Dim cleanUpUser() = GetFilterUsers(user, users)

                ' pageIndex is 1-based: page 2 with size 10 skips 10 users and takes the next 10.
                pageIndex = pageIndex - 1
                Return cleanUpUser.Select(Function(u) u).Skip(pageIndex * pageSize).Take(pageSize).ToArray()
            End If

        Catch ex As Exception
            WriteLog("GetOnlineUsers: " & ex.Message)
        End Try

        Return retVal
    End Function

    Public Shared Function GetOnlineUserCount(ByVal accessToken As String) As Integer
        Dim retVal As Integer

        Dim userId As Integer
        Dim isFromLS As Boolean = True


        Try
            If Not ValidateAccessToken(accessToken, userId, isFromLS) Then
                Return 0
            End If

            'connected to LS?
            If isFromLS Then
                ' Val turns a non-numeric or empty reply into 0.
                retVal = Val(OLSPROSERVICE.Process(New Message(accessToken, Commands.LS_PROTOCAL.GetOnlineUserCount, String.Empty, String.Empty)))
            Else
                Dim user As User = GetUser(userId)
                Dim users() As User = GetUsers(True)
                Dim cleanUpUser() = GetFilterUsers(user, users)

                ' Offline path counts all filtered users from the database, not just one page.
                retVal = cleanUpUser.Count()
            End If

        Catch ex As Exception
            WriteLog("GetOnlineUserCount: " & ex.Message)
        End Try

        Return retVal
    End Function

    Public Shared Function GetOfflineUsers(ByVal accessToken As String) As User()
        Dim userId As Integer
        Dim retVal() As User = Nothing

        Try
            Dim isFromLS As Boolean = False

            ' The connection flag from the token is ignored here, since offline users always come
            ' from the database via GetUsers(False).
            If Not ValidateAccessToken(accessToken, userId, isFromLS) Then
                Return Nothing
            End If

            Dim user As User = GetUser(userId)
            Dim users() As User = GetUsers(False)

            Dim cleanUpUser() = GetFilterUsers(user, users)

            retVal = cleanUpUser
            Return retVal
        Catch ex As Exception
            ' On error retVal is still Nothing, which is what the caller receives.
            WriteLog("GetOfflineUsers: " & ex.Message)
        End Try
        Return retVal
    End Function

    Public Shared Function Logout(ByVal accessToken As String) As Boolean

        Try
            Dim userId As String = ""
            Dim isFromLS As Boolean = False


            If Not ValidateAccessToken(accessToken, userId, isFromLS) Then
                Return False
            End If

            ' The reply from the service is ignored; True means the token was valid and the call
            ' did not throw.
            OLSPROSERVICE.Process(New Message(accessToken, Commands.LS_PROTOCAL.LogOut, String.Empty, String.Empty))

            Return True
        Catch ex As Exception
            WriteLog("Logout: " & ex.Message)
        End Try
        Return False
    End Function

    Public Shared Function GetUserPhoto(accessToken As String, userKey As String) As Byte()
        Dim userId As Integer
        Dim filename As String

        Dim user As String = ""
        Dim isFromLS As Boolean = False

        ' Any valid token may read photos; only SetUserPhoto requires an administrator or manager.
        If Not ValidateAccessToken(accessToken, user, isFromLS) Then
            Return Nothing
        End If

        userId = GetUserID(userKey)

        Using ctx = New OMLSEntities
            filename = ctx.om_user_master.Where(Function(u) u.user_id = userId).Select(Function(u) u.photo).FirstOrDefault()
        End Using

        If Not String.IsNullOrEmpty(filename) Then
            ' Reads the thumbnail from Profile\mini, not the full image kept in Profile.
            Dim absPath = Path.Combine(CURDIRPATH, "Profile", "mini", filename)
            If File.Exists(absPath) Then
                Return ConvertImageFiletoBytes(absPath)
            End If
        End If

        Return Nothing
    End Function

    Public Shared Sub SetUserPhoto(accessToken As String, userKey As String, imageData As Byte())
        If Not IsAdminOrManagerUser(accessToken) Then
            Throw New LSProException("Invalid Authentication")
        End If

        ' A key from another server resolves to user id 0.
        Dim userId As Integer = GetUserID(userKey)

        Dim dir As String = Path.Combine(CURDIRPATH, "Profile")
        Dim miniDir As String = Path.Combine(dir, "mini")

        Dim fileName As String = String.Empty
        ' Both folders are created on demand so the file writes below do not fail on a fresh
        ' install.
        If Not Directory.Exists(dir) Then
            Directory.CreateDirectory(dir)
        End If
        If Not Directory.Exists(miniDir) Then
            Directory.CreateDirectory(miniDir)
        End If

        If imageData IsNot Nothing Then
            ' The file name is "<userId>_<yyyyMMddHHmmss>.jpg", so each upload gets a new name
            ' rather than overwriting an older one.
            fileName = userId & "_" & Now().ToString("yyyyMMddHHmmss") & ".jpg"
            ConvertBytesToImageFile(imageData, Path.Combine(dir, fileName))
            ' ConvertBytesToImageFile swallows errors, so the file's existence is the only signal
            ' that the write worked before a thumbnail is made.
            If File.Exists(Path.Combine(dir, fileName)) Then
                ' GenerateThumbnail disposes the Image it is given, releasing the lock
                ' Image.FromFile holds on the source file.
                GenerateThumbnail(Image.FromFile(Path.Combine(dir, fileName)), Path.Combine(miniDir, fileName), 50, 50)
            End If
        End If

        Using ctx = New OMLSEntities
            Dim user As om_user_master = ctx.om_user_master.Where(Function(u) u.user_id = userId).FirstOrDefault()

            ' With no image data, fileName stays empty and the user's photo reference is cleared.
            user.photo = fileName

            ctx.Entry(user).State = EntityState.Modified
            ctx.SaveChanges()
        End Using
    End Sub

    ''' <summary>
    ''' Reads the whole file into memory using its reported length; any exception returns Nothing.
    ''' </summary>
    Private Shared Function ConvertImageFiletoBytes(ByVal ImageFilePath As String) As Byte()
        Dim _ImageBytes() As Byte = Nothing
        Try
            ' Establish the objects and variables.
            Dim _FileInfo As FileInfo = New FileInfo(ImageFilePath)

            Dim _NumBytes As Integer = _FileInfo.Length

            Dim _FileStream As New FileStream(ImageFilePath, FileMode.Open, FileAccess.Read)

            ' Create a BinaryReader object to read from the FileStream object.
            Dim _BinaryReader As New BinaryReader(_FileStream)

            ' Read the file as a byte array.
            _ImageBytes = _BinaryReader.ReadBytes(_NumBytes)

            _NumBytes = Nothing

            _FileStream.Close()
            _FileStream.Dispose()
            _BinaryReader.Close()

            Return _ImageBytes
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Errors are swallowed, so callers must check the file themselves.
    ''' </summary>
    Private Shared Sub ConvertBytesToImageFile(ByVal ImageData() As Byte, ByVal FilePath As String)
        If ImageData IsNot Nothing Then
            Try
                Using mStream As New FileStream(FilePath, FileMode.OpenOrCreate, FileAccess.Write)
                    Using bw As New BinaryWriter(mStream)
                        bw.Write(ImageData)
                        bw.Flush()
                        mStream.Dispose()
                    End Using
                End Using
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Scales down to fit inside width by height while keeping the aspect ratio; images already
    ''' within the box keep their size.
    ''' </summary>
    Private Shared Sub GenerateThumbnail(Original As Image, destPath As String, width As Int16, height As Int16)
        Dim Thumbnail As Image = Nothing
        Dim ImageWidth As Integer = width
        Dim ImageHeight As Integer = height

        Try
            If Original.Width > ImageWidth Or Original.Height > ImageHeight Then
                Dim ratio1 As Double = Original.Width / ImageWidth
                Dim ratio2 As Double = Original.Height / ImageHeight
                ' The larger ratio decides the scale, e.g. 200x100 into 50x50 gives ratios 4 and
                ' 2, so the result is 50x25.
                Dim ratio_max As Double = Math.Max(ratio1, ratio2)
                Dim iniImageWidth As Integer = Fix(Original.Width / ratio_max)
                Dim iniImageHeight As Integer = Fix(Original.Height / ratio_max)

                ImageWidth = iniImageWidth
                ImageHeight = iniImageHeight
            Else
                ImageWidth = Original.Width
                ImageHeight = Original.Height
            End If

            Using thumb As Image = Original.GetThumbnailImage(ImageWidth, ImageHeight, Nothing, IntPtr.Zero)
                ' The clone outlives the Using block that disposes the original thumbnail.
                Thumbnail = thumb.Clone()
            End Using

            Thumbnail.Save(destPath, System.Drawing.Imaging.ImageFormat.Jpeg)
        Catch
        Finally
            If Thumbnail IsNot Nothing Then Thumbnail.Dispose()
            ' Disposes the caller's source image too, so it must not be used after this call.
            If Original IsNot Nothing Then Original.Dispose()
            Thumbnail = Nothing
        End Try
    End Sub


    Private Shared Sub CreateGroupRestriction(groupID As Integer, filterGroupType As FilterGroupType, restrictionGroupKeys As String())
        Dim restrictionGroupID As Integer
        Dim groupRestriction As om_group_restriction

        ' Existing restrictions are always cleared first, so null keys or a None type leave the
        ' group with no restrictions.
        DeleteGroupRestriction(groupID)

        If restrictionGroupKeys IsNot Nothing And filterGroupType <> FilterGroupType.None Then
            Using db = New OMLSEntities
                For Each key In restrictionGroupKeys
                    If Not String.IsNullOrEmpty(key) Then
                        restrictionGroupID = DecryptGroupKey(key)
                        ' Keys that decrypt to 0, including undecryptable ones, are skipped.
                        If restrictionGroupID > 0 Then
                            groupRestriction = New om_group_restriction With {.group_id = groupID, .restriction_group_id = restrictionGroupID, .temp_id = ""}
                            db.AddToom_group_restriction(groupRestriction)
                        End If
                    End If
                Next
                ' All new rows are inserted in one SaveChanges; if it fails, the deletions above
                ' are already committed.
                db.SaveChanges()
            End Using

        End If
    End Sub

    ''' <summary>
    ''' Runs in its own context and commits immediately, independent of any caller's pending
    ''' changes.
    ''' </summary>
    Private Shared Function DeleteGroupRestriction(ByVal groupID As Integer) As Boolean
        Using db = New OMLSEntities
            Dim groupRestrictions = db.om_group_restriction.Where(Function(r) r.group_id = groupID).ToArray()
            For Each groupRestriction In groupRestrictions
                If groupRestriction IsNot Nothing Then db.om_group_restriction.Remove(groupRestriction)
            Next
            db.SaveChanges()

            Return True
        End Using
    End Function

    Friend Shared Function Md5AddSecret(ByVal originalPassword As String) As String
        Dim MD5 As New MD5CryptoServiceProvider
        Dim b() As Byte = System.Text.Encoding.Default.GetBytes(originalPassword)
        ' BitConverter.ToString gives uppercase hex byte pairs joined by hyphens, 47 characters
        ' for the 16-byte hash; Encoding.Default makes the bytes depend on the system code page.
        Return BitConverter.ToString(MD5.ComputeHash(b))
    End Function

#Region " Message Distribution "
    Public Shared Function SendMessage(accessToken As String, mode As Commands.LS_MODE, message As String) As Boolean
        Try
            Dim user As String = ""
            Dim isFromLS As Boolean = False

            If Not ValidateAccessToken(accessToken, user, isFromLS) Then
                ' Return Nothing in a Boolean function yields False.
                Return Nothing
            End If
            ' Broadcast form: no recipient key and no group key.
            Return SendMessage(accessToken, mode, String.Empty, message, String.Empty, "")
        Catch ex As Exception
            WriteLog("SendMessage: " & ex.Message)
        End Try
        Return False
    End Function

#End Region

#Region " API METHODS "


    Public Shared Function SendMessage(accessToken As String, mode As Commands.LS_MODE, toUserkey As String, message As String) As Boolean
        Try
            Dim user As String = ""
            Dim isFromLS As Boolean = False

            If Not ValidateAccessToken(accessToken, user, isFromLS) Then
                Return Nothing
            End If
            Return SendMessage(accessToken, mode, toUserkey, message, String.Empty, "")
        Catch ex As Exception
            WriteLog("SendMessage: " & ex.Message)
        End Try
        Return False
    End Function


    ''' <summary>
    ''' The token is checked again here even when an overload above already validated it.
    ''' </summary>
    Public Shared Function SendMessage(accessToken As String, mode As Commands.LS_MODE, toUserkey As String, message As String, groupKey As String, Optional subject As String = "") As Boolean
        Dim toUserId As String
        Dim flag As UInt16
        Dim user As String = String.Empty

        Dim finalMessage As String

        Dim isFromLS As Boolean = False

        Try
            If Not ValidateAccessToken(accessToken, user, isFromLS) Then
                Return Nothing
            End If


            finalMessage = String.Empty
            toUserId = String.Empty

            Select Case mode
                Case Commands.LS_MODE.ChangeGroup
                ' These modes need no recipient, so toUserId stays empty.
                Case Commands.LS_MODE.ChangeStatus, Commands.LS_MODE.ChangeName, Commands.LS_MODE.ChangePersonalStatus
                Case Commands.LS_MODE.NoOperation
                Case Else
                    ' Every other mode needs a recipient key that decrypts to a non-empty
                    ' "<serverId>_<userId>" string; otherwise the method returns False.
                    toUserId = DecryptUserKey(toUserkey)
                    If String.IsNullOrEmpty(toUserId) Then Return False
            End Select
            Console.WriteLine("MODE : " & mode.ToString & " Key : " & user & " MESSAGE : " & message)
            ' The sender is prefixed with the server id, e.g. server 7 and user "15" give "7_15".
            user = String.Format("{0}_{1}", LINKSERVERID, user)

            flag = GetFlag(toUserId, mode)

            ' The formatted payload carries the still-encrypted recipient key, while the Message
            ' below carries the decrypted id.
            finalMessage = FormatMessage.LSFormat(user, toUserkey, mode, message, groupKey, subject)

            OLSPROSERVICE.ProcessMessage(New Message(accessToken, flag, toUserId, finalMessage))
            Return True
        Catch ex As Exception
            WriteLog("SendMessage: " & ex.Message)
        End Try
        Return False
    End Function

#End Region

    ''' <summary>
    ''' token = Encrypt("OM^CompanyUniqueID^UserID^HourMinuteSecond^sessionType")
    ''' </summary>
    Private Shared Function GetAccessToken(ByVal userID As Integer) As String
        ' Fields are "OM", server id, user id, a 12-hour "hhmmss" time and session type 1; type 1
        ' is later read as not connected to LS.
        Return MobiFunc.Encrypt("OM^" & LINKSERVERID & "^" & userID & "^" & Now().ToString("hhmmss") & "^1", "TOKEN_KEY_PLACEHOLDER")
    End Function

    Private Shared Function ValidateAccessToken(ByRef accessToken As String, Optional ByRef fromUser As String = "", Optional ByRef connectedToLS As Boolean = False) As Boolean
        Try
            If String.IsNullOrEmpty(accessToken) Then Return False
            ' Spaces are turned back into "+" and "\/" into "/" before decrypting.
            Dim token() As String = MobiFunc.Decrypt(accessToken.Replace(" ", "+").Replace("\/", "/"), "TOKEN_KEY_PLACEHOLDER").Split("^")
            fromUser = token(2)
            If token.Length > 4 Then
                ' Field 4 equal to 1 means not connected to LS, and any other value means
                ' connected; with four fields or fewer the caller's value is left unchanged.
                connectedToLS = IIf(Val(token(4)) = 1, False, True)
            End If

            ' Validity depends only on the user in field 2 existing; the server id and time fields
            ' are not checked here.
            Return CheckUserExists(token(2))
        Catch ex As Exception
            WriteLog("ValidateAccessToken: " & ex.Message)
            Return False
        End Try
    End Function

#Region " ENCRYPT / DECRYPT "
    Private Shared Function EncryptKey(ByVal key As String) As String
        Return MobiFunc.Encrypt(key, "USER_KEY_PLACEHOLDER")
    End Function

    Private Shared Function EncryptUserKey(ByVal key As String) As String
        Return EncryptKey(key)
    End Function

    Private Shared Function EncryptUserKey(ByVal userid As Integer) As String
        ' User keys encrypt "<serverId>_<userId>", the format GetUserID and SendMessage expect
        ' after decryption.
        Return EncryptKey($"{LINKSERVERID}_{userid}")
    End Function

    Private Shared Function EncryptGroupKey(ByVal groupID As Integer) As String
        ' Group keys encrypt the bare id with the same key as user keys.
        Return EncryptKey(groupID.ToString())
    End Function

    Private Shared Function DecryptKey(ByVal userKey As String) As String
        Try
            If String.IsNullOrEmpty(userKey) Then Return String.Empty
            ' Same character repair as ValidateAccessToken; any decrypt error yields an empty
            ' string instead of an exception.
            Return MobiFunc.Decrypt(userKey.Replace(" ", "+").Replace("\/", "/"), "USER_KEY_PLACEHOLDER")
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Private Shared Function DecryptUserKey(ByVal userKey As String) As String
        Return DecryptKey(userKey)
    End Function


    Private Shared Function DecryptGroupKey(ByVal groupKey As String) As Integer
        ' Val turns an empty or non-numeric result into 0, the value callers treat as "no group".
        Return Val(DecryptKey(groupKey))
    End Function
#End Region


    ''' <summary>
    ''' "O" and any unknown code both map to an empty status text.
    ''' </summary>
    Private Shared Function GetStatus(ByVal msg As String) As String
        Select Case msg
            Case "I"
                Return "Idle"
            Case "O"
                Return ""
            Case "M"
                Return "Meeting"
            Case "L"
                Return "Lunch"
            Case "B"
                Return "Busy"
            Case "S"
                Return "Away"
            Case "E"
                Return "Mobile"
            Case Else
                Return ""
        End Select
    End Function

    Public Shared Function GetUserStatusHistory(accessToken As String, userKey As String) As UserStatus()
        ' Requires an administrator or manager; ValidateAccessToken below then rejects a token
        ' whose user no longer exists.
        If Not IsAdminOrManagerUser(accessToken) Then
            Throw New LSProException("Invalid Authentication")
        End If

        Dim userId As Integer
        Dim user As String = ""
        Dim isFromLS As Boolean = False

        If Not ValidateAccessToken(accessToken, user, isFromLS) Then
            Return Nothing
        End If

        userId = GetUserID(userKey)

        Using ctx = New OMLSEntities
            ' Returns the user's status changes newest first; an unresolvable key gives id 0 and
            ' usually an empty array.
            Return ctx.om_user_status.Where(Function(s) s.user_id = userId).Select(Function(s) New UserStatus() With {.Status = s.status, .StatusDate = s.status_date}).OrderByDescending(Function(s) s.StatusDate).ToArray
        End Using
    End Function
End Class
