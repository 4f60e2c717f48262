Partial Public Class CoverFlow
  Inherits ControlOutlook

End Class
