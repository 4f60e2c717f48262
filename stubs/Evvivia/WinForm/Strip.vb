' Stand-in for the host's form tool strip (<Control Type="ToolStrip"> with <Item Name Text/>
' buttons; ItemClicked hands the item clicked on) and the tree view's node events: AfterSelect with the
' node, AfterLabelEdit with the text typed (<Control Type="TreeView" LabelEdit="True">; Cancel
' keeps the old text).
Namespace WinForm
    Partial Public Class ToolStrip
        Inherits Control
        Public Event ItemClicked As EventHandler

        Public Sub New()
            MyBase.New(New System.Windows.Forms.ToolStrip)
        End Sub

        Protected Overrides Sub Configure(x As XElement)
            Dim strip As System.Windows.Forms.ToolStrip = CType(BaseControl, System.Windows.Forms.ToolStrip)
            For Each i As XElement In x.Elements("Item")
                Dim b As New ToolStripButton(If(i.@Text, i.@Name)) With {.Name = i.@Name}
                AddHandler b.Click, Sub() RaiseEvent ItemClicked(Me, New StripItemEventArgs With {.Form = Form, .Sender = Me, .StripItem = b})
                strip.Items.Add(b)
            Next
        End Sub
    End Class

    Partial Public Class TreeView
        Public Event AfterSelect As EventHandler
        Public Event AfterLabelEdit As EventHandler

        Private Sub LabelEdited(s As Object, e As System.Windows.Forms.NodeLabelEditEventArgs)
            If e.Label Is Nothing Then Return
            Dim a As New TreeNodeEditEventArgs With {.Form = Form, .Sender = Me, .Node = New TreeNode(e.Node), .NewText = e.Label}
            RaiseEvent AfterLabelEdit(Me, a)
            e.CancelEdit = a.Cancel
        End Sub
    End Class
End Namespace
