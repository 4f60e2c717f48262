' Stand-in for the host's system commands (Syscmd): a command does its one plain thing where
' System.Data does it in a line or two; a command the host stand-in has no work for (designers,
' managers, wizards, printing ...) writes its name to the Output window and returns.
Imports System.Runtime.CompilerServices

Partial Public Class SyscmdSet
    Public ReadOnly Property Column As New SyscmdColumn
    Public ReadOnly Property Edit As New SyscmdEdit
    Public ReadOnly Property Filter As New SyscmdFilter
    Public ReadOnly Property Project As New SyscmdProject
    Public ReadOnly Property Row As New SyscmdRow
    Public ReadOnly Property Sort As New SyscmdSort
    Public ReadOnly Property Table As New SyscmdTable
End Class

''' <summary>A group of commands (Syscmd.Row, ...).</summary>
Public MustInherit Class SyscmdGroup
    ''' <summary>Writes the command's name (Syscmd.Group.Command) to the Output window.</summary>
    Protected Sub Say(<CallerMemberName> Optional command As String = "")
        Output.Show("Syscmd." & Me.GetType().Name.Substring(6) & "." & command)
    End Sub
End Class

Partial Public Class SyscmdProject
    ''' <summary>Closes the project: saves its tables, closes its forms and the main window.</summary>
    Public Sub [Exit]()
        HostProject.Close()
    End Sub

    ''' <summary>Saves every table, as the main window's 保存 saves its own (a save handler may unload and load a table).</summary>
    Public Sub Save()
        For Each t As Table In Tables.ToList()
            t.Save()
        Next
    End Sub

    ''' <summary>The parts call it as Update() and Update(True, False); it writes its name.</summary>
    Public Sub Update(Optional value1 As Boolean = False, Optional value2 As Boolean = False)
        Say()
    End Sub
End Class

''' <summary>Row commands on the current table's current row.</summary>
Partial Public Class SyscmdRow
    ''' <summary>Adds a row at the end and makes it the current one (not while the table may not be edited).</summary>
    Public Sub AddNew()
        If CurrentTable.Editable() Then CurrentTable.AddNew()
    End Sub

    ''' <summary>Deletes the current row (its table events may cancel; not while the table may not be edited).</summary>
    Public Sub Delete()
        If CurrentTable.Editable() Then CurrentTable.Current?.DataRow.Delete()
    End Sub

    ''' <summary>Adds a row in place of the current one, which moves down (not while the table may not be edited).</summary>
    Public Sub Insert()
        Dim t As Table = CurrentTable, at As Integer = t.Position
        If t.Editable() AndAlso t.AddNew() IsNot Nothing Then t.Reorder(t.Position, Math.Min(at, t.Position))
    End Sub

    Public Sub MoveUp()
        Move(-1)
    End Sub

    Public Sub MoveDown()
        Move(1)
    End Sub

    ''' <summary>Moves the current row up (-1) or down (1), as dragging it does; the grid's current cell follows.</summary>
    Private Sub Move(by As Integer)
        Dim t As Table = CurrentTable, n As Integer = t.Position + by
        If n < 0 OrElse n >= t.View.Count Then Return
        t.MoveRow(t.Position, n)
        If t.Grid.CurrentCell IsNot Nothing Then t.Grid.CurrentCell = t.Grid(t.Grid.CurrentCell.ColumnIndex, n)
    End Sub
End Class

Partial Public Class SyscmdFilter
    ''' <summary>Shows all rows of the current table again.</summary>
    Public Sub UnFilter()
        CurrentTable.Filter = ""
    End Sub

    ''' <summary>Shows only the current table's rows of a state (added, modified ...); Default: all.</summary>
    Public Sub StateFilter(state As StateFilterEnum)
        CurrentTable.StateFilter = state
    End Sub
End Class

''' <summary>Column commands: each writes its name to the Output window.</summary>
Partial Public Class SyscmdColumn
    Inherits SyscmdGroup

    Public Sub AddDataColumn()
        Say()
    End Sub

    Public Sub AddExpressionColumn()
        Say()
    End Sub

    Public Sub ChangeTextAlign(align As TextAlignEnum)
        Say()
    End Sub

    Public Sub Delete()
        Say()
    End Sub

    Public Sub EditExpression()
        Say()
    End Sub

    Public Sub Freeze()
        Say()
    End Sub

    Public Sub Hide()
        Say()
    End Sub

    Public Sub InsertDataColumn()
        Say()
    End Sub

    Public Sub InsertExpressionColumn()
        Say()
    End Sub

    Public Sub Lock()
        Say()
    End Sub

    Public Sub Modify()
        Say()
    End Sub

    Public Sub ModifyProperty()
        Say()
    End Sub

    Public Sub MoveLeft()
        Say()
    End Sub

    Public Sub MoveRight()
        Say()
    End Sub

    Public Sub UnFreeze()
        Say()
    End Sub

    Public Sub UnHide()
        Say()
    End Sub

    Public Sub UnLock()
        Say()
    End Sub

    Public Sub Width()
        Say()
    End Sub
End Class

''' <summary>Edit commands: each writes its name to the Output window.</summary>
Partial Public Class SyscmdEdit
    Inherits SyscmdGroup

    Public Sub ClearZero()
        Say()
    End Sub

    Public Sub Copy()
        Say()
    End Sub

    Public Sub Cut()
        Say()
    End Sub

    Public Sub Delete()
        Say()
    End Sub

    Public Sub Find()
        Say()
    End Sub

    Public Sub Paste()
        Say()
    End Sub

    Public Sub Redo()
        Say()
    End Sub

    Public Sub Reject()
        Say()
    End Sub

    Public Sub RepeatFill()
        Say()
    End Sub

    Public Sub Replace()
        Say()
    End Sub

    Public Sub SerialFill()
        Say()
    End Sub

    Public Sub Symbol()
        Say()
    End Sub

    Public Sub Undo()
        Say()
    End Sub
