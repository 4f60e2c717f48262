' Stand-in for the host's report builder Evvivia.XLS, over NPOI's .xls workbook (HSSF).
' New Book() is an empty workbook with one sheet; New Book(file) opens a workbook (.xls or .xlsx) or a report
' template, which Build fills in the template's plain form:
' - a cell "<name>" takes Marks(name);
' - a row whose first cell begins "<T>" (T a table added by AddDataTable, else the project's Table T
'   as its grid shows it) is repeated for each row of T, its cells "[col]" taking that row's values;
'   a table related by AddRelation takes only the rows whose column matches one of the parent's rows;
' - a cell "[T.col]" elsewhere takes col of T's first row.
Imports System.Text.RegularExpressions
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel

Namespace XLS
    Public Class Book
        Friend ReadOnly Workbook As IWorkbook
        Private _DateStyle As ICellStyle
        Public ReadOnly Property Sheets As New List(Of Sheet)
        ''' <summary>The values of the template's "&lt;name&gt;" cells.</summary>
        Public ReadOnly Property Marks As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly Sources As New Dictionary(Of String, IEnumerable)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly Relations As New List(Of String())

        Public Sub New()
            Workbook = New HSSFWorkbook()
            Workbook.CreateSheet("Sheet1")
            ListSheets()
        End Sub

        Public Sub New(file As String)
            Using s As New IO.FileStream(LocalPath(file), IO.FileMode.Open, IO.FileAccess.Read)
                Workbook = WorkbookFactory.Create(s)
            End Using
            ListSheets()
        End Sub

        Private Sub ListSheets()
            For i As Integer = 0 To Workbook.NumberOfSheets - 1
                Sheets.Add(New Sheet(Me, Workbook.GetSheetAt(i)))
            Next
        End Sub

        ''' <summary>A path with \ read as the folder separator.</summary>
        Private Shared Function LocalPath(file As String) As String
            Return HostProject.LocalPath(file)
        End Function

        Public Function NewStyle() As Style
            Return New Style(Workbook)
        End Function

        ''' <summary>The style a date takes in a cell whose own format is no date format.</summary>
        Friend ReadOnly Property DateStyle As ICellStyle
            Get
                If _DateStyle Is Nothing Then
                    _DateStyle = Workbook.CreateCellStyle()
                    _DateStyle.DataFormat = 14
                End If
                Return _DateStyle
            End Get
        End Property

        ''' <summary>The rows of the query on the connection's database fill the template's table name.</summary>
        Public Sub AddDataTable(name As String, connectionName As String, sql As String)
            Dim cmd As New SQLCommand With {.ConnectionName = connectionName, .CommandText = sql}
            Sources(name) = cmd.ExecuteReader().DataRows
        End Sub

        ''' <summary>The child table's rows are those whose childCol matches parentCol of a parent row.</summary>
        Public Sub AddRelation(parent As String, parentCol As String, child As String, childCol As String)
            Relations.Add({parent, parentCol, child, childCol})
        End Sub

        ''' <summary>The rows that fill table name (DataRow or Row, read by column name); Nothing if no table has it.</summary>
        Private Function RowsOf(name As String) As List(Of Object)
            Dim src As IEnumerable = Nothing
            If Not Sources.TryGetValue(name, src) Then
                If Not OO_00oOO.Tables.Contains(name) Then Return Nothing
                src = OO_00oOO.Tables(name).Rows
            End If
            Dim rows As List(Of Object) = src.Cast(Of Object)().ToList()
            For Each rel As String() In Relations.Where(Function(x) String.Equals(x(2), name, StringComparison.OrdinalIgnoreCase))
                Dim keys As List(Of Object) = RowsOf(rel(0)).Select(Function(p) p(rel(1))).ToList()
                rows = rows.Where(Function(c) keys.Any(Function(k) Equals(k, c(rel(3))))).ToList()
            Next
            Return rows
        End Function

        ''' <summary>Fills the template: marks, table rows and first-row fields (see the top of this file).</summary>
        Public Sub Build()
            For Each s As Sheet In Sheets
                Dim r As Integer = 0
                While r <= s.Base.LastRowNum
                    Dim row As IRow = s.Base.GetRow(r)
                    Dim head As Match = Regex.Match(If(row?.GetCell(0)?.ToString(), ""), "^<([^>]+)>")
                    Dim rows As List(Of Object) = If(head.Success, RowsOf(head.Groups(1).Value), Nothing)
                    If rows IsNot Nothing Then
                        row.GetCell(0).SetCellValue(row.GetCell(0).StringCellValue.Substring(head.Length))
                        r += FillRows(s, row, rows)
                    Else
                        If row IsNot Nothing Then FillFields(s, row)
                        r += 1
                    End If
                End While
            Next
        End Sub

        ''' <summary>Repeats the template row once per data row; the number of sheet rows it now takes.</summary>
        Private Function FillRows(s As Sheet, template As IRow, rows As List(Of Object)) As Integer
            Dim r As Integer = template.RowNum
            If rows.Count > 1 AndAlso r < s.Base.LastRowNum Then s.Base.ShiftRows(r + 1, s.Base.LastRowNum, rows.Count - 1)
            Dim cells As List(Of ICell) = template.Cells.ToList()
            Dim texts As List(Of String) = cells.Select(Function(c) c.ToString()).ToList()
            For k As Integer = rows.Count - 1 To 0 Step -1
                Dim dataRow As Object = rows(k)
                For i As Integer = 0 To cells.Count - 1
                    Dim cell As Cell = s(r + k, cells(i).ColumnIndex)
                    cell.Base.CellStyle = cells(i).CellStyle
                    cell.Value = Fill(texts(i), Function(m) If(m.Groups(2).Success, Nothing, dataRow(m.Groups(1).Value)))
                Next
            Next
            If rows.Count = 0 Then cells.ForEach(Sub(c) c.SetCellType(CellType.Blank))
            Return Math.Max(rows.Count, 1)
        End Function

        Private Sub FillFields(s As Sheet, row As IRow)
            For Each c As ICell In row.Cells.ToList()
                If c.CellType <> CellType.String Then Continue For
                Dim text As String = c.StringCellValue
                If text.Contains("<") OrElse text.Contains("[") Then s(row.RowNum, c.ColumnIndex).Value = Fill(text, AddressOf FieldValue)
            Next
        End Sub

        ''' <summary>"[T.col]": col of T's first row; "&lt;name&gt;": the mark. Nothing leaves the text as it is.</summary>
        Private Function FieldValue(m As Match) As Object
            If m.Groups(2).Success Then Return If(Marks.ContainsKey(m.Groups(2).Value), Marks(m.Groups(2).Value), Nothing)
            Dim dot As Integer = m.Groups(1).Value.IndexOf("."c)
            If dot < 0 Then Return Nothing
            Dim rows As List(Of Object) = RowsOf(m.Groups(1).Value.Substring(0, dot))
            If rows Is Nothing OrElse rows.Count = 0 Then Return Nothing
            Return rows(0)(m.Groups(1).Value.Substring(dot + 1))
        End Function

        ''' <summary>The text with its "[x]" and "&lt;x&gt;" replaced; a text that is one such field takes its value as it is.</summary>
        Private Shared Function Fill(text As String, value As Func(Of Match, Object)) As Object
            Dim fields As New Regex("\[([^\]]+)\]|<([^>]+)>")
            Dim whole As Match = fields.Match(text)
            If whole.Success AndAlso whole.Length = text.Length Then
                Dim v As Object = value(whole)
                Return If(v Is Nothing AndAlso Not whole.Groups(1).Success, text, v)
            End If
            Return fields.Replace(text, Function(m) If(value(m) Is Nothing, If(m.Groups(1).Success, "", m.Value), CStr(value(m))))
        End Function

        Public Sub Save(file As String)
            file = LocalPath(file)
            If IO.Path.GetDirectoryName(file) <> "" Then IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(file))
            Using s As New IO.FileStream(file, IO.FileMode.Create, IO.FileAccess.Write)
                Workbook.Write(s)
            End Using
        End Sub
    End Class

    Public Class Style
        Friend ReadOnly Base As ICellStyle
        Private ReadOnly Workbook As IWorkbook

        Friend Sub New(wb As IWorkbook)
            Workbook = wb
            Base = wb.CreateCellStyle()
        End Sub

        ''' <summary>The number or date format, e.g. "yyyy-MM-dd".</summary>
        Public Property Format As String
            Get
                Return Base.GetDataFormatString()
            End Get
            Set(value As String)
                Base.DataFormat = Workbook.CreateDataFormat().GetFormat(value)
            End Set
        End Property
    End Class

    Public Class Sheet
        Friend ReadOnly Book As Book
        Friend ReadOnly Base As ISheet

        Friend Sub New(b As Book, s As ISheet)
            Book = b
            Base = s
        End Sub

        Default Public ReadOnly Property Item(row As Integer, col As Integer) As Cell
            Get
                Return New Cell(Me, row, col)
            End Get
        End Property

        Public ReadOnly Property Rows As New SheetRows(Me)
        Public ReadOnly Property Cols As New SheetCols(Me)
    End Class

    Public Class SheetRows
        Private ReadOnly Sheet As Sheet

        Friend Sub New(s As Sheet)
            Sheet = s
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return If(Sheet.Base.PhysicalNumberOfRows = 0, 0, Sheet.Base.LastRowNum + 1)
            End Get
        End Property
    End Class

    Public Class SheetCols
        Private ReadOnly Sheet As Sheet

        Friend Sub New(s As Sheet)
            Sheet = s
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As SheetCol
            Get
                Return New SheetCol(Sheet, index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Dim n As Integer = 0
                For r As Integer = 0 To Sheet.Base.LastRowNum
                    n = Math.Max(n, If(Sheet.Base.GetRow(r)?.LastCellNum, 0))
                Next
                Return n
            End Get
        End Property
    End Class

    Public Class SheetCol
        Private ReadOnly Sheet As Sheet
        Private ReadOnly Index As Integer

        Friend Sub New(s As Sheet, i As Integer)
            Sheet = s
            Index = i
        End Sub

        ''' <summary>The width in pixels.</summary>
        Public Property Width As Integer
            Get
                Return Sheet.Base.GetColumnWidth(Index) * 7 \ 256
            End Get
            Set(value As Integer)
                Sheet.Base.SetColumnWidth(Index, value * 256 \ 7)
            End Set
        End Property

        ''' <summary>The style of the column's cells, those written and those written later.</summary>
        Public WriteOnly Property Style As Style
            Set(value As Style)
                Sheet.Base.SetDefaultColumnStyle(Index, value.Base)
                For r As Integer = 0 To Sheet.Base.LastRowNum
                    Dim c As ICell = Sheet.Base.GetRow(r)?.GetCell(Index)
                    If c IsNot Nothing Then c.CellStyle = value.Base
                Next
            End Set
        End Property
    End Class

    Public Class Cell
        Private ReadOnly Sheet As Sheet
        Private ReadOnly Row As Integer
        Private ReadOnly Col As Integer

        Friend Sub New(s As Sheet, r As Integer, c As Integer)
            Sheet = s
            Row = r
            Col = c
        End Sub

        ''' <summary>The NPOI cell, made when missing (with its column's style).</summary>
        Friend ReadOnly Property Base As ICell
            Get
                Dim r As IRow = If(Sheet.Base.GetRow(Row), Sheet.Base.CreateRow(Row))
                Dim c As ICell = r.GetCell(Col)
                If c Is Nothing Then
                    c = r.CreateCell(Col)
                    Dim style As ICellStyle = Sheet.Base.GetColumnStyle(Col)
                    If style IsNot Nothing Then c.CellStyle = style
                End If
                Return c
            End Get
        End Property

        ''' <summary>A text, number, date or Boolean; Nothing for an empty cell.</summary>
        Public Property Value As Object
            Get
                Dim c As ICell = Sheet.Base.GetRow(Row)?.GetCell(Col)
                If c Is Nothing Then Return Nothing
                Dim type As CellType = If(c.CellType = CellType.Formula, c.CachedFormulaResultType, c.CellType)
                Select Case type
                    Case CellType.Numeric : Return If(DateUtil.IsCellDateFormatted(c), CObj(c.DateCellValue), c.NumericCellValue)
                    Case CellType.String : Return c.StringCellValue
                    Case CellType.Boolean : Return c.BooleanCellValue
                    Case Else : Return Nothing
                End Select
            End Get
            Set(value As Object)
                Dim c As ICell = Base
                If value Is Nothing OrElse IsDBNull(value) Then
                    c.SetCellType(CellType.Blank)
                ElseIf TypeOf value Is Date Then
                    c.SetCellValue(CDate(value))
                    If Not DateUtil.IsCellDateFormatted(c) Then c.CellStyle = Sheet.Book.DateStyle
                ElseIf TypeOf value Is Boolean Then
                    c.SetCellValue(CBool(value))
                ElseIf TypeOf value IsNot String AndAlso IsNumeric(value) Then
                    c.SetCellValue(CDbl(value))
                Else
                    c.SetCellValue(CStr(value))
                End If
            End Set
        End Property

        ''' <summary>The value as the cell shows it.</summary>
        Public ReadOnly Property Text As String
            Get
                Dim c As ICell = Sheet.Base.GetRow(Row)?.GetCell(Col)
                Return If(c Is Nothing, "", New DataFormatter().FormatCellValue(c))
            End Get
        End Property
    End Class
End Namespace
