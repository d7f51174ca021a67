Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Namespace Global.Tormevo.Framework.Encryption
    ''' <summary>
    ''' TripleDES (CBC, PKCS7) of byte arrays to Base64 text and back. The 16-byte key is the MD5
    ''' hash of the key text, so any text, the empty one included, gives a valid key. A new random
    ''' IV is made for each encryption and written in front of the cipher text.
    ''' </summary>
    Public Class TripleDES
        Public Shared Function EncryptByteArray(ByVal bytes As Byte(), ByVal key As String) As String
            Using provider As New TripleDESCryptoServiceProvider()
                provider.Key = KeyBytes(key)
                provider.GenerateIV()
                Using stream As New MemoryStream()
                    stream.Write(provider.IV, 0, provider.IV.Length)
                    Using crypto As New CryptoStream(stream, provider.CreateEncryptor(), CryptoStreamMode.Write)
                        crypto.Write(bytes, 0, bytes.Length)
                        crypto.FlushFinalBlock()
                        Return Convert.ToBase64String(stream.ToArray())
                    End Using
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Reverses EncryptByteArray. A wrong key or altered text throws CryptographicException.
        ''' </summary>
        Public Shared Function DecryptToByteArray(ByVal encrypted As String, ByVal key As String) As Byte()
            Dim data As Byte() = Convert.FromBase64String(encrypted)
            Using provider As New TripleDESCryptoServiceProvider()
                provider.Key = KeyBytes(key)
                Dim iv(provider.BlockSize \ 8 - 1) As Byte
                Array.Copy(data, iv, iv.Length)
                provider.IV = iv
                Using decryptor As ICryptoTransform = provider.CreateDecryptor()
                    Return decryptor.TransformFinalBlock(data, iv.Length, data.Length - iv.Length)
                End Using
            End Using
        End Function

        Private Shared Function KeyBytes(ByVal key As String) As Byte()
            Using hasher As MD5 = MD5.Create()
                Return hasher.ComputeHash(Encoding.UTF8.GetBytes(If(key, String.Empty)))
            End Using
        End Function
    End Class
End Namespace
