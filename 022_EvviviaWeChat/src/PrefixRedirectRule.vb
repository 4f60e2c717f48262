''' <summary>
''' Matches requests whose text starts with one of the prefixes added through AddRule, keyed as
''' "pr-" plus the message type. A non-event request of the configured type is tested by its
''' ToString text. An event request must be an MPRequestEventClick whose Event equals RuleName, and
''' its EventKey is tested instead. With no prefixes added, nothing matches.
''' </summary>
Public Class PrefixRedirectRule
    Inherits RedirectRuleBase

    Private _prefixlist As List(Of String)

    Public Sub New(s_messagetype As String, s_rulename As String)
        MyBase.RuleValue = "pr"
        MyBase.MessageType = s_messagetype
        MyBase.RuleName = s_rulename
        MyBase.RuleKey = "pr-" + s_messagetype
        _prefixlist = New List(Of String)
    End Sub

    Public Overrides Sub AddRule(s_rulevalue As String)
        _prefixlist.Add(s_rulevalue)
    End Sub

    ''' <summary>
    ''' 检查消息是否符合规则
    ''' </summary>
    Public Overrides Function CheckRule(requestMessage As RequestMessageBase) As Boolean
        If requestMessage.MsgType = MyBase.MessageType Then
            If requestMessage.MsgType = WeChatMessageType.event.ToString Then
                ' Any other event class fails this test, so for events only click messages can
                ' match.
                If TypeOf requestMessage Is MPRequestEventClick Then
                    Dim clickMessage As MPRequestEventClick = DirectCast(requestMessage, MPRequestEventClick)
                    If clickMessage.Event = Me.RuleName Then
                        For Each s As String In _prefixlist
                            ' For example, prefix "menu_" matches EventKey "menu_help" but not
                            ' "help_menu". An empty prefix matches every key.
                            If clickMessage.EventKey.StartsWith(s) Then
                                Return True
                            End If
                        Next

                    End If
                End If

            Else
                For Each s As String In _prefixlist
                    If requestMessage.ToString.StartsWith(s) Then
                        Return True
                    End If
                Next
            End If
        End If
        Return False
    End Function
End Class
