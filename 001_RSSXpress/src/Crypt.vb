Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Stored passwords are Base64 of the UTF-8 password encrypted with AES-128 (CBC, PKCS7 padding)
''' under the key and IV below. The README gives the openssl command that makes such a text.
''' </summary>
Public Class Crypt
    Private Shared key() As Byte = Encoding.ASCII.GetBytes("RSSXpressFeedKey")
    Private Shared iv() As Byte = Encoding.ASCII.GetBytes("RSSXpressFeedIV.")

    Public Shared Function DecryptString(ByVal text As String) As String
        If text = "" Then
            Return ""
        End If
        Dim data() As Byte = Convert.FromBase64String(text)
        Using algorithm As Aes = Aes.Create()
            Using decryptor As ICryptoTransform = algorithm.CreateDecryptor(key, iv)
                Return Encoding.UTF8.GetString(decryptor.TransformFinalBlock(data, 0, data.Length))
            End Using
        End Using
    End Function
End Class
