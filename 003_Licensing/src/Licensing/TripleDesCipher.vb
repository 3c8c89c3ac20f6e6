' Encrypts and decrypts with Triple DES under a key and IV fixed at construction, either on raw
' bytes or on strings carried as UTF-8 plaintext and Base64 ciphertext. Each public method creates
' a fresh encryptor or decryptor and passes it to Transform, which streams the bytes through a
' CryptoStream into memory and copies out the result.
Option Strict On
Option Explicit On 

Namespace Licensing
Class TripleDesCipher
  Private provider As System.Security.Cryptography.TripleDESCryptoServiceProvider
  Private textEncoding As System.Text.UTF8Encoding
  Private key As Byte()
  Private iv As Byte()

  Sub New(ByVal keyBytes As Byte(), ByVal ivBytes As Byte())
    Me.provider = New System.Security.Cryptography.TripleDESCryptoServiceProvider()
    Me.textEncoding = New System.Text.UTF8Encoding()
    Me.key = keyBytes
    Me.iv = ivBytes
  End Sub

  Function Encrypt(ByVal data As Byte()) As Byte()
    Dim result As Byte() = Me.Transform(data, Me.provider.CreateEncryptor(Me.key, Me.iv))
    Return result
  End Function

  Function Decrypt(ByVal data As Byte()) As Byte()
    Dim result As Byte() = Me.Transform(data, Me.provider.CreateDecryptor(Me.key, Me.iv))
    Return result
  End Function

  Function EncryptText(ByVal text As String) As String
    Dim result As String
    Dim plainBytes As Byte() = Me.textEncoding.GetBytes(text)
    Dim cipherBytes As Byte() = Me.Transform(plainBytes, Me.provider.CreateEncryptor(Me.key, Me.iv))
    result = Convert.ToBase64String(cipherBytes)
    Return result
  End Function

  Function DecryptText(ByVal text As String) As String
    Dim result As String
    ' Input must be Base64 such as EncryptText produces; any other text makes FromBase64String
    ' throw.
    Dim cipherBytes As Byte() = Convert.FromBase64String(text)
    Dim plainBytes As Byte() = Me.Transform(cipherBytes, Me.provider.CreateDecryptor(Me.key, Me.iv))
    result = Me.textEncoding.GetString(plainBytes)
    Return result
  End Function

  Private Function Transform(ByVal data As Byte(), ByVal cryptoTransform As System.Security.Cryptography.ICryptoTransform) As Byte()
    Dim cryptoStream As System.Security.Cryptography.CryptoStream
    Dim memoryStream As New System.IO.MemoryStream()
    cryptoStream = New System.Security.Cryptography.CryptoStream(memoryStream, cryptoTransform, System.Security.Cryptography.CryptoStreamMode.Write)
    cryptoStream.Write(data, 0, data.Length)
    ' FlushFinalBlock applies the provider's default PKCS7 padding when encrypting, so output
    ' rounds up to whole 8-byte blocks: 5 bytes become 8, and 8 become 16. When decrypting, it
    ' strips that padding.
    cryptoStream.FlushFinalBlock()
    memoryStream.Position = 0
    ' The upper bound is Length - 1, so a zero-length stream gives an empty array.
    Dim buffer As Byte() = New Byte(CInt(memoryStream.Length - 1)) {}
    memoryStream.Read(buffer, 0, buffer.Length)
    memoryStream.Close()
    cryptoStream.Close()
    Dim result As Byte() = buffer
    Return result
  End Function


End Class
End Namespace
