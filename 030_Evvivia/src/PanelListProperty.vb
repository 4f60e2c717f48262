Partial Public Class PanelListProperty

End Class
