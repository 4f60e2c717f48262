''' <summary>
''' QY unsubscribe event; adds no fields and relies wholly on the inherited parsing.
''' </summary>
<Serializable()> _
Public Class QYRequestEventUnsubscribe
    Inherits QYRequestEventBase

    Public Overrides ReadOnly Property [Event]() As String
        Get
            Return MessageEventType.unsubscribe.ToString
        End Get
    End Property

End Class
