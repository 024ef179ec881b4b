''' <summary>
''' Cache manager interface
''' </summary>
Friend Interface ICacheManager

    ''' <summary>
    ''' Gets or sets the value associated with the specified key.
    ''' </summary>
    ''' <param name="key">The key of the value to get.</param>
    ''' <returns>The value associated with the specified key.</returns>
    Function [Get](Of T)(ByVal key As String) As T

    ''' <summary>
    ''' Adds a key/value to the cache.
    ''' </summary>
    ''' <param name="key">key</param>
    ''' <param name="data">value</param>
    ''' <param name="cacheTime">cache tin minutes</param>
    Sub [Set](ByVal key As String, ByVal data As Object, ByVal cacheTime As Integer)

    ''' <summary>
    ''' Gets a value indicating whether the value associated with the specified key is cached
    ''' </summary>
    ''' <param name="key">key</param>
    ''' <returns>Result</returns>
    Function IsSet(ByVal key As String) As Boolean

    ''' <summary>
    ''' Removes the value with the specified key from the cache
    ''' </summary>
    ''' <param name="key">/key</param>
    Sub Remove(ByVal key As String)

    ''' <summary>
    ''' Removes items by pattern
    ''' </summary>
    ''' <param name="pattern">pattern</param>
    Sub RemoveByPattern(ByVal pattern As String)

    ''' <summary>
    ''' Clear all cache data
    ''' </summary>
    Sub Clear()
End Interface
