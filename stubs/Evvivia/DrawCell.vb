' Stand-in for the host's DrawCell event: the grid raises it to the table's part, then as a project event, as it paints a cell;
' with MarkModifedCell it marks a cell changed since the last save.
Imports System.Drawing

Partial Public Class Table
    Private Sub PaintCell(sender As Object, e As DataGridViewCellPaintingEventArgs)
        If e.RowIndex < 0 OrElse e.ColumnIndex < 0 OrElse _Grid.DataSource IsNot View OrElse Not Cols.Contains(ColName(e.ColumnIndex)) Then Return
        ' A check box cell of a null value has no text (its formatted value is DBNull).
        Dim shown As String = If(IsDBNull(e.FormattedValue), "", CStr(e.FormattedValue))
        Dim a As New DrawCellEventArgs(e) With {.Table = Me, .Col = Cols(ColName(e.ColumnIndex)), .Row = New Row With {.Table = Me, .DataRow = New DataRow(DataTable, View(e.RowIndex).Row)}, .Text = shown}
        HostProject.Raise(DataTable.Part, "DrawCell", a)
        HostProject.RaiseProjectEvent("DrawCell", a)
        ' The cell's Tag keeps the text it shows.
        _Grid(e.ColumnIndex, e.RowIndex).Tag = a.Text
        ' A handler that only set Text or Style (drew nothing itself) gets the cell drawn with them.
        If Not e.Handled AndAlso (a.Style > "" OrElse a.Text <> shown) Then
            a.StartDraw()
            a.EndDraw()
        End If
        ' A cell whose value differs from the saved one (any cell of an added row) is framed in red.
        Dim r As System.Data.DataRow = View(e.RowIndex).Row, col As String = ColName(e.ColumnIndex)
        If MarkModifedCell AndAlso (r.RowState = Data.DataRowState.Added OrElse r.HasVersion(Data.DataRowVersion.Original) AndAlso Not Equals(r(col, Data.DataRowVersion.Original), r(col))) Then
            If Not e.Handled Then e.Paint(e.ClipBounds, DataGridViewPaintParts.All)
            e.Graphics.DrawRectangle(Pens.Red, e.CellBounds.X, e.CellBounds.Y, e.CellBounds.Width - 2, e.CellBounds.Height - 2)
            e.Handled = True
        End If
    End Sub
End Class

''' <summary>A grid cell being painted: StartDraw paints its background, the handler draws, EndDraw draws Text in Style (a Boolean cell: its check box).</summary>
Partial Public Class DrawCellEventArgs
    Inherits EventArgs
    Private ReadOnly P As DataGridViewCellPaintingEventArgs
    Public Property Table As Table
    Public Property Col As Col
    Public Property Row As Row
    Public Property Text As String
    ''' <summary>A custom style of the table (&lt;Style Name ForeColor&gt; in the project file); empty: the grid's.</summary>
    Public Property Style As String = ""
    Public ReadOnly Property Graphics As Graphics
    Public ReadOnly Property X As Integer
    Public ReadOnly Property Y As Integer
    Public ReadOnly Property Width As Integer
    Public ReadOnly Property Height As Integer

    Friend Sub New(e As DataGridViewCellPaintingEventArgs)
        P = e
        Graphics = e.Graphics
        X = e.CellBounds.X : Y = e.CellBounds.Y : Width = e.CellBounds.Width : Height = e.CellBounds.Height
    End Sub

    ''' <summary>Paints the cell's background (the Style's BackColor where it has one) and border.</summary>
    Public Sub StartDraw()
        P.Paint(P.ClipBounds, DataGridViewPaintParts.Background Or DataGridViewPaintParts.Border)
        Dim s As XElement = StyleOf()
        If s?.@BackColor IsNot Nothing Then
            Using b As New SolidBrush(ColorTranslator.FromHtml(s.@BackColor))
                Graphics.FillRectangle(b, X, Y, Width - 1, Height - 1)
            End Using
        End If
        P.Handled = True
    End Sub

    Public Sub EndDraw()
        If Col.IsBoolean Then
            P.Paint(P.ClipBounds, DataGridViewPaintParts.ContentForeground)
            Return
        End If
        Dim s As XElement = StyleOf()
        TextRenderer.DrawText(Graphics, Text, P.CellStyle.Font, P.CellBounds, If(s?.@ForeColor Is Nothing, P.CellStyle.ForeColor, ColorTranslator.FromHtml(s.@ForeColor)), TextFormatFlags.VerticalCenter)
    End Sub

    ''' <summary>The table's &lt;Style&gt; named Style, or Nothing.</summary>
    Private Function StyleOf() As XElement
        If Style = "" Then Return Nothing
        Return HostProject.Xml.Elements("Table").First(Function(x) x.@Name = Table.DataTable.Name).Elements("Style").FirstOrDefault(Function(x) x.@Name = Style)
    End Function
End Class

Partial Public Class Row
    Public Overloads ReadOnly Property IsNull(col As String) As Boolean
        Get
            Return DataRow.IsNull(col)
        End Get
    End Property
End Class
