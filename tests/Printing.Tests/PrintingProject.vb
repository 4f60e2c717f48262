' Test base of the Printing application: opens a copy of apps/Printing and works its grids as a person does.
Imports System.Drawing
Imports System.Windows.Forms
Imports Evvivia

Public MustInherit Class PrintingProject
    Inherits AppProject

    Protected ReadOnly Today As String = Format(Date.Today, "yyMMdd")

    Protected Sub New()
        MyBase.New("Printing")
    End Sub

    ''' <summary>Adds a row to a table and sets its cells (column, value, column, value ...).</summary>
    Protected Shared Function Add(table As String, ParamArray cells() As Object) As Row
        Dim r As Row = Tables(table).AddNew()
        For i As Integer = 0 To cells.Length - 1 Step 2
            r(CStr(cells(i))) = cells(i + 1)
        Next
        Return r
    End Function

    ''' <summary>Starts editing a cell of a table's grid: the list its editor offers, or Nothing when the cell is locked.</summary>
    Protected Function Offered(table As String, row As Integer, col As String) As String
        Dim g As DataGridView = Shown(table)
        g.CurrentCell = g(col, row)
        If Not g.BeginEdit(True) Then Return Nothing
        Dim box As TextBox = CType(g.EditingControl, TextBox)
        Dim list As String = String.Join("|", box.AutoCompleteCustomSource.Cast(Of String)())
        g.CancelEdit()
        g.EndEdit()
        Return list
    End Function

    Protected Shared Sub DoubleClickCell(g As DataGridView, col As String, row As Integer)
        Dim r As Rectangle = g.GetCellDisplayRectangle(g.Columns(col).Index, row, False)
        Click(g, New Point(r.Left + r.Width \ 2, r.Top + r.Height \ 2), True)
    End Sub

    ''' <summary>A right click on a cell, with the mouse messages the display sends.</summary>
    Protected Shared Sub RightClickCell(g As DataGridView, col As String, row As Integer)
        Dim r As Rectangle = g.GetCellDisplayRectangle(g.Columns(col).Index, row, False)
        Click(g, New Point(r.Left + r.Width \ 2, r.Top + r.Height \ 2), right:=True)
    End Sub

    ''' <summary>The colour a cell of the grid is painted in: the one most of its pixels show (not its text, whatever
    ''' font draws it, nor a focus mark).</summary>
    Protected Shared Function Painted(g As DataGridView, col As String, row As Integer) As Color
        Using b As New Bitmap(g.Width, g.Height)
            g.DrawToBitmap(b, New Rectangle(Point.Empty, g.Size))
            Dim r As Rectangle = g.GetCellDisplayRectangle(g.Columns(col).Index, row, False)
            Dim pixels = From x In Enumerable.Range(r.X, r.Width - 1) From y In Enumerable.Range(r.Y, r.Height - 1) Select b.GetPixel(x, y)
            Return pixels.GroupBy(Function(c) c.ToArgb()).OrderByDescending(Function(c) c.Count()).First().First()
        End Using
    End Function

    ''' <summary>The main window's item of a strip, by its text (also in a drop-down).</summary>
    Protected Shared Function Item(w As Form, text As String) As ToolStripItem
        Dim all As IEnumerable(Of ToolStripItem) = Dialogs.AllControls(w).OfType(Of ToolStrip)().SelectMany(Function(s) s.Items.Cast(Of ToolStripItem)())
        all = all.Concat(all.OfType(Of ToolStripDropDownItem)().SelectMany(Function(d) d.DropDownItems.Cast(Of ToolStripItem)()))
        Return all.First(Function(i) i.Text = text)
    End Function

    ''' <summary>Lets the window work until a condition holds (at most seconds).</summary>
    Protected Shared Function Until(condition As Func(Of Boolean), seconds As Integer) As Boolean
        Dim deadline As Date = Date.Now.AddSeconds(seconds)
        While Not condition() AndAlso Date.Now < deadline
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return condition()
    End Function
End Class
