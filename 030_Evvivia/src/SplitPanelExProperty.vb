Partial Public Class SplitPanelExProperty

End Class
