' Stand-in for the host's forms: a real WinForms form built from the project file's
' <Form Name Text Width Height> with its <Control> children and <Event Name Handler> bindings.
Namespace WinForm
    Partial Public Class Form
        Public ReadOnly Property Name As String
        Public ReadOnly Property Controls As New ControlSet
        ''' <summary>The WinForms form while it is open.</summary>
        Public Property BaseForm As System.Windows.Forms.Form
        Friend ReadOnly Xml As XElement

        Friend Sub New(x As XElement)
            Xml = x
            Name = x.@Name
        End Sub

        Public ReadOnly Property Opened As Boolean
            Get
                Return BaseForm IsNot Nothing AndAlso Not BaseForm.IsDisposed AndAlso BaseForm.Visible
            End Get
        End Property

        Public Property Text As String
            Get
                Return If(Opened, BaseForm.Text, If(Xml.@Text, Name))
            End Get
            Set(value As String)
                If Opened Then BaseForm.Text = value Else Xml.@Text = value ' a title changed while open is not kept
            End Set
        End Property

        ''' <summary>Builds and shows the form; at (x, y) on the screen unless a coordinate is Integer.MaxValue.</summary>
        Public Sub Open(Optional x As Integer = Integer.MaxValue, Optional y As Integer = Integer.MaxValue)
            If Opened Then
                BaseForm.Activate()
                Return
            End If
            BaseForm = New HostForm With {.Text = Text, .ClientSize = New Drawing.Size(CInt(If(Xml.@Width, "400")), CInt(If(Xml.@Height, "300")))}
            Controls.Clear()
            For Each c As XElement In Xml.Elements("Control")
                Dim w As Control = CType(Activator.CreateInstance(Type.GetType("Evvivia.WinForm." & c.@Type)), Control)
                w.Init(Me, c)
                BaseForm.Controls.Add(w.BaseControl)
                Controls.Add(w)
            Next
            HostProject.BindEvents(BaseForm, Xml, New FormEventArgs With {.Form = Me})
            If x <> Integer.MaxValue AndAlso y <> Integer.MaxValue Then
                BaseForm.StartPosition = FormStartPosition.Manual
                BaseForm.Location = New Drawing.Point(x, y)
            End If
            BaseForm.Show()
        End Sub

        ''' <summary>Opens the form, as Open does.</summary>
        Public Sub Show(Optional x As Integer = Integer.MaxValue, Optional y As Integer = Integer.MaxValue)
            Open(x, y)
        End Sub

        Public Sub Close()
            If Opened Then BaseForm.Close()
        End Sub
    End Class

    ''' <summary>A form's controls by name; one is handed on as Object, so the parts reach its own members late-bound.</summary>
    Public Class ControlSet
        Inherits NamedSet(Of Control)

        Default Public Overloads ReadOnly Property Item(name As String) As Object
            Get
                Return MyBase.Item(name)
            End Get
        End Property
    End Class
End Namespace
