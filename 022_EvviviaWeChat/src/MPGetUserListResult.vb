''' <summary>
''' Same shape as the tag user list result, plus a total. UserListData holds the openid strings.
''' </summary>
Public Class GetUserListResult
    Inherits MmsgResult

    Public Property total As Integer

    Public Property count As Integer

    Public Property data As UserListData

    Public Property next_openid As String


End Class
Public Class UserListData
    Inherits EntityBase

    Public Property openid As List(Of String)

End Class
