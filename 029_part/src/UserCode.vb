Option Compare Text
Imports Evvivia
Imports System.Math

''' <summary>
''' Handles user-table edits: it fills the group dropdown, enables new rows by default, and replaces
''' any new password with a salted double hash.
''' </summary>
Public Module UserCode

    Public Sub PrepareEdit(ByVal e As Evvivia.RowColEventArgs)
        If e.Col.Name = "所属组" Then
            ' The list is read from the 用户组 table, and 管理员 is added as a fixed choice.
            e.Col.ComboList = DataTables("用户组").SQLGetComboListString("用户组", "", "") & "|管理员"
        End If
    End Sub

    Public Sub DataRowAdding(ByVal e As Evvivia.DataRowEventArgs)
        e.DataRow("启用") = 1
    End Sub

    Public Sub DataColChanging(ByVal e As Evvivia.DataColEventArgs)
        If e.DataCol.Name = "密码" AndAlso e.NewValue IsNot Nothing Then
            ' The password plus one suffix is hashed, then that hash plus a second suffix is
            ' hashed again.
            e.NewValue = MD5Encrypt(MD5Encrypt(e.NewValue & "ct-管理系统") & "~@54)FP[]")  '写入MD5加密之后的密码 
        End If
    End Sub

End Module