End Class

''' <summary>Filter commands: each writes its name to the Output window.</summary>
Partial Public Class SyscmdFilter
    Inherits SyscmdGroup

    Public Sub Advanced()
        Say()
    End Sub

    Public Sub Between()
        Say()
    End Sub

    Public Sub Contains()
        Say()
    End Sub

    Public Sub EndsWith()
        Say()
    End Sub

    Public Sub Equal(value As Boolean)
        Say()
    End Sub

    Public Sub Expression()
        Say()
    End Sub

    Public Sub FilterBoolean(value As Boolean)
        Say()
    End Sub

    Public Sub FilterByMonth(month As Integer)
        Say()
    End Sub

    Public Sub FilterByQuarter(quarter As Integer)
        Say()
    End Sub

    Public Sub HideSameValues()
        Say()
    End Sub

    Public Sub LessThan(value As Boolean)
        Say()
    End Sub

    Public Sub [Like]()
        Say()
    End Sub

    Public Sub LockStatusFilter(value As Boolean)
        Say()
    End Sub

    Public Sub MoreThan(value As Boolean)
        Say()
    End Sub

    Public Sub NotBetween()
        Say()
    End Sub

    Public Sub NotContains()
        Say()
    End Sub

    Public Sub NotEndsWith()
        Say()
    End Sub

    Public Sub NotLessThan(value As Boolean)
        Say()
    End Sub

    Public Sub NotLike()
        Say()
    End Sub

    Public Sub NotMoreThan(value As Boolean)
        Say()
    End Sub

    Public Sub NotNull()
        Say()
    End Sub

    Public Sub NotStartsWith()
        Say()
    End Sub

    Public Sub Null()
        Say()
    End Sub

    Public Sub RelationFilter()
        Say()
    End Sub

    Public Sub SameDay()
        Say()
    End Sub

    Public Sub SameHour()
        Say()
    End Sub

    Public Sub SameMinute()
        Say()
    End Sub

    Public Sub SameMonth()
        Say()
    End Sub

    Public Sub SameQuarter()
        Say()
    End Sub

    Public Sub SameWeek()
        Say()
    End Sub

    Public Sub SameYear()
        Say()
    End Sub

    Public Sub ShowRedundantValues()
        Say()
    End Sub

    Public Sub ShowSameValues()
        Say()
    End Sub

    Public Sub StartsWith()
        Say()
    End Sub


    Public Sub Unequal(value As Boolean)
        Say()
    End Sub

    Public Sub Values()
        Say()
    End Sub
End Class

''' <summary>Project commands: each writes its name to the Output window.</summary>
Partial Public Class SyscmdProject
    Inherits SyscmdGroup

    Public Sub Backup(value As Boolean)
        Say()
    End Sub

    Public Sub BarCode()
        Say()
    End Sub

    Public Sub CommandWindow()
        Say()
    End Sub

    Public Sub Compact(value As Boolean)
        Say()
    End Sub

    Public Sub Create()
        Say()
    End Sub

    Public Sub DesignRibbonMenu()
        Say()
    End Sub

    Public Sub EditMyTimers()
        Say()
    End Sub

    Public Sub EditTree()
        Say()
    End Sub

    Public Sub ExcelVBCode()
        Say()
    End Sub

    Public Sub ExecuteSQL()
        Say()
    End Sub

    Public Sub ExportToExcel()
        Say()
    End Sub

    Public Sub FormDesigner()
        Say()
    End Sub

    Public Sub FunctionManager()
        Say()
    End Sub

    Public Sub Import()
        Say()
    End Sub

    Public Sub ImportFromText()
        Say()
    End Sub

    Public Sub ImportFromXML()
        Say()
    End Sub

    Public Sub Initialize()
        Say()
    End Sub

    Public Sub Load()
        Say()
    End Sub

    Public Sub ModiProjectInfo()
        Say()
    End Sub

    Public Sub ModifyOuterDataSource()
        Say()
    End Sub

    Public Sub ModifyProperty()
        Say()
    End Sub

    Public Sub Open()
        Say()
    End Sub

    Public Sub OpenCaseStudy()
        Say()
    End Sub

    Public Sub PublishProject()
        Say()
    End Sub

    Public Sub QuickExport()
        Say()
    End Sub

    Public Sub QuickImport()
        Say()
    End Sub

    Public Sub Redirect()
        Say()
    End Sub

    Public Sub Refrence()
        Say()
    End Sub

    Public Sub SaveAs()
        Say()
    End Sub

    Public Sub SetFileWatcher()
        Say()
    End Sub

    Public Sub SetPortWatcher()
        Say()
    End Sub

    Public Sub SwitchUser()
        Say()
    End Sub

    Public Sub ToAccess()
        Say()
    End Sub

    Public Sub Users()
        Say()
    End Sub

    Public Sub VBCode()
        Say()
    End Sub

    Public Sub Variable()
        Say()
    End Sub

    Public Sub ViewCode()
        Say()
    End Sub

    Public Sub ViewStructure()
        Say()
    End Sub
