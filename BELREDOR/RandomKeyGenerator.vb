''' <summary>
''' Random keys of KeyChars characters drawn from KeyLetters (either case) and KeyNumbers.
''' </summary>
Public Class RandomKeyGenerator
    Private Shared ReadOnly _random As New Random()

    Public Property KeyLetters As String = String.Empty
    Public Property KeyNumbers As String = String.Empty
    Public Property KeyChars As Integer

    Public Function Generate() As String
        Dim pool As String = KeyLetters.ToLower() & KeyLetters.ToUpper() & KeyNumbers
        Dim sb As New System.Text.StringBuilder()
        SyncLock _random
            For i As Integer = 1 To KeyChars
                sb.Append(pool(_random.Next(pool.Length)))
            Next
        End SyncLock
        Return sb.ToString()
    End Function
End Class
