' Stand-in for the registration key validators, whose keys this project does not have:
' every key is refused and no licence gives any users. The 30-day trial is not touched.

''' <summary>Validates VeldaLor registration keys: always refuses.</summary>
Public Class KeyValidation
    Public Function IsRegistrationValid(ByVal companyName As String, ByVal registrationKey As String) As Boolean
        Return False
    End Function

    ''' <summary>The number of users a key allows: none.</summary>
    Public Function GetLicense(ByVal registrationKey As String) As Long
        Return 0
    End Function
End Class

''' <summary>Validates VeldaLor Server registration keys: always refuses.</summary>
Public Class LSProKeyValidation
    Public Function IsRegistrationValid(ByVal companyName As String, ByVal registrationKey As String) As Boolean
        Return False
    End Function
End Class
