''' <summary>
''' Result type that adds a single short_url string to MmsgResult.
''' </summary>
Public Class TrunToShortUrlResult
    Inherits MmsgResult
    Public Property short_url As String

End Class
