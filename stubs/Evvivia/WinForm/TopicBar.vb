' Stand-in for the host's topic bar control: pages, each a header button and the links under it,
' laid out in the C1TopicBar replacement; clicking a header opens or closes its page and raises
' PageSelected. A page's icon is read from the project's Images folder; a missing one is blank.
Imports System.IO

''' <summary>A page of a topic bar was selected.</summary>
Partial Public Class TopicPageEventArgs
    Inherits ControlEventArgs
    Public Property Page As WinForm.TopicPage
End Class

Namespace WinForm
    Partial Public Class TopicBar
        Inherits Control
        Public Event PageSelected As EventHandler
        Public ReadOnly Property Pages As New TopicPages(Me)
        Public Property Animation As Boolean = True

        Public Sub New()
            MyBase.New(New C1.Win.C1Command.C1TopicBar)
        End Sub

        Friend Sub Selected(p As TopicPage)
            RaiseEvent PageSelected(Me, New TopicPageEventArgs With {.Form = Form, .Sender = Me, .Page = p})
        End Sub
    End Class

    Public Class TopicPages
        Inherits NamedSet(Of TopicPage)
        Private ReadOnly Bar As TopicBar

        Friend Sub New(bar As TopicBar)
            Me.Bar = bar
        End Sub

        Public Overloads Function Add(name As String, text As String, icon As String) As TopicPage
            Dim p As New TopicPage(Bar, name, text, icon)
            Add(p)
            Return p
        End Function
    End Class

    Public Class TopicPage
        Public ReadOnly Property Name As String
        Public ReadOnly Property Links As New TopicLinks
        Private _Collapsed As Boolean

        Friend Sub New(bar As TopicBar, name As String, text As String, icon As String)
            Me.Name = name
            Dim f As String = Path.Combine(ProjectPath, "Images", icon)
            Dim header As New System.Windows.Forms.Button With {.Name = name, .Text = text, .Width = bar.BaseControl.ClientSize.Width - 30,
                .ImageAlign = Drawing.ContentAlignment.MiddleLeft, .Image = If(File.Exists(f), New Drawing.Icon(f, 16, 16).ToBitmap(), New Drawing.Bitmap(16, 16))}
            AddHandler header.Click, Sub()
                                         Collapsed = Not Collapsed
                                         bar.Selected(Me)
                                     End Sub
            bar.BaseControl.Controls.Add(header)
            bar.BaseControl.Controls.Add(Links.Panel)
        End Sub

        Public Property Collapsed As Boolean
            Get
                Return _Collapsed
            End Get
            Set(value As Boolean)
                _Collapsed = value
                Links.Panel.Visible = Not value
            End Set
        End Property
    End Class

    Public Class TopicLinks
        Inherits NamedSet(Of LinkLabel)
        Friend ReadOnly Panel As New FlowLayoutPanel With {.FlowDirection = FlowDirection.TopDown, .AutoSize = True}

        Public Overloads Sub Add(name As String, text As String)
            Dim l As New LinkLabel With {.Name = name, .Text = text, .AutoSize = True}
            Add(l)
            Panel.Controls.Add(l)
        End Sub
    End Class
End Namespace
