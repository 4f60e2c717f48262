' Stand-in for the host's DataCol: a column of a DataTable.
Partial Public Class DataCol
    Public ReadOnly Property DataTable As DataTable
    Public ReadOnly Property Name As String

    Friend Sub New(dt As DataTable, colName As String)
        DataTable = dt
        Name = colName
    End Sub

    ''' <summary>Raises DataColChanged for this column on each row that matches filter, in row order.</summary>
    Public Sub RaiseDataColChanged(Optional filter As String = "")
        For Each r As DataRow In DataTable.Select(filter)
            RaiseDataColChanged(r)
        Next
    End Sub

    ''' <summary>Raises DataColChanged for this column on one row.</summary>
    Public Sub RaiseDataColChanged(r As DataRow)
        HostProject.Raise(DataTable.Part, "DataColChanged", New DataColEventArgs With {.DataTable = DataTable, .DataRow = r, .DataCol = Me, .OldValue = r(Name), .NewValue = r(Name)})
    End Sub
End Class
