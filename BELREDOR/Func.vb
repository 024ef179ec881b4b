' Builds and parses text packets whose fields are joined by "<D<", rewrites them into a
' "^"-separated form, and picks a numeric flag for a message from its mode and destination. It
' also writes log lines to a shared file and the console, serializes objects to JSON, and converts
' between strings and Latin-1 bytes. SerializePacket and DeserializePacket are inverses when the
' command is one character. ReplaceData's output matches the split used by
' DeserializePacketWithoutCmd. Both WriteLog overloads end in the single-string one, which
' serializes file appends through LogMutex.mutexFile.
Imports System.IO
Imports System.Runtime.Serialization.Json
Imports System.Text
Imports System.Threading

Class Func

    ''' @param packetLen: 0 command only, 1 command, data1 only and so on.
    Public Shared Function SerializePacket(ByVal packet As Commands.DataPacket, ByVal packetLen As Integer) As String
        On Error Resume Next
        ' The Data fields are joined with no separator after the command, and "<D<" goes only
        ' between Data fields. For example, packetLen 3 with Command "A" and Data "x", "y", "z"
        ' gives "Ax<D<y<D<z". A value below 0 or above 15 falls to Case Else and emits all sixteen
        ' fields.
        Select Case packetLen
            Case 0
                Return packet.Command
            Case 1
                Return String.Concat(packet.Command, packet.Data1)
            Case 2
                Return String.Concat(packet.Command, packet.Data1, "<D<", packet.Data2)
            Case 3
                Return String.Concat(packet.Command, packet.Data1, "<D<", packet.Data2, "<D<", packet.Data3)
            Case 4
                Return String.Concat(packet.Command, packet.Data1, "<D<", packet.Data2, "<D<", packet.Data3, "<D<", packet.Data4)
            Case 5
                Return String.Concat(packet.Command, packet.Data1, "<D<", packet.Data2, "<D<", packet.Data3, "<D<", packet.Data4, "<D<", _
                 packet.Data5)
            Case 6
                Return String.Concat(packet.Command, packet.Data1, "<D<", packet.Data2, "<D<", packet.Data3, "<D<", packet.Data4, "<D<", _
                 packet.Data5, "<D<", packet.Data6)
            Case 7
                Return String.Concat(packet.Command, packet.Data1, "<D<", packet.Data2, "<D<", packet.Data3, "<D<", packet.Data4, "<D<", _
                 packet.Data5, "<D<", packet.Data6, "<D<", packet.Data7)
            Case 8
                Return String.Concat(packet.Command, packet.Data1, "<D<", packet.Data2, "<D<", packet.Data3, "<D<", packet.Data4, "<D<", _
                 packet.Data5, "<D<", packet.Data6, "<D<", packet.Data7, "<D<", packet.Data8)
            Case 9
                Return String.Concat(packet.Command, packet.Data1, "<D<", packet.Data2, "<D<", packet.Data3, "<D<", packet.Data4, "<D<", _
                 packet.Data5, "<D<", packet.Data6, "<D<", packet.Data7, "<D<", packet.Data8, "<D<", packet.Data9)
            Case 10
                Return String.Concat(packet.Command, packet.Data1, "<D<", packet.Data2, "<D<", packet.Data3, "<D<", packet.Data4, "<D<", _
                 packet.Data5, "<D<", packet.Data6, "<D<", packet.Data7, "<D<", packet.Data8, "<D<", packet.Data9, "<D<", packet.Data10)
            Case 11
                Return String.Concat(packet.Command, packet.Data1, "<D<", packet.Data2, "<D<", packet.Data3, "<D<", packet.Data4, "<D<", _
                  packet.Data5, "<D<", packet.Data6, "<D<", packet.Data7, "<D<", packet.Data8, "<D<", packet.Data9, "<D<", packet.Data10, "<D<", packet.Data11)
            Case 12
                Return String.Concat(packet.Command, packet.Data1, "<D<", packet.Data2, "<D<", packet.Data3, "<D<", packet.Data4, "<D<", _
                  packet.Data5, "<D<", packet.Data6, "<D<", packet.Data7, "<D<", packet.Data8, "<D<", packet.Data9, "<D<", packet.Data10, "<D<", packet.Data11, "<D<", packet.Data12)
            Case 13
                Return String.Concat(packet.Command, packet.Data1, "<D<", packet.Data2, "<D<", packet.Data3, "<D<", packet.Data4, "<D<", _
                  packet.Data5, "<D<", packet.Data6, "<D<", packet.Data7, "<D<", packet.Data8, "<D<", packet.Data9, "<D<", packet.Data10, "<D<", packet.Data11, "<D<", packet.Data12, "<D<", packet.Data13)
            Case 14
                Return String.Concat(packet.Command, packet.Data1, "<D<", packet.Data2, "<D<", packet.Data3, "<D<", packet.Data4, "<D<", _
                  packet.Data5, "<D<", packet.Data6, "<D<", packet.Data7, "<D<", packet.Data8, "<D<", packet.Data9, "<D<", packet.Data10, "<D<", packet.Data11, "<D<", packet.Data12, "<D<", packet.Data13, "<D<", packet.Data14)
            Case 15
                Return String.Concat(packet.Command, packet.Data1, "<D<", packet.Data2, "<D<", packet.Data3, "<D<", packet.Data4, "<D<", _
                  packet.Data5, "<D<", packet.Data6, "<D<", packet.Data7, "<D<", packet.Data8, "<D<", packet.Data9, "<D<", packet.Data10, "<D<", packet.Data11, "<D<", packet.Data12, "<D<", packet.Data13, "<D<", packet.Data14, "<D<", packet.Data15)
            Case Else
                Return String.Concat(packet.Command, packet.Data1, "<D<", packet.Data2, "<D<", packet.Data3, "<D<", packet.Data4, "<D<", _
                packet.Data5, "<D<", packet.Data6, "<D<", packet.Data7, "<D<", packet.Data8, "<D<", packet.Data9, "<D<", packet.Data10, "<D<", packet.Data11, "<D<", packet.Data12, "<D<", packet.Data13, "<D<", packet.Data14, "<D<", packet.Data15, "<D<", packet.Data16)
        End Select
    End Function

    ''' <summary>
    ''' Create a datapacket object from the string received
    ''' </summary>
    Public Shared Function DeserializePacket(ByVal packetText As String) As Commands.DataPacket
        ' A missing field stops the parse at label 10, so fields already read keep their values
        ' and later ones stay at their defaults.
        Dim ret As Commands.DataPacket = Nothing
        Dim fields() As String
        On Error GoTo 10

        ' Split takes the whole "<D<" as one delimiter, so a lone "<" inside a field does not
        ' break it. Fields after the sixteenth are ignored.
        fields = Split(packetText, "<D<")
        ' The command is taken as exactly the first character of the first field, and the rest of
        ' that field is Data1. This undoes SerializePacket's joining with no separator. For
        ' example, "Ax<D<y" gives Command "A", Data1 "x", Data2 "y", and Data3 onward are never
        ' reached.
        ret.Command = Left(Trim(fields(0)), 1)
        ret.Data1 = Mid(Trim(fields(0)), 2)
        ret.Data2 = Trim(fields(1))
        ret.Data3 = Trim(fields(2))
        ret.Data4 = Trim(fields(3))
        ret.Data5 = Trim(fields(4))
        ret.Data6 = Trim(fields(5))
        ret.Data7 = Trim(fields(6))
        ret.Data8 = Trim(fields(7))
        ret.Data9 = Trim(fields(8))
        ret.Data10 = Trim(fields(9))
        ret.Data11 = Trim(fields(10))
        ret.Data12 = Trim(fields(11))
        ret.Data13 = Trim(fields(12))
        ret.Data14 = Trim(fields(13))
        ret.Data15 = Trim(fields(14))
        ret.Data16 = Trim(fields(15))
