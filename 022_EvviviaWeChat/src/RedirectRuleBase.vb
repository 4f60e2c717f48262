Imports System.Security.Cryptography
Imports System.Web.Security
Imports Tencent


Public MustInherit Class RedirectRuleBase
    Inherits EntityBase
    Implements IRedirectRule

    ''' <summary>
    ''' RuleKey starts as an empty string rather than Nothing, so derived rules can compare it
    ''' without a null check.
    ''' </summary>
    Protected Sub New()
        Me.RuleKey = String.Empty
    End Sub

    Public Property RuleKey() As String

    Protected Property MessageType() As String

    Protected Property RuleName() As String

    Protected Property RuleValue() As String

    ''' <summary>
    ''' The default ignores its argument and overriding is optional, while every concrete subclass
    ''' must implement CheckRule.
    ''' </summary>
    Public Overridable Sub AddRule(ByVal s_rulevalue As String)
    End Sub

    Public MustOverride Function CheckRule(ByVal requestMessage As RequestMessageBase) As Boolean Implements IRedirectRule.CheckRule

End Class
