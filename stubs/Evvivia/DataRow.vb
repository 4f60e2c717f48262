' Stand-in for the host's DataRow: a row of a DataTable whose cell changes raise the table events.
Partial Public Class DataRow
    Public ReadOnly Property DataTable As DataTable
    Public ReadOnly Property BaseRow As System.Data.DataRow

    Friend Sub New(dt As DataTable, r As System.Data.DataRow)
        DataTable = dt
        BaseRow = r
    End Sub

    ''' <summary>
    ''' A cell; a null one reads as its type's empty value ("", 0, False; Nothing for dates).
    ''' Setting a new value raises DataColChanging (may cancel or change NewValue), then DataColChanged.
    ''' </summary>
    Default Public Property Item(col As String) As Object
        Get
            Dim v As Object = BaseRow(col)
            If Not IsDBNull(v) Then Return v
            Dim t As Type = BaseRow.Table.Columns(col).DataType
            Return If(t Is GetType(String), "", If(t Is GetType(Date), Nothing, Activator.CreateInstance(t)))
        End Get
        Set(value As Object)
            If Equals(BaseRow(col), ToCell(col, value)) Then Return
            Dim e As New DataColEventArgs With {.DataTable = DataTable, .DataRow = Me, .DataCol = DataTable.DataCols(col), .OldValue = Item(col), .NewValue = value}
            HostProject.Raise(DataTable.Part, "DataColChanging", e)
            If e.Cancel OrElse Equals(BaseRow(col), ToCell(col, e.NewValue)) Then Return
            DataTable.Put(BaseRow, col, ToCell(col, e.NewValue))
            HostProject.Raise(DataTable.Part, "DataColChanged", e)
        End Set
    End Property

    ''' <summary>A value as the column stores it: Nothing, or "" in a non-text column, is null.</summary>
    Private Function ToCell(col As String, value As Object) As Object
        Dim t As Type = BaseRow.Table.Columns(col).DataType
        If value Is Nothing OrElse IsDBNull(value) OrElse (t IsNot GetType(String) AndAlso TypeOf value Is String AndAlso CStr(value) = "") Then Return DBNull.Value
        Return Convert.ChangeType(value, t)
    End Function

    Public Function IsNull(col As String) As Boolean
        Return BaseRow.IsNull(col)
    End Function

    ''' <summary>Deletes the row: BeforeDeleteDataRow, then DataRowDeleting (either may cancel).</summary>
    Public Sub Delete()
        Dim e As New DataRowEventArgs With {.DataTable = DataTable, .DataRow = Me}
        HostProject.Raise(DataTable.Part, "BeforeDeleteDataRow", e)
        If Not e.Cancel Then HostProject.Raise(DataTable.Part, "DataRowDeleting", e)
        If Not e.Cancel Then BaseRow.Delete()
    End Sub
End Class
