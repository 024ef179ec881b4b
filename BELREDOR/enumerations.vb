''' <summary>
''' Enumerations with explicit integer values, so stored numbers stay fixed even if members are
''' reordered.
''' </summary>
Public Enum FilterGroupType
    GrandGroup = 0
    DeniedGroup = 1
    None = 2
End Enum

Public Enum LoginStatus
    Success = 0
    InvalidLogin = 1
End Enum

Public Enum Gender
    Male = 0
    Female = 1
End Enum

Public Enum ProviderEnum
    SqlServer = 1
    SqlCE = 2
End Enum
