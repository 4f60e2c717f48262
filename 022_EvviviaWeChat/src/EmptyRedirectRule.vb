''' <summary>
''' Matches by message type alone. Any non-event request of that type passes, and an event request
''' passes only when its Event equals RuleName.
''' </summary>
Public Class EmptyRedirectRule
    Inherits RedirectRuleBase

    Public Sub New(s_messagetype As String, s_rulename As String)
        MyBase.RuleValue = ""
        MyBase.MessageType = s_messagetype
        MyBase.RuleName = s_rulename
        MyBase.RuleKey = "Empty-" + s_messagetype
    End Sub

    Public Overrides Function CheckRule(requestMessage As RequestMessageBase) As Boolean
        If requestMessage.MsgType = MyBase.MessageType Then
            If requestMessage.MsgType = WeChatMessageType.event.ToString Then
                Dim eventMessage As RequestMessageEventBase = requestMessage
                If eventMessage IsNot Nothing Then
                    ' RuleName serves as the expected event name. For example, a rule named
                    ' "subscribe" accepts only events whose Event is "subscribe".
                    If eventMessage.Event = Me.RuleName Then
                        Return True
                    End If
                End If
            Else
                Return True
            End If
        End If
        Return False
    End Function
End Class
