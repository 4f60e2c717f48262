''' <summary>
''' Holds a template send result: the MmsgResult base plus a numeric msg_id.
''' </summary>
Public Class MPSendTemplateResult
    Inherits MmsgResult
    Public Property msg_id As Long
End Class
