''' <summary>
''' Plain pair of userid and name strings with no base class.
''' </summary>
Public Class TagUser
    Public Property userid As String
    Public Property name As String
End Class
