' Stand-in for the host's Row and Col: a row and a column of a Table (grid).
Partial Public Class Row
    Public Property Table As Table
    Public Property DataRow As DataRow

    Default Public Property Item(col As String) As Object
        Get
            Return DataRow(col)
        End Get
        Set(value As Object)
            DataRow(col) = value
        End Set
    End Property

    ''' <summary>The row's index among the Table's rows.</summary>
    Public Function Index() As Integer
        Return Table.Rows.FindIndex(Function(r) r.DataRow.BaseRow Is DataRow.BaseRow)
    End Function
End Class

Partial Public Class Col
    Public Property Table As Table
    Public Property Name As String
    ''' <summary>The drop-down list the cell editor offers, "a|b|c".</summary>
    Public Property ComboList As String = ""
End Class
