''' <summary>
''' Voice message addressed to a single touser, plus a customservice field.
''' </summary>
Public Class MPSendVoice
    Inherits SendVoiceBase

    Public Property touser As String

    Public Property customservice As MPSendMessageKf

End Class
