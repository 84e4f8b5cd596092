Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Public Class CryptoHelper
    ' Clave AES de 256 bits (32 bytes), hasheada desde una constante
    Private Shared ReadOnly key As Byte() = GetAesKey()

    ''' <summary>
    ''' Genera una clave AES de 256 bits a partir de una constante usando SHA256.
    ''' </summary>
    Public Shared Function GetAesKey() As Byte()
        Dim keyString As String = "<AES_KEY_PASSPHRASE>"
        Using sha256 As SHA256 = SHA256.Create()
            ' SHA-256 always yields 32 bytes, so the key is AES-256 whatever the passphrase
            ' length.
            Return sha256.ComputeHash(Encoding.UTF8.GetBytes(keyString))
        End Using
    End Function

    ''' <summary>
    ''' Cifra un texto plano usando AES y devuelve el resultado codificado en Base64.
    ''' </summary>
    Public Shared Function Encrypt(text As String) As String
        Dim aes As New AesManaged()
        aes.Key = key
        ' A fresh random IV per call makes the same text encrypt differently each time.
        aes.GenerateIV()
        Dim iv As Byte() = aes.IV

        Using encryptor As ICryptoTransform = aes.CreateEncryptor()
            Dim plainBytes As Byte() = Encoding.UTF8.GetBytes(text)
            Dim encryptedBytes As Byte() = encryptor.TransformFinalBlock(plainBytes, 0, plainBytes.Length)
            ' Prepend IV para poder usarlo en el descifrado
            Dim result As Byte() = iv.Concat(encryptedBytes).ToArray()
            ' Layout is a 16-byte IV, then the ciphertext. For example, 5 ASCII characters pad to
            ' one 16-byte block, giving 32 bytes or 44 Base64 characters.
            Return Convert.ToBase64String(result)
        End Using
    End Function

    ''' <summary>
    ''' Descifra un texto cifrado (Base64, IV incluido al inicio) usando AES.
    ''' </summary>
    Public Shared Function Decrypt(encryptedText As String) As String
        ' Input that is not valid Base64 throws here.
        Dim fullBytes As Byte() = Convert.FromBase64String(encryptedText)
        ' This must match Encrypt's layout; 16 bytes is the AES block size.
        Dim iv As Byte() = fullBytes.Take(16).ToArray()
        Dim cipherBytes As Byte() = fullBytes.Skip(16).ToArray()

        Dim aes As New AesManaged()
        aes.Key = key
        ' Input under 16 bytes gives a short IV, which this setter rejects.
        aes.IV = iv

        Using decryptor As ICryptoTransform = aes.CreateDecryptor()
            Dim decryptedBytes As Byte() = decryptor.TransformFinalBlock(cipherBytes, 0, cipherBytes.Length)
            Return Encoding.UTF8.GetString(decryptedBytes)
        End Using
    End Function
End Class
