' Stand-in for the host's table grid: a DataGridView over the Table whose edits go through the
' Table's edit path, so a person's edit raises the table events. A Table shown in several places
' (the main window, forms) keeps its one grid in the place shown last; each other place shows a
' plain grid over the same rows, and a click there brings the grid.
Partial Public Class Table
    Private _Grid As C1.Win.C1FlexGrid.C1FlexGrid
    ''' <summary>The places that show the table, the one shown last last.</summary>
    Private ReadOnly Places As New List(Of Control)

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
                ' A check box's tick is the cell's value at once, as typed text is after Enter (Mono's grid marks no tick dirty).
                AddHandler _Grid.CellContentClick, Sub() If TypeOf _Grid.CurrentCell Is DataGridViewCheckBoxCell AndAlso _Grid.IsCurrentCellInEditMode Then _Grid.CommitEdit(DataGridViewDataErrorContexts.Commit)
                ' Mono reports a double-click on a row header as the grid's MouseDoubleClick only.
                AddHandler _Grid.MouseDoubleClick, Sub(s, e)
                                                       Dim hit As DataGridView.HitTestInfo = _Grid.HitTest(e.X, e.Y)
                                                       If hit.Type = DataGridViewHitTestType.RowHeader Then DoubleClickRowHeader(hit.RowIndex)
                                                       If hit.Type = DataGridViewHitTestType.Cell Then DoubleClickCell(hit.RowIndex, ColName(hit.ColumnIndex))
                                                   End Sub
                ' Focus that comes back from another window raises no Enter; a click (either button) makes the table current too.
                AddHandler _Grid.Enter, Sub() CurrentTable = Me
                AddHandler _Grid.GotFocus, Sub() CurrentTable = Me
                AddHandler _Grid.MouseDown, Sub() CurrentTable = Me
                AddHandler _Grid.DataBindingComplete, Sub() StretchLastCol()
                ' An edit in progress is cancelled when a row goes, so that it lands in no other row.
                AddHandler DataTable.BaseTable.RowDeleting, Sub() _Grid.CancelEdit()
                ' A saved row is drawn anew (without the marks of its changes).
                AddHandler DataTable.BaseTable.RowChanged, Sub(s, e) If e.Action = Data.DataRowAction.Commit Then _Grid.Invalidate()
                AddHandler _Grid.CurrentCellChanged, Sub() If _Grid.CurrentCell IsNot Nothing Then Position = _Grid.CurrentCell.RowIndex
                ' Mono's grid moves its current cell without CurrentCellChanged when rows go.
                AddHandler _Grid.RowsRemoved, Sub() If _Grid.CurrentCell IsNot Nothing Then Position = _Grid.CurrentCell.RowIndex
                AddHandler _Grid.UserDeletingRow, Sub(s, e)
                                                      e.Cancel = True
                                                      If Editable() Then Rows(e.Row.Index).DataRow.Delete()
                                                  End Sub
                AddHandler _Grid.DataError, Sub(s, e)
                                                e.ThrowException = False
                                                Output.Show(e.Exception.Message)
                                            End Sub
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

    ''' <summary>Shows the grid in place; the place it leaves, if it still shows the table, shows a plain grid.</summary>
    Public Sub ShowIn(place As Control)
        Dim was As Control = Grid.Parent
        Places.Remove(place)
        Places.Add(place)
        If was Is place Then Return
        Clear(place)
        place.Controls.Add(_Grid)
        If Places.Contains(was) Then was.Controls.Add(PlainGrid(was))
    End Sub

    ''' <summary>A place no longer shows the table (its form closes, the main window shows another): the grid it held goes to the last place still on an open window.</summary>
    Public Sub Leave(place As Control)
        Dim held As Boolean = Grid.Parent Is place
        Places.Remove(place)
        Clear(place)
        Dim back As Control = Places.LastOrDefault(Function(p) If(p.FindForm()?.Visible, False))
        If held AndAlso back IsNot Nothing Then ShowIn(back)
    End Sub

    Private Sub Clear(place As Control)
        For Each g As DataGridView In place.Controls.OfType(Of DataGridView)().ToList()
            place.Controls.Remove(g)
            If g IsNot _Grid Then g.Dispose()
        Next
    End Sub

    ''' <summary>A read-only grid over the rows, with the grid's columns; a click on it brings the grid to its place.</summary>
    Private Function PlainGrid(place As Control) As DataGridView
        Dim g As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .BindingContext = New BindingContext, .DataSource = View}
        AddHandler g.DataBindingComplete, Sub()
                                              For Each c As DataGridViewColumn In g.Columns
                                                  c.Visible = _Grid.Columns.Contains(c.Name) AndAlso _Grid.Columns(c.Name).Visible
                                                  If c.Visible Then c.HeaderText = _Grid.Columns(c.Name).HeaderText
                                              Next
                                          End Sub
        AddHandler g.MouseDown, Sub() place.BeginInvoke(New Action(Sub() If Places.Contains(place) Then ShowIn(place)))
        Return g
    End Function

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

    ''' <summary>Edited text goes to ValidateEdit before the grid writes it (through DataTable.Bound); a null reads as "".</summary>
    Private Sub CheckCell(sender As Object, e As DataGridViewCellValidatingEventArgs)
        Dim text As String = Convert.ToString(e.FormattedValue)
        If _Grid.IsCurrentCellInEditMode AndAlso text <> Convert.ToString(_Grid(e.ColumnIndex, e.RowIndex).FormattedValue) Then
            e.Cancel = Not ValidateEdit(e.RowIndex, ColName(e.ColumnIndex), text)
        End If
    End Sub
End Class
