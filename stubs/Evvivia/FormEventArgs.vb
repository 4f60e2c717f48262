' Stand-in for the host's form-control event arguments beyond ControlEventArgs: a key pressed in a
' control, a strip item clicked, a topic bar link clicked, a tree node's text edited.

''' <summary>A key pressed in a control (KeyDown); Cancel keeps the control from handling it.</summary>
Partial Public Class ControlKeyEventArgs
    Inherits ControlEventArgs
    Public Property KeyCode As Keys
    Public Property Cancel As Boolean
End Class

''' <summary>An item of a form's tool strip was clicked.</summary>
Partial Public Class StripItemEventArgs
    Inherits ControlEventArgs
    Public Property StripItem As ToolStripItem
End Class

''' <summary>A link of a topic bar's page was clicked.</summary>
Partial Public Class TopicLinkEventArgs
    Inherits ControlEventArgs
    Public Property Link As LinkLabel
End Class

''' <summary>A tree node's text was edited: NewText is what was typed; Cancel keeps the old text.</summary>
Partial Public Class TreeNodeEditEventArgs
    Inherits ControlEventArgs
    Public Property Node As WinForm.TreeNode
    Public Property NewText As String
    Public Property Cancel As Boolean
End Class
