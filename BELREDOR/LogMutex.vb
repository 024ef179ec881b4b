' Holds the named mutex that WriteLog uses to serialize log-file appends.
Imports System.Threading

Class LogMutex
    ''' <summary>
    ''' The mutex starts unowned and is shared with every process that opens it by this name.
    ''' </summary>
    Public Shared mutexFile As New Mutex(False, "LogMutex")
End Class
