' Stand-in for Excel's interop (Microsoft.Office.Interop.Excel): the application opens a workbook
' (read with NPOI), shows its window when Visible, and a worksheet's PrintPreview shows the sheet's
' cells in a modal preview window; Quit closes what it showed.
Imports System.IO
Imports System.Windows.Forms
Imports NPOI.SS.UserModel

Namespace Microsoft.Office.Interop.Excel
    Public Class ApplicationClass
        Public ReadOnly Property Workbooks As New Workbooks
        Private _Visible As Boolean
        Private Window As Form

        Public Property Visible As Boolean
            Get
                Return _Visible
            End Get
            Set(value As Boolean)
                _Visible = value
                If value AndAlso Window Is Nothing Then
                    Window = New Form With {.Text = "Excel"}
                    Window.Show()
                ElseIf Not value AndAlso Window IsNot Nothing Then
                    Window.Close()
                    Window = Nothing
                End If
            End Set
        End Property

        Public Sub Quit()
            Visible = False
            Workbooks.List.Clear()
        End Sub
    End Class

    Public Class Workbooks
        Friend ReadOnly List As New List(Of Workbook)

        ''' <summary>Opens a workbook; a Windows path's "\" is read as this system's separator.</summary>
        Public Function Open(file As String) As Workbook
            Dim b As New Workbook(file.Replace("\"c, Path.DirectorySeparatorChar))
            List.Add(b)
            Return b
        End Function
    End Class

    Public Class Workbook
        Public ReadOnly Property FullName As String
        Friend ReadOnly Book As IWorkbook

        Friend Sub New(file As String)
            FullName = file
            Using s As New FileStream(file, FileMode.Open, FileAccess.Read)
                Book = WorkbookFactory.Create(s)
            End Using
        End Sub

        ''' <summary>The sheets, counted from 1.</summary>
        Public ReadOnly Property Worksheets(index As Integer) As Worksheet
            Get
                Return New Worksheet(Me, Book.GetSheetAt(index - 1))
            End Get
        End Property
    End Class

    Public Class Worksheet
        Private ReadOnly Book As Workbook
        Private ReadOnly Sheet As ISheet

        Friend Sub New(b As Workbook, s As ISheet)
            Book = b
            Sheet = s
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return Sheet.SheetName
            End Get
        End Property

        ''' <summary>Shows the sheet's cells, row by row, in a modal preview window titled with the file and sheet.</summary>
        Public Sub PrintPreview()
            Dim grid As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False}
            Dim cols As Integer = 0
            For i As Integer = Sheet.FirstRowNum To Sheet.LastRowNum
                If Sheet.GetRow(i) IsNot Nothing Then cols = Math.Max(cols, Sheet.GetRow(i).LastCellNum)
            Next
            For c As Integer = 0 To cols - 1
                grid.Columns.Add("C" & c, ChrW(AscW("A"c) + c Mod 26))
            Next
            Dim fmt As New DataFormatter
            For i As Integer = Sheet.FirstRowNum To Sheet.LastRowNum
                Dim r As IRow = Sheet.GetRow(i)
                grid.Rows.Add(Enumerable.Range(0, cols).Select(Function(c) If(r?.GetCell(c) Is Nothing, "", fmt.FormatCellValue(r.GetCell(c)))).ToArray())
            Next
            Using preview As New Form With {.Text = "打印预览 - " & Path.GetFileName(Book.FullName) & " - " & Name, .Width = 800, .Height = 600}
                preview.Controls.Add(grid)
                preview.ShowDialog()
            End Using
        End Sub
    End Class
End Namespace
