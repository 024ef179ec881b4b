Namespace OMLSDB.DTO
    ''' <summary>
    ''' A group. FilterType is "GG" (its users see only the groups listed in RestrictionGroups),
    ''' "DG" (they see all but those) or "" (no restriction).
    ''' </summary>
    Public Class Group
        Public Property GroupID() As Integer
        Public Property GroupName() As String
        Public Property FilterType() As String
        Public Property HideOffline() As Boolean?
        Public Property RestrictionGroups() As List(Of GroupRestriction)
    End Class
End Namespace
