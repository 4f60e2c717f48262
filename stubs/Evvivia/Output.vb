' Stand-in for the host's Output window: what is shown there goes to the console.
Partial Public Class OutputWindow
    Public Sub Show(text As Object)
        Console.WriteLine(text)
    End Sub
End Class
