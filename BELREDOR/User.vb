' Holds a user's account, contact, profile and presence details. Only the members marked
' DataMember go into the data contract: key, names, group, gender, manager flag, email, phone,
' statuses, creation date and cluster server ID. The Friend properties, such as the access token,
' encryption settings and photo, stay out of it.
Imports System.Runtime.Serialization
<DataContract()>
Public Class User

    Friend Property EncryptType() As String

    Friend Property CustomEncryptkey() As String

   
    Friend Property LocalTimeZone() As String
    Friend Property TimeZoneValue() As Double
    Friend Property BusinessPhone() As String
    Friend Property Fax() As String
    Friend Property Notes() As String
    ''' <summary>
    ''' Defaults to the moment the object is constructed, not to an actual login time.
    ''' </summary>
    Friend Property LastLoggedIN() As DateTime = Now
    Friend Property ML() As String
    Friend Property UserID() As Integer
    Friend Property GroupId() As Integer
    Friend Property CompanyMode() As String
    Friend Property TempFilterType() As String
    Friend Property FilterType() As FilterGroupType
    Friend Property IsOnline() As Boolean
    Friend Property Photo() As String
    Friend Property AccessToken() As String
    Friend Property GenderName() As String
    Friend Property RoleName() As String
    <DataMember()> Public Property UserKey() As String
    <DataMember()> Public Property DisplayName() As String
    <DataMember()> Public Property UserName() As String
    ' Not a data member, so a serialized user carries no password.
    Public Property Password() As String
    <DataMember()> Public Property GroupName() As String
    <DataMember()> Public Property Gender() As Gender
    <DataMember()> Public Property IsManager() As Boolean
    <DataMember()> Public Property Email() As String
    <DataMember()> Public Property UserStatus() As String
    <DataMember()> Public Property PersonalStatus() As String
    <DataMember()> Public Property Phone() As String

    <DataMember()> Public Property CreatedDate() As Date

    Private _clusterLinkserverID As Integer
    ''' <summary>
    ''' The getter is public but the setter is Friend, so code outside the assembly can read this
    ''' value but cannot assign it.
    ''' </summary>
    <DataMember()> Public Property ClusterLinkserverID() As Integer
        Get
            Return _clusterLinkserverID
        End Get
        Friend Set(value As Integer)
            _clusterLinkserverID = value
        End Set
    End Property
End Class
