Imports System.Security.Cryptography
Imports System.Text

Public Class EncryptUtil

    ''' <summary>Fixed salt, so that the same key and text always give the same cipher text.</summary>
    Private Shared ReadOnly SALT As Byte() = Encoding.UTF8.GetBytes("CalraDor.EncryptUtil")

    ''' <summary>AES with the key and IV derived from the key text; the result is Base64 text.</summary>
    Public Shared Function EncryptString(ByVal key As String, ByVal text As String) As String
        Using aes As Aes = CreateAes(key), encryptor As ICryptoTransform = aes.CreateEncryptor()
            Dim data As Byte() = Encoding.UTF8.GetBytes(text)
            Return Convert.ToBase64String(encryptor.TransformFinalBlock(data, 0, data.Length))
        End Using
    End Function

    ''' <summary>Throws when the text cannot be decrypted with the key.</summary>
    Public Shared Function DecryptString(ByVal text As String, ByVal key As String) As String
        Using aes As Aes = CreateAes(key), decryptor As ICryptoTransform = aes.CreateDecryptor()
            Dim data As Byte() = Convert.FromBase64String(text)
            Return Encoding.UTF8.GetString(decryptor.TransformFinalBlock(data, 0, data.Length))
        End Using
    End Function

    Private Shared Function CreateAes(ByVal key As String) As Aes
        Using derive As New Rfc2898DeriveBytes(key, SALT, 1000)
            Dim aes As Aes = Aes.Create()
            aes.Key = derive.GetBytes(32)
            aes.IV = derive.GetBytes(16)
            Return aes
        End Using
    End Function

End Class
