Partial Public Class BaseControlProperty
  Inherits PropertyBase

End Class
