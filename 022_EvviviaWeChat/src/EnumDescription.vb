''' <summary>
''' 微信相关的枚举帮助类
''' </summary>
''' <remarks></remarks>
Public Class EnumDescription
    ''' <summary>
    ''' Maps message-crypto return codes to descriptions; 0 means success, and any code other than 0
    ''' or -40002 through -40010 gives the unknown-error text.
    ''' </summary>
    Public Shared Function GetWXBizMsgCryptErrorCodeDesc(value As Integer) As String
        Select Case value
            Case -40002
                Return "xml解析失败"
            Case -40003
                Return "sha加密生成签名失败"
            Case -40004
                Return "AESKey 非法"
            Case -40005
                Return "corpid/appid 校验错误"
            Case -40006
                Return "AES 加密失败"
            Case -40007
                Return "AES 解密失败"
            Case -40008
                Return "解密后得到的buffer非法"
            Case -40009
                Return "base64加密异常"
            Case -40010
                Return "base64解密异常"
            Case 0
                Return "签名验证成功。"
            Case Else
                Return "未知错误"
        End Select
    End Function

    Public Shared Function GetEnumDesc(enumtype As System.Type, i_value As Integer) As String
        ' Returns Nothing for a value the enum does not define.
        Return [Enum].GetName(enumtype, i_value)
    End Function

End Class
