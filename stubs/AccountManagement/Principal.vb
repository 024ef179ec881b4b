' STAND-IN: not part of the product. Replaces Principal and UserPrincipal of Microsoft's
' System.DirectoryServices.AccountManagement (absent from Mono) with the members frmUserImportExport
' uses: New UserPrincipal(context) as a query filter, GetUnderlyingObject (the DirectoryEntry), Dispose.
' No Namespace statement: the project's RootNamespace is the namespace.

Public MustInherit Class Principal
    Implements IDisposable

    Private ReadOnly _context As PrincipalContext
    Private _entry As DirectoryEntry

    Friend Sub New(context As PrincipalContext)
        If context Is Nothing Then Throw New ArgumentException("Context cannot be null.", NameOf(context))
        _context = context
    End Sub

    Public ReadOnly Property Context As PrincipalContext
        Get
            Return _context
        End Get
    End Property

    ''' <summary>The LDAP filter matching this kind of principal when it is a searcher's query filter.</summary>
    Friend MustOverride ReadOnly Property LdapFilter As String

    ''' <summary>A principal of the same kind for a found entry.</summary>
    Friend MustOverride Function FromEntry(entry As DirectoryEntry) As Principal

    Friend Property Entry As DirectoryEntry
        Get
            Return _entry
        End Get
        Set(value As DirectoryEntry)
            _entry = value
        End Set
    End Property

    ''' <summary>The System.DirectoryServices.DirectoryEntry of a principal read from the directory.</summary>
    Public Function GetUnderlyingObject() As Object
        If _entry Is Nothing Then
            Throw New InvalidOperationException("The principal has not been read from the store.")
        End If
        Return _entry
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If _entry IsNot Nothing Then
            _entry.Dispose()
            _entry = Nothing
        End If
    End Sub
End Class

Public Class UserPrincipal
    Inherits Principal

    Public Sub New(context As PrincipalContext)
        MyBase.New(context)
    End Sub

    Friend Overrides ReadOnly Property LdapFilter As String
        Get
            Return "(objectClass=user)"
        End Get
    End Property

    Friend Overrides Function FromEntry(entry As DirectoryEntry) As Principal
        Return New UserPrincipal(Context) With {.Entry = entry}
    End Function
End Class
