' Small replacement for the SSO service's client library: AES encryption of the values the SSO
' server puts in the agent's URL and the agent puts in its cookie.
Imports System.Security.Cryptography
Imports System.Text

Namespace models
    Public NotInheritable Class Cypher
        ''' <summary>Key used when none is given (or an empty one): the agent's cookie key.</summary>
        Private Const DefaultKey As String = "AUTH_ENCRYPTION_KEY_PLACEHOLDER"

        ''' <summary>AES-256-CBC, key = SHA256 of the key string, random IV; Base64 of IV + cipher text.</summary>
        Public Shared Function AES_Encrypt(ByVal text As String, Optional ByVal key As String = "") As String
            Using aes As Aes = CreateAes(key)
                aes.GenerateIV()
                Using enc As ICryptoTransform = aes.CreateEncryptor()
                    Dim plain As Byte() = Encoding.UTF8.GetBytes(If(text, ""))
                    Dim cipher As Byte() = enc.TransformFinalBlock(plain, 0, plain.Length)
                    Dim result(aes.IV.Length + cipher.Length - 1) As Byte
                    aes.IV.CopyTo(result, 0)
                    cipher.CopyTo(result, aes.IV.Length)
                    Return Convert.ToBase64String(result)
                End Using
            End Using
        End Function

        ''' <summary>Reverse of AES_Encrypt; an empty string when the text is not something it wrote with that key.</summary>
        Public Shared Function AES_Decrypt(ByVal text As String, Optional ByVal key As String = "") As String
            Try
                Dim data As Byte() = Convert.FromBase64String(text)
                Using aes As Aes = CreateAes(key)
                    If data.Length < 32 OrElse data.Length Mod 16 <> 0 Then Return String.Empty
                    Dim iv(15) As Byte
                    Array.Copy(data, iv, 16)
                    aes.IV = iv
                    Using dec As ICryptoTransform = aes.CreateDecryptor()
                        Return Encoding.UTF8.GetString(dec.TransformFinalBlock(data, 16, data.Length - 16))
                    End Using
                End Using
            Catch ex As Exception
                Return String.Empty
            End Try
        End Function

        Private Shared Function CreateAes(ByVal key As String) As Aes
            If String.IsNullOrEmpty(key) Then key = DefaultKey
            Dim aes As Aes = Aes.Create()
            aes.Mode = CipherMode.CBC
            aes.Padding = PaddingMode.PKCS7
            Using sha As SHA256 = SHA256.Create()
                aes.Key = sha.ComputeHash(Encoding.UTF8.GetBytes(key))
            End Using
            Return aes
        End Function
    End Class
End Namespace
