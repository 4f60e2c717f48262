' Stand-in for the host's key event of form controls (<Event Name="KeyDown">, ControlKeyEventArgs:
' Cancel keeps the control from handling the key) and a combo box's OpenDropDown.
Namespace WinForm
    Partial Public Class Control
        Public Custom Event KeyDown As EventHandler
            AddHandler(value As EventHandler)
                AddHandler BaseControl.KeyDown, Sub(s, k)
                                                    Dim e As New ControlKeyEventArgs With {.Form = Form, .Sender = Me, .KeyCode = k.KeyCode}
                                                    value(Me, e)
                                                    If e.Cancel Then k.Handled = True : k.SuppressKeyPress = True
                                                End Sub
            End AddHandler
            RemoveHandler(value As EventHandler)
            End RemoveHandler
            RaiseEvent(sender As Object, e As EventArgs)
            End RaiseEvent
        End Event
    End Class

    Partial Public Class ComboBox
        Public Sub OpenDropDown()
            CType(BaseControl, System.Windows.Forms.ComboBox).DroppedDown = True
        End Sub
    End Class
End Namespace
