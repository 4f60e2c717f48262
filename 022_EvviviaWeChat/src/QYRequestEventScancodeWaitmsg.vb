''' <summary>
''' Scancode_waitmsg event; reuses the ScanCodeInfo parsing from QYRequestEventScancodePush and
''' changes only the Event name.
''' </summary>
<Serializable()> _
Public Class QYRequestEventScancodeWaitmsg
    Inherits QYRequestEventScancodePush

    Public Overrides ReadOnly Property [Event] As String
        Get
            Return MessageEventType.scancode_waitmsg.ToString
        End Get
    End Property
End Class
