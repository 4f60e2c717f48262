Public Class MPSendVideoByUserList
    Inherits SendVideoBase

    Sub New()
        touser = New List(Of String)
    End Sub

    Public Property touser As List(Of String)

    ''' <summary>
    ''' Builds the mpvideo form for a user-list send, copying media_id, title and description.
    ''' video must not be Nothing.
    ''' </summary>
    Function ToMpVideo() As MPSendMpVideoByUserList
        Dim newData As New MPSendMpVideoByUserList
        ' The list is shared, not copied, so later changes to either touser show in both.
        newData.touser = Me.touser
        newData.mpvideo = New SendVideoObject
        newData.mpvideo.media_id = Me.video.media_id
        newData.mpvideo.title = Me.video.title
        newData.mpvideo.description = Me.video.description
        Return newData
    End Function

End Class


Public Class MPSendMpVideoByUserList
    Inherits SendMpVideoByUserList

    Sub New()
        touser = New List(Of String)
    End Sub

    Public Property touser As List(Of String)

End Class
