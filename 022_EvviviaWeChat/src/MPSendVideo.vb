''' <summary>
''' Video message for one touser; ToMpVideo builds an MPSendMpVideo copying only touser and
''' video.media_id, dropping customservice, so video must be set first.
''' </summary>
Public Class MPSendVideo
    Inherits SendVideoBase

    Public Property touser As String

    Public Property customservice As MPSendMessageKf

    Function ToMpVideo() As MPSendMpVideo
        Dim newData As New MPSendMpVideo
        newData.touser = Me.touser
        newData.mpvideo = New MediaID
        newData.mpvideo.media_id = Me.video.media_id
        Return newData
    End Function
End Class


Public Class MPSendMpVideo
    Inherits SendMpVideo

    Public Property touser As String

End Class
