' Stand-in for the host's form control wrappers: each holds the WinForms control it shows
' (BaseControl), placed and bound from the project file's <Control Type Name Left Top Width Height Text>
' (a text box's UseSystemPasswordChar too).
Namespace WinForm
    Partial Public Class Control
        Public ReadOnly Property BaseControl As System.Windows.Forms.Control
        Public Property Form As Form
        Public Property Name As String

        Protected Sub New(c As System.Windows.Forms.Control)
            BaseControl = c
        End Sub

        Friend Sub Init(f As Form, x As XElement)
            Form = f
            Name = x.@Name
            BaseControl.Name = Name
            BaseControl.SetBounds(CInt(If(x.@Left, "0")), CInt(If(x.@Top, "0")), CInt(If(x.@Width, "100")), CInt(If(x.@Height, "23")))
            If x.@Text IsNot Nothing Then BaseControl.Text = x.@Text
            If TypeOf Me Is ComboBox Then CType(Me, ComboBox).ComboList = x.@ComboList
            Configure(x)
            If x.@BindingField IsNot Nothing Then Bind(x.@BindingField)
            HostProject.BindEvents(BaseControl, x, New ControlEventArgs With {.Form = f, .Sender = Me}, Me)
        End Sub

        Public Property Text As String
            Get
                Return BaseControl.Text
            End Get
            Set(value As String)
                BaseControl.Text = value
            End Set
        End Property

        ''' <summary>The control's value: its text, Nothing while it is empty ("" when set to Nothing).</summary>
        Public Property Value As Object
            Get
                Return If(BaseControl.Text = "", Nothing, BaseControl.Text)
            End Get
            Set(value As Object)
                BaseControl.Text = CStr(value)
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return BaseControl.Visible
            End Get
            Set(value As Boolean)
                BaseControl.Visible = value
            End Set
        End Property
    End Class

    Partial Public Class TextBox
        Inherits Control
        Public Sub New()
            MyBase.New(New System.Windows.Forms.TextBox)
        End Sub

        Protected Overrides Sub Configure(x As XElement)
            CType(BaseControl, System.Windows.Forms.TextBox).UseSystemPasswordChar = x.@UseSystemPasswordChar = "True"
        End Sub
    End Class

    Partial Public Class Label
        Inherits Control
        Public Sub New()
            MyBase.New(New System.Windows.Forms.Label)
        End Sub
    End Class

    Partial Public Class Button
        Inherits Control
        Public Sub New()
            MyBase.New(New System.Windows.Forms.Button)
        End Sub
    End Class

    Partial Public Class ComboBox
        Inherits Control
        Public Sub New()
            MyBase.New(New System.Windows.Forms.ComboBox)
        End Sub

        ''' <summary>The values offered in the drop-down list, "a|b|c".</summary>
        Public Shadows Property ComboList As String
            Get
                Return String.Join("|", CType(BaseControl, System.Windows.Forms.ComboBox).Items.Cast(Of Object)())
            End Get
            Set(value As String)
                With CType(BaseControl, System.Windows.Forms.ComboBox).Items
                    .Clear()
                    If value > "" Then .AddRange(value.Split("|"c))
                End With
            End Set
        End Property
    End Class
End Namespace
