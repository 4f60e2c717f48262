' Stand-in for the host's selection range and table styles on the grid, and the global Rand.
Partial Public Class Table
    ''' <summary>The first and last row of the selected range (TopRow, BottomRow).</summary>
    Public ReadOnly Property TopPosition As Integer
        Get
            Return TopRow
        End Get
    End Property

    Public ReadOnly Property BottomPosition As Integer
        Get
            Return BottomRow
        End Get
    End Property
End Class

Partial Public Class DataTable
    ''' <summary>The grid's system styles: CurrentRow (the selected row), EmptyArea (below the rows).</summary>
    Public Function SysStyles(name As String) As C1.Win.C1FlexGrid.CellStyle
        Return Tables(Me.Name).Grid.Styles(name)
    End Function
End Class

''' <summary>The host's random helper (the global Rand).</summary>
Public Class RandomHelper
    Private ReadOnly Random As New Random

    ''' <summary>length random letters and digits.</summary>
    Public Function NextString(length As Integer) As String
        Const chars As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789"
        Return New String(Enumerable.Range(0, length).Select(Function(i) chars(Random.Next(chars.Length))).ToArray())
    End Function
End Class
