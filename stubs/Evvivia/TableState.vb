' Stand-in for the host's table states that the system menu switches and shows: editing allowed
' (all tables, a table, a column), the state filter, list mode, the record grid, relations, and
' the host's windows for load and filter trees and charts (not in the repo: they write their name
' to the Output window).
Imports System.Runtime.CompilerServices

Partial Public Class Table
    ''' <summary>Kept for the host's list mode, which the stand-in's grid does not draw.</summary>
    Public Property ListMode As Boolean
    ''' <summary>Set when the table's view settings are to be saved with the project.</summary>
    Public Property NeedSaveSetting As Boolean
    ''' <summary>A filter and a sort that are set are applied; False shows all rows, keeping the filter for True.</summary>
    Private KeptFilter As String
    Public Property ApplyFilter As Boolean
        Get
            Return KeptFilter Is Nothing
        End Get
        Set(value As Boolean)
            If value = ApplyFilter Then Return
            If value Then View.RowFilter = KeptFilter : KeptFilter = Nothing Else KeptFilter = View.RowFilter : View.RowFilter = ""
        End Set
    End Property
    Public ReadOnly Property ApplySort As Boolean = True
    ''' <summary>The stand-in keeps no undo history.</summary>
    Public ReadOnly Property CanUndo As Boolean
    Public ReadOnly Property CanRedo As Boolean
    ''' <summary>The record grid (the current row shown as a column) is kept as a flag.</summary>
    Public ReadOnly Property RecordGridVisible As Boolean
    Private _StateFilter As StateFilterEnum
    ''' <summary>The rows each state filter shows, by its value.</summary>
    Private Shared ReadOnly States As Data.DataViewRowState() = {Data.DataViewRowState.CurrentRows, Data.DataViewRowState.Added, Data.DataViewRowState.ModifiedCurrent, Data.DataViewRowState.Unchanged, Data.DataViewRowState.OriginalRows, Data.DataViewRowState.ModifiedOriginal}

    Public Sub OpenRecordGrid(position As Integer)
        _RecordGridVisible = True
    End Sub

    Public Sub CloseRecordGrid()
        _RecordGridVisible = False
    End Sub

    ''' <summary>Shows only the rows of a state (added, modified ...) since the last save; Default: all.</summary>
    Public Property StateFilter As StateFilterEnum
        Get
            Return _StateFilter
        End Get
        Set(value As StateFilterEnum)
            _StateFilter = value
            View.RowStateFilter = States(value)
        End Set
    End Property

    ''' <summary>A relation of the project file (&lt;Relation Parent Child&gt;) has this table as parent.</summary>
    Public ReadOnly Property IsParent As Boolean
        Get
            Return HostProject.Xml.Elements("Relation").Any(Function(r) r.@Parent = Name)
        End Get
    End Property

    Public ReadOnly Property IsChild As Boolean
        Get
            Return HostProject.Xml.Elements("Relation").Any(Function(r) r.@Child = Name)
        End Get
    End Property

    ''' <summary>Paints the grid anew.</summary>
    Public Sub Refresh()
        Grid.Invalidate()
    End Sub

    Public Sub SetLoadTree()
        Say()
    End Sub

    Public Sub SetFilterTree()
        Say()
    End Sub

    Public Sub OpenLoadTree()
        Say()
    End Sub

    Public Sub OpenFilterTree()
        Say()
    End Sub

    Public Sub BuildChart()
        Say()
    End Sub

    Private Sub Say(<CallerMemberName> Optional member As String = "")
        Output.Show(Name & "." & member & "()")
    End Sub

    ''' <summary>A cell of col (no col: a row) may be edited: editing is allowed for all tables, this table (DataTable and Table) and the column (DataCol and Col).</summary>
    Friend Function Editable(Optional col As String = Nothing) As Boolean
        Return DataTables.AllowEdit AndAlso DataTable.AllowEdit AndAlso AllowEdit AndAlso (col Is Nothing OrElse DataTable.DataCols(col).AllowEdit AndAlso Cols(col).AllowEdit)
    End Function
End Class

Partial Public Class DataTable
    Public Property AllowEdit As Boolean = True
End Class

Partial Public Class DataCol
    Public Property AllowEdit As Boolean = True
    ''' <summary>How a date column shows its values (Date: the day only).</summary>
    Public Property DateTimeFormat As DateTimeFormatEnum
End Class

''' <summary>The project's DataTables by name; AllowEdit False puts them all in browse mode.</summary>
Partial Public Class DataTableSet
    Inherits NamedSet(Of DataTable)
    Public Property AllowEdit As Boolean = True
End Class
