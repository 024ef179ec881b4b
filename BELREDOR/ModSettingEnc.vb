Imports System.Text
Imports System.Security.Cryptography
Imports System.IO


Public Module modSettingEnc
    Public Function EncryptStr(ByVal vstrTextToBeEncrypted As String, ByVal vstrEncryptionKey As String) As String

        Dim bytValue() As Byte
        Dim bytKey() As Byte
        Dim IV() As Byte = {&H79, &HF1, &HA, &H1, &H84, &H4A, &HB, &H27, &HFF, &H5B, &H2D, &H4E, &HE, &HD3, &H16, &H3E}
        Dim intLength As Integer
        Dim intRemaining As Integer

        Dim objMemoryStream As New MemoryStream
        Dim objCryptoStream As CryptoStream
        Dim objRijndaelManaged As RijndaelManaged

        'Stores result of encryption
        Dim bytEncrypted() As Byte

        Try
            'Remove any Null characters in the string before encryption
            'NOTE:  Should be done during decryption also
            vstrTextToBeEncrypted = StripNullCharacters(vstrTextToBeEncrypted)

            'Convert the plain string to a byte array
            bytValue = System.Text.Encoding.ASCII.GetBytes(vstrTextToBeEncrypted.ToCharArray)

            'If the length of the key is greater than allowed, truncate it.
            '  Otherwise pad with trailing 'X' chars
            intLength = Len(vstrEncryptionKey)
            If intLength >= 32 Then
                vstrEncryptionKey = Left(vstrEncryptionKey, 32)
            Else
                intLength = Len(vstrEncryptionKey)
                intRemaining = 32 - intLength
                vstrEncryptionKey = vstrEncryptionKey & StrDup(intRemaining, "X")
            End If
            'Convert to Byte Array
            bytKey = System.Text.Encoding.ASCII.GetBytes(vstrEncryptionKey.ToCharArray)

            'Encrypt the string
            objRijndaelManaged = New RijndaelManaged
            objCryptoStream = New CryptoStream(objMemoryStream, objRijndaelManaged.CreateEncryptor(bytKey, IV), CryptoStreamMode.Write)
            objCryptoStream.Write(bytValue, 0, bytValue.Length)
            objCryptoStream.FlushFinalBlock()

            'Convert to Output
            bytEncrypted = objMemoryStream.ToArray
            objMemoryStream.Close()
            objCryptoStream.Close()

            'Convert to Base 64 string format so can be used in .INI files...
            Return Convert.ToBase64String(bytEncrypted)
        Catch
            ' return empty string
            Return ""
        End Try
    End Function

    Public Function DecryptStr(ByVal vstrStringToBeDecrypted As String, ByVal vstrDecryptionKey As String) As String

        Dim bytDataToBeDecrypted() As Byte
        Dim bytTemp() As Byte
        Dim bytKey() As Byte
        Dim bytIV() As Byte = {&H79, &HF1, &HA, &H1, &H84, &H4A, &HB, &H27, &HFF, &H5B, &H2D, &H4E, &HE, &HD3, &H16, &H3E}
        Dim objRijndaelManaged As RijndaelManaged = New RijndaelManaged
        Dim objMemoryStream As MemoryStream
        Dim objCryptoStream As CryptoStream

        Dim intLength As Integer
        Dim intRemaining As Integer
        Dim strReturnString As String = String.Empty

        '**** Add try block here in case of encryption error ****
        Try
            'Convert from Base 64 to string format so can be used in .INI files...
            bytDataToBeDecrypted = Convert.FromBase64String(vstrStringToBeDecrypted)

            'If the length of the key is greater than allowed, truncate it. Otherwise pad with trailing "X" chars
            intLength = Len(vstrDecryptionKey)
            If intLength >= 32 Then
                vstrDecryptionKey = Left(vstrDecryptionKey, 32)
            Else
                intLength = Len(vstrDecryptionKey)
                intRemaining = 32 - intLength
                vstrDecryptionKey = vstrDecryptionKey & StrDup(intRemaining, "X")
            End If
            'Convert to ByteArray
            bytKey = System.Text.Encoding.ASCII.GetBytes(vstrDecryptionKey.ToCharArray)

            'Set buffer size 
            ReDim bytTemp(bytDataToBeDecrypted.Length)
            objMemoryStream = New MemoryStream(bytDataToBeDecrypted)

            'Create CryptoStream & perform decryption
            objCryptoStream = New CryptoStream(objMemoryStream, objRijndaelManaged.CreateDecryptor(bytKey, bytIV), CryptoStreamMode.Read)
            objCryptoStream.Read(bytTemp, 0, bytTemp.Length)

            'Close objects
            objMemoryStream.Close()
            objCryptoStream.Close()

            'Remove any Null characters in the decrypted string
            'NOTE:  Add where encryption is performed also
            strReturnString = StripNullCharacters(System.Text.Encoding.ASCII.GetString(bytTemp))

            Return strReturnString

        Catch
            ' return empty string
            Return ""
        End Try
    End Function

    Public Function StripNullCharacters(ByVal vstrStringWithNulls As String) As String
        'This function strips any null characters (chr(0)) from the input string.

        Dim intPosition As Integer
        Dim strReturnString As String

        intPosition = 1
        strReturnString = vstrStringWithNulls

        Do While intPosition > 0
            intPosition = InStr(intPosition, strReturnString, vbNullChar)

            If intPosition > 0 Then
                strReturnString = Left$(strReturnString, intPosition - 1) & Right$(strReturnString, Len(strReturnString) - intPosition)
            End If

            If intPosition > strReturnString.Length Then Exit Do
        Loop
        Return strReturnString

    End Function

    ''' <summary>
    ''' A positive number derived from the name alone, so both servers of a cluster link get the same one.
    ''' </summary>
    Public Function GenerateUniqueNumber(ByVal name As String) As Integer
        Dim hash() As Byte = New SHA1CryptoServiceProvider().ComputeHash(System.Text.Encoding.UTF8.GetBytes(If(name, String.Empty).Trim().ToUpperInvariant()))
        Return BitConverter.ToInt32(hash, 0) And Integer.MaxValue
    End Function

End Module
