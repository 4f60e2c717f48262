' Stand-in for the host's DataTable: a System.Data table filled from and saved to the
' application's SQLite database, raising its table events to the part the project file names.
Partial Public Class DataTable
    Public ReadOnly Property Name As String
    ''' <summary>The part whose UserCode holds this table's events.</summary>
    Public ReadOnly Property Part As String
    ''' <summary>The loaded rows, with the system columns _Identify and _SortKey first.</summary>
    Public ReadOnly Property BaseTable As New System.Data.DataTable
    Public ReadOnly Property DataCols As New NamedSet(Of DataCol)
    ''' <summary>The WHERE of the rows Load brings in; empty loads all.</summary>
    Public Property LoadFilter As String = ""

    ''' <summary>The table of the project file's element x (and the columns its database table has beyond them), loading the rows of loadFilter, or of selectString when one is given.</summary>
    Friend Sub New(x As XElement, loadFilter As String, Optional selectString As String = "")
        Name = x.@Name
        Part = x.@Part
        BaseTable.TableName = Name
        BaseTable.Columns.Add("_Identify", GetType(Integer))
        BaseTable.Columns.Add("_SortKey", GetType(Integer))
        Dim ddl As String = "CREATE TABLE [" & Name & "] (_Identify INTEGER PRIMARY KEY, _SortKey INTEGER"
        For Each c As XElement In x.Elements("Column")
            Dim t As String = If(c.@Type, "String")
            BaseTable.Columns.Add(c.@Name, Type.GetType("System." & If(t = "Integer", "Int32", If(t = "Date", "DateTime", t))))
            DataCols.Add(New DataCol(Me, c.@Name) With {.Attach = c.@Button = "File"})
            ddl &= ", [" & c.@Name & "] " & If(t = "String", "TEXT", t)
        Next
        If x.@Select Is Nothing AndAlso CLng(HostProject.Sql("SELECT count(*) FROM sqlite_master WHERE type = 'table' AND name = @p0", Name).ExecuteScalar()) = 0 Then
            ' A missing table is created with the rows the project file ships for it (a query table has none of its own).
            HostProject.Sql(ddl & ")").ExecuteNonQuery()
            For Each r As XElement In x.Elements("Row")
                Dim dr As System.Data.DataRow = BaseTable.NewRow()
                For Each a As XAttribute In r.Attributes()
                    dr(a.Name.LocalName) = a.Value
                Next
                dr("_SortKey") = BaseTable.Rows.Count + 1
                BaseTable.Rows.Add(dr)
            Next
            Save()
        End If
        For Each c As KeyValuePair(Of String, String) In Columns(Name).Where(Function(v) Not BaseTable.Columns.Contains(v.Key))
            BaseTable.Columns.Add(c.Key, TypeOfColumn(c.Value))
            DataCols.Add(New DataCol(Me, c.Key))
        Next
        Me.LoadFilter = If(loadFilter, "")
        If selectString > "" Then Fill(selectString) Else Load()
        AddHandler BaseTable.ColumnChanging, AddressOf Bound
    End Sub

    Private Writing As Boolean

    ''' <summary>Writes a cell for the DataRow stand-in, which has raised the events itself.</summary>
    Friend Sub Put(r As System.Data.DataRow, col As String, value As Object)
        Dim was As Boolean = Writing
        Writing = True
        r(col) = value
        Writing = was
    End Sub

    ''' <summary>A cell written by a bound control (the grid, ...) goes through DataRow, raising the cell events.</summary>
    Private Sub Bound(sender As Object, e As Data.DataColumnChangeEventArgs)
        If Writing OrElse e.Column.Ordinal < 2 OrElse e.Row.RowState = Data.DataRowState.Detached Then Return
        Writing = True
        Try
            Dim r As New DataRow(Me, e.Row)
            r(e.Column.ColumnName) = e.ProposedValue
            e.ProposedValue = e.Row(e.Column)
        Finally
            Writing = False
        End Try
    End Sub

    ''' <summary>Loads the rows of LoadFilter from the database, in _SortKey order.</summary>
    Public Sub Load()
        BaseTable.Clear()
        Using r As Data.IDataReader = HostProject.Sql("SELECT * FROM [" & Name & "]" & If(LoadFilter > "", " WHERE " & LoadFilter, "") & " ORDER BY _SortKey").ExecuteReader()
            ReadRows(r)
        End Using
    End Sub

    ''' <summary>Adds the rows a reader reads as loaded (unchanged) rows.</summary>
    Friend Sub ReadRows(r As Data.IDataReader)
        While r.Read()
            Dim dr As System.Data.DataRow = BaseTable.NewRow()
            For i As Integer = 0 To r.FieldCount - 1
                Dim c As Data.DataColumn = BaseTable.Columns(r.GetName(i))
                If c IsNot Nothing AndAlso Not r.IsDBNull(i) Then dr(c) = Convert.ChangeType(r.GetValue(i), c.DataType)
            Next
            BaseTable.Rows.Add(dr)
        End While
        BaseTable.AcceptChanges()
    End Sub

    ''' <summary>Writes the added, changed and deleted rows back (BeforeSaveDataRow may cancel a row, AfterSaveDataRow follows it); a new row gets its _Identify.</summary>
    Public Sub Save()
        SaveRows(BaseTable.Rows.Cast(Of System.Data.DataRow)().ToList())
    End Sub

    Friend Sub SaveRows(rows As IEnumerable(Of System.Data.DataRow))
        Dim cols As List(Of String) = BaseTable.Columns.Cast(Of Data.DataColumn)().Skip(1).Select(Function(c) "[" & c.ColumnName & "]").ToList()
        For Each dr As System.Data.DataRow In rows
            dr.EndEdit() ' the edit the grid keeps open in its current row is saved too
            If dr.RowState = Data.DataRowState.Deleted Then
                HostProject.Sql("DELETE FROM [" & Name & "] WHERE _Identify = @p0", dr("_Identify", Data.DataRowVersion.Original)).ExecuteNonQuery()
            ElseIf dr.RowState <> Data.DataRowState.Unchanged Then
                Dim e As New DataRowEventArgs With {.DataTable = Me, .DataRow = New DataRow(Me, dr)}
                HostProject.Raise(Part, "BeforeSaveDataRow", e)
                If e.Cancel Then Continue For
                Dim values As New List(Of Object)(dr.ItemArray.Skip(1))
                If dr.RowState = Data.DataRowState.Added Then
                    HostProject.Sql("INSERT INTO [" & Name & "] (" & String.Join(", ", cols) & ") VALUES (" & String.Join(", ", cols.Select(Function(c, i) "@p" & i)) & ")", values.ToArray()).ExecuteNonQuery()
                    dr("_Identify") = CInt(HostProject.Sql("SELECT last_insert_rowid()").ExecuteScalar())
                Else
                    values.Add(dr("_Identify"))
                    HostProject.Sql("UPDATE [" & Name & "] SET " & String.Join(", ", cols.Select(Function(c, i) c & " = @p" & i)) & " WHERE _Identify = @p" & cols.Count, values.ToArray()).ExecuteNonQuery()
                End If
                dr.AcceptChanges()
                HostProject.Raise(Part, "AfterSaveDataRow", e)
            End If
            dr.AcceptChanges()
        Next
    End Sub

    ''' <summary>The loaded rows that match filter, in sort order (default: _SortKey).</summary>
    Public Function [Select](filter As String, Optional sort As String = "") As List(Of DataRow)
        Return BaseTable.Select(filter, If(sort > "" OrElse Not BaseTable.Columns.Contains("_SortKey"), sort, "_SortKey")).Select(Function(r) New DataRow(Me, r)).ToList()
    End Function

    ''' <summary>The index-th loaded row that matches filter in sort order, or Nothing.</summary>
    Public Function Find(filter As String, Optional sort As String = "", Optional index As Integer = 0) As DataRow
        Dim rows As List(Of DataRow) = Me.Select(filter, sort)
        Return If(index < rows.Count, rows(index), Nothing)
    End Function

    ''' <summary>An aggregate over the loaded rows that match filter; Nothing when there is no value.</summary>
    Public Function Compute(expression As String, Optional filter As String = "") As Object
        Dim v As Object = BaseTable.Compute(expression, filter)
        Return If(IsDBNull(v), Nothing, v)
    End Function

    ''' <summary>GetValues as "a|b|c".</summary>
    Public Function GetComboListString(col As String, Optional filter As String = "", Optional sort As String = "") As String
        Return String.Join("|", GetValues(col, filter, sort))
    End Function

    ''' <summary>The distinct non-empty values of col in the rows that match filter.</summary>
    Public Function GetValues(col As String, Optional filter As String = "", Optional sort As String = "") As List(Of String)
        Return Me.Select(filter, sort).Select(Function(r) CStr(r(col))).Where(Function(s) s > "").Distinct().ToList()
    End Function

    Public ReadOnly Property DataRows As List(Of DataRow)
        Get
            Return Me.Select("")
        End Get
    End Property

    ''' <summary>Adds a row as the last one: DataRowAdding (may cancel), then DataRowAdded.</summary>
    Public Function AddNew() As DataRow
        Return AddRow(Nothing)
    End Function

    ''' <summary>
    ''' Adds a row as the last one: the new row has the values init writes (a related table's key)
    ''' before DataRowAdding, which sees the row and may cancel; then it joins the table and
    ''' DataRowAdded is raised. Its _Identify stays empty until it is saved.
    ''' </summary>
    Friend Function AddRow(init As Action(Of System.Data.DataRow)) As DataRow
        Dim dr As System.Data.DataRow = BaseTable.NewRow()
        init?.Invoke(dr)
        Dim e As New DataRowEventArgs With {.DataTable = Me, .DataRow = New DataRow(Me, dr)}
        HostProject.Raise(Part, "DataRowAdding", e)
        If e.Cancel Then Return Nothing
        dr("_SortKey") = CInt(Compute("Max(_SortKey)")) + 1
        BaseTable.Rows.Add(dr)
        HostProject.Raise(Part, "DataRowAdded", e)
        Return e.DataRow
    End Function
End Class
