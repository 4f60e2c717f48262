' Stand-in for the host's ribbon and context-menu event arguments: what an item's event hands
' its handler. Sender is the item; each derived class names it by its type.

Partial Public Class RibbonEventArgs
    Inherits EventArgs
    Public Property Sender As Object
End Class

Partial Public Class RibbonButtonEventArgs
    Inherits RibbonEventArgs
End Class

Partial Public Class RibbonToggleButtonEventArgs
    Inherits RibbonEventArgs

    Public ReadOnly Property ToggleButton As RibbonMenu.ToggleButton
        Get
            Return DirectCast(Sender, RibbonMenu.ToggleButton)
        End Get
    End Property
End Class

Partial Public Class RibbonCheckBoxEventArgs
    Inherits RibbonEventArgs
End Class

Partial Public Class RibbonMenuButtonEventArgs
    Inherits RibbonEventArgs

    Public ReadOnly Property MenuButton As RibbonMenu.MenuButton
        Get
            Return DirectCast(Sender, RibbonMenu.MenuButton)
        End Get
    End Property
End Class

Partial Public Class RibbonSplitButtonEventArgs
    Inherits RibbonEventArgs

    Public ReadOnly Property SplitButton As RibbonMenu.SplitButton
        Get
            Return DirectCast(Sender, RibbonMenu.SplitButton)
        End Get
    End Property
End Class

Partial Public Class ContextCommandEventArgs
    Inherits RibbonEventArgs
End Class

Partial Public Class ContextCommandMenuEventArgs
    Inherits RibbonEventArgs

    Public ReadOnly Property CommandMenu As RibbonMenu.ContextCommandMenu
        Get
            Return DirectCast(Sender, RibbonMenu.ContextCommandMenu)
        End Get
    End Property
End Class

Partial Public Class ContextMenuEventArgs
    Inherits RibbonEventArgs

    Public ReadOnly Property ContextMenu As RibbonMenu.ContextMenu
        Get
            Return DirectCast(Sender, RibbonMenu.ContextMenu)
        End Get
    End Property
End Class

Partial Public Class RibbonGroupEventArgs
    Inherits RibbonEventArgs
End Class
