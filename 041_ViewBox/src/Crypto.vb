Imports System.Security.Cryptography
Imports System.Text

Friend Class Crypto

    ''' <summary>
    ''' One provider is shared by all calls; Encrypt and Decrypt set its Key and Mode again on every
    ''' call before creating a transform.
    ''' </summary>
    Private Shared ReadOnly Aes As New AesCryptoServiceProvider()
    Private Shared ReadOnly Md5 As New MD5CryptoServiceProvider()

    ''' <summary>
    ''' The key is the 16-byte MD5 digest of the key string's ASCII bytes, giving AES a 128-bit key;
    ''' non-ASCII characters are hashed as '?'.
    ''' </summary>
    Private Shared Function Md5Hash(value As String) As Byte()
        Return Md5.ComputeHash(Encoding.ASCII.GetBytes(value))
    End Function

    ''' <summary>
    ''' Returns Base64 text of the encrypted UTF-8 bytes; Decrypt with the same key string restores
    ''' the input.
    ''' </summary>
    Public Shared Function Encrypt(stringToEncrypt As [String], key As [String]) As [String]
        Aes.Key = Md5Hash(key)
        Aes.Mode = CipherMode.ECB

        Dim buffer = Encoding.UTF8.GetBytes(stringToEncrypt)
        Return Convert.ToBase64String(Aes.CreateEncryptor().TransformFinalBlock(buffer, 0, buffer.Length))
    End Function

    ''' <summary>
    ''' Invalid Base64 and failed decryption both end in the catch below.
    ''' </summary>
    Public Shared Function Decrypt(encryptedString As [String], key As [String]) As [String]
        Dim ret As String
        Try
            Aes.Key = Md5Hash(key)
            Aes.Mode = CipherMode.ECB

            Dim buffer As Byte() = Convert.FromBase64String(encryptedString)
            ret = Encoding.UTF8.GetString(Aes.CreateDecryptor().TransformFinalBlock(buffer, 0, buffer.Length))

        Catch
            'Lieber String.Empty übergeben damit keine Verbindungsdaten
            'in Klartext übertragen werden wenn was nicht stimmt 
            ret = String.Empty

        End Try

        Return ret

    End Function

End Class
