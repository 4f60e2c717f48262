' Stand-in for the host's cell buttons and file attachments: a column the project file gives a
' cell button (<Column Button="True">, or "File" for an attachment column) shows button cells;
' clicking one edits the cell: PrepareEdit, then CellButtonClick and, unless either cancels, an attachment column attaches files
' (BeforeAttachFile names the folder, the files chosen are copied there and listed in the cell) and a
' column with a drop-down form (<Column DropDown="Form">) opens that form as its drop-down box.
Imports System.IO

Partial Public Class Table
    Private Sub AddButtonColumns()
        ' A table the project file does not declare (DataTables.Load) has no button columns.
        For Each c As XElement In HostProject.Xml.Elements("Table").Where(Function(x) x.@Name = DataTable.Name).Elements("Column").Where(Function(x) x.@Button IsNot Nothing)
            _Grid.Columns.Add(New DataGridViewButtonColumn With {.Name = c.@Name, .DataPropertyName = c.@Name, .HeaderText = c.@Name})
        Next
        AddHandler _Grid.CellContentClick, Sub(s, e) If e.RowIndex >= 0 AndAlso TypeOf _Grid.Columns(e.ColumnIndex) Is DataGridViewButtonColumn Then ClickCellButton(e.RowIndex, ColName(e.ColumnIndex))
    End Sub

    Private Sub ClickCellButton(row As Integer, col As String)
        Position = row
        If Not PrepareEdit(row, col) Then Return
        Dim e As New RowColEventArgs With {.Table = Me, .Row = Rows(row), .Col = Cols(col), .IsFocusCell = True}
        HostProject.Raise(DataTable.Part, "CellButtonClick", e)
        If e.Cancel Then Return
        If DataTable.DataCols(col).Attach Then DataTable.DataCols(col).AttachFiles(e.Row.DataRow)
        Dim dropDown As String = HostProject.Xml.Elements("Table").First(Function(x) x.@Name = Name).Elements("Column").First(Function(x) x.@Name = col).@DropDown
        If dropDown IsNot Nothing Then Forms(dropDown).Open()
    End Sub
End Class

Partial Public Class DataCol
    ''' <summary>The folder that attached files are copied under.</summary>
    Public Property DefaultFolder As String = ""
    ''' <summary>An attachment column (&lt;Column Button="File"&gt;).</summary>
    Friend Attach As Boolean

    ''' <summary>Attaches files to r's cell: BeforeAttachFile (may cancel) sets SubFolder, the files chosen are copied to DefaultFolder\SubFolder and their paths below DefaultFolder added to the cell, a line each.</summary>
    Public Sub AttachFiles(r As DataRow)
        Dim e As New BeforeAttachFileEvents With {.DataTable = DataTable, .DataCol = Me, .DataRow = r}
        HostProject.Raise(DataTable.Part, "BeforeAttachFile", e)
        If e.Cancel Then Return
        Using d As New OpenFileDialog With {.Multiselect = True}
            If d.ShowDialog() <> DialogResult.OK Then Return
            Dim folder As String = Path.Combine(DefaultFolder, e.SubFolder.Replace("\"c, Path.DirectorySeparatorChar))
            Directory.CreateDirectory(folder)
            For Each f As String In d.FileNames
                File.Copy(f, Path.Combine(folder, Path.GetFileName(f)), True)
                r(Name) = If(r(Name) > "", r(Name) & vbLf, "") & e.SubFolder & "\" & Path.GetFileName(f)
            Next
        End Using
    End Sub
End Class

''' <summary>Files are about to be attached to a cell; SubFolder is their folder below DataCol.DefaultFolder.</summary>
Partial Public Class BeforeAttachFileEvents
    Inherits DataRowEventArgs
    Public Property DataCol As DataCol
    Public Property SubFolder As String = ""
End Class

Namespace WinForm
    Partial Public Class Form
        ''' <summary>The drop-down box the form is shown in, as a column's drop-down.</summary>
        Public ReadOnly Property DropDownBox As DropDownBox
            Get
                Return New DropDownBox With {.Form = Me}
            End Get
        End Property
    End Class

    Public Class DropDownBox
        Friend Form As Form

        Public Sub CloseDropdown()
            Form.Close()
        End Sub
    End Class

    ''' <summary>
    ''' The host's file manager control: lists the attachments of its column (&lt;Control BindingField="Table.Col"&gt;)
    ''' in the table's current row, with commands to attach files (and folders) and to manage them.
    ''' </summary>
    Partial Public Class FileManager
        Inherits Control
        Public Property AutoUpdate As Boolean
        Public ReadOnly Property AddFileCommand As New ToolStripButton("添加文件")
        Public ReadOnly Property AddFolderCommand As New ToolStripButton("添加文件夹")
        Public ReadOnly Property ManagerCommand As New ToolStripButton("管理")
        Private ReadOnly List As New System.Windows.Forms.ListBox With {.Dock = DockStyle.Fill}
        Private Field As String() = {}

        Public Sub New()
            MyBase.New(New Panel)
            BaseControl.Controls.Add(List)
            ' Mono's ToolStrip(items) leaves the items without an owner, and so undrawn: they are added to an empty strip.
            Dim strip As New System.Windows.Forms.ToolStrip
            strip.Items.AddRange({AddFileCommand, AddFolderCommand, ManagerCommand})
            BaseControl.Controls.Add(strip)
            AddHandler AddFileCommand.Click, Sub()
                                                 Dim t As Evvivia.Table = Tables(Field(0))
                                                 If t.Current Is Nothing Then Return
                                                 t.DataTable.DataCols(Field(1)).AttachFiles(t.Current.DataRow)
                                                 ShowFiles()
                                             End Sub
            AddHandler BaseControl.ParentChanged, Sub()
                                                      Field = Form.Xml.Elements("Control").First(Function(x) x.@Name = Name).@BindingField.Split("."c)
                                                      ShowFiles()
                                                  End Sub
        End Sub

        Private Sub ShowFiles()
            List.Items.Clear()
            Dim r As Row = Tables(Field(0)).Current
            If r IsNot Nothing AndAlso r(Field(1)) > "" Then List.Items.AddRange(CStr(r(Field(1))).Split(CChar(vbLf)))
        End Sub
    End Class
End Namespace
