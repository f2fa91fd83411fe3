Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Module ModEncryption

#Region " Simple3Des Class"

    ' Requires the Streams and Cryptography Imported Namespaces
    ' Declaration of 3DES Encryption Class
    Public NotInheritable Class Simple3Des

        ' Init the Needed Working Variables to be used by the
        ' Class Methods and Procedures
        Private TripleDes As New TripleDESCryptoServiceProvider

        ' Use the Class SHA1CryptoServiceProvider to Create the Hash Key
        ' This ensures that the Provided key is never longer then
        ' The Tripple DES Key Size Requirement - Standard for 3DES
        Private Function TruncateHash( _
          ByVal key As String, _
          ByVal length As Integer) As Byte()
            Dim sha1 As New SHA1CryptoServiceProvider
            ' Hash the key
            Dim keyBytes() As Byte = _
                System.Text.Encoding.Unicode.GetBytes(key)
            Dim hash() As Byte = sha1.ComputeHash(keyBytes)
            ' Truncate or pad the hash
            ReDim Preserve hash(length - 1)
            Return hash
        End Function

        ' Initialize the Crypto Service Provider
        Sub New(ByVal key As String)
            ' Initialize the crypto provider.
            ' 3DES Algorithm Key Size is 24 Bytes
            ' Block size is 64 Bits - 8 Bytes - Used for IV
            TripleDes.Key = TruncateHash(key, TripleDes.KeySize \ 8)
            TripleDes.IV = TruncateHash("", TripleDes.BlockSize \ 8)
        End Sub

        ' Text is the clear text input that needs to be encrypted. The output of this is a Base64 encoded
        ' Encrypted Text Output
        Public Function EncryptData(ByVal plaintext As String) As String

            ' Convert the plaintext string to a byte array.
            Dim plaintextBytes() As Byte = System.Text.Encoding.Unicode.GetBytes(plaintext)

            ' Create the stream.
            Dim ms As New System.IO.MemoryStream

            Dim encStream As New CryptoStream(ms, TripleDes.CreateEncryptor(), System.Security.Cryptography.CryptoStreamMode.Write)
            encStream.Write(plaintextBytes, 0, plaintextBytes.Length)
            encStream.FlushFinalBlock()

            ' Return the encrypted byte array as a string
            Return Convert.ToBase64String(ms.ToArray)

        End Function

        ' Text is the Base64 encoded encrypted text that needs to be decrypted. Output to the caller of
        ' this method is the Clear text decrypted value
        Public Function DecryptData(ByVal encryptedtext As String) As String

            ' Convert from Base64 to binary byte array.
            Dim encryptedBytes() As Byte = Convert.FromBase64String(encryptedtext)

            ' Create the stream.
            Dim ms As New System.IO.MemoryStream

            ' Create the decoding stream.
            Dim decStream As New CryptoStream(ms, TripleDes.CreateDecryptor(), System.Security.Cryptography.CryptoStreamMode.Write)

            ' Write out the decrypted value to the Stream and then decode it back to it's original Clear Text Value
            decStream.Write(encryptedBytes, 0, encryptedBytes.Length)
            decStream.FlushFinalBlock()

            ' Return the unencrypted byte array as a string.
            Return Encoding.Unicode.GetString(ms.ToArray)

        End Function
    End Class
#End Region

End Module
