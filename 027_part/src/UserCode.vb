' Event handlers for ribbon buttons and row context commands. Most ribbon handlers only open a
' named form. Three context commands write a fixed text into the current row's order status field
' and then save the order table. One handler checks a registry entry tied to the hard disk id,
' then either shows a registered message or opens the registration form. Text comparison mode
' applies to every string comparison below.
Option Compare Text
Imports Evvivia
Imports Evvivia.Web
Imports Evvivia.Scripts

Public Module UserCode
''' <summary>
''' Like the other form-opening ribbon handlers that follow, this ignores its event argument and
''' only opens the named form.
''' </summary>
Public Sub AP4DQRF0I3m6oGhwm(ByVal e As Evvivia.RibbonButtonEventArgs) 
   Evvivia.Forms("添加客户").Open(Int32.MaxValue, Int32.MaxValue)
End Sub

Public Sub Apj0Y6sXXAaS0Wje7(ByVal e As Evvivia.RibbonButtonEventArgs) 
     Evvivia.Forms("客户管理").Open(Int32.MaxValue, Int32.MaxValue)
End Sub

Public Sub AklCZFoltCcE6T4UJ(ByVal e As Evvivia.RibbonButtonEventArgs) 
    ' The value name includes the hard disk id, so a stored code is only found on the machine it
    ' was written for; a missing value yields the empty default.
    Dim MY_customerCode As String = Evvivia.Registry.GetValue ("HKEY_CURRENT_USER\Software\MyAPP", "Register" & Evvivia.HardDiskId(), "")
    ' AndAlso skips DecryptText when nothing is stored. Under Option Compare Text, both the empty
    ' check and the equality with the disk id ignore case.
    If MY_customerCode > "" AndAlso Evvivia.O0__0_O0.DecryptText (MY_customerCode, "acbd", "cad") = Evvivia.HardDiskId() Then
        MessageBox.Show ("软件已注册! 谢放心使用^-^!", "提示")
    Else
        ' Reached both when no code is stored and when the decrypted text differs from the disk
        ' id.
        Evvivia.Forms("注册").Open(Int32.MaxValue, Int32.MaxValue)
    End If
End Sub

Public Sub A2v3881Ck1qA06YXd(ByVal e As Evvivia.RibbonButtonEventArgs) 
   Evvivia.Forms("修改密码").Open(Int32.MaxValue, Int32.MaxValue)
End Sub

Public Sub AhebM6XR8Ct15Ljhk(ByVal e As Evvivia.RibbonButtonEventArgs) 
    Evvivia.Forms("添加/删除分类").Open(Int32.MaxValue, Int32.MaxValue)
End Sub

Public Sub AxBJYyJNCspRqeXzG(ByVal e As Evvivia.RibbonButtonEventArgs) 
    Evvivia.Forms("产品库存表").Open(Int32.MaxValue, Int32.MaxValue)
End Sub

Public Sub ALQp4ZtuQxqm5pVoT(ByVal e As Evvivia.RibbonButtonEventArgs) 
    Evvivia.Forms("工艺").Open(Int32.MaxValue, Int32.MaxValue)
End Sub

Public Sub AGz7rMDalaoSpIwtC(ByVal e As Evvivia.RibbonButtonEventArgs) 
    Evvivia.Forms("用户管理").Open(Int32.MaxValue, Int32.MaxValue)
End Sub

''' <summary>
''' Writes the status into the current row, then saves the order table so the change is persisted.
''' The two sibling commands below differ only in the status text.
''' </summary>
Public Sub AK6BD2Vp8sOEKFgHc(ByVal e As Evvivia.ContextCommandEventArgs) 
    Evvivia.CurrentTable.Current("订单状态") = "未审核"
    Evvivia.DataTables("订单表").Save()

End Sub

Public Sub AaloHsKZPYEsbsJ4P(ByVal e As Evvivia.RibbonButtonEventArgs) 
    Evvivia.Forms("采购管理").Open(Int32.MaxValue, Int32.MaxValue)
End Sub

Public Sub AHpBFxWGOKjLIRWAL(ByVal e As Evvivia.ContextCommandEventArgs) 
     Evvivia.CurrentTable.Current("订单状态") = "已完成"
    Evvivia.DataTables("订单表").Save()
End Sub

Public Sub AwnO70wLATIIXoRod(ByVal e As Evvivia.RibbonButtonEventArgs) 
    Evvivia.Forms("产品采购").Open(Int32.MaxValue, Int32.MaxValue)
End Sub

Public Sub AZGlD9LCQp6fUpE1i(ByVal e As Evvivia.RibbonButtonEventArgs) 
    Evvivia.Forms("纸张管理").Open(Int32.MaxValue, Int32.MaxValue)
End Sub

Public Sub AJWYEnG0cfZLax7D5(ByVal e As Evvivia.RibbonButtonEventArgs) 
    Evvivia.Forms("制版").Open(Int32.MaxValue, Int32.MaxValue)
End Sub

Public Sub A3ojZxPR8y2AvNW0G(ByVal e As Evvivia.RibbonButtonEventArgs) 
    Evvivia.Forms("订单管理").Open(Int32.MaxValue, Int32.MaxValue)
End Sub

Public Sub AzKwubPTbD7Oma3J7(ByVal e As Evvivia.RibbonButtonEventArgs) 
    Evvivia.Forms("订单明细").Open(Int32.MaxValue, Int32.MaxValue)
End Sub

Public Sub AbQBFc0N4R4jIXaDD(ByVal e As Evvivia.ContextCommandEventArgs) 
    Evvivia.CurrentTable.Current("订单状态") = "已审核"
    Evvivia.DataTables("订单表").Save()
End Sub

Public Sub A1HOToZ5YqcuCyHMM(ByVal e As Evvivia.RibbonButtonEventArgs) 
    Evvivia.Forms("部门管理").Open(Int32.MaxValue, Int32.MaxValue)
End Sub

Public Sub AYZqJpm5Pnt9zBS6R(ByVal e As Evvivia.RibbonButtonEventArgs) 
    Evvivia.Forms("公司信息").Open(Int32.MaxValue, Int32.MaxValue)
End Sub

Public Sub A6WkM8iQmWxQk8LZ5(ByVal e As Evvivia.RibbonButtonEventArgs) 
    Evvivia.Forms("供货商管理").Open(Int32.MaxValue, Int32.MaxValue)
End Sub

Public Sub AgZAKMf9KQbxC6Kvb(ByVal e As Evvivia.RibbonButtonEventArgs) 
    Syscmd.Project.Update
End Sub

Public Sub Ai40jaej4BHdt4za7(ByVal e As Evvivia.RibbonButtonEventArgs) 
    Evvivia.Forms("新增订单").Open(Int32.MaxValue, Int32.MaxValue)
End Sub

End Module
