' Stand-in for ComponentOne's C1FlexGrid (the host's table grid) with its outline tree, over DataGridView.
Imports System.Windows.Forms

Namespace C1.Win.C1FlexGrid

    Public Class C1FlexGrid
        Inherits DataGridView

        Public ReadOnly Property Tree As New GridTree(Me)
        ''' <summary>False: the grid does not paint (until set True again).</summary>
        Public Property Redraw As Boolean = True

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            If Redraw Then MyBase.OnPaint(e)
        End Sub
    End Class

    ''' <summary>The outline: a row whose Tag is an Integer is a node of that level, heading the rows below it.</summary>
    Public Class GridTree
        Private ReadOnly Grid As C1FlexGrid

        Friend Sub New(g As C1FlexGrid)
            Grid = g
        End Sub

        ''' <summary>Expands the nodes up to level and collapses those below: a collapsed node hides the rows under it.</summary>
        Public Sub Show(level As Integer)
            Dim hiding As Integer = Integer.MaxValue
            For Each r As DataGridViewRow In Grid.Rows
                If TypeOf r.Tag Is Integer AndAlso CInt(r.Tag) <= hiding Then hiding = Integer.MaxValue
                r.Visible = hiding = Integer.MaxValue
                If TypeOf r.Tag Is Integer AndAlso CInt(r.Tag) > level AndAlso r.Visible Then hiding = CInt(r.Tag)
            Next
        End Sub
    End Class

End Namespace
