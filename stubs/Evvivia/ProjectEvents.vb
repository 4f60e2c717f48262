' Stand-in for the host's project-event arguments: loading a table, closing the project, switching the main table.

''' <summary>A table is about to load its rows; the Filter set here becomes its LoadFilter.</summary>
Partial Public Class BeforeLoadInnerTableEventArgs
    Inherits EventArgs
    Public Property DataTableName As String
    Public Property Filter As String = ""
End Class

''' <summary>The project is closing; SkipSave keeps its tables from being saved.</summary>
Partial Public Class BeforeCloseProjectEventArgs
    Inherits EventArgs
    Public Property SkipSave As Boolean
End Class

''' <summary>The main table is about to change from OldTableName to NewTableName.</summary>
Partial Public Class MaintableChangingEventArgs
    Inherits EventArgs
    Public Property OldTableName As String
    Public Property NewTableName As String
End Class
