Partial Public Class SplitLabelProperty

End Class
