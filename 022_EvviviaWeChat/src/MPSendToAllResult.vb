''' <summary>
''' Holds a send-to-all result: MmsgResult plus msg_id, msg_data_id and msg_status.
''' </summary>
Public Class MPSendToAllResult
    Inherits MmsgResult

    Public Property msg_id As Long

    Public Property msg_data_id As Long

    Public Property msg_status As String

End Class
