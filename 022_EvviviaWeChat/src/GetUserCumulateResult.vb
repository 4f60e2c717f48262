''' <summary>
''' Adds to MmsgResult a settable list of UserSummary rows, which stays Nothing until assigned.
''' </summary>
Public Class GetUserCumulateResult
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
