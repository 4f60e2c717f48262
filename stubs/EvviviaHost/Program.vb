' The host stand-in's start program: opens the project in the folder given and shows its main window.
Module Program
    <STAThread>
    Sub Main(args As String())
        Application.EnableVisualStyles()
        Evvivia.HostProject.Open(If(args.Length > 0, args(0), "."))
        If Evvivia.HostProject.IsOpen Then Application.Run(New MainWindow)
    End Sub
End Module
