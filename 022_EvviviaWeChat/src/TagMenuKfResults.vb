''' <summary>
''' Holds result shapes for tag, conditional-menu and customer-service list replies, each extending
''' MmsgResult. The service list splits into internal and external WeChatQYKfValue groups.
''' </summary>
Public Class MmsgUserTagResult
    Inherits MmsgResult
    Public Property tagid As Integer
    Public Property tag As MPTagValue
End Class

Public Class MmsgGetMpTagListResult
    Inherits MmsgResult
    Public Property tags As List(Of MPTagValue)
End Class
Public Class MmsgGetMpUserTagsResult
    Inherits MmsgResult
    ''' <summary>
    ''' Holds bare Integer tag ids, unlike the MPTagValue objects in the tag list result.
    ''' </summary>
    Public Property tags As List(Of Integer)
End Class

Public Class MmsgGetQyUserTagsResult
    Inherits MmsgResult
    Public Property taglist As List(Of TagValue)
End Class
Public Class MmsgAddConditionalMenuResult
    Inherits MmsgResult
    Public Property menuid As String
End Class
Public Class MmsgQYGetKfListResult
    Inherits MmsgResult
    Public Property [internal] As WeChatQYKfValue
    Public Property external As WeChatQYKfValue
End Class
Public Class WeChatQYKfValue
    Inherits EntityBase
    ''' <summary>
    ''' Holds string ids for users, while party and tag hold integer ids.
    ''' </summary>
    Public Property user As List(Of String)
    Public Property party As List(Of Integer)
    Public Property tag As List(Of Integer)
End Class
