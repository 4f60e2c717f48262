' Draws the 进度 column as a red bar scaled to the row's value, labels it with a percent sign, and
' switches to style 100 when the value is 100.
Option Compare Text
Imports System.Drawing
Imports Evvivia

Public Module UserCode

#Region "控件或事件相关操作"
    Public Sub DrawCell(ByVal e As DrawCellEventArgs)
        If e.Col.Name = "进度" AndAlso Not e.Row.IsNull("进度") Then
            e.StartDraw()
            ' Integer division scales the value to the inner width: a width of 102 and a value of
            ' 50 give 100*50\100 = 50 pixels.
            Dim width As Integer = (e.Width - 2) * e.Row("进度") \ 100
            e.Graphics.FillRectangle(Brushes.Red, e.X + 1, e.Y + 1, width, e.Height - 2)
            If Not e.Row.IsNull("进度") Then
                e.Text = e.Row("进度") & "%"
            End If
            If e.Row("进度") = 100 Then
                '将样式改成100
                e.Style = "100"
            End If
            e.EndDraw()
        End If
    End Sub
#End Region

End Module
