' Stand-in for the host's HttpClient: a GET of its URL. The project file's <HttpHost Name Address>
' points a host name the code names at another address (as a hosts file does), so the application
' reaches a server on this machine (127.0.0.1:port).
Public Class HttpClient
    Public Property URL As String

    Public Sub New(url As String)
        Me.URL = url
    End Sub

    ''' <summary>The text the URL serves (UTF-8).</summary>
    Public Function GetData() As String
        Using w As New Net.WebClient With {.Encoding = Text.Encoding.UTF8, .Proxy = Nothing}
            Return w.DownloadString(Address())
        End Using
    End Function

    ''' <summary>The URL, its host replaced by the address the project file names for it.</summary>
    Private Function Address() As Uri
        Dim u As New Uri(URL)
        Dim h As XElement = HostProject.Xml.Elements("HttpHost").FirstOrDefault(Function(x) String.Equals(x.@Name, u.Host, StringComparison.OrdinalIgnoreCase))
        Return If(h Is Nothing, u, New Uri(u.Scheme & "://" & h.@Address & u.PathAndQuery))
    End Function
End Class
