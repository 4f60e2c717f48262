''' <summary>
''' Pic_photo_or_album event; inherits the SendPicsInfo parsing of QYRequestEventPicSysphoto and
''' changes only the Event name.
''' </summary>
<Serializable()> _
Public Class QYRequestEventPicPhotoOrAlbum
    Inherits QYRequestEventPicSysphoto

    Public Overrides ReadOnly Property [Event] As String
        Get
            Return MessageEventType.pic_photo_or_album.ToString
        End Get
    End Property
End Class
