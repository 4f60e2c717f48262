' Stand-in for the host's form controls that the Alliance forms hold: the table control (a grid
' on the form: <Control Type="Table" Table="T"/> shows the project's Table T, DataTable="T" the
' form's own Table "<Form>_<Name>" over T), the date picker (its value the date, read as
' yyyy-MM-dd, or empty) and a combo box's items.
Namespace WinForm
    Partial Public Class Table
        Inherits Control

        Public Sub New()
            MyBase.New(New System.Windows.Forms.Panel)
        End Sub

        ''' <summary>The Table the control shows.</summary>
        Public ReadOnly Property Table As Evvivia.Table

        Protected Overrides Sub Configure(x As XElement)
            Dim name As String = If(x.@Table, Form.Name & "_" & Me.Name)
            If Not Tables.Contains(name) Then Tables.Add(New Evvivia.Table(DataTables(x.@DataTable), name))
            _Table = Tables(name)
            Table.ShowIn(BaseControl)
            ' The grid is the Table's own: a form that closes hands it on rather than dispose it.
            AddHandler Form.BaseForm.FormClosed, Sub() Table.Leave(BaseControl)
        End Sub
    End Class

    Partial Public Class DateTimePicker
        Inherits Control

        Public Sub New()
            MyBase.New(New System.Windows.Forms.DateTimePicker With {.Format = DateTimePickerFormat.Custom, .CustomFormat = "yyyy-MM-dd"})
            Dim show As EventHandler = Sub() Picker.CustomFormat = "yyyy-MM-dd" ' a day picked or typed shows in an emptied picker
            AddHandler Picker.ValueChanged, show
            AddHandler Picker.CloseUp, show
        End Sub

        Private ReadOnly Property Picker As System.Windows.Forms.DateTimePicker
            Get
                Return CType(BaseControl, System.Windows.Forms.DateTimePicker)
            End Get
        End Property

        ''' <summary>The day picked (a date without its time); Nothing empties the picker, and an empty one reads Nothing.</summary>
        Public Shadows Property Value As Object
            Get
                Return If(Text = "", Nothing, CObj(Picker.Value.Date))
            End Get
            Set(value As Object)
                Picker.CustomFormat = If(value Is Nothing, " ", "yyyy-MM-dd")
                If value IsNot Nothing Then Picker.Value = CDate(value)
            End Set
        End Property

        ''' <summary>The day as yyyy-MM-dd, "" while the picker is empty.</summary>
        Public Shadows ReadOnly Property Text As String
            Get
                Return Picker.Text.Trim()
            End Get
        End Property
    End Class

    Partial Public Class ComboBox
        Public ReadOnly Property Items As System.Windows.Forms.ComboBox.ObjectCollection
            Get
                Return CType(BaseControl, System.Windows.Forms.ComboBox).Items
            End Get
        End Property

        Public Property SelectedIndex As Integer
            Get
                Return CType(BaseControl, System.Windows.Forms.ComboBox).SelectedIndex
            End Get
            Set(value As Integer)
                CType(BaseControl, System.Windows.Forms.ComboBox).SelectedIndex = value
            End Set
        End Property
    End Class
End Namespace
