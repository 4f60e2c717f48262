''' <summary>
''' Same shape as the cumulate result: a settable UserSummary list on MmsgResult, Nothing until
''' assigned.
''' </summary>
Public Class GetUserSummaryResult
    Inherits MmsgResult

    Private _list As List(Of UserSummary)

    Public Property list() As List(Of UserSummary)
        Get
            Return Me._list
        End Get
        Set(ByVal value As List(Of UserSummary))
            Me._list = value
        End Set
    End Property
End Class
