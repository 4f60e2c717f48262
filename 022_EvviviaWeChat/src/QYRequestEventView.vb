''' <summary>
''' QY VIEW event; only the Event name differs from the base.
''' </summary>
<Serializable()> _
Public Class QYRequestEventView
    Inherits QYRequestEventBase

    Public Overrides ReadOnly Property [Event]() As String
        Get
            Return MessageEventType.VIEW.ToString
        End Get
    End Property

End Class
