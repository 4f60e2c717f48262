' Stand-in for the host's tree grid (Table.ShowGridTree): each row is a node whose level is the
' number of separators in its path column; the grid's outline shows the nodes to ExpandTo.
Partial Public Class Table
    Private TreeSetting As LayerTreeSetting

    ''' <summary>Shows the rows as a tree by setting.PathCol, indenting setting.TreeCol by level.</summary>
    Public Sub ShowGridTree(setting As LayerTreeSetting)
        TreeSetting = setting
        MarkLevels()
    End Sub

    Private Sub MarkLevels()
        If TreeSetting Is Nothing OrElse Grid.DataSource IsNot View Then Return
        For i As Integer = 0 To Math.Min(_Grid.Rows.Count, View.Count) - 1
            Dim level As Integer = CStr(Rows(i)(TreeSetting.PathCol)).Count(Function(c) c = TreeSetting.Separator)
            _Grid.Rows(i).Tag = level
            _Grid(TreeSetting.TreeCol, i).Style.Padding = New Padding(level * 16, 0, 0, 0)
        Next
        _Grid.Tree.Show(If(TreeSetting.ExpandTo < 0, Integer.MaxValue, TreeSetting.ExpandTo - 1))
    End Sub

    Public Property DefaultRowHeight As Integer
        Get
            Return Grid.RowTemplate.Height
        End Get
        Set(value As Integer)
            Grid.RowTemplate.Height = value
            For Each r As DataGridViewRow In Grid.Rows
                r.Height = value
            Next
        End Set
    End Property
End Class

''' <summary>How ShowGridTree builds the tree: the path column, its separator, the column shown as the tree, the levels expanded (0: none, -1: all).</summary>
Public Class LayerTreeSetting
    Public Property PathCol As String
    Public Property Separator As Char = "\"c
    Public Property TreeCol As String
    Public Property ExpandTo As Integer
End Class
