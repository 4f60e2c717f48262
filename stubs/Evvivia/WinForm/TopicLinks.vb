' Stand-in for the host's topic bar as the project file declares it: <Control Type="TopicBar">
' holds <Page Name Text Icon> elements, each with its <Link Name Text/>; a link clicked raises
' LinkClicked with the link.
Namespace WinForm
    Partial Public Class TopicBar
        Public Event LinkClicked As EventHandler

        Protected Overrides Sub Configure(x As XElement)
            For Each p As XElement In x.Elements("Page")
                Dim page As TopicPage = Pages.Add(p.@Name, If(p.@Text, p.@Name), If(p.@Icon, ""))
                For Each l As XElement In p.Elements("Link")
                    page.Links.Add(l.@Name, If(l.@Text, l.@Name))
                Next
                For Each link As LinkLabel In page.Links
                    AddHandler link.LinkClicked, Sub() RaiseEvent LinkClicked(Me, New TopicLinkEventArgs With {.Form = Form, .Sender = Me, .Link = link})
                Next
            Next
        End Sub
    End Class
End Namespace
