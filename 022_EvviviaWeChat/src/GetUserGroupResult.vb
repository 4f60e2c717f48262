''' <summary>
''' Result object adding one integer groupid to the fields inherited from MmsgResult.
''' </summary>
Public Class GetUserGroupResult
    Inherits MmsgResult

    Public Property groupid As Integer


End Class
