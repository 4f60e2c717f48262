''' <summary>
''' Extends MmsgResult with one settable list of ArticleUserShare entries, left Nothing until a
''' caller sets it.
''' </summary>
Public Class GetUserShareResult
    Inherits MmsgResult

    Private _list As List(Of ArticleUserShare)

    Public Property list() As List(Of ArticleUserShare)
        Get
            Return Me._list
        End Get
        Set(ByVal value As List(Of ArticleUserShare))
            Me._list = value
        End Set
    End Property

End Class
