Imports System.Security.Cryptography
Imports System.Text

Friend Class Crypto
    ''' <summary>
    ''' One provider instance serves both Encrypt and Decrypt, and each call sets its Key and Mode
    ''' again before creating a transform.
    ''' </summary>
    Private Shared ReadOnly Aes As AesCryptoServiceProvider = New AesCryptoServiceProvider()
    Private Shared ReadOnly Md5 As MD5CryptoServiceProvider = New MD5CryptoServiceProvider()

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Hashing the ASCII bytes of the passphrase always gives 16 bytes, so any passphrase length
    ''' becomes a 128-bit AES key.
    ''' </summary>
    Private Shared Function Md5Hash(value As String) As Byte()
        Return Md5.ComputeHash(Encoding.ASCII.GetBytes(value))
    End Function

    ''' <summary>
    ''' The UTF-8 bytes are padded and encrypted, then Base64-encoded; for example, 5 ASCII
    ''' characters give one 16-byte block, which becomes 24 Base64 characters.
    ''' </summary>
    Public Shared Function Encrypt(stringToEncrypt As String, key As String) As String
        Aes.Key = Md5Hash(key)
        Aes.Mode = CipherMode.ECB

        Dim buffer As Byte() = Encoding.UTF8.GetBytes(stringToEncrypt)
        Return Convert.ToBase64String(Aes.CreateEncryptor().TransformFinalBlock(buffer, 0, buffer.Length))
    End Function

    ''' <summary>
    ''' Reverses Encrypt with the same passphrase; any failure, such as bad Base64 or padding that
    ''' does not match, returns an empty string.
    ''' </summary>
    Public Shared Function Decrypt(encryptedString As String, key As String) As String
        Try
            Aes.Key = Md5Hash(key)
            Aes.Mode = CipherMode.ECB

            Dim buffer As Byte() = Convert.FromBase64String(encryptedString)
            Return Encoding.UTF8.GetString(Aes.CreateDecryptor().TransformFinalBlock(buffer, 0, buffer.Length))
        Catch
            Return String.Empty
        End Try
    End Function
End Class
