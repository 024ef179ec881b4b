''' <summary>
''' Holds one record with an integer id, a name, and three flags: hide offline, female and group.
''' Each flag is a plain property over a private field, and the constructor sets every value to
''' zero, an empty string or False.
''' </summary>
Public Class HideOfflineUsers
#Region "Properties"
    Private _ID As Int32
    Public Property ID() As Int32
        Get
            Return _ID
        End Get
        Set(ByVal value As Int32)
            _ID = value
        End Set
    End Property

    Private _Name As String
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Private _HideOffline As Boolean
    ''' <summary>
    ''' The flag is only stored here, and nothing in this class acts on it.
    ''' </summary>
    Public Property HideOffline() As Boolean
        Get
            Return _HideOffline
        End Get
        Set(ByVal value As Boolean)
            _HideOffline = value
        End Set
    End Property

    Private _IsFemale As Boolean
    Public Property IsFemale() As Boolean
        Get
            Return _IsFemale
        End Get
        Set(ByVal value As Boolean)
            _IsFemale = value
        End Set
    End Property

    Private _IsGroup As Boolean
    Public Property IsGroup() As Boolean
        Get
            Return _IsGroup
        End Get
        Set(ByVal value As Boolean)
            _IsGroup = value
        End Set
    End Property
#End Region

#Region "Constructor"
    ''' <summary>
    ''' A new record starts with ID 0 and an empty Name rather than Nothing, so callers can read
    ''' Name before it is assigned.
    ''' </summary>
    Public Sub New()
        ID = 0
        Name = String.Empty
        HideOffline = False
        IsFemale = False
        IsGroup = False
    End Sub
#End Region
End Class
