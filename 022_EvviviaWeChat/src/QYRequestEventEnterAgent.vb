''' <summary>
''' QY event reporting enter_agent; it adds no fields beyond inherited parsing.
''' </summary>
Public Class QYRequestEventEnterAgent
    Inherits QYRequestEventBase

    Public Overrides ReadOnly Property [Event]() As String
        Get
            Return MessageEventType.enter_agent.ToString
        End Get
    End Property
End Class
