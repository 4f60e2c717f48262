' Stand-in for the host's bound form controls: a TextBox, ComboBox or CheckBox with
' <Control BindingField="T.col"> (T a table, a related one "P.C" too) shows col of T's current
' row and writes what is entered there back to that row (so the table events follow), unless it is
' ReadOnly or, left at Default, the table or the column allows no edit.
Imports System.ComponentModel

Namespace WinForm
    Partial Public Class Control
        Private Bound As Evvivia.Table
        Private BoundCol As String
        Private Showing As Boolean
        Private _ReadOnly As BooleanEnum

        ''' <summary>True locks the control (a value entered there is not written), False lets it edit, Default follows the table's edit settings.</summary>
        Public Property [ReadOnly] As BooleanEnum
            Get
                Return _ReadOnly
            End Get
            Set(value As BooleanEnum)
                _ReadOnly = value
                If TypeOf BaseControl Is TextBoxBase Then CType(BaseControl, TextBoxBase).ReadOnly = value = BooleanEnum.True
                If TypeOf BaseControl Is System.Windows.Forms.CheckBox Then CType(BaseControl, System.Windows.Forms.CheckBox).AutoCheck = value <> BooleanEnum.True
            End Set
        End Property

        Private Sub Bind(field As String)
            Bound = Tables(field.Substring(0, field.LastIndexOf("."c)))
            BoundCol = field.Substring(field.LastIndexOf("."c) + 1)
            Dim changed As New ListChangedEventHandler(Sub() ShowValue())
            Dim moved As Action = AddressOf ShowValue
            AddHandler Bound.View.ListChanged, changed
            AddHandler Bound.Moved, moved
            AddHandler BaseControl.Disposed, Sub()
                                                 RemoveHandler Bound.View.ListChanged, changed
                                                 RemoveHandler Bound.Moved, moved
                                             End Sub
            If TypeOf BaseControl Is System.Windows.Forms.CheckBox Then
                AddHandler CType(BaseControl, System.Windows.Forms.CheckBox).CheckedChanged, Sub() WriteValue()
            Else
                AddHandler BaseControl.Validated, Sub() WriteValue()
            End If
            ShowValue()
        End Sub

        Private Sub ShowValue()
            Dim v As Object = If(Bound.Current Is Nothing, Nothing, Bound.Current(BoundCol))
            Showing = True
            If TypeOf BaseControl Is System.Windows.Forms.CheckBox Then CType(BaseControl, System.Windows.Forms.CheckBox).Checked = CBool(If(v, False)) Else BaseControl.Text = CStr(v)
            Showing = False
        End Sub

        Private Sub WriteValue()
            Dim r As Row = Bound.Current
            If Showing OrElse r Is Nothing Then Return
            Dim v As Object = If(TypeOf BaseControl Is System.Windows.Forms.CheckBox, CObj(CType(BaseControl, System.Windows.Forms.CheckBox).Checked), BaseControl.Text)
            If CStr(v) <> CStr(r(BoundCol)) AndAlso (_ReadOnly = BooleanEnum.False OrElse (_ReadOnly = BooleanEnum.Default AndAlso Bound.Editable(BoundCol))) Then
                Try
                    r(BoundCol) = v
                Catch ex As FormatException ' not a value of the column: it keeps its value
                End Try
            End If
            ShowValue()
        End Sub
    End Class

    Partial Public Class CheckBox
        Inherits Control
        Public Sub New()
            MyBase.New(New System.Windows.Forms.CheckBox)
        End Sub
    End Class
End Namespace
