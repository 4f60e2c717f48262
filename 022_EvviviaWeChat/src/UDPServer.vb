Imports System.Net.Sockets
Imports Evvivia


Public Class UDPServer

    ''' <summary>
    ''' Start is Shared, so callers invoke it on the class without an instance.
    ''' </summary>
    Public Shared Sub Start()

    End Sub

End Class
