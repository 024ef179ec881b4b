''' <summary>
''' Holds a plugin's name, version and path as read/write properties with no validation. Version is
''' a Decimal, so 1.10 equals 1.1 and is less than 1.9.
''' </summary>
Public Class UpdatePluginFolder
    Private _PluginName As String
    Private _Version As Decimal
    Private _PluginPath As String


    Public Property PluginName() As String
        Get
            Return _PluginName
        End Get
        Set(ByVal value As String)
            _PluginName = value
        End Set
    End Property
    Public Property Version() As Decimal
        Get
            Return _Version
        End Get
        Set(ByVal value As Decimal)
            _Version = value
        End Set
    End Property
    Public Property PluginPath() As String
        Get
            Return _PluginPath
        End Get
        Set(ByVal value As String)
            _PluginPath = value
        End Set
    End Property
End Class
