Imports System.Security.Cryptography

Public Class Packet
    Private _e As ICryptoTransform
    Private _d As ICryptoTransform
    Private _len As Short = 16
    Private _pi As Short = 3
    Shared ReadOnly _lock As Object = New Object

#Region "Constructor"

    '  https://msdn.microsoft.com/en-us/library/system.security.cryptography.rfc2898derivebytes(v=vs.110).aspx
    '
    ' here is constructor which uses Rfc2898DeriveBytes
    ' to create _e (Encryptor) and _d (Decryptor)
    '
    ' Rfc2898DeriveBytes derives a key from phassePhrase and salt
    ' _pi - pseudo-random is iterations number, larger number is slower, but safer
    ' see sample here https://msdn.microsoft.com/en-us/library/system.security.cryptography.rfc2898derivebytes(v=vs.110).aspx
    Public Sub New(ByVal passPhrase As String, ByVal iv As String)
        Try
            ' create IV byte array
            Dim bIV() As Byte = New Byte(_len - 1) {}
            bIV = System.Text.ASCIIEncoding.ASCII.GetBytes(iv)

            ' create Salt byte array
            Dim bSalt As Byte() = New Byte(_len - 1) {}
            System.Text.Encoding.GetEncoding("ISO-8859-1").GetBytes(passPhrase)
            'Note: ensure passPhrase don't have unhandled characters. Thus use GetEncoding("ISO-8859-1").GetBytes(passPhrase)
            Dim bKey As Byte() = New Rfc2898DeriveBytes(passPhrase, bSalt, _pi).GetBytes(_len)

            Dim rm As RijndaelManaged = New RijndaelManaged
            rm.Padding = PaddingMode.PKCS7          ' see this http://stackoverflow.com/a/26910341/735990
            rm.Mode = CipherMode.CBC
            _e = rm.CreateEncryptor(bKey, bIV)
            _d = rm.CreateDecryptor(bKey, bIV)
        Catch ex As Exception
            Throw New Exception("Unable to create Packet")
        End Try
    End Sub

#End Region

#Region "Sub Class can call these two methods to work with byte array"

    ' use _e to encrypt byte array
    Public Function Pack(ByVal s As String) As Byte()
        SyncLock _lock
            Try
                Return Pack(Func.StringToBytes(s))
            Catch ex As Exception
                Return New Byte(0) {}
            End Try
        End SyncLock
    End Function

    Public Function Pack(ByVal b As Byte()) As Byte()
        SyncLock _lock
            Try
                Return _e.TransformFinalBlock(b, 0, b.Length)
            Catch ex As Exception
                Return New Byte(0) {}
            End Try
        End SyncLock
    End Function

    ' use _d to decrypt byte array
    Public Function UnPack(ByVal b As Byte()) As Byte()
        SyncLock _lock
            Try
                Return _d.TransformFinalBlock(b, 0, b.Length)
            Catch ex As Exception
                Return New Byte(0) {}
            End Try
        End SyncLock
    End Function

#End Region

End Class
