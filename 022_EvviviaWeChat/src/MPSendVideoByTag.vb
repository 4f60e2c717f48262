''' <summary>
''' Video message sent by tag, with filter preset to a new MPBatchSendFilter. ToMpVideo builds an
''' MPSendMpVideoByTag, hands it this filter in place of the one its constructor made, and copies
''' only video.media_id, so video must be set first.
''' </summary>
Public Class MPSendVideoByTag
    Inherits SendVideoBase

    Sub New()
        filter = New MPBatchSendFilter
    End Sub

    Public Property filter As Evvivia.WeChat.MPBatchSendFilter

    Function ToMpVideo() As MPSendMpVideoByTag
        Dim newData As New MPSendMpVideoByTag
        newData.filter = filter
        newData.mpvideo = New MediaID
        newData.mpvideo.media_id = Me.video.media_id
        Return newData
    End Function
End Class

Public Class MPSendMpVideoByTag
    Inherits SendMpVideo

    Sub New()
        filter = New MPBatchSendFilter
    End Sub

    Public Property filter As Evvivia.WeChat.MPBatchSendFilter
End Class
