''' <summary>
''' Video message that reports the video type and holds a SendVideo created at construction.
''' SendVideo extends SendVideoObject with a thumb_media_id field.
''' </summary>
Public Class SendVideoBase
    Inherits SendMessageBase

    '{
    '   "touser":"OPENID",
    '  "video":{
    '                 "media_id":"MEDIA_ID",
    '        "title":"TITLE",
    '        "description":"DESCRIPTION"
    ' },
    ' "msgtype":"video"
    '}
    Public Property video As SendVideo = New SendVideo
    Public Overrides ReadOnly Property msgtype As String
        Get
            Return WeChatMessageType.video.ToString
        End Get
    End Property



End Class

Public Class SendVideo
    Inherits SendVideoObject

    Public Property thumb_media_id As String
End Class
