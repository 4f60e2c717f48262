Partial Public Class SplitContainerControl
  Inherits ContainerControl

End Class
