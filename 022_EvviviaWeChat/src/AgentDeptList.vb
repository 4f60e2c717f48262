' Holds the department ids an application is authorised for, starting empty.
Imports System.Collections.Generic

''' <summary>
''' 应用授权部门
''' </summary>
Public Class AgentDeptList

    Public Property partyid As New List(Of Integer)

End Class
