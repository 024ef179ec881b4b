Imports System.Linq
Imports System.Linq.Expressions
Imports Microsoft.VisualBasic
Imports System
Imports System.Reflection

''' <summary>
''' Sorting Expressions
''' </summary>
Friend NotInheritable Class QueryableExtension
    ''' <summary>
    ''' A private constructor keeps the class from being instantiated; only its shared member is
    ''' used.
    ''' </summary>
    Private Sub New()
    End Sub
    ''' <summary>
    ''' Order By
    ''' </summary>
    ''' <param name="source">Source</param>
    ''' <param name="propertyName">Property Name</param>
    ''' <param name="asc">Ascending</param>
    Public Shared Function OrderBy(Of T)(ByVal source As IQueryable(Of T), ByVal propertyName As String, ByVal asc As Boolean) As IQueryable(Of T)
        Dim sourceType = GetType(T)
        Dim methodName As String = If(asc, "OrderBy", "OrderByDescending")
        ' GetProperty finds public properties by exact, case-sensitive name; an unknown name
        ' returns Nothing, and MakeMemberAccess then throws.
        Dim propInfo = sourceType.GetProperty(propertyName)

        Dim parameter = Expression.Parameter(sourceType, "p")
        Dim propertyAccess = Expression.MakeMemberAccess(parameter, propInfo)
        Dim orderByExpression = Expression.Lambda(propertyAccess, parameter)
        ' Builds source.OrderBy(p => p.Prop), or OrderByDescending, on Queryable, with type
        ' arguments T and the property type. Quote passes the lambda as an expression tree so the
        ' provider can translate it; for example, ("Name", False) sorts by Name, descending.
        Dim resultExpression = Expression.[Call](GetType(Queryable), methodName, New Type() {sourceType, propInfo.PropertyType}, source.Expression, Expression.Quote(orderByExpression))

        ' Only composes the query; nothing runs until the result is enumerated.
        Return source.Provider.CreateQuery(Of T)(resultExpression)
    End Function

End Class
