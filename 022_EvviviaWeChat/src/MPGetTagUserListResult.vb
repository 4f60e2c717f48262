''' <summary>
''' Result holding a count, an MPTagUserData whose openid list carries the ids, and a next_openid
''' string.
''' </summary>
Public Class MPGetTagUserListResult
    Inherits MmsgResult

    Public Property count As Integer

    Public Property data As MPTagUserData

    Public Property next_openid As String


End Class
Public Class MPTagUserData
    Inherits EntityBase

    Public Property openid As List(Of String)

End Class
