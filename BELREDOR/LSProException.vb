' Defines an exception whose message can come from a free text, an error code or a user-creation
' status. The two enum constructors look up fixed English messages in private Select Case tables
' and fall back to an empty string when a value has no case.
Imports System

Class LSProException
    Inherits Exception

    Public Sub New(ByVal exceptionMessage As String)
        MyBase.New(exceptionMessage)
    End Sub

    Public Sub New(ByVal code As ErrorCode)
        ' An ErrorCode with no case in GetErrorCodeMessage gives an exception with an empty
        ' message.
        MyBase.New(GetErrorCodeMessage(code))
    End Sub

    ''' <summary>
    ''' Success and any value without a case in GetUserStatusMessage give an empty message.
    ''' </summary>
    Public Sub New(ByVal userStatus As CreateUserStatus)
        MyBase.New(GetUserStatusMessage(userStatus))
    End Sub

    Private Shared Function GetErrorCodeMessage(ByVal code As ErrorCode) As String
        Dim errorMsg As String = String.Empty

        Select Case code
            Case ErrorCode.InvalidAuthentication
                errorMsg = "Invalid Authentication"
        End Select

        Return errorMsg
    End Function

    ''' <summary>
    ''' Only InvalidAuthentication has message text in GetErrorCodeMessage.
    ''' </summary>
    Public Enum ErrorCode
        ''' <summary>
        ''' The supplied credentials or access token is invalid.
        ''' </summary>
        InvalidAuthentication = 0
    End Enum

    Private Shared Function GetUserStatusMessage(ByVal userStatus As CreateUserStatus) As String
        Dim errorMsg As String = String.Empty

        ' DuplicateUserName stores its text and falls through to the final Return, while the other
        ' two cases return at once. Both routes give the same result.
        Select Case userStatus
            Case CreateUserStatus.DuplicateUserName
                errorMsg = "Username already exists. Please enter a different user name."
            Case CreateUserStatus.InvalidEmail
                Return "The e-mail address provided is invalid. Please check the value and try again."
            Case CreateUserStatus.InvalidGroupName
                Return "Invalid Group Name."
        End Select

        Return errorMsg
    End Function

    Public Enum CreateUserStatus
        Success = 0
        DuplicateUserName = 1
        InvalidEmail = 2
        InvalidGroupName = 3
    End Enum
End Class
