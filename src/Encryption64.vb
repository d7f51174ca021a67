Imports System.IO
Imports System.Security.Cryptography

Public Class Encryption64

    ''' <summary>
    ''' Reverses Encrypt: it base64-decodes the input, DES-decrypts it with the same key derivation
    ''' and fixed IV, and reads the result as UTF-8, so the two round-trip only when both get the
    ''' same first eight key characters.
    ''' </summary>
    Public Shared Function Decrypt(ByVal stringToDecrypt As String, ByVal sEncryptionKey As String) As String
        Dim DesKey() As Byte = {}
        Dim inputByteArray(stringToDecrypt.Length) As Byte

        Dim Iv() As Byte = {&H12, &H34, &H56, &H78, &H90, &HAB, &HCD, &HEF}

        Try
            ' Left keeps at most 8 characters, but DES needs exactly 8 key bytes, so a key like
            ' "abc" (3 bytes) or one with multi-byte characters makes CreateDecryptor throw and
            ' the method return Nothing.
            DesKey = System.Text.Encoding.UTF8.GetBytes(Left(sEncryptionKey, 8))

            Using des As New DESCryptoServiceProvider()
                inputByteArray = Convert.FromBase64String(stringToDecrypt)

                Using ms As New MemoryStream()

                    Using cs As New CryptoStream(ms, des.CreateDecryptor(DesKey, Iv), CryptoStreamMode.Write)
                        cs.Write(inputByteArray, 0, inputByteArray.Length)
                        ' Strips the padding and writes the last block before ms is read; a wrong
                        ' key usually fails here and ends in Nothing.
                        cs.FlushFinalBlock()

                        Dim encoding As System.Text.Encoding = System.Text.Encoding.UTF8
                        Return encoding.GetString(ms.ToArray())
                    End Using

                End Using

            End Using

        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Shared Function Encrypt(ByVal stringToEncrypt As String, ByVal SEncryptionKey As String) As String
        Dim DesKey() As Byte = {}
        Dim IV() As Byte = {&H12, &H34, &H56, &H78, &H90, &HAB, &HCD, &HEF}
        Dim inputByteArray() As Byte

        Try
            DesKey = System.Text.Encoding.UTF8.GetBytes(Left(SEncryptionKey, 8))

            Using des As New DESCryptoServiceProvider
                inputByteArray = System.Text.Encoding.UTF8.GetBytes(stringToEncrypt)

                Using ms As New MemoryStream()
                    Using cs As New CryptoStream(ms, des.CreateEncryptor(DesKey, IV), CryptoStreamMode.Write)
                        cs.Write(inputByteArray, 0, inputByteArray.Length)
                        cs.FlushFinalBlock()

                        ' With padding the output is a multiple of 8 bytes: 5 input bytes become
                        ' 8, which base64 turns into 12 characters.
                        Return Convert.ToBase64String(ms.ToArray())
                    End Using

                End Using

            End Using

        Catch ex As Exception
            Return Nothing
        End Try
    End Function

End Class
