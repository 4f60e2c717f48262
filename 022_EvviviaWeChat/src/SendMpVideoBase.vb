' Base for mpvideo messages that reports the mpvideo type but defines no payload. SendMpVideo adds
' the payload as a MediaID, and SendMpVideoByUserList adds it as a SendVideoObject, which also
' carries title and description.
Imports System.Xml.Serialization

Public Class SendMpVideoBase
    Inherits SendMessageBase

    '{
    '        "touser":"OPENID",
    '       "mpvideo":{
    '                        "media_id":"MEDIA_ID",
    '        },
    '      "msgtype":"mpvideo"
    '}
    Public Overrides ReadOnly Property msgtype As String
        Get
            Return WeChatMessageType.mpvideo.ToString
        End Get
    End Property
End Class

Public Class SendMpVideo
    Inherits SendMpVideoBase

    'mpvideo	
    Public Property mpvideo As New MediaID
End Class

Public Class SendMpVideoByUserList
    Inherits SendMpVideoBase


    'mpvideo	
    Public Property mpvideo As New SendVideoObject

End Class
