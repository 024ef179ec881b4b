' STAND-IN: not part of the product. Replaces PrincipalSearcher and PrincipalSearchResult(Of T) of
' Microsoft's System.DirectoryServices.AccountManagement (absent from Mono): FindAll searches the
' query filter's domain (subtree under its naming context) with a DirectorySearcher and returns one
' principal per entry, each holding a DirectoryEntry (read anonymously: see PrincipalContext).
' No Namespace statement: the project's RootNamespace is the namespace.

Public Class PrincipalSearcher
    Implements IDisposable

    Private _queryFilter As Principal

    Public Sub New()
    End Sub

    Public Sub New(queryFilter As Principal)
        If queryFilter Is Nothing Then Throw New ArgumentException("A query filter is required.", NameOf(queryFilter))
        _queryFilter = queryFilter
    End Sub

    Public Property QueryFilter As Principal
        Get
            Return _queryFilter
        End Get
        Set(value As Principal)
            _queryFilter = value
        End Set
    End Property

    Public Function FindAll() As PrincipalSearchResult(Of Principal)
        If _queryFilter Is Nothing Then
            Throw New InvalidOperationException("A query filter must be set before FindAll is called.")
        End If
        Dim context = _queryFilter.Context
        Dim found As New List(Of Principal)
        Using root = context.NewEntry(context.Container)
            Using searcher As New DirectorySearcher(root, _queryFilter.LdapFilter, {"cn"}, SearchScope.Subtree)
                PrincipalContext.Run(
                    Sub()
                        For Each result As SearchResult In searcher.FindAll()
                            found.Add(_queryFilter.FromEntry(context.NewEntry(PrincipalContext.DnFromPath(result.Path))))
                        Next
                    End Sub)
            End Using
        End Using
        Return New PrincipalSearchResult(Of Principal)(found)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class

Public Class PrincipalSearchResult(Of T)
    Implements IEnumerable(Of T), IDisposable

    Private ReadOnly _items As List(Of T)

    Friend Sub New(items As List(Of T))
        _items = items
    End Sub

    Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
        Return _items.GetEnumerator()
    End Function

    Private Function GetEnumeratorUntyped() As IEnumerator Implements IEnumerable.GetEnumerator
        Return _items.GetEnumerator()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each item In _items
            TryCast(item, IDisposable)?.Dispose()
        Next
    End Sub
End Class
