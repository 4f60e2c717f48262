Public Class DKFRedirectRule
    Inherits EmptyRedirectRule

    Public Sub New(s_messagetype As String, s_rulename As String)
        MyBase.New(s_messagetype, s_rulename)
        ' It keeps the parent's matching logic and replaces only RuleValue and the key prefix.
        MyBase.RuleValue = "@D"
        MyBase.RuleKey = "DKF-" + s_messagetype
    End Sub
End Class
