''' <summary>
''' Extends MmsgResult with one settable list of ArticleReadHour entries; no list exists until
''' something assigns it.
''' </summary>
Public Class GetUserReadHourResult
    Inherits MmsgResult

    Private _list As List(Of ArticleReadHour)

    Public Property list() As List(Of ArticleReadHour)
        Get
            Return Me._list
        End Get
        Set(ByVal value As List(Of ArticleReadHour))
            Me._list = value
        End Set
    End Property

 End Class
