' Asks the user for an integer: the constructor sets caption, prompt, start value and inclusive
' range, and OK closes the dialog only for an in-range value.
Option Compare Text

Public Class frmInputInteger

    Public ReadOnly Property OriginaValue() As Integer
        Get
            Return _OriginalValue
        End Get
    End Property
    ''' <summary>
    ''' Kept apart from Value so callers can compare the edited number with the one passed in.
    ''' </summary>
    Private _OriginalValue As Integer
    Private MinValue As Integer
    Private MaxValue As Integer
    Private ErrorMessage As String


    Public Property Value() As Integer
        Get
            Return Me.C1NumericEdit1.Value
        End Get
        Set(ByVal value As Integer)
            Me.C1NumericEdit1.Value = value
        End Set
    End Property

    Public Sub New(ByVal Text As String, ByVal PromptText As String, _
                   ByVal OriginalValue As Integer, ByVal MinValue As Integer, ByVal MaxValue As Integer, ByVal ErrorMessage As String)

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Me.Text = Text
        Me.Label1.Text = PromptText
        Me.MaxValue = MaxValue
        Me.MinValue = MinValue
        Me._OriginalValue = OriginalValue
        Me.C1NumericEdit1.Value = OriginalValue
        Me.ErrorMessage = ErrorMessage
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Bounds are inclusive: with MinValue 1 and MaxValue 10, 10 passes, while 11 shows
        ' ErrorMessage and leaves the dialog open.
        If Me.Value < Me.MinValue OrElse Me.Value > MaxValue Then
            MessageBox.Show(Me.ErrorMessage, "提示", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Return
        End If
        ' Setting DialogResult closes a form shown with ShowDialog and hands OK back to the
        ' caller.
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
