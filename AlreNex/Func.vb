' Writes timestamped lines to a log file in the current directory and opens targets with their
' associated program. Exception details are flattened into one message before being appended. A
' named system mutex makes log appends take turns across threads and processes.
Imports System.Text
Imports System.IO

Public Class Func

#Region "Open"
    ''' <summary>
    ''' Opens a web address or file with its program. Mono 6.8 on Linux finds none; the desktop's
    ''' opener is asked instead.
    ''' </summary>
    Public Shared Sub OpenWithDesktop(ByVal target As String)
        Try
            Process.Start(target)
        Catch ex As System.ComponentModel.Win32Exception
            ' A Win32 error from the direct start hands the same target to xdg-open as its
            ' argument.
            Process.Start("xdg-open", target)
        End Try
    End Sub
#End Region

#Region "Append File"
    Public Shared Sub AppendFile(ByVal s As String)
        ' The default log name is the product name plus ".log", so a product named Demo writes
        ' Demo.log.
        AppendFile(s, My.Application.Info.ProductName & ".log")
    End Sub

    Public Shared Sub AppendFile(ByVal title As String, ByVal ex As Exception)
        Try
            ' A null exception logs nothing, and the empty catch swallows any failure while
            ' building or writing the message.
            If ex Is Nothing Then Return


            Dim sb As StringBuilder = New StringBuilder()
            sb.Append(ex.Message)
            ' The inner exception uses ToString, so its type, message and stack all come along,
            ' each part after a CR LF.
            If ex.InnerException IsNot Nothing Then sb.Append(vbCrLf).Append(ex.InnerException.ToString())
            If ex.StackTrace IsNot Nothing Then sb.Append(vbCrLf).Append(ex.StackTrace)

            AppendFile(String.Format("{0}: {1}", title, sb.ToString()))

        Catch exc As Exception
        End Try
    End Sub

    Public Shared Sub AppendFile(ByVal s As String, ByVal fname As String)
        Dim logPath As String = CurDir() + "\" + fname
        Dim fs As FileStream = Nothing

        Dim sw As StreamWriter = Nothing

        Try
            ' Every process that opens the same mutex name waits here, so writers do not
            ' interleave, and the Finally block releases it.
            LogMutex.mutexFile.WaitOne()

            fs = New FileStream(logPath, FileMode.Append, FileAccess.Write)
            sw = New StreamWriter(fs)
            sw.BaseStream.Seek(0, SeekOrigin.End)
            ' The current time is followed directly by the product name with no separator, then a
            ' colon and the text.
            sw.WriteLine(Now & My.Application.Info.ProductName & ":" & s)
            sw.Close()

        Catch e As Exception

            If Not sw Is Nothing Then sw.Close()
        Finally
            LogMutex.mutexFile.ReleaseMutex()
        End Try

    End Sub

#End Region

End Class

Class LogMutex
    Public Shared mutexFile As New System.Threading.Mutex(False, "LogMutex")
End Class
