''' <summary>
''' Base for common request messages that always report ApiType.MP as their API type.
''' </summary>
Public MustInherit Class MPRequestCommonBase
    Inherits RequestMessageCommonBase
    Public Overrides ReadOnly Property Type() As ApiType
        Get
            Return ApiType.MP
        End Get
    End Property
End Class
