' Stand-in for the host's event-argument classes: what each event hands its UserCode handler.

''' <summary>A cell of a DataTable is changing or has changed.</summary>
Partial Public Class DataColEventArgs
    Inherits EventArgs
    Public Property DataTable As DataTable
    Public Property DataRow As DataRow
    Public Property DataCol As DataCol
    Public Property OldValue As Object
    Public Property NewValue As Object
    Public Property Cancel As Boolean
End Class

''' <summary>A row of a DataTable is being added, saved or deleted.</summary>
Partial Public Class DataRowEventArgs
    Inherits EventArgs
    Public Property DataTable As DataTable
    Public Property DataRow As DataRow
    Public Property Cancel As Boolean
End Class

''' <summary>A cell or row of a Table (grid): PrepareEdit, DoubleClickRowHeader, CellButtonClick.</summary>
Partial Public Class RowColEventArgs
    Inherits EventArgs
    Public Property Table As Table
    Public Property Row As Row
    Public Property Col As Col
    Public Property IsFocusCell As Boolean
    Public Property Cancel As Boolean
End Class

''' <summary>The text typed into a grid cell, before it is written.</summary>
Partial Public Class ValidateEditEventArgs
    Inherits RowColEventArgs
    Public Property Text As String
End Class

''' <summary>A row of a Table was moved from OldIndex to NewIndex.</summary>
Partial Public Class MoveRowEventArgs
    Inherits EventArgs
    Public Property Table As Table
    Public Property OldIndex As Integer
    Public Property NewIndex As Integer
End Class

''' <summary>A form's event (Load, ...).</summary>
Partial Public Class FormEventArgs
    Inherits EventArgs
    Public Property Form As WinForm.Form
End Class

''' <summary>A control's event (Click, TextChanged, ...).</summary>
Partial Public Class ControlEventArgs
    Inherits FormEventArgs
    Public Property Sender As Object
End Class

''' <summary>A project event (AfterOpenProject, ...).</summary>
Partial Public Class ProjectEventArgs
    Inherits EventArgs
    Public Property Cancel As Boolean
End Class

''' <summary>A system event of a Table (AfterSelRangeChange, ...) or a table event (AfterLoadTableSetting).</summary>
Partial Public Class TableEventArgs
    Inherits EventArgs
    Public Property Table As Table
End Class

''' <summary>A right click on a table's grid: the handler names the context menu to show.</summary>
Partial Public Class BeforeShowContextMenuEventArgs
    Inherits EventArgs
    Public Property Table As Table
    Public Property ContextMenu As RibbonMenu.ContextMenu
End Class
