''' <summary>
''' Base for event request messages that fixes the reported API type to MP for every derived event.
''' </summary>
Public MustInherit Class MPRequestEventBase
    Inherits RequestMessageEventBase
    Public Overrides ReadOnly Property Type() As ApiType
        Get
            Return ApiType.MP
        End Get
    End Property

End Class
