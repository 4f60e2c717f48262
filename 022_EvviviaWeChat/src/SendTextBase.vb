' Text message whose payload starts as an empty SendText. AddContent swaps in a new SendText
' holding the given string instead of editing the existing payload.
Imports System.Xml.Serialization

Public Class SendTextBase
    Inherits SendMessageBase

    ''' <summary>
    ''' 文本消息内容
    ''' </summary>
    ''' <remarks></remarks>
    Public Property text As SendText = New SendText
    Public Overrides ReadOnly Property msgtype As String
        Get
            Return WeChatMessageType.text.ToString
        End Get
    End Property


    Public Sub AddContent(ByVal s_content As String)
        Me.text = New SendText With {.content = s_content}
    End Sub

End Class

Public Class SendText
    Inherits EntityBase
    Public Property content As String
End Class
