' Stand-in for the host's project timers: each <Timer Name Interval Handler> of the project file
' calls its handler every Interval milliseconds while the project is open and MyTimers.Pause is off.
' As the host reports an error in event code, an error of the handler goes to the Output window and
' the timer goes on.
Partial Public NotInheritable Class HostProject
    Private Shared ReadOnly Timers As New List(Of System.Windows.Forms.Timer)

    Private Shared Sub StartTimers()
        For Each x As XElement In Xml.Elements("Timer")
            Dim handler As Reflection.MethodInfo = Bind(x.@Handler)
            Dim t As New System.Windows.Forms.Timer With {.Interval = CInt(If(x.@Interval, "1000"))}
            AddHandler t.Tick, Sub()
                                   If MyTimers.Pause Then Return
                                   Try
                                       Run(handler)
                                   Catch ex As Exception
                                       Output.Show(x.@Name & ": " & ex.Message)
                                   End Try
                               End Sub
            Timers.Add(t)
            t.Start()
        Next
    End Sub

    Private Shared Sub StopTimers()
        For Each t As System.Windows.Forms.Timer In Timers
            t.Dispose()
        Next
        Timers.Clear()
    End Sub
End Class
