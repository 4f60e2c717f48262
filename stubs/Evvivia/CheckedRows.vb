' Stand-in for the host's checked rows (a grid of a <Table ShowCheckBox="True|False"> has a column
' of check boxes before the rows, shown while ShowCheckBox; a click on one checks or unchecks
' its row) and the Row and Col members the Alliance parts use.
Partial Public Class Table
    Friend ReadOnly CheckedRows As New HashSet(Of System.Data.DataRow)

    Public Function GetCheckedRows() As List(Of Row)
        Return Rows.Where(Function(r) r.Checked).ToList()
    End Function

    Public Sub ClearCheckedRows()
        CheckedRows.Clear()
        Repaint()
    End Sub

    Friend Sub Repaint()
        _Grid?.Invalidate()
    End Sub

    ''' <summary>The check boxes show (a table whose project file sets no ShowCheckBox has none).</summary>
    Public Property ShowCheckBox As Boolean
        Get
            Return Grid.Columns.Contains("_Checked") AndAlso Grid.Columns("_Checked").Visible
        End Get
        Set(value As Boolean)
            If Grid.Columns.Contains("_Checked") Then Grid.Columns("_Checked").Visible = value
        End Set
    End Property

    Private Sub AddCheckColumn()
        Dim show As String = HostProject.Xml.Elements("Table").First(Function(x) x.@Name = DataTable.Name).@ShowCheckBox
        If show Is Nothing Then Return
        Dim col As New DataGridViewCheckBoxColumn With {.Name = "_Checked", .HeaderText = "", .Width = 24, .ReadOnly = True, .Visible = show = "True"}
        _Grid.Columns.Add(col)
        ' Mono draws a check box from its cell's own value, which an unbound column's cells don't keep: each row's box is drawn here.
        AddHandler _Grid.CellPainting, Sub(s, e)
                                           If e.ColumnIndex <> col.Index OrElse e.RowIndex < 0 OrElse e.RowIndex >= View.Count Then Return
                                           e.Paint(e.ClipBounds, e.PaintParts And Not DataGridViewPaintParts.ContentForeground)
                                           Dim at As New Drawing.Point(e.CellBounds.X + (e.CellBounds.Width - 13) \ 2, e.CellBounds.Y + (e.CellBounds.Height - 13) \ 2)
                                           CheckBoxRenderer.DrawCheckBox(e.Graphics, at, If(CheckedRows.Contains(View(e.RowIndex).Row), VisualStyles.CheckBoxState.CheckedNormal, VisualStyles.CheckBoxState.UncheckedNormal))
                                           e.Handled = True
                                       End Sub
        AddHandler _Grid.CellClick, Sub(s, e)
                                        If e.ColumnIndex <> col.Index OrElse e.RowIndex < 0 Then Return
                                        Rows(e.RowIndex).Checked = Not Rows(e.RowIndex).Checked
                                    End Sub
    End Sub
End Class

Partial Public Class Row
    Public Property Checked As Boolean
        Get
            Return Table.CheckedRows.Contains(DataRow.BaseRow)
        End Get
        Set(value As Boolean)
            If value Then Table.CheckedRows.Add(DataRow.BaseRow) Else Table.CheckedRows.Remove(DataRow.BaseRow)
            Table.Repaint()
        End Set
    End Property

    ''' <summary>The cell of the Table's index-th column.</summary>
    Default Public Property Item(index As Integer) As Object
        Get
            Return Item(Table.Cols(index).Name)
        End Get
        Set(value As Object)
            Item(Table.Cols(index).Name) = value
        End Set
    End Property

    Public Sub Save()
        DataRow.Save()
    End Sub

    Public Sub Delete()
        DataRow.Delete()
    End Sub
End Class

Partial Public Class Col
    ''' <summary>The project file's Caption of the column, else its name.</summary>
    Public ReadOnly Property Caption As String
        Get
            Dim x As XElement = HostProject.Xml.Elements("Table").First(Function(t) t.@Name = Table.DataTable.Name).Elements("Column").First(Function(c) c.@Name = Name)
            Return If(x.@Caption, Name)
        End Get
    End Property

    Public ReadOnly Property Index As Integer
        Get
            Return Table.Cols.IndexOf(Me)
        End Get
    End Property

    ''' <summary>The grid shows the column.</summary>
    Public Property Visible As Boolean
        Get
            Return Table.Grid.Columns(Name).Visible
        End Get
        Set(value As Boolean)
            Table.Grid.Columns(Name).Visible = value
        End Set
    End Property
End Class
