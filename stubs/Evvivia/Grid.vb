' Stand-in for the host's table grid: a DataGridView over the Table whose edits go through the
' Table's edit path, so a person's edit raises the table events.
Partial Public Class Table
    Private _Grid As C1.Win.C1FlexGrid.C1FlexGrid

    Public ReadOnly Property Grid As C1.Win.C1FlexGrid.C1FlexGrid
        Get
            If _Grid Is Nothing Then
                _Grid = New C1.Win.C1FlexGrid.C1FlexGrid With {.AllowUserToAddRows = False, .Dock = DockStyle.Fill}
                AddButtonColumns()
                AddCheckColumn()
                ' A write that moves its row (a sorted view) resets the grid's rows while the grid commits it: the edit
                ' has landed, so it ends here, before Mono's grid commits it again into the row now at that place.
                AddHandler View.ListChanged, Sub(s, e) If e.ListChangedType = ComponentModel.ListChangedType.ItemMoved Then _Grid.CancelEdit()
                _Grid.DataSource = View
                AddHandler _Grid.DataBindingComplete, Sub()
                                                          _Grid.Columns("_Identify").Visible = False
                                                          _Grid.Columns("_SortKey").Visible = False
                                                      End Sub
                AddHandler _Grid.CellBeginEdit, Sub(s, e) e.Cancel = Not (Editable(ColName(e.ColumnIndex)) AndAlso PrepareEdit(e.RowIndex, ColName(e.ColumnIndex)))
                AddHandler _Grid.EditingControlShowing, AddressOf ShowComboList
                AddHandler _Grid.CellValidating, AddressOf CheckCell
                ' Mono reports a double-click on a row header as the grid's MouseDoubleClick only.
                AddHandler _Grid.MouseDoubleClick, Sub(s, e)
                                                       Dim hit As DataGridView.HitTestInfo = _Grid.HitTest(e.X, e.Y)
                                                       If hit.Type = DataGridViewHitTestType.RowHeader Then DoubleClickRowHeader(hit.RowIndex)
                                                       If hit.Type = DataGridViewHitTestType.Cell Then DoubleClickCell(hit.RowIndex, ColName(hit.ColumnIndex))
                                                   End Sub
                AddHandler _Grid.Enter, Sub() CurrentTable = Me
                AddHandler _Grid.DataBindingComplete, Sub() StretchLastCol()
                ' An edit in progress is cancelled when a row goes, so that it lands in no other row.
                AddHandler DataTable.BaseTable.RowDeleting, Sub() _Grid.CancelEdit()
                AddHandler _Grid.CurrentCellChanged, Sub() If _Grid.CurrentCell IsNot Nothing Then Position = _Grid.CurrentCell.RowIndex
                AddHandler _Grid.UserDeletingRow, Sub(s, e)
                                                      e.Cancel = True
                                                      Rows(e.Row.Index).DataRow.Delete()
                                                  End Sub
                AddHandler _Grid.DataError, Sub(s, e) e.ThrowException = False
                AddHandler _Grid.CellClick, Sub(s, e) If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 AndAlso _Grid.DataSource Is View AndAlso Cols.Contains(ColName(e.ColumnIndex)) Then HostProject.Raise(DataTable.Part, "Click", New RowColEventArgs With {.Table = Me, .Row = Rows(e.RowIndex), .Col = Cols(ColName(e.ColumnIndex))})
                AddHandler _Grid.CellPainting, AddressOf PaintCell
                ' Mono reports a cell selected by setting its Selected as the grid's CellStateChanged only.
                AddHandler _Grid.SelectionChanged, Sub() RaiseSystemEvent(Me, SystemEventTypeEnum.AfterSelRangeChange)
                AddHandler _Grid.CellStateChanged, Sub() RaiseSystemEvent(Me, SystemEventTypeEnum.AfterSelRangeChange)
                AddHandler _Grid.MouseUp, AddressOf ShowContextMenu
                AddHandler _Grid.DataBindingComplete, AddressOf MarkNodes
                AddHandler _Grid.DataBindingComplete, Sub() MarkLevels()
                ' Bound from the start, also when not on a form.
                _Grid.BindingContext = New BindingContext
            End If
            Return _Grid
        End Get
    End Property

    Private Function ColName(index As Integer) As String
        Return _Grid.Columns(index).DataPropertyName
    End Function

    ''' <summary>The cell editor offers the column's ComboList as its drop-down list.</summary>
    Private Sub ShowComboList(sender As Object, e As DataGridViewEditingControlShowingEventArgs)
        Dim box As TextBox = TryCast(e.Control, TextBox)
        If box Is Nothing Then Return
        Dim list As String = Cols(ColName(_Grid.CurrentCell.ColumnIndex)).ComboList
        box.AutoCompleteCustomSource.Clear()
        box.AutoCompleteCustomSource.AddRange(list.Split("|"c))
        box.AutoCompleteSource = AutoCompleteSource.CustomSource
        box.AutoCompleteMode = If(list > "", AutoCompleteMode.SuggestAppend, AutoCompleteMode.None)
    End Sub

    ''' <summary>Edited text goes to ValidateEdit before the grid writes it (through DataTable.Bound).</summary>
    Private Sub CheckCell(sender As Object, e As DataGridViewCellValidatingEventArgs)
        Dim text As String = CStr(e.FormattedValue)
        If _Grid.IsCurrentCellInEditMode AndAlso text <> CStr(_Grid(e.ColumnIndex, e.RowIndex).FormattedValue) Then
            e.Cancel = Not ValidateEdit(e.RowIndex, ColName(e.ColumnIndex), text)
        End If
    End Sub
End Class
