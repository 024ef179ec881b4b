Imports System.Text.RegularExpressions

''' <summary>
''' Regular Expression Helper
''' </summary>
Friend Class RegularExpressionHelper
    ''' <summary>
    ''' Email Regular Expression
    ''' </summary>
    Friend Shared Function IsEmail(ByVal email As String) As Boolean
        Dim emailRegEx As New Regex("\A\w+([-+.]\w+)*@\w+([-.]\w+)*\.\w+([-.]\w+)*\z", RegexOptions.IgnoreCase Or RegexOptions.Compiled Or RegexOptions.IgnorePatternWhitespace Or RegexOptions.Multiline)
        Return emailRegEx.IsMatch(email)
    End Function


End Class
