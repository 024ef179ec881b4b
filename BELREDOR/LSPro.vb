Imports LinkServerPro.Common.Common

Imports LinkServerPro.Common
Imports OM.Commands
Imports LinkServerPro

Partial Public Class LSPro

    ''' <summary>
    ''' The library's options file (in the program folder) is loaded before any job reads an option,
    ''' unless the caller loaded its own.
    ''' </summary>
    Shared Sub New()
        If ConfigOpt.ConfigFileName Is Nothing Then ConfigOpt.Initialize(IO.Path.Combine(CURDIRPATH, ConfigOpt.DefaultFileName))
    End Sub

    ''' <summary>
    ''' Inserts one row into om_user_master from a User and returns that same object with Password
    ''' replaced by its hash and UserKey set; called by the public overload with False and by
    ''' ValidateActiveDirectory with True for directory users created on first login.
    ''' </summary>
    Private Shared Function CreateUser(ByVal user As User, ByVal isActiveDirectoryUser As Boolean) As User
        Using omlsContext As New OMLSEntities
            ' Login names must be unique. A matching row blocks creation whether it is active or
            ' not.
            Dim findUser = (From u In omlsContext.om_user_master Where u.login_name = user.UserName).FirstOrDefault()
            If Not IsNothing(findUser) Then
                Throw New LSProException(LSProException.CreateUserStatus.DuplicateUserName)
            End If

            ' Email is optional: an empty or missing value is stored as given, and only a
            ' non-empty one must pass the format check.
            If Not String.IsNullOrEmpty(user.Email) Then
                If Not RegularExpressionHelper.IsEmail(user.Email) Then
                    Throw New LSProException(LSProException.CreateUserStatus.InvalidEmail)
                End If

            End If

            ' The group is resolved from GroupName alone, so any GroupId already set on the
            ' incoming User is not used here.
            Dim groupId As Integer = GetGroupID(user.GroupName)

            ' A user without a group name (a directory user with no department) goes to the
            ' default group "Others", or to no group where there is none.
            If groupId <= 0 AndAlso Not String.IsNullOrEmpty(user.GroupName) Then
                Throw New LSProException(LSProException.CreateUserStatus.InvalidGroupName)
            End If

            ' The caller's User object is changed in place, so after this call its Password holds
            ' the hash and not the plain text.
            user.Password = Md5AddSecret(user.Password)
            If groupId <= 0 Then
                ' FirstOrDefault on an integer projection gives 0 when no group is named "Others",
                ' so the user is saved with group 0.
                groupId = (From g In omlsContext.om_group_master Where g.name = "Others" Select g.group_id).FirstOrDefault()
            End If

            ' Only Male and Female map to a code. Any other Gender value leaves the column as an
            ' empty string.
            Dim genderCode As String = String.Empty
            Select Case user.Gender
                Case Gender.Male
                    genderCode = "M"
                Case Gender.Female
                    genderCode = "F"
            End Select

            Dim userRole As String = String.Empty
            ' Only "M" or "U" is written here, so this path never creates an administrator.
            If user.IsManager Then
                userRole = "M"
            Else
                userRole = "U"
            End If

            ' The new row starts active. Created date is the server's local time, not a value
            ' taken from the User.
            Dim newUser As New om_user_master With {
                .display_name = user.DisplayName,
                .created_date = Now,
                .group_id = groupId,
                .login_name = user.UserName,
                .password = user.Password,
                .gender = genderCode,
                .role = userRole,
                .local_time_zone = user.LocalTimeZone,
                .time_zone_value = user.TimeZoneValue,
                .business_phone = user.BusinessPhone,
                .mobile_phone = user.Phone,
                .fax = user.Fax,
                .notes = user.Notes,
                .active = True,
                .last_logged_in = user.LastLoggedIN,
                .ml = user.ML,
                .email = user.Email,
                .photo = user.Photo,
                .is_online = user.IsOnline,
                .is_activedirectoryuser = isActiveDirectoryUser
                }

            omlsContext.AddToom_user_master(newUser)
            ' The insert is saved before the key is built because user_id is the
            ' database-generated key, which the context fills in on save.
            omlsContext.SaveChanges()
            user.UserKey = EncryptUserKey(newUser.user_id)
            ' The service is told about the new user only after the row is stored, with the new
            ' id.
            OLSPROSERVICE.ChangeUser(LinkServerPro.UserState.NewUser, newUser.user_id)
        End Using
        Return user
    End Function

    Public Shared Function CreateUser(ByVal accessToken As String, ByVal username As String, ByVal password As String, ByVal email As String, ByVal isManager As Boolean, ByVal groupName As String,
                                      ByVal displayName As String, ByVal gender As Gender, ByVal phone As String) As User

        ' The access token is checked before anything else, so an unauthorised caller causes no
        ' database work or validation errors.
        If Not IsAdminOrManagerUser(accessToken) Then
            Throw New LSProException(LSProException.ErrorCode.InvalidAuthentication)
        End If

        ' Fields not passed here (time zone, notes, photo and so on) stay at their defaults and
        ' are stored as such.
        Dim user As New User With {.UserName = username, .Password = password, .Email = email, .DisplayName = displayName, .GroupName = groupName, .Gender = gender, .Phone = phone, .IsManager = isManager}
        Return CreateUser(user, False)
    End Function

    ''' <summary>
    ''' Return result after validating
    ''' </summary>
    Public Shared Function ValidateUser(ByVal userName As String, ByVal password As String) As OMLogin
        Dim omLogin As New OMLogin
        Try
            ' Credential checking comes first and may itself create a directory user, so the
            ' lookup below can find a user who had no row before this call.
            If Not CheckValidation(userName, password) Then
                ' On any failure the caller gets a default OMLogin rather than an exception.
                ' Errors inside the Try are logged and end the same way.
                Return omLogin
            End If
            Using omlsContext As New OMLSEntities
                ' The projection copies the raw gender and role codes into GenderName and
                ' RoleName; AssignGenderAndRole turns them into typed values before the login
                ' result is built.
                Dim loginUser = (From u In omlsContext.om_user_master Select New User With {
                    .UserID = u.user_id,
                    .DisplayName = u.display_name,
                    .GroupId = u.group_id,
                    .GenderName = u.gender,
                    .UserName = u.login_name,
                    .Password = u.password,
                    .RoleName = u.role,
                    .CreatedDate = u.created_date}
                      ) _
                    .Where(Function(u) u.UserName = userName).FirstOrDefault()

                If loginUser Is Nothing Then
                    Return omLogin
                End If

                Call AssignGenderAndRole(loginUser)
                Dim accessToken As String = GetAccessToken(loginUser.UserID)
                Dim userKey As String = EncryptUserKey(loginUser.UserID)

                ' Users saved with group 0 (no "Others" group existed) keep an empty group name.
                If loginUser.GroupId > 0 Then
                    loginUser.GroupName = GetGroupName(loginUser.GroupId)
                End If

                omLogin = New OMLogin(LoginStatus.Success, accessToken, loginUser.DisplayName, userKey, loginUser.GroupName, loginUser.Gender)
            End Using

        Catch ex As Exception
            Call WriteLog("ValidateLogin: " & ex.Message)
        End Try
        Return omLogin
    End Function

    ''' <summary>
    ''' Unlike ValidateUser, this builds the login result from the service's reply to a login
    ''' packet; the local lookup is used only for the encrypted user key.
    ''' </summary>
    Public Shared Function Login(ByVal userName As String, ByVal password As String) As OMLogin
        Dim omLogin As OMLogin = New OMLogin()
        Dim dataPacket As New Commands.DataPacket()
        Dim replyPacket As String = String.Empty
        Dim linkPassword As String = password
        Dim dataAllUser As String = String.Empty
        Try
            If CheckValidation(userName, password) Then
                Dim User = FindUser(userName)
                If User IsNot Nothing Then
                    dataPacket.Data1 = "LinkServer"
                    dataPacket.Data2 = ""
                    dataPacket.Data3 = userName
                    dataPacket.Data4 = userName
                    dataPacket.Data5 = ""
                    dataPacket.Data6 = ""
                    dataPacket.Data7 = ""
                    ' Hour and minute are joined without zero padding, so 9:05 becomes "9:5".
                    dataPacket.Data8 = Hour(Now) & ":" & Minute(Now)
                    dataPacket.Data9 = "7"
                    dataPacket.Data10 = ""
                    dataPacket.Data11 = ""
                    dataPacket.Data12 = ""
                    dataPacket.Data13 = userName
                    dataPacket.Data14 = linkPassword

                    Dim strText = Func.ReplaceData((Func.SerializePacket(dataPacket, 14)))

                    ' The packet text is serialized and passed through ReplaceData before being
                    ' wrapped in a Message for the service.
                    replyPacket = OLSPROSERVICE.Process(New Message("", 61, "", strText))

                    ' A reply of "0" leaves the default (unsuccessful) OMLogin. Any other reply is
                    ' parsed as a data packet.
                    If replyPacket <> "0" Then
                        Dim dpPacket As Commands.DataPacket = Func.DeserializePacketWithoutCmd(replyPacket)
                        Dim userKey As String = EncryptUserKey(User.UserID)
                        ' The token, display name and group name come from reply fields 1, 4 and
                        ' 5. Gender is Male only when field 6 is "M"; every other value, empty
                        ' included, gives Female.
                        omLogin = New OMLogin(LoginStatus.Success, dpPacket.Data1, dpPacket.Data4, userKey, dpPacket.Data5,
                                              CType(IIf(dpPacket.Data6 = "M", Gender.Male, Gender.Female), Gender))
                    End If
                End If

            End If

        Catch ex As Exception
            Call WriteLog("ValidateLogin", ex)
        End Try

        Return omLogin
    End Function

    ''' <summary>
    ''' A True result means either the stored hash matches or a directory bind with these
    ''' credentials succeeded. The directory path can also create the local user.
    ''' </summary>
    Private Shared Function CheckValidation(ByVal userName As String, ByVal password As String) As Boolean
        Dim isValid = False
        Try

            ' The stored password is the Md5AddSecret hash, so the supplied password is hashed the
            ' same way and compared as text.
            Dim passwordSecret As String = Md5AddSecret(password)

            Using omlsContext As New OMLSEntities

                ' Inactive accounts are not matched, so they take the "new user" branch. Creating
                ' them then fails on the duplicate login name, and the directory check returns
                ' False.
                Dim omUser = (From u In omlsContext.om_user_master
                              Where u.login_name = userName And u.active = True).FirstOrDefault()

                If Not IsNothing(omUser) Then
                    If passwordSecret = omUser.password Then
                        isValid = True
                    Else
                        '' Might be password changed at AD side
                        isValid = ValidateActiveDirectory(userName, password, False)
                    End If
                Else
                    '' Might be new user, they're not synced yet
                    isValid = ValidateActiveDirectory(userName, password, True)
                End If

                Return isValid
            End Using

        Catch ex As Exception
            ' Any exception, including a database failure, counts as invalid credentials.
            Call WriteLog("ValidateLogin", ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Binds to each host listed in LDAPHOSTNAME until one accepts the credentials, then searches
    ''' that host for the account by sAMAccountName. When isNewUser is set, a local user is created
    ''' from the directory attributes.
    ''' </summary>
    Private Shared Function ValidateActiveDirectory(ByVal userName As String, ByVal password As String, ByVal isNewUser As Boolean) As Boolean
        Try
            '' Get LDAP host names from ConfigOpt table

            Dim LDAPHostnames As String = ConfigOpt.GetOption("LDAPHOSTNAME", "")
            ' An empty password would make the bind anonymous, which a directory may allow.
            If String.IsNullOrEmpty(LDAPHostnames) OrElse String.IsNullOrEmpty(password) Then
                Return False
            End If

            ' Hosts are separated by ";" and trimmed, so "a.b; c.d" gives two hosts tried in
            ' order.
            Dim LDAPHostnamesArr As String() = Split(LDAPHostnames, ";")
            For Each LDAPHostname As String In LDAPHostnamesArr
                LDAPHostname = LDAPHostname.Trim

                Dim path As String = String.Empty
                Dim domain As String() = Split(LDAPHostname, ".")
                Dim dn As String = String.Empty
                Dim ii As Short = 0
                Dim lde As System.DirectoryServices.DirectoryEntry = Nothing
                Dim schema As String = String.Empty
                Dim userNameSearch As String = userName
                Dim canIgnoreRetry As Boolean = False
                Dim canReturnFalse As Boolean = False
                Dim newUser As User = Nothing

                ' The first pass uses the LDAP scheme and the second the GC scheme; the GC pass
                ' runs only if no bind succeeded and none was refused on the LDAP pass.
                For jj As Short = 1 To 2
                    If jj = 1 Then
                        schema = "LDAP"
                    Else
                        schema = "GC"
                    End If
                    ' For a host "a.b.c", i runs from -2 to 2. For -2, -1 and 0 the dn is
                    ' "DC=a,DC=b,DC=c". For 1 it is "DC=b,DC=c", and for 2 it is "DC=c", dropping
                    ' leading labels each time.
                    For i As Short = -2 To CType(domain.Length - 1, Short)
                        ii = 0
                        dn = String.Empty
                        For Each a As String In domain

                            If ii >= i Then
                                If domain(domain.Length - 1).Equals(a) Then
                                    dn &= "DC=" & a
                                Else
                                    dn &= "DC=" & a & ","
                                End If
                            End If
                            ii += 1
                        Next a

                        ' Each dn gets three bind attempts: the base path, the cn=Users container,
                        ' and the base path with a distinguished-name form of the user instead of
                        ' the plain name.
                        For j As Integer = 1 To 3
                            userNameSearch = userName
                            If i = -2 Then
                                If j = 1 Then
                                    path = $"{schema}://{LDAPHostname}"
                                ElseIf j = 2 Then
                                    path = $"{schema}://{LDAPHostname}/cn=Users"
                                ElseIf j = 3 Then
                                    path = $"{schema}://{LDAPHostname}"
                                    userNameSearch = $"CN={userName},CN=Users,DC=local"
                                End If
                            ElseIf i = -1 Then
                                If j = 1 Then
                                    path = $"{schema}://{dn}"
                                ElseIf j = 2 Then
                                    path = $"{schema}://cn=Users,{dn}"
                                ElseIf j = 3 Then
                                    path = $"{schema}://{dn}"
                                    userNameSearch = $"CN={userName},CN=Users,DC=local"
                                End If
                            Else
                                If j = 1 Then
                                    path = $"{schema}://{LDAPHostname}/{dn}"
                                ElseIf j = 2 Then
                                    path = $"{schema}://{LDAPHostname}/cn=Users,{dn}"
                                ElseIf j = 3 Then
                                    path = $"{schema}://{LDAPHostname}"
                                    userNameSearch = $"CN={userName},CN=Users,DC=local,{dn}"
                                End If

                            End If
                            ' Creating the entry does not contact the server. The bind happens at
                            ' RefreshCache, so a failed credential check shows up as the exception
                            ' caught below.
                            lde = New System.DirectoryServices.DirectoryEntry(path, userNameSearch, password,
                                                                                System.DirectoryServices.AuthenticationTypes.Secure)
                            Try
                                lde.RefreshCache()
                                ' A successful bind leaves lde bound to this path and credentials,
                                ' and the search below runs through it.
                                canIgnoreRetry = True
                                Exit For
                            Catch e As System.Exception
                                Console.WriteLine($"*** Error in ValidateAD: {path} - {e.Message}")
                                ' A logon failure stops all attempts on this host, but the outer
                                ' loop still moves on to the next host. Other errors, such as an
                                ' unreachable path, go on to the next path.
                                If InStr(e.Message, "Logon failure:") > 0 Then
                                    canReturnFalse = True
                                    Exit For
                                End If
                            End Try
                        Next

                        If canIgnoreRetry OrElse canReturnFalse Then
                            Exit For
                        End If
                    Next
                    If canIgnoreRetry OrElse canReturnFalse Then
                        Exit For
                    End If
                Next

                If canIgnoreRetry Then
                    Dim search As New System.DirectoryServices.DirectorySearcher(lde)

                    ' Backslash is escaped first so the backslashes added by the later
                    ' replacements are not escaped again; the rest escape the characters with
                    ' special meaning in an LDAP filter.
                    Dim filterUserName As String = If(userName, String.Empty).Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(vbNullChar, "\00")
                    search.Filter = "(SAMAccountName=" & filterUserName & ")"
                    search.PropertiesToLoad.Add("samaccountname")
                    search.PropertiesToLoad.Add("displayname")
                    search.PropertiesToLoad.Add("department")
                    search.PropertiesToLoad.Add("mail")
                    search.PropertiesToLoad.Add("mobile")
                    search.PropertiesToLoad.Add("telephonenumber")
                    search.PropertiesToLoad.Add("gender")
                    search.PropertiesToLoad.Add("description")

                    Dim result As System.DirectoryServices.SearchResult = search.FindOne()

                    If result Is Nothing Then
                        ' A bind that succeeds but finds no account ends the whole check with
                        ' False; remaining hosts are not tried.
                        Return False
                    Else
                        If isNewUser Then
                            newUser = New User()
                            Dim userGender As Gender = Gender.Male
                            ' A missing gender attribute, or a value other than M, MALE, F or
                            ' FEMALE in any case, leaves the default Male.
                            If Not result.GetDirectoryEntry().Properties("gender").Value Is Nothing Then
                                Select Case result.GetDirectoryEntry().Properties("gender").Value.ToString().ToUpper()
                                    Case "M", "MALE"
                                        userGender = Gender.Male
                                    Case "F", "FEMALE"
                                        userGender = Gender.Female
                                End Select
                            End If

                            newUser.UserName = userName
                            newUser.DisplayName = CType(result.GetDirectoryEntry().Properties("displayname").Value, String)
                            newUser.Email = CType(result.GetDirectoryEntry().Properties("mail").Value, String)
                            newUser.Gender = userGender
                            newUser.IsManager = False
                            newUser.Phone = CType(result.GetDirectoryEntry().Properties("telephonenumber").Value, String)
                            ' The mobile number is used only when the telephone number is missing
                            ' or empty.
                            If String.IsNullOrEmpty(newUser.Phone) Then
                                newUser.Phone = CType(result.GetDirectoryEntry().Properties("mobile").Value, String)
                            End If
                            newUser.Notes = CType(result.GetDirectoryEntry().Properties("description").Value, String)
                            newUser.GroupName = CType(result.GetDirectoryEntry().Properties("department").Value, String)

                            ' The directory password is not stored. A random one is hashed by
                            ' CreateUser, so this user can sign in only through the directory
                            ' fallback.
                            newUser.Password = RandomPassword()

                            If Not String.IsNullOrEmpty(newUser.UserName) Then
                                If String.IsNullOrEmpty(newUser.DisplayName) Then
                                    newUser.DisplayName = newUser.UserName
                                End If
                            End If

                            ' A department with no matching local group gets a new group with no
                            ' filter, created before CreateUser runs. CreateUser looks the group
                            ' up again by name, so it must exist by then.
                            If Not String.IsNullOrEmpty(newUser.GroupName) Then
                                Dim groupId As Integer = GetGroupID(newUser.GroupName)
                                Dim adGroup As Group = Nothing
                                If groupId > 0 Then
                                    adGroup = GetGroup(groupId)
                                End If
                                If adGroup IsNot Nothing Then
                                    newUser.GroupId = adGroup.GroupID
                                Else
                                    adGroup = New Group()
                                    adGroup.GroupID = 0
                                    adGroup.GroupName = newUser.GroupName
                                    adGroup.FilterGroupType = FilterGroupType.None

                                    newUser.GroupId = CreateGroup(adGroup)
                                End If
                            End If

                            ' If creation throws (for example a duplicate login name), the catch
                            ' below makes the whole check return False.
                            CreateUser(newUser, True)

                            Return True
                        Else
                            ' For a known user, a successful bind is enough. The stored hash is
                            ' left unchanged, so later logins with the directory password come
                            ' through here again.
                            Return True
                        End If

                    End If
                End If
            Next

            Return False

        Catch ex As Exception
            Call WriteLog("ValidateActiveDirectory", ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds a password from lowercase letters and digits; the value returned is the one from the
    ''' last of the PasswordLen calls to Generate.
    ''' </summary>
    Private Shared Function RandomPassword() As String
        Dim pwd As String = String.Empty
        Dim PasswordLen As Integer = 20
        Dim KeyGen As New RandomKeyGenerator()
        KeyGen.KeyLetters = "abcdefghijklmnopqrstuvwxyz"
        KeyGen.KeyNumbers = "0123456789"
        KeyGen.KeyChars = PasswordLen
        For i As Integer = 1 To PasswordLen
            pwd = KeyGen.Generate()
        Next

        Return pwd
    End Function

End Class
