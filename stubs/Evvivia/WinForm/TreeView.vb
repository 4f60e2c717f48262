' Stand-in for the host's tree view control and its nodes (<Control Type="TreeView" CheckBoxes="True">):
' BuildTree makes a level of nodes per column "a|b" from a table's rows; AfterCheck reaches the
' handler with the node checked or unchecked.
Namespace WinForm
    Partial Public Class Control
        ''' <summary>Sets what the control's own attributes of the project file say.</summary>
        Protected Overridable Sub Configure(x As XElement)
        End Sub

        ''' <summary>A combo box's drop-down list, as the host's Controls give it on every control.</summary>
        Public Property ComboList As String
            Get
                Return CType(Me, ComboBox).ComboList
            End Get
            Set(value As String)
                CType(Me, ComboBox).ComboList = value
            End Set
        End Property
    End Class

    Partial Public Class TreeView
        Inherits Control
        Public Event AfterCheck As EventHandler

        Public Sub New()
            MyBase.New(New System.Windows.Forms.TreeView)
            AddHandler Tree.AfterCheck, Sub(s, e) RaiseEvent AfterCheck(Me, New TreeViewEventArgs With {.Form = Form, .Sender = Me, .Node = New TreeNode(e.Node)})
            AddHandler Tree.AfterSelect, Sub(s, e) RaiseEvent AfterSelect(Me, New TreeViewEventArgs With {.Form = Form, .Sender = Me, .Node = New TreeNode(e.Node)})
            AddHandler Tree.AfterLabelEdit, AddressOf LabelEdited
        End Sub

        Private ReadOnly Property Tree As System.Windows.Forms.TreeView
            Get
                Return CType(BaseControl, System.Windows.Forms.TreeView)
            End Get
        End Property

        Protected Overrides Sub Configure(x As XElement)
            Tree.CheckBoxes = x.@CheckBoxes = "True"
            Tree.LabelEdit = x.@LabelEdit = "True"
        End Sub

        ''' <summary>Nodes of the distinct values of each column of cols ("a|b"), a level each, in the rows' order.</summary>
        Public Sub BuildTree(dt As DataTable, cols As String, Optional filter As String = "", Optional sort As String = "")
            Tree.Nodes.Clear()
            For Each r As DataRow In dt.Select(filter, sort)
                Dim nodes As System.Windows.Forms.TreeNodeCollection = Tree.Nodes
                For Each c As String In cols.Split("|"c)
                    Dim v As String = CStr(r(c))
                    Dim n As System.Windows.Forms.TreeNode = nodes.Cast(Of System.Windows.Forms.TreeNode)().FirstOrDefault(Function(x) x.Name = v)
                    If n Is Nothing Then n = nodes.Add(v, v)
                    nodes = n.Nodes
                Next
            Next
        End Sub

        Public Sub BuildTree(table As String, cols As String, Optional filter As String = "", Optional sort As String = "")
            BuildTree(DataTables(table), cols, filter, sort)
        End Sub

        Public ReadOnly Property Nodes As New TreeNodes(Tree.Nodes)

        Public ReadOnly Property SelectedNode As TreeNode
            Get
                Return If(Tree.SelectedNode Is Nothing, Nothing, New TreeNode(Tree.SelectedNode))
            End Get
        End Property

        ''' <summary>Every node, each before its children.</summary>
        Public ReadOnly Property AllNodes As List(Of TreeNode)
            Get
                Return TreeNode.All(Tree.Nodes)
            End Get
        End Property

        Public Sub ExpandAll()
            Tree.ExpandAll()
        End Sub
    End Class

    Public Class TreeNode
        Inherits CustomTreeNodeProperty

        Friend Sub New(n As System.Windows.Forms.TreeNode)
            MyBase.New(n)
        End Sub

        ''' <summary>The nodes of a collection and all below them, each before its children.</summary>
        Friend Shared Function All(nodes As System.Windows.Forms.TreeNodeCollection) As List(Of TreeNode)
            Return nodes.Cast(Of System.Windows.Forms.TreeNode)().SelectMany(Function(n) {New TreeNode(n)}.Concat(All(n.Nodes))).ToList()
        End Function

        ''' <summary>The nodes below this one, each before its children.</summary>
        Public ReadOnly Property AllNodes As List(Of TreeNode)
            Get
                Return All(Base.Nodes)
            End Get
        End Property

        ''' <summary>The names of the node's path from the top, joined by "\".</summary>
        Public ReadOnly Property FullName As String
            Get
                Return If(ParentNode Is Nothing, Name, ParentNode.FullName & "\" & Name)
            End Get
        End Property

        Public Sub Expand()
            Base.Expand()
        End Sub

        Public Sub ExpandAll()
            Base.ExpandAll()
        End Sub

        Public Property Text As String
            Get
                Return Base.Text
            End Get
            Set(value As String)
                Base.Text = value
            End Set
        End Property

        Public ReadOnly Property Level As Integer
            Get
                Return Base.Level
            End Get
        End Property

        Public ReadOnly Property ParentNode As TreeNode
            Get
                Return If(Base.Parent Is Nothing, Nothing, New TreeNode(Base.Parent))
            End Get
        End Property

        Public ReadOnly Property Nodes As TreeNodes
            Get
                Return New TreeNodes(Base.Nodes)
            End Get
        End Property

        Public Sub Delete()
            Base.Remove()
        End Sub
    End Class
    ''' <summary>The nodes under a tree view or a node.</summary>
    Public Class TreeNodes
        Implements IEnumerable(Of TreeNode)
        Private ReadOnly Base As System.Windows.Forms.TreeNodeCollection

        Friend Sub New(nodes As System.Windows.Forms.TreeNodeCollection)
            Base = nodes
        End Sub

        ''' <summary>Adds a node whose name and text are text.</summary>
        Public Function Add(text As String) As TreeNode
            Return New TreeNode(Base.Add(text, text))
        End Function

        Public Sub Clear()
            Base.Clear()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Base.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of TreeNode) Implements IEnumerable(Of TreeNode).GetEnumerator
            Return Base.Cast(Of System.Windows.Forms.TreeNode)().Select(Function(n) New TreeNode(n)).GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class
End Namespace

''' <summary>A tree node's name and check box.</summary>
Public Class CustomTreeNodeProperty
    Friend ReadOnly Base As System.Windows.Forms.TreeNode

    Friend Sub New(n As System.Windows.Forms.TreeNode)
        Base = n
    End Sub

    Public Property Name As String
        Get
            Return Base.Name
        End Get
        Set(value As String)
            Base.Name = value
        End Set
    End Property

    Public Property Checked As Boolean
        Get
            Return Base.Checked
        End Get
        Set(value As Boolean)
            Base.Checked = value
        End Set
    End Property
End Class

''' <summary>A tree view's event about a node (AfterCheck).</summary>
Partial Public Class TreeViewEventArgs
    Inherits ControlEventArgs
    Public Property Node As WinForm.TreeNode
End Class
