' Describes a group for DataContract serialization, where only the key, name, filter type and
' restriction keys are data members and the ID, temporary filter and restriction records stay
' internal.
Imports System.Collections.Generic
Imports System.Runtime.Serialization
<DataContract()> _
Public Class Group
    Friend Property GroupID() As Integer
    Friend Property TempFilterType() As String
    Friend Property RestrictionGroups() As IEnumerable(Of om_group_restriction)
    <DataMember()> Public Property GroupKey() As String
    <DataMember()> Public Property GroupName() As String
    <DataMember()> Public Property FilterGroupType() As FilterGroupType
    <DataMember()> Public Property RestrictionGroupKeys() As String()
End Class
