' Wraps a web action client built from ProxyHelper's binding and endpoint, and passes message
' processing, token validation, company lookup and user-change notices on to it. Construction also
' sets the shared LINKSERVERID that GetFlag compares against. Only the constructor and the
' ChangeUser overloads catch exceptions. The other calls let service failures reach the caller.
Imports BELREDOR.LinkServerPro

Class LSProService
    Private _lsProAction As WebActionClient = New WebActionClient(ProxyHelper.GetBinding(), ProxyHelper.GetEndpoint())

    Sub New()
        Try
            If _lsProAction IsNot Nothing Then
                ' If this call fails, the error is swallowed and LINKSERVERID keeps whatever value
                ' it already had.
                LINKSERVERID = _lsProAction.GetLinkserverID()
            End If
        Catch ex As Exception

        End Try
    End Sub

    'process message
    Public Function Process(ByVal m As Message) As String
        Return _lsProAction.Process(m.Key, m.Flag, m.Destination, m.Data)
    End Function

    'process message without returning anything
    Public Sub ProcessMessage(ByVal m As Message)
        _lsProAction.ProcessMessage(m.Key, m.Flag, m.Destination, m.Data)
    End Sub

    'validate plugin's token
    Public Function ValidatePluginToken(ByVal pluginToken As String, ByRef userID As Long, ByRef accessToken As String) As Boolean
        ' userID and accessToken are filled in by the service call through ByRef.
        Return _lsProAction.ValidatePluginToken(pluginToken, userID, accessToken)
    End Function

    'get company's name
    Public Function GetCompanyname() As String
        Return _lsProAction.GetCompanyName()
    End Function

    Public Sub ChangeUser()
        Try
            ' The call chain goes from here to one id, then to an array, then to the service, and
            ' it reports UserState.Other with id 0.
            ChangeUser(UserState.Other, 0)
        Catch ex As Exception
        End Try
    End Sub

    Public Sub ChangeUser(ByVal state As UserState, ByVal userID As Integer)
        Try
            ChangeUser(state, New Integer() {userID})
        Catch ex As Exception
        End Try
    End Sub

    Public Sub ChangeUser(ByVal state As UserState, ByVal aUserID As Integer())
        Try
            ' Service failures are swallowed here, so callers get no sign that a change notice was
            ' lost.
            _lsProAction.ChangeUser(state, aUserID)
        Catch ex As Exception
        End Try
    End Sub

End Class
