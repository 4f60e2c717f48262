''' <summary>
''' Result object adding a single integer type property to MmsgResult's fields.
''' </summary>
Public Class InvateUserResult
    Inherits MmsgResult

    Public Property type As Integer

End Class
