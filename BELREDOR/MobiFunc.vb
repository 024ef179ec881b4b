''' <summary>
''' Access tokens and user/group keys: Packet's Rijndael packing under a key, as Base64 text.
''' </summary>
Friend NotInheritable Class MobiFunc
    Private Sub New()
    End Sub

    Private Shared Function GetPacket(ByVal key As String) As Packet
        ' The IV is the key's first 16 characters, padded when shorter.
        Return New Packet(key, key.PadRight(16, "0"c).Substring(0, 16))
    End Function

    Friend Shared Function Encrypt(ByVal text As String, ByVal key As String) As String
        Return Convert.ToBase64String(GetPacket(key).Pack(text))
    End Function

    Friend Shared Function Decrypt(ByVal text As String, ByVal key As String) As String
        Return Func.BytesToString(GetPacket(key).UnPack(Convert.FromBase64String(text)))
    End Function
End Class
