''' <summary>
''' Voice message for a list of users; touser starts as an empty list.
''' </summary>
Public Class MPSendVoiceByUserList
    Inherits SendVoiceBase

    Sub New()
        touser = New List(Of String)
    End Sub

    Public Property touser As List(Of String)
End Class
