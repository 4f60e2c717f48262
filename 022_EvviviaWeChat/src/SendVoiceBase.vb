' Voice message whose MediaID payload exists from construction, with msgtype giving the voice type
' string.
Imports System.Xml.Serialization

Public Class SendVoiceBase
    Inherits SendMessageBase

    'POST数据说明

    '{
    '   "touser":"OPENID",
    '  "voice":{
    '                 "media_id":"MEDIA_ID"
    '               },
    '   "msgtype":"voice"
    '}

    Public Property voice As New MediaID
    Public Overrides ReadOnly Property msgtype As String
        Get
            Return WeChatMessageType.voice.ToString
        End Get
    End Property



End Class
