' Stand-in for the host's system commands (Syscmd): a command does its one plain thing; a
' command the host stand-in has no work for writes its name to the Output window.
Partial Public Class SyscmdSet
    Public ReadOnly Property Project As New SyscmdProject
    Public ReadOnly Property Row As New SyscmdRow
    Public ReadOnly Property Filter As New SyscmdFilter
End Class

Partial Public Class SyscmdProject
    ''' <summary>Closes the project: saves its tables, closes its forms and the main window.</summary>
    Public Sub [Exit]()
        HostProject.Close()
    End Sub

    Public Sub ExportToExcel()
        Output.Show("Syscmd.Project.ExportToExcel")
    End Sub
End Class

''' <summary>Row commands on the current table's current row.</summary>
Partial Public Class SyscmdRow
    Public Sub Delete()
        CurrentTable.Current?.DataRow.Delete()
    End Sub

    ''' <summary>Adds a row in place of the current one, which moves down.</summary>
    Public Sub Insert()
        Dim t As Table = CurrentTable, at As Integer = t.Position
        If t.AddNew() IsNot Nothing Then t.Reorder(t.Position, Math.Min(at, t.Position))
    End Sub

    Public Sub MoveUp()
        Move(-1)
    End Sub

    Public Sub MoveDown()
        Move(1)
    End Sub

    ''' <summary>Moves the current row up (-1) or down (1), as dragging it does; the grid's current cell follows.</summary>
    Private Sub Move(by As Integer)
        Dim t As Table = CurrentTable, n As Integer = t.Position + by
        If n < 0 OrElse n >= t.View.Count Then Return
        t.MoveRow(t.Position, n)
        If t.Grid.CurrentCell IsNot Nothing Then t.Grid.CurrentCell = t.Grid(t.Grid.CurrentCell.ColumnIndex, n)
    End Sub
End Class

Partial Public Class SyscmdFilter
    Public Sub UnFilter()
        CurrentTable.Filter = ""
    End Sub

    Public Sub Advanced()
        Output.Show("Syscmd.Filter.Advanced")
    End Sub
End Class
