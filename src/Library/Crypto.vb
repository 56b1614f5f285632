Imports System.Security.Cryptography
Imports System.Text
Imports System.Web

Namespace Passwordstate

    ''' <summary>
    ''' Keys and encryption. AES_Encrypt uses the keys that the page has put into the session:
    ''' Session("EncryptionKey") gives the AES-256 key through SHA-256, and Session("HMACKey")
    ''' authenticates the IV and the ciphertext with HMAC-SHA256. The result is Base64 of
    ''' IV (16 bytes), ciphertext (AES-CBC, PKCS7, UTF-8 text) and HMAC (32 bytes).
    ''' </summary>
    Public Class Crypto

        ''' <summary>A new array of length cryptographically random bytes.</summary>
        Public Shared Function GenerateKey(length As Integer) As Object
            Dim key(length - 1) As Byte
            Using rng As New RNGCryptoServiceProvider()
                rng.GetBytes(key)
            End Using
            Return key
        End Function

        Public Shared Function ToHexString(bytes As Byte()) As String
            Return BitConverter.ToString(bytes).Replace("-", "")
        End Function

        ''' <summary>The reverse of ToHexString; throws on text that is not hex.</summary>
        Public Shared Function ToHexBytes(hex As String) As Byte()
            If hex.Length Mod 2 <> 0 Then Throw New FormatException("Hex text has an odd length.")
            Dim bytes(hex.Length \ 2 - 1) As Byte
            For i As Integer = 0 To bytes.Length - 1
                If Not Uri.IsHexDigit(hex(i * 2)) OrElse Not Uri.IsHexDigit(hex(i * 2 + 1)) Then Throw New FormatException("Not hex text.")
                bytes(i) = Convert.ToByte(hex.Substring(i * 2, 2), 16)
            Next
            Return bytes
        End Function

        Public Shared Function AES_Encrypt(plainText As String) As String
            Dim session = HttpContext.Current.Session
            Using aes As Aes = Aes.Create(), sha As SHA256 = SHA256.Create()
                aes.Key = sha.ComputeHash(CType(session("EncryptionKey"), Byte()))
                aes.GenerateIV()
                Dim plainBytes As Byte() = Encoding.UTF8.GetBytes(plainText)
                Dim cipherBytes As Byte()
                Using encryptor = aes.CreateEncryptor()
                    cipherBytes = encryptor.TransformFinalBlock(plainBytes, 0, plainBytes.Length)
                End Using
                Dim message As Byte() = aes.IV.Concat(cipherBytes).ToArray()
                Using hmac As New HMACSHA256(CType(session("HMACKey"), Byte()))
                    Return Convert.ToBase64String(message.Concat(hmac.ComputeHash(message)).ToArray())
                End Using
            End Using
        End Function

    End Class

End Namespace
