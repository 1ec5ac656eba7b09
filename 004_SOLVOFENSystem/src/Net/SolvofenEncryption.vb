Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Namespace Net

    ''' <summary>
    ''' Symmetric encryption of text with AES. The key is derived from the key string with PBKDF2;
    ''' the result is Base64 of a random IV followed by the cipher text.
    ''' </summary>
    Public NotInheritable Class SolvofenEncryption

        Private Shared ReadOnly _salt As Byte() = Encoding.UTF8.GetBytes("SolvofenSystem.Encryption")
        Private Const _iterations As Integer = 10000

        Private Sub New()
        End Sub

#Region "Public Methods"

        ''' <summary>
        ''' Encrypts the text with the key string and returns Base64.
        ''' </summary>
        Public Shared Function Encrypt(text As String, key As String) As String
            Using aes As Aes = CreateAes(key)
                aes.GenerateIV()
                Using stream As New MemoryStream
                    stream.Write(aes.IV, 0, aes.IV.Length)
                    Using crypto As New CryptoStream(stream, aes.CreateEncryptor(), CryptoStreamMode.Write)
                        Dim bytes As Byte() = Encoding.UTF8.GetBytes(text)
                        crypto.Write(bytes, 0, bytes.Length)
                        crypto.FlushFinalBlock()
                        Return Convert.ToBase64String(stream.ToArray)
                    End Using
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Decrypts Base64 made by Encrypt with the same key string. A wrong key throws a
        ''' CryptographicException (or, rarely, gives other text).
        ''' </summary>
        Public Shared Function Decrypt(text As String, key As String) As String
            Dim data As Byte() = Convert.FromBase64String(text)
            Using aes As Aes = CreateAes(key)
                Dim iv(aes.BlockSize \ 8 - 1) As Byte
                Array.Copy(data, iv, iv.Length)
                aes.IV = iv
                Using decryptor As ICryptoTransform = aes.CreateDecryptor()
                    Dim bytes As Byte() = decryptor.TransformFinalBlock(data, iv.Length, data.Length - iv.Length)
                    Return Encoding.UTF8.GetString(bytes)
                End Using
            End Using
        End Function

#End Region

#Region "Private Methods"

        Private Shared Function CreateAes(key As String) As Aes
            Dim aes As Aes = Aes.Create()
            Using derive As New Rfc2898DeriveBytes(key, _salt, _iterations)
                aes.Key = derive.GetBytes(32)
            End Using
            Return aes
        End Function

#End Region

    End Class

End Namespace
