''' <summary>
''' The library's shared state, made on first use: a caller only calls LSPro's shared functions.
''' </summary>
Friend Module modCommon
    ''' <summary>Folder of lsprolog.txt, the options file and the Profile photos: the caller's program folder.</summary>
    Friend CURDIRPATH As String = AppDomain.CurrentDomain.BaseDirectory
    ''' <summary>The chat server's id, set by LSProService.New from the service.</summary>
    Friend LINKSERVERID As Long
    Friend OLSPROSERVICE As LSProService

    Sub New()
        OLSPROSERVICE = New LSProService()
    End Sub
End Module
