''' <summary>
''' Voice message sent by tag; filter starts as a new MPBatchSendFilter.
''' </summary>
Public Class MPSendVoiceByTag
    Inherits SendVoiceBase

    Sub New()
        filter = New MPBatchSendFilter
    End Sub

    Public Property filter As Evvivia.WeChat.MPBatchSendFilter

End Class
