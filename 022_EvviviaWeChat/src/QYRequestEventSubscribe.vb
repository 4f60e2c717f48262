''' <summary>
''' QY subscribe event; adds no fields and relies wholly on the inherited parsing.
''' </summary>
<Serializable()> _
Public Class QYRequestEventSubscribe
    Inherits QYRequestEventBase

    Public Overrides ReadOnly Property [Event]() As String
        Get
            Return MessageEventType.subscribe.ToString
        End Get
    End Property

End Class
