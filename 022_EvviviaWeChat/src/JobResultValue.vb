''' <summary>
''' Result object adding a userid string and integer action and partyid to MmsgResult.
''' </summary>
Public Class JobResultValue
    Inherits MmsgResult

    Public Property userid As String

    Public Property action As Integer

    Public Property partyid As Integer

End Class