End Class

''' <summary>Row commands: each writes its name to the Output window.</summary>
Partial Public Class SyscmdRow
    Inherits SyscmdGroup

    Public Sub AddNews(count As Integer)
        Say()
    End Sub

    Public Sub Clone()
        Say()
    End Sub

    Public Sub Height()
        Say()
    End Sub

    Public Sub HideSelectedRows()
        Say()
    End Sub

    Public Sub HideUnSelectedRows()
        Say()
    End Sub

    Public Sub Load()
        Say()
    End Sub

    Public Sub Lock()
        Say()
    End Sub

    Public Sub Refresh()
        Say()
    End Sub

    Public Sub UnLock()
        Say()
    End Sub
End Class

''' <summary>Sort commands: each writes its name to the Output window.</summary>
Partial Public Class SyscmdSort
    Inherits SyscmdGroup

    Public Sub Ascending()
        Say()
    End Sub

    Public Sub Descending()
        Say()
    End Sub

    Public Sub UnSort()
        Say()
    End Sub
End Class

''' <summary>Table commands: each writes its name to the Output window.</summary>
Partial Public Class SyscmdTable
    Inherits SyscmdGroup

    Public Sub AddDataTable()
        Say()
    End Sub

    Public Sub AddTemporaryTable()
        Say()
    End Sub

    Public Sub BuildCrossTable()
        Say()
    End Sub

    Public Sub BuildGroupTable()
        Say()
    End Sub

    Public Sub ChangeFont()
        Say()
    End Sub

    Public Sub CodeReportManager()
        Say()
    End Sub

    Public Sub Copy()
        Say()
    End Sub

    Public Sub Delete()
        Say()
    End Sub

    Public Sub DockSetting()
        Say()
    End Sub

    Public Sub ExcelReportManager()
        Say()
    End Sub

    Public Sub ExportToText()
        Say()
    End Sub

    Public Sub ExportToXML()
        Say()
    End Sub

    ''' <summary>Loads the current table's rows of its LoadFilter from the database again; its first row becomes the current one (CurrentChanged).</summary>
    Public Sub Load()
        Dim t As Table = CurrentTable
        t.DataTable.Load()
        t.Position = 0
        HostProject.Raise(t.DataTable.Part, "CurrentChanged", New TableEventArgs With {.Table = t})
    End Sub

    Public Sub Merge()
        Say()
    End Sub

    Public Sub MergeFromText()
        Say()
    End Sub

    Public Sub MergeFromXML()
        Say()
    End Sub

    Public Sub ModiStructure()
        Say()
    End Sub

    Public Sub ModifyDataRelation()
        Say()
    End Sub

    Public Sub ModifyLookAndFeel()
        Say()
    End Sub

    Public Sub ModifyProperty()
        Say()
    End Sub

    Public Sub ModifyUserCellStyle()
        Say()
    End Sub

    Public Sub MoveLeft()
        Say()
    End Sub

    Public Sub MoveRight()
        Say()
    End Sub

    Public Sub NewCrossTable()
        Say()
    End Sub

    Public Sub NewGroupTable()
        Say()
    End Sub

    Public Sub NewSubtotalMode()
        Say()
    End Sub

    Public Sub OuterTableManager()
        Say()
    End Sub

    Public Sub QueryManager()
        Say()
    End Sub

    Public Sub QuickMerge()
        Say()
    End Sub

    Public Sub ReSubtotal()
        Say()
    End Sub

    Public Sub RebuildCrossTable()
        Say()
    End Sub

    Public Sub RebuildGroupTable()
        Say()
    End Sub

    Public Sub Recyle()
        Say()
    End Sub

    Public Sub Rename()
        Say()
    End Sub

    Public Sub SaveTableView()
        Say()
    End Sub

    Public Sub SetFunctionColumn()
        Say()
    End Sub

    Public Sub SetMergeMode()
        Say()
    End Sub

    Public Sub SetSubtotalMode()
        Say()
    End Sub

    Public Sub TableViewManager()
        Say()
    End Sub

    Public Sub ToggleMergeMode()
        Say()
    End Sub

    Public Sub ToggleSortAndFilter()
        Say()
    End Sub

    Public Sub ToggleSubtotalMode()
        Say()
    End Sub
End Class
