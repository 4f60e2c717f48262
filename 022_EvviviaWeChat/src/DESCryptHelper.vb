Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Friend Class DesCryptHelper


    Public Shared Function Encrypt(data As String, Key_64 As String, iv_64 As String) As String

        Dim str_Key As String = Key_64
        Dim str_iv As String = iv_64
        Try
            ' Key and IV are the ASCII bytes of the strings; DES needs 8 bytes each, otherwise the
            ' encryptor throws and the Catch returns Nothing.
            Dim byKey As Byte() = System.Text.ASCIIEncoding.ASCII.GetBytes(str_Key)
            Dim byIV As Byte() = System.Text.ASCIIEncoding.ASCII.GetBytes(str_iv)

            Dim des As New DESCryptoServiceProvider()
            Using ms As New MemoryStream()
                Using cs As New CryptoStream(ms, des.CreateEncryptor(byKey, byIV), CryptoStreamMode.Write)
                    ' StreamWriter encodes the text as UTF-8, which Decrypt's StreamReader
                    ' expects.
                    Dim sw As New StreamWriter(cs)
                    sw.Write(data)
                    sw.Flush()
                    cs.FlushFinalBlock()
                    sw.Flush()
                    ' GetBuffer can be longer than the written data, so only ms.Length bytes of
                    ' ciphertext are Base64-encoded.
                    Return Convert.ToBase64String(ms.GetBuffer(), 0, ms.Length)
                End Using
            End Using
        Catch ex As Exception
            Return Nothing
        End Try
    End Function


    Public Shared Function Decrypt(data As String, Key_64 As String, iv_64 As String) As String

        Dim str_Key As String = Key_64
        Dim str_iv As String = iv_64

        Try
            Dim byKey As Byte() = System.Text.Encoding.ASCII.GetBytes(str_Key)
            Dim byIV As Byte() = System.Text.ASCIIEncoding.ASCII.GetBytes(str_iv)

            ' Bad Base64, a wrong key or IV, or bad padding all end in the Catch and return
            ' Nothing.
            Dim byEnc As Byte() = Convert.FromBase64String(data)
            Dim des As New DESCryptoServiceProvider()
            Using ms As New MemoryStream(byEnc)
                Using cs As New CryptoStream(ms, des.CreateDecryptor(byKey, byIV), CryptoStreamMode.Read)
                    Dim sr As New StreamReader(cs)
                    Return sr.ReadToEnd
                End Using
            End Using
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

End Class