10:
        Return ret
    End Function

    ''' <summary>
    ''' No Command is set here: the first "^" field goes whole into Data1. Given ReplaceData's
    ''' output, Data1 therefore still holds the command character. Missing fields end the parse as
    ''' in DeserializePacket, and "&gt;Z&gt;" and "&gt;H&gt;" are left as they are.
    ''' </summary>
    Public Shared Function DeserializePacketWithoutCmd(ByVal packetText As String) As Commands.DataPacket
        Dim ret As Commands.DataPacket = Nothing
        Dim fields() As String
        On Error GoTo 10
        fields = Split(packetText, "^")
        ret.Data1 = Trim(fields(0))
        ret.Data2 = Trim(fields(1))
        ret.Data3 = Trim(fields(2))
        ret.Data4 = Trim(fields(3))
        ret.Data5 = Trim(fields(4))
        ret.Data6 = Trim(fields(5))
        ret.Data7 = Trim(fields(6))
        ret.Data8 = Trim(fields(7))
        ret.Data9 = Trim(fields(8))
        ret.Data10 = Trim(fields(9))
        ret.Data11 = Trim(fields(10))
        ret.Data12 = Trim(fields(11))
        ret.Data13 = Trim(fields(12))
        ret.Data14 = Trim(fields(13))
        ret.Data15 = Trim(fields(14))
        ret.Data16 = Trim(fields(15))
10:
        Return ret
    End Function

    ''' <summary>
    ''' Escape '^' and ';' and turn the packet splitter into '^'
    ''' </summary>
    ''' <param name="str">string to be changed</param>
    Public Shared Function ReplaceData(ByVal str As String) As String
        ' The order matters. Existing "^" characters must be escaped before "<D<" becomes "^", or
        ' the new separators would be escaped too. For example, "Ax^1<D<b;c" becomes
        ' "Ax>Z>1^b>H>c".
        str = Replace(str, "^", ">Z>")
        str = Replace(str, ";", ">H>")
        str = Replace(str, "<D<", "^")

        Return str
    End Function

    ''' <summary>
    ''' Get flag properties depending on the user's status
    ''' </summary>
    ''' <param name="toID">user that will receive the message</param>
    ''' <param name="type">action</param>
    Public Shared Function GetFlag(ByVal toID As String, ByVal type As Commands.LS_MODE) As UInt16
        ' The mode alone decides the flag, except in Case Else, where the destination's server
        ' part is compared with this process's LINKSERVERID.
        Select Case type
            Case Commands.LS_MODE.NoOperation
                Return 5
            Case Commands.LS_MODE.ChangeStatus, Commands.LS_MODE.ChangeGroup, Commands.LS_MODE.ChangeName, Commands.LS_MODE.ChangePersonalStatus
                Return 6
            Case Commands.LS_MODE.OfflineMessage, Commands.LS_MODE.OfflineAnnouncement, Commands.LS_MODE.OfflineMail
                Return 17
            Case Else
                ' The part of toID before the first "_" is compared, or the whole string if it has
                ' no "_". For example, "7_42" with LINKSERVERID "7" returns 12, and "8_42" returns
                ' 2. toID must not be Nothing on this path.
                If LINKSERVERID = toID.Split("_"c)(0) Then
                    Return 12
                Else
                    Return 2
                End If
        End Select
    End Function

    Public Shared Function JSonSerializationObject(ByVal obj As Object) As String
        ' The serializer is built from the runtime type of obj, so obj must not be Nothing, and
        ' that type must be serializable by DataContractJsonSerializer.
        Dim serializer As New System.Runtime.Serialization.Json.DataContractJsonSerializer(obj.GetType())
        Dim ms As New MemoryStream()
        serializer.WriteObject(ms, obj)
        ' The stream's bytes are UTF-8, so decoding them as UTF-8 gives the JSON text.
        Return Encoding.UTF8.GetString(ms.ToArray())
    End Function

    Public Shared Sub WriteLog(ByVal log As String)
        ' Any failure in directory creation, waiting or writing is caught here, so logging does
        ' not throw to the caller; the mutex is released only when it was taken.
        Dim locked As Boolean = False
        Try
            ' The log directory is created on first use.
            If (Not Directory.Exists(CURDIRPATH)) Then
                Directory.CreateDirectory(CURDIRPATH)
            End If
            ' The console line is written before the mutex wait and the file write, so it appears
            ' even if the file append fails.
            Console.WriteLine("OM.LSPro: " & log)
            Dim filePath As String = Path.Combine(CURDIRPATH, "lsprolog.txt")

            ' Blocks with no timeout until the named mutex is free, so appends from several
            ' processes don't interleave. A mutex abandoned by another process is taken too.
            locked = True
            LogMutex.mutexFile.WaitOne()

            Using fs As New FileStream(filePath, FileMode.Append, FileAccess.Write)
                Using sw As New StreamWriter(fs)
                    sw.BaseStream.Seek(0, SeekOrigin.End)
                    ' The 12-hour clock needs the AM/PM marker from "tt" to tell morning entries
                    ' from afternoon ones.
                    sw.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss tt") & ": " & log)
                    sw.Close()
                End Using
            End Using
        Catch ex As Exception
        Finally
            If locked Then LogMutex.mutexFile.ReleaseMutex()
        End Try
    End Sub

    Public Shared Sub WriteLog(ByVal title As String, ByVal ex As Exception)
        Try
            If ex Is Nothing Then
                Exit Sub
            End If

            ' Message, inner exception and stack trace are joined with CRLF into one entry.
            ' Appending InnerException uses its ToString, so its type, message and stack are all
            ' included.
            Dim _sb As New System.Text.StringBuilder
            _sb.Append(ex.Message)
            If ex.InnerException IsNot Nothing Then
                _sb.Append(vbCrLf).Append(ex.InnerException)
            End If
            If ex.StackTrace IsNot Nothing Then
                _sb.Append(vbCrLf).Append(ex.StackTrace)
            End If
            ' The result goes to the single-string overload, so it gets the same mutex, timestamp
            ' and console echo.
            WriteLog(String.Format("{0}: {1}", title, _sb.ToString()))
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Convert string to byte array using ISO-8859-1
    ''' </summary>
    Public Shared Function StringToBytes(ByVal s As String) As Byte()
        ' Each character from U+0000 to U+00FF maps to the byte with the same value. Characters
        ' outside that range are replaced by the encoder's fallback.
        Return System.Text.Encoding.GetEncoding("ISO-8859-1").GetBytes(s)
    End Function

    ''' <summary>
    ''' Convert byte array to string using ISO-8859-1
    ''' </summary>
    Public Shared Function BytesToString(ByVal bytes As Byte()) As String
        ' Every byte maps to one character, so BytesToString followed by StringToBytes gives back
        ' the original bytes.
        Return System.Text.Encoding.GetEncoding("ISO-8859-1").GetString(bytes)
    End Function

End Class
