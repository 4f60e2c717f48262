' Holds the users an application is authorised for, starting as an empty list.
Imports System.Collections.Generic

''' <summary>
''' 应用授权用户列表
''' </summary>
Public Class AgentUserList

    Public Property user As New List(Of AgentUser)

End Class
