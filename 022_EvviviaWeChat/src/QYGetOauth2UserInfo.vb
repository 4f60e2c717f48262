''' <summary>
''' Identity result where a non-empty UserId marks a QY user, and ID returns UserId in that case and
''' OpenId otherwise.
''' </summary>
Public Class QYGetOauth2UserInfo
    Inherits MmsgResult

    Public Property UserId As String

    Public Property OpenId As String

    Public Property DeviceId As String

    Public ReadOnly Property IsQyUser As Boolean
        Get
            Return String.IsNullOrEmpty(Me.UserId) = False
        End Get
    End Property

    Public ReadOnly Property ID As String
        Get
            ' IIf evaluates both arguments and returns Object, which converts back to String here.
            Return IIf(Me.IsQyUser, Me.UserId, Me.OpenId)
        End Get
    End Property



End Class
