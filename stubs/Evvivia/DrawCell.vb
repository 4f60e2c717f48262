' Stand-in for the host's DrawCell event: the grid raises it to the table's part as it paints a cell.
Imports System.Drawing

Partial Public Class Table
    Private Sub PaintCell(sender As Object, e As DataGridViewCellPaintingEventArgs)
        If e.RowIndex < 0 OrElse e.ColumnIndex < 0 OrElse _Grid.DataSource IsNot View OrElse Not Cols.Contains(ColName(e.ColumnIndex)) Then Return
        Dim a As New DrawCellEventArgs(e) With {.Table = Me, .Col = Cols(ColName(e.ColumnIndex)), .Row = New Row With {.Table = Me, .DataRow = New DataRow(DataTable, View(e.RowIndex).Row)}, .Text = CStr(e.FormattedValue)}
        HostProject.Raise(DataTable.Part, "DrawCell", a)
        ' The cell's Tag keeps the text it shows.
        _Grid(e.ColumnIndex, e.RowIndex).Tag = a.Text
    End Sub
End Class

''' <summary>A grid cell being painted: StartDraw paints its background, the handler draws, EndDraw draws Text in Style.</summary>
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

    Public Sub StartDraw()
        P.Paint(P.ClipBounds, DataGridViewPaintParts.Background Or DataGridViewPaintParts.Border)
        P.Handled = True
    End Sub

    Public Sub EndDraw()
        Dim s As XElement = HostProject.Xml.Elements("Table").First(Function(x) x.@Name = Table.Name).Elements("Style").FirstOrDefault(Function(x) x.@Name = Style)
        TextRenderer.DrawText(Graphics, Text, P.CellStyle.Font, P.CellBounds, If(s Is Nothing, P.CellStyle.ForeColor, ColorTranslator.FromHtml(s.@ForeColor)), TextFormatFlags.VerticalCenter)
    End Sub
End Class

Partial Public Class Row
    Public Function IsNull(col As String) As Boolean
        Return DataRow.IsNull(col)
    End Function
End Class
