''' <summary>
''' Matches a non-event request of the configured message type whose ToString text equals one of the
''' values added through AddRule. The rule key is "content-" plus the message type. With no values
''' added, nothing matches.
''' </summary>
Public Class ContentRedirectRule
    Inherits RedirectRuleBase

    Private _contentlist As List(Of String)

    Public Sub New(s_messagetype As String, s_rulename As String)
        MyBase.RuleValue = "content"
        MyBase.MessageType = s_messagetype
        MyBase.RuleName = s_rulename
        MyBase.RuleKey = "content-" + s_messagetype
        _contentlist = New List(Of String)
    End Sub

    Public Overrides Sub AddRule(s_rulevalue As String)
        _contentlist.Add(s_rulevalue)
    End Sub

    Public Overrides Function CheckRule(requestMessage As RequestMessageBase) As Boolean
        If requestMessage.MsgType = MyBase.MessageType Then
            ' Event messages are skipped even when MessageType is the event type, so a content
            ' rule on events never matches.
            If requestMessage.MsgType <> WeChatMessageType.event.ToString Then
                For Each s As String In _contentlist
                    If requestMessage.ToString = s Then
                        Return True
                    End If
                Next
            End If
        End If
        Return False
    End Function

End Class
