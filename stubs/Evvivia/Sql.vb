' Stand-in for the host's SQL members of DataTable (SQLFind, SQLSelect, SQLCompute, SQLReplaceFor,
' SQLDeleteFor, SQLGetValues, SQLGetComboListString): they query the application's database, not
' the loaded rows; a row they return is a read-only copy. Also the DataTables set's Load and
' Unload, and the DataRow members that compare a row with its saved state.
Partial Public Class DataTable
    ''' <summary>The kind of database the table comes from: 2 (quoted dates, booleans as 1/0).</summary>
    Public ReadOnly Property SourceType As Integer = 2

    ''' <summary>The rows of the database table that match filter, as a read-only table.</summary>
    Private Function Query(columns As String, filter As String, sort As String) As DataTable
        Using r As Data.IDataReader = HostProject.Sql("SELECT " & columns & " FROM [" & Name & "]" & If(filter > "", " WHERE " & filter, "") & If(sort > "", " ORDER BY " & sort, "")).ExecuteReader()
            Return New DataTable(Name, r, False)
        End Using
    End Function

    ''' <summary>The index-th saved row that matches filter in sort order, or Nothing.</summary>
    Public Function SQLFind(filter As String, Optional sort As String = "", Optional index As Integer = 0) As DataRow
        Dim rows As List(Of DataRow) = SQLSelect(filter, sort)
        Return If(index < rows.Count, rows(index), Nothing)
    End Function

    Public Function SQLSelect(filter As String, Optional sort As String = "", Optional columns As String = "") As List(Of DataRow)
        Return Query(If(columns > "", columns, "*"), filter, sort).DataRows
    End Function

    ''' <summary>An aggregate over the saved rows that match filter; Nothing when there is no value.</summary>
    Public Function SQLCompute(expression As String, Optional filter As String = "") As Object
        Dim v As Object = HostProject.Sql("SELECT " & expression & " FROM [" & Name & "]" & If(filter > "", " WHERE " & filter, "")).ExecuteScalar()
        Return If(IsDBNull(v), Nothing, v)
    End Function

    ''' <summary>Sets col to value in the saved rows that match filter; the loaded rows stay as they are (the last argument, which the parts pass as False, changes nothing here).</summary>
    Public Function SQLReplaceFor(col As String, value As Object, Optional filter As String = "", Optional flag As Boolean = True) As Integer
        Return HostProject.Sql("UPDATE [" & Name & "] SET [" & col & "] = @p0" & If(filter > "", " WHERE " & filter, ""), value).ExecuteNonQuery()
    End Function

    ''' <summary>Deletes the saved rows that match filter; the loaded rows stay.</summary>
    Public Function SQLDeleteFor(filter As String) As Integer
        Return HostProject.Sql("DELETE FROM [" & Name & "]" & If(filter > "", " WHERE " & filter, "")).ExecuteNonQuery()
    End Function

    ''' <summary>The distinct non-empty values of col in the saved rows that match filter.</summary>
    Public Function SQLGetValues(col As String, Optional filter As String = "", Optional sort As String = "") As List(Of String)
        Return Query("DISTINCT [" & col & "]", If(filter > "", "(" & filter & ") AND ", "") & "[" & col & "] <> ''", sort).DataRows.Select(Function(r) CStr(r(col))).ToList()
    End Function

    Public Function SQLGetComboListString(col As String, Optional filter As String = "", Optional sort As String = "") As String
        Return String.Join("|", SQLGetValues(col, filter, sort))
    End Function

    ''' <summary>Deletes the loaded rows that match filter.</summary>
    Public Sub DeleteFor(filter As String)
        For Each r As DataRow In Me.Select(filter)
            r.BaseRow.Delete()
        Next
    End Sub
End Class

''' <summary>The project's loaded tables (the global DataTables).</summary>
Public Class DataTableSet
    Inherits NamedSet(Of DataTable)

    ''' <summary>A table of that name is loaded (a name of any type: the parts pass late-bound ones).</summary>
    Public Shadows Function Contains(name As Object) As Boolean
        Return MyBase.Contains(CStr(name))
    End Function

    Public Sub Unload(name As String)
        Remove(name)
        Tables.Remove(name)
    End Sub
End Class

Partial Public Class DataRow
    Public ReadOnly Property RowState As DataRowState
        Get
            Return CType(BaseRow.RowState, DataRowState)
        End Get
    End Property

    ''' <summary>Reads the row again from the database, dropping its unsaved changes.</summary>
    Public Sub Load(Optional discardChanges As Boolean = True)
        Using r As Data.IDataReader = HostProject.Sql("SELECT * FROM [" & DataTable.Name & "] WHERE _Identify = @p0", BaseRow("_Identify")).ExecuteReader()
            If Not r.Read() Then Return
            For i As Integer = 0 To r.FieldCount - 1
                If BaseRow.Table.Columns.Contains(r.GetName(i)) Then DataTable.Put(BaseRow, r.GetName(i), If(r.IsDBNull(i), DBNull.Value, Convert.ChangeType(r.GetValue(i), BaseRow.Table.Columns(r.GetName(i)).DataType)))
            Next
        End Using
        BaseRow.AcceptChanges()
    End Sub

    ''' <summary>Marks a cell with an error message, which the grid shows.</summary>
    Public Sub SetError(col As String, message As String)
        BaseRow.SetColumnError(col, message)
    End Sub

    ''' <summary>The cell as it was saved (loaded), before the row's changes.</summary>
    Public Function OriginalValue(col As String) As Object
        Return If(BaseRow.HasVersion(Data.DataRowVersion.Original), BaseRow(col, Data.DataRowVersion.Original), Nothing)
    End Function

    Public Function OriginalIsNull(col As String) As Boolean
        Return IsDBNull(If(OriginalValue(col), DBNull.Value))
    End Function
End Class

Partial Public Class DataCol
    ''' <summary>The column's header text in the grid (its name when empty), shown after BuildHeader.</summary>
    Public Property Caption As String = ""
End Class

Partial Public Class DataTable
    ''' <summary>Shows each column's Caption as its grid header.</summary>
    Public Sub BuildHeader()
        For Each c As DataCol In DataCols
            If Tables.Contains(Name) AndAlso Tables(Name).Grid.Columns.Contains(c.Name) Then Tables(Name).Grid.Columns(c.Name).HeaderText = If(c.Caption > "", c.Caption, c.Name)
        Next
    End Sub
End Class
