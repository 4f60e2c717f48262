' Stand-in for the host's web browser control: no browser engine runs here, so it shows the file at
' Address as plain text (tags left out) in a read-only box.
Imports System.Text.RegularExpressions

Namespace WinForm
    Partial Public Class WebBrowser
        Inherits Control
        Private _Address As String = ""

        Public Sub New()
            MyBase.New(New RichTextBox With {.ReadOnly = True})
        End Sub

        Public Property Address As String
            Get
                Return _Address
            End Get
            Set(value As String)
                _Address = value
                BaseControl.Text = Net.WebUtility.HtmlDecode(Regex.Replace(IO.File.ReadAllText(value), "(?s)<head.*?</head>|<[^>]*>", "")).Trim()
            End Set
        End Property
    End Class
End Namespace
