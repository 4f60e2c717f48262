' Stand-in for the host's Table (the grid view of a DataTable): the host program is not in the
' repo. 030's Table.vb adds the ImportMapping lookup to this class; Grid.vb adds the grid.
Partial Public Class Table

    ''' <summary>The table's import mappings, by name.</summary>
    Friend _ImportMappings As New Dictionary(Of String, ImportMappingInfo)(StringComparer.OrdinalIgnoreCase)

    Public ReadOnly Property Name As String
    Public ReadOnly Property DataTable As DataTable
    ''' <summary>The rows shown, in Sort order (none set: _SortKey), within Filter.</summary>
    Public ReadOnly Property View As System.Data.DataView
    Public ReadOnly Property Cols As New NamedSet(Of Col)
    Private _Position As Integer

    ''' <summary>The index of the current row; a change raises CurrentChanged, and a related table follows it (Relations.vb).</summary>
    Public Property Position As Integer
        Get
            Return _Position
        End Get
        Set(value As Integer)
            Dim changed As Boolean = value <> _Position
            _Position = value
            PositionChanged()
            RaiseEvent Moved()
            If changed Then HostProject.Raise(DataTable.Part, "CurrentChanged", New TableEventArgs With {.Table = Me})
        End Set
    End Property
    ''' <summary>Raised when Position is set (bound form controls show the current row).</summary>
    Friend Event Moved As Action
    Partial Private Sub PositionChanged()
    End Sub
    Partial Private Sub Link(r As System.Data.DataRow)
    End Sub

    Friend Sub New(dt As DataTable)
        Name = dt.Name
        DataTable = dt
        View = New System.Data.DataView(dt.BaseTable, "", "_SortKey", Data.DataViewRowState.CurrentRows)
        For Each c As DataCol In dt.DataCols
            Cols.Add(New Col With {.Table = Me, .Name = c.Name})
        Next
    End Sub

    Public ReadOnly Property Rows As RowCollection
        Get
            Return New RowCollection(Me, View.Cast(Of Data.DataRowView)().Select(Function(v) New Row With {.Table = Me, .DataRow = New DataRow(DataTable, v.Row)}))
        End Get
    End Property

    Public ReadOnly Property Current As Row
        Get
            Return If(Position < View.Count, Rows(Position), Nothing)
        End Get
    End Property

    Public Property Filter As String
        Get
            Return View.RowFilter
        End Get
        Set(value As String)
            View.RowFilter = value
            PositionChanged() ' the related tables follow the current row the filter leaves
        End Set
    End Property

    Public Property Sort As String
        Get
            Return If(View.Sort = "_SortKey", "", View.Sort)
        End Get
        Set(value As String)
            View.Sort = If(value > "", value, "_SortKey")
        End Set
    End Property

    ''' <summary>Adds a row at the end and makes it the current one.</summary>
    Public Function AddNew() As Row
        Dim r As DataRow = DataTable.AddRow(Sub(dr) Link(dr))
        If r Is Nothing Then Return Nothing
        Position = Rows.FindIndex(Function(x) x.DataRow.BaseRow Is r.BaseRow)
        Return Current
    End Function

    Public Sub Save()
        DataTable.Save()
    End Sub

    ' The edit path of a person's edit in the grid (Grid.vb's handlers call these).

    ''' <summary>Raises PrepareEdit, then StartEdit, for the cell about to be edited; False when a handler cancels.</summary>
    Public Function PrepareEdit(row As Integer, col As String) As Boolean
        Dim e As New RowColEventArgs With {.Table = Me, .Row = Rows(row), .Col = Cols(col), .IsFocusCell = True}
        HostProject.Raise(DataTable.Part, "PrepareEdit", e)
        If Not e.Cancel Then HostProject.Raise(DataTable.Part, "StartEdit", e)
        Return Not e.Cancel
    End Function

    ''' <summary>Raises ValidateEdit for the text typed into a cell; False when the handler refuses it.</summary>
    Public Function ValidateEdit(row As Integer, col As String, text As String) As Boolean
        Dim e As New ValidateEditEventArgs With {.Table = Me, .Row = Rows(row), .Col = Cols(col), .IsFocusCell = True, .Text = text}
        HostProject.Raise(DataTable.Part, "ValidateEdit", e)
        Return Not e.Cancel
    End Function

    ''' <summary>Moves a row, then raises AfterMoveRow.</summary>
    Public Sub MoveRow(oldIndex As Integer, newIndex As Integer)
        Reorder(oldIndex, newIndex)
        HostProject.Raise(DataTable.Part, "AfterMoveRow", New MoveRowEventArgs With {.Table = Me, .OldIndex = oldIndex, .NewIndex = newIndex})
    End Sub

    ''' <summary>Moves a row, renumbering _SortKey of the rows between, and makes it the current one.</summary>
    Friend Sub Reorder(oldIndex As Integer, newIndex As Integer)
        Dim rows As List(Of Row) = Me.Rows
        Dim keys As List(Of Object) = rows.Select(Function(r) r("_SortKey")).ToList()
        Dim moved As Row = rows(oldIndex)
        rows.RemoveAt(oldIndex)
        rows.Insert(newIndex, moved)
        For i As Integer = Math.Min(oldIndex, newIndex) To Math.Max(oldIndex, newIndex)
            rows(i).DataRow.BaseRow("_SortKey") = keys(i)
        Next
        Position = newIndex
    End Sub

    ''' <summary>A double click on a row's header.</summary>
    Public Sub DoubleClickRowHeader(row As Integer)
        Position = row
        HostProject.Raise(DataTable.Part, "DoubleClickRowHeader", New RowColEventArgs With {.Table = Me, .Row = Rows(row)})
    End Sub

End Class

''' <summary>A named import mapping of a table (stand-in: its name only).</summary>
Public Class ImportMappingInfo
    Public Property Name As String
End Class
