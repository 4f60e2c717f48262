' Stand-in for the host's list box control (<Control Type="ListBox">): its items and selection.
Namespace WinForm
    Partial Public Class ListBox
        Inherits Control

        Public Sub New()
            MyBase.New(New System.Windows.Forms.ListBox)
        End Sub

        Private ReadOnly Property List As System.Windows.Forms.ListBox
            Get
                Return CType(BaseControl, System.Windows.Forms.ListBox)
            End Get
        End Property

        Public ReadOnly Property Items As System.Windows.Forms.ListBox.ObjectCollection
            Get
                Return List.Items
            End Get
        End Property

        Public Property SelectedIndex As Integer
            Get
                Return List.SelectedIndex
            End Get
            Set(value As Integer)
                List.SelectedIndex = value
            End Set
        End Property

        Public ReadOnly Property SelectedItem As Object
            Get
                Return List.SelectedItem
            End Get
        End Property

        ''' <summary>The selected item's value (its text: the items are plain values).</summary>
        Public ReadOnly Property SelectedValue As Object
            Get
                Return List.SelectedItem
            End Get
        End Property
    End Class
End Namespace
