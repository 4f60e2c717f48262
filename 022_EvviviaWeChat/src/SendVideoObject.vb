Imports System.Xml.Serialization

''' <summary>
''' Inherits MediaID, so the serialized object holds media_id as well as title and description.
''' </summary>
Public Class SendVideoObject
    Inherits MediaID

    '   "video":{
    '              "media_id":"MEDIA_ID",
    '     "title":"TITLE",
    '     "description":"DESCRIPTION"
    ' } 

    ''' <summary>
    ''' 视频消息的标题
    ''' </summary>
    ''' <remarks></remarks>
    Public Property title As String
    ''' <summary>
    ''' 视频消息的描述
    ''' </summary>
    ''' <remarks></remarks>
    Public Property description As String

End Class
