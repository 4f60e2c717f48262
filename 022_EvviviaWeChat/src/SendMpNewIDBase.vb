' Message that points to a stored mpnews item by MediaID and reports the mpnews type. It also
' carries send_ignore_reprint, an integer flag that starts at 0 unless set.
Imports System.Xml.Serialization

Public Class SendMpNewIDBase
    Inherits SendMessageBase

    '    {
    '   "touser":"OPENID",
    '  "mpnews":{
    '       "media_id":"123dsdajkasd231jhksad"
    '    },
    'msgtype":"mpnews",
    '"send_ignore_reprint":0        
    '} mpnews(说明：mpnews是具备分享和收藏的永久图文素材，news是联网时下发的新闻资讯)
    Public Property mpnews As New MediaID
    Public Overrides ReadOnly Property msgtype As String
        Get
            Return WeChatMessageType.mpnews.ToString
        End Get
    End Property

    Public Property send_ignore_reprint As Integer = 0
End Class
