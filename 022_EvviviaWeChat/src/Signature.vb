Imports System.Security
Imports System.Security.Cryptography
Imports System.Web.Security

Public Class Signature

    ''' <summary>
    ''' Sorts token, timestamp and nonce ordinally, joins them, SHA1-hashes the result and compares
    ''' the hex text to signature; e.g. token "b", timeStamp "a", nonce "c" are hashed as "abc".
    ''' </summary>
    Public Shared Function Verify(token As String, timeStamp As String, nonce As String, signature As String) As Boolean
        Dim arr As String() = New String(2) {}
        arr(0) = token
        arr(1) = timeStamp
        arr(2) = nonce
        Array.Sort(arr, StringComparer.Ordinal)
        Dim tmpStr As String = String.Join("", arr)
        tmpStr = FormsAuthentication.HashPasswordForStoringInConfigFile(tmpStr, "SHA1")
        ' HashPasswordForStoringInConfigFile returns uppercase hex, so lowering is needed; the
        ' final comparison is case-sensitive, so an uppercase signature fails.
        tmpStr = tmpStr.ToLower()
        Return tmpStr = signature
    End Function

    Public Shared Function VerifyURL(token As String, encodingAESKey As String, corpId As String, msgSignature As String, timeStamp As String, nonce As String, echoStr As String, ByRef replyEchoStr As String) As Integer
        ' Delegates to Tencent.WXBizMsgCrypt, returning its integer result and setting
        ' replyEchoStr through ByRef.
        Return New Tencent.WXBizMsgCrypt(token, encodingAESKey, corpId).VerifyURL(msgSignature, timeStamp, nonce, echoStr, replyEchoStr)
    End Function

    Public Shared Function EncryptString(value As String) As String
        ' Encrypt and Decrypt receive the same fixed argument strings, so DecryptString reverses
        ' output from EncryptString.
        Return DesCryptHelper.Encrypt(value, "12345678", "66666666")
    End Function

    Public Shared Function DecryptString(value As String) As String
        Return DesCryptHelper.Decrypt(value, "12345678", "66666666")
    End Function
End Class
