' Stand-in for the host's members of unsaved changes and of a Table's own settings that the
' Printing forms call: reject, accept and test a DataTable's changes, its caption, ReplaceFor on
' the loaded rows, saving all tables, a Table's aggregate over its shown rows and its edit switch.

Partial Public Class DataTable
    ''' <summary>Drops the changes since the last load or save.</summary>
    Public Sub RejectChanges()
        BaseTable.RejectChanges()
    End Sub

    ''' <summary>Takes the changes as saved, without writing them.</summary>
    Public Sub AcceptChanges()
        BaseTable.AcceptChanges()
    End Sub

    Public ReadOnly Property HasChanges As Boolean
        Get
            Return BaseTable.GetChanges() IsNot Nothing
        End Get
    End Property

    ''' <summary>The table's caption: the project file's Caption ("" when none).</summary>
    Public ReadOnly Property Caption As String
        Get
            Return If(HostProject.Xml.Elements("Table").FirstOrDefault(Function(x) x.@Name = Name)?.@Caption, "")
        End Get
    End Property

    ''' <summary>Sets a column to a value in the loaded rows that match filter.</summary>
    Public Sub ReplaceFor(col As String, value As Object, filter As String)
        For Each r As DataRow In Me.Select(filter)
            r(col) = value
        Next
    End Sub

    ''' <summary>Loads the rows of LoadFilter; with discardChanges False the unsaved changes are saved first. The second argument is the host's and unused.</summary>
    Public Sub Load(discardChanges As Boolean, unused As Object)
        If Not discardChanges Then Save()
        Load()
    End Sub
End Class

Partial Public Class DataTableSet
    Public Sub Save()
        For Each t As DataTable In Me
            t.Save()
        Next
    End Sub
End Class

Partial Public Class Table
    Public Property AllowEdit As Boolean = True

    ''' <summary>An aggregate over the rows the table shows (within its Filter).</summary>
    Public Function Compute(expression As String) As Object
        Return DataTable.Compute(expression, View.RowFilter)
    End Function
End Class

Partial Public Class Col
    Public Property AllowEdit As Boolean = True
End Class
