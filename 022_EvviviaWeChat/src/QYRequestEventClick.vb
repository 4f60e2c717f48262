''' <summary>
''' QY click event; parsing is fully inherited and only Event reports CLICK.
''' </summary>
<Serializable()> _
Public Class QYRequestEventClick
    Inherits QYRequestEventBase

    Public Overrides ReadOnly Property [Event]() As String
        Get
            Return MessageEventType.CLICK.ToString
        End Get
    End Property

End Class
