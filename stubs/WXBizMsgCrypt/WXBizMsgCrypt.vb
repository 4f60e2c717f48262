' Stand-in for WeChat's message-crypt class (Tencent.WXBizMsgCrypt), written from 022's caller
' (Signature.VerifyURL) and the published scheme: the key is the 43-character EncodingAESKey plus
' "=" base64-decoded, the IV its first 16 bytes; AES-CBC with PKCS#7 padding to 32 bytes over
' random(16) + msg_len(4, network order) + msg + corpid; the signature is the SHA1 of the sorted
' token, timestamp, nonce and encrypted text.
Imports System.Security.Cryptography
Imports System.Text

Namespace Tencent
    ''' <summary>
    ''' Only VerifyURL is given here, with five of the error codes; Tencent's class also has
    ''' DecryptMsg and EncryptMsg for message bodies, and further codes such as those for XML
    ''' parsing and base64 decoding.
    ''' </summary>
    Public Class WXBizMsgCrypt
        Public Const WXBizMsgCrypt_OK As Integer = 0
        Public Const WXBizMsgCrypt_ValidateSignature_Error As Integer = -40001
        Public Const WXBizMsgCrypt_IllegalAesKey As Integer = -40004
        Public Const WXBizMsgCrypt_ValidateCorpid_Error As Integer = -40005
        Public Const WXBizMsgCrypt_DecryptAES_Error As Integer = -40007

        Private ReadOnly m_sToken As String
        Private ReadOnly m_sEncodingAESKey As String
        Private ReadOnly m_sCorpID As String

        Public Sub New(sToken As String, sEncodingAESKey As String, sCorpID As String)
            m_sToken = sToken
            m_sEncodingAESKey = sEncodingAESKey
            m_sCorpID = sCorpID
        End Sub

        ''' <summary>Checks the URL-verification request and gives the decrypted echo text; 0 when it holds.</summary>
        Public Function VerifyURL(sMsgSignature As String, sTimeStamp As String, sNonce As String, sEchoStr As String, ByRef sReplyEchoStr As String) As Integer
            If m_sEncodingAESKey Is Nothing OrElse m_sEncodingAESKey.Length <> 43 Then Return WXBizMsgCrypt_IllegalAesKey
            If GenarateSinature(m_sToken, sTimeStamp, sNonce, sEchoStr) <> sMsgSignature Then Return WXBizMsgCrypt_ValidateSignature_Error
            Dim corpid As String = Nothing
            Try
                sReplyEchoStr = Cryptography.AES_decrypt(sEchoStr, m_sEncodingAESKey, corpid)
            Catch ex As Exception
                Return WXBizMsgCrypt_DecryptAES_Error
            End Try
            If corpid <> m_sCorpID Then
                sReplyEchoStr = ""
                Return WXBizMsgCrypt_ValidateCorpid_Error
            End If
            Return WXBizMsgCrypt_OK
        End Function

        ''' <summary>SHA1 (lower-case hex) of the four texts in ordinal order.</summary>
        Public Shared Function GenarateSinature(sToken As String, sTimeStamp As String, sNonce As String, sMsgEncrypt As String) As String
            Dim parts As String() = {sToken, sTimeStamp, sNonce, sMsgEncrypt}
            Array.Sort(parts, StringComparer.Ordinal)
            Using sha As SHA1 = SHA1.Create()
                Return BitConverter.ToString(sha.ComputeHash(Encoding.ASCII.GetBytes(String.Concat(parts)))).Replace("-", "").ToLower()
            End Using
        End Function
    End Class

    Public Class Cryptography
        Private Shared Function Aes(sEncodingAESKey As String) As RijndaelManaged
            Dim key As Byte() = Convert.FromBase64String(sEncodingAESKey & "=")
            Dim iv(15) As Byte
            Array.Copy(key, iv, 16)
            Return New RijndaelManaged With {.KeySize = 256, .BlockSize = 128, .Mode = CipherMode.CBC, .Padding = PaddingMode.None, .Key = key, .IV = iv}
        End Function

        Public Shared Function AES_encrypt(sInput As String, sEncodingAESKey As String, sCorpID As String) As String
            Dim random(15) As Byte
            Using rng As New RNGCryptoServiceProvider
                rng.GetBytes(random)
            End Using
            Dim msg As Byte() = Encoding.UTF8.GetBytes(sInput)
            Dim len As Byte() = BitConverter.GetBytes(Net.IPAddress.HostToNetworkOrder(msg.Length))
            Dim plain As New List(Of Byte)(random)
            plain.AddRange(len)
            plain.AddRange(msg)
            plain.AddRange(Encoding.UTF8.GetBytes(sCorpID))
            Dim pad As Integer = 32 - plain.Count Mod 32
            plain.AddRange(Enumerable.Repeat(CByte(pad), pad))
            Using a = Aes(sEncodingAESKey), enc = a.CreateEncryptor()
                Dim data As Byte() = plain.ToArray()
                Return Convert.ToBase64String(enc.TransformFinalBlock(data, 0, data.Length))
            End Using
        End Function

        Public Shared Function AES_decrypt(sInput As String, sEncodingAESKey As String, ByRef sCorpID As String) As String
            Dim data As Byte() = Convert.FromBase64String(sInput)
            Dim plain As Byte()
            Using a = Aes(sEncodingAESKey), dec = a.CreateDecryptor()
                plain = dec.TransformFinalBlock(data, 0, data.Length)
            End Using
            Dim pad As Integer = plain(plain.Length - 1)
            If pad < 1 OrElse pad > 32 Then pad = 0
            Dim len As Integer = Net.IPAddress.NetworkToHostOrder(BitConverter.ToInt32(plain, 16))
            sCorpID = Encoding.UTF8.GetString(plain, 20 + len, plain.Length - pad - 20 - len)
            Return Encoding.UTF8.GetString(plain, 20, len)
        End Function
    End Class
End Namespace
