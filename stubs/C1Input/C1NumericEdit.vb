' Stand-in for ComponentOne's C1NumericEdit (a number box with up/down buttons), over NumericUpDown.
Imports System.Windows.Forms

Namespace C1.Win.C1Input

    Public Enum DropDownControlButtonFlags
        None = 0
        UpDown = 1
    End Enum

    Public Class C1NumericEdit
        Inherits NumericUpDown

        Private _DataType As Type = GetType(Decimal)
        Private _VisibleButtons As DropDownControlButtonFlags = DropDownControlButtonFlags.UpDown

        Public Sub New()
            Minimum = Decimal.MinValue
            Maximum = Decimal.MaxValue
        End Sub

        ''' <summary>The type Value is read as; an integral type also bounds the value to its range.</summary>
        Public Property DataType As Type
            Get
                Return _DataType
            End Get
            Set(value As Type)
                _DataType = value
                If {GetType(Byte), GetType(Short), GetType(Integer), GetType(Long)}.Contains(value) Then
                    Minimum = Convert.ToDecimal(value.GetField("MinValue").GetValue(Nothing))
                    Maximum = Convert.ToDecimal(value.GetField("MaxValue").GetValue(Nothing))
                End If
            End Set
        End Property

        ''' <summary>The number the box shows, typed or set.</summary>
        Public Shadows Property Value As Object
            Get
                ValidateEditText()
                Return Convert.ChangeType(MyBase.Value, _DataType)
            End Get
            Set(value As Object)
                MyBase.Value = Convert.ToDecimal(value)
            End Set
        End Property

        ''' <summary>Shows or hides the up/down buttons (NumericUpDown's first child).</summary>
        Public Property VisibleButtons As DropDownControlButtonFlags
            Get
                Return _VisibleButtons
            End Get
            Set(value As DropDownControlButtonFlags)
                _VisibleButtons = value
                Controls(0).Visible = value.HasFlag(DropDownControlButtonFlags.UpDown)
            End Set
        End Property
    End Class

End Namespace
