''' <summary>
''' Result adding invalidlist as one string and invalidparty as an integer list.
''' </summary>
Public Class QyTagUsersResult
    Inherits MmsgResult

    Public Property invalidlist As String

    Public Property invalidparty As List(Of Integer)

End Class
