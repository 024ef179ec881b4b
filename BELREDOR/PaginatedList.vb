Imports System.Linq

''' <summary>
''' Paginated List
''' </summary>
Friend Class PaginatedList(Of T)
    Inherits System.Collections.Generic.List(Of T)

    ''' <summary>
    ''' Backing fields, set only once in the constructor through the private setters.
    ''' </summary>
    Private _PageIndex As Integer
    Private _PageSize As Integer
    Private _TotalCount As Integer
    Private _TotalPages As Integer

    ''' <summary>
    ''' Page index
    ''' </summary>
    Public Property PageIndex() As Integer
        Get
            Return _PageIndex
        End Get
        Private Set(ByVal value As Integer)
            _PageIndex = value
        End Set
    End Property

    ''' <summary>
    ''' Page Size
    ''' </summary>
    Public Property PageSize() As Integer
        Get
            Return _PageSize
        End Get
        Private Set(ByVal value As Integer)
            _PageSize = value
        End Set
    End Property
     
    ''' <summary>
    ''' Total Count
    ''' </summary>
    Public Property TotalCount() As Integer
        Get
            Return _TotalCount
        End Get
        Private Set(ByVal value As Integer)
            _TotalCount = value
        End Set
    End Property
    
    ''' <summary>
    ''' Total Pages
    ''' </summary>
    Public Property TotalPages() As Integer
        Get
            Return _TotalPages
        End Get
        Private Set(ByVal value As Integer)
            _TotalPages = value
        End Set
    End Property

    ''' <summary>
    ''' Paginated List
    ''' </summary>
    Public Sub New(ByVal source As IQueryable(Of T), ByVal pageIndex As Integer, ByVal pageSize As Integer)
        ' PageIndex keeps the 1-based number as passed, but the parameter is then made 0-based for
        ' Skip. For example, page 3 of size 10 skips 20 rows and takes 10, giving rows 21 to 30.
        Me.PageIndex = pageIndex
        pageIndex = pageIndex - 1
        Me.PageSize = pageSize
        ' Count runs as its own query before the page query, so the source is evaluated twice.
        Me.TotalCount = source.Count()
        ' The / operator divides as Double and Ceiling rounds up, so 25 rows at size 10 gives 2.5,
        ' which becomes 3 pages. A pageSize of 0 makes the result infinite or NaN, and CInt then
        ' throws.
        Me.TotalPages = CInt(Math.Ceiling(TotalCount / pageSize))
        ' AddRange runs the page query at once and copies the rows into this list.
        Me.AddRange(source.Skip(pageIndex * pageSize).Take(pageSize))
    End Sub
End Class
