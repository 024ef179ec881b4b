Imports System.Runtime.Serialization

''' <summary>
''' Result of a login: an empty one is a failed login.
''' </summary>
<DataContract()>
Public Class OMLogin
    ''' <summary>
    ''' Defaults to InvalidLogin, so an OMLogin whose status is never set reads as a failed login.
    ''' </summary>
    <DataMember()> Public Property Status As LoginStatus = LoginStatus.InvalidLogin
    <DataMember()> Public Property AccessToken As String
    <DataMember()> Public Property DisplayName As String
    <DataMember()> Public Property UserKey As String
    <DataMember()> Public Property GroupName As String
    <DataMember()> Public Property Gender As Gender

    ''' <summary>
    ''' Leaves every other member at Nothing (Gender at its zero value): the empty result that
    ''' stands for a failed login.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(ByVal status As LoginStatus, ByVal accessToken As String, ByVal displayName As String, ByVal userKey As String, ByVal groupName As String, ByVal gender As Gender)
        ' Me. is needed because VB names ignore case, so a bare status would mean the parameter
        ' and assign it to itself.
        Me.Status = status
        Me.AccessToken = accessToken
        Me.DisplayName = displayName
        Me.UserKey = userKey
        Me.GroupName = groupName
        Me.Gender = gender
    End Sub
End Class
