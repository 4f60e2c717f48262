''' <summary>
''' Result that adds invaliduser, a string list left Nothing until set, to MmsgResult.
''' </summary>
Public Class SetQyChatMuteListResult
    Inherits MmsgResult

    Public Property invaliduser As List(Of String)
End Class
