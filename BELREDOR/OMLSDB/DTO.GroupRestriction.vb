Namespace OMLSDB.DTO
    ''' <summary>
    ''' One group listed in a group's restriction; DisplayName is the listed group's name.
    ''' </summary>
    Public Class GroupRestriction
        Public Property GroupID() As Integer
        Public Property RestrictionGroupID() As Integer
        Public Property DisplayName() As String
    End Class
End Namespace
