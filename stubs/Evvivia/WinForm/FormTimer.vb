' Stand-in for the host form's timer: the open form's WinForms Timer, whose tick raises the form's
' Timer event; its interval (ms) is the project file's <Form TimerInterval>.
Namespace WinForm
    Partial Public Class Form
        Public Property TimerEnabled As Boolean
            Get
                Return Opened AndAlso CType(BaseForm, HostForm).Clock.Enabled
            End Get
            Set(value As Boolean)
                With CType(BaseForm, HostForm).Clock
                    .Interval = CInt(If(Xml.@TimerInterval, "100"))
                    .Enabled = value
                End With
            End Set
        End Property
    End Class

    ''' <summary>An open form of the host: a WinForms form with the Timer event.</summary>
    Public Class HostForm
        Inherits System.Windows.Forms.Form
        Public Event Timer As EventHandler
        Friend WithEvents Clock As New System.Windows.Forms.Timer

        Private Sub Clock_Tick(sender As Object, e As EventArgs) Handles Clock.Tick
            RaiseEvent Timer(Me, e)
        End Sub

        Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
            Clock.Dispose()
            MyBase.OnFormClosed(e)
        End Sub
    End Class
End Namespace
