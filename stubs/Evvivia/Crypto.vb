' Stand-in for the host's crypto helper module (O0__0_O0): DES in CBC mode, its key and IV the
' first 8 bytes of the MD5 of each key string; the cipher text is Base64. MD5Encrypt hashes.
Imports System.Security.Cryptography
Imports System.Text

Public Module O0__0_O0
    ''' <summary>The text (Nothing as "") encrypted with the keys, as Base64.</summary>
    Public Function EncryptText(text As String, key As String, iv As String) As String
        Using des As New DESCryptoServiceProvider, md5 As MD5 = MD5.Create()
            Dim data As Byte() = Encoding.UTF8.GetBytes(If(text, ""))
            Using t As ICryptoTransform = des.CreateEncryptor(md5.ComputeHash(Encoding.UTF8.GetBytes(key)).Take(8).ToArray(), md5.ComputeHash(Encoding.UTF8.GetBytes(iv)).Take(8).ToArray())
                Return Convert.ToBase64String(t.TransformFinalBlock(data, 0, data.Length))
            End Using
        End Using
    End Function

    ''' <summary>The text that EncryptText(text, key, iv) made; "" when it cannot be decrypted with these keys.</summary>
    Public Function DecryptText(text As String, key As String, iv As String) As String
        Try
            Using des As New DESCryptoServiceProvider, md5 As MD5 = MD5.Create()
                Dim data As Byte() = Convert.FromBase64String(text)
                Using t As ICryptoTransform = des.CreateDecryptor(md5.ComputeHash(Encoding.UTF8.GetBytes(key)).Take(8).ToArray(), md5.ComputeHash(Encoding.UTF8.GetBytes(iv)).Take(8).ToArray())
                    Return Encoding.UTF8.GetString(t.TransformFinalBlock(data, 0, data.Length))
                End Using
            End Using
        Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is CryptographicException
            Return ""
        End Try
    End Function

    ''' <summary>The MD5 of text's UTF-8 bytes (Nothing as ""), as 32 lower-case hex digits.</summary>
    Public Function MD5Encrypt(text As String) As String
        Using md5 As MD5 = MD5.Create()
            Return BitConverter.ToString(md5.ComputeHash(Encoding.UTF8.GetBytes(If(text, "")))).Replace("-", "").ToLowerInvariant()
        End Using
    End Function
End Module
