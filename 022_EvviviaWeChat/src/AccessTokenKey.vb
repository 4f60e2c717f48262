''' <summary>
''' AccessTokenCollection的键：凭据id与密钥（或code）
''' </summary>
Friend Class AccessTokenKey
    ''' <summary>
    ''' Both properties start as Nothing until a caller assigns them.
    ''' </summary>
    Public Property ID As String
    Public Property Secret As String
End Class
