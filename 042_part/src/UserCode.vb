' Event handlers that keep the "资料" table as a tree of rows with dot-separated numbers such as
' "1.02.03", where "归属" holds the parent number and the grid shows the tree by splitting "编号" on
' ".". Adding an entry looks up the chosen subcategory in "资料目录", creates any missing top and
' subcategory rows, and then appends the next child number. The move commands swap the numbers of
' neighbouring rows under the same parent. The config key "mypath" holds the storage folder used
' for copying attachments and as the default folder of the attachment columns. When that key is
' unset, the forms "路径", "再读" and "确定" open in turn until a path is saved. Because of Option
' Compare Text, every string "=" and Select Case here ignores case.
Option Compare Text
Imports System.IO
Imports System.Windows.Forms
Imports Evvivia
Imports Evvivia.Util
Imports Evvivia.DataUtil
Imports Evvivia.WinForm
Imports Evvivia.DbSql
Imports Evvivia.Communication
Imports System
Imports System.Windows.Forms.Form

Public Module UserCode


 '28c2f09d43b1b80dda5b8af67e7f1a28
'按钮命令
Public Sub AC6gf06v8LZf18GEi(ByVal e As Evvivia.ControlEventArgs)
'编写你的代码
  e.Form.Close
End Sub

'28c2f09d43b1b80dda5b8af67e7f1a28
'按钮命令
Public Sub AZSohqpwK2B6mvDoa(ByVal e As Evvivia.ControlEventArgs)
'编写你的代码
  Dim dlg As FolderBrowserDialog = New FolderBrowserDialog()
  ' Only an OK result writes the chosen folder into TextBox1; a cancelled dialog leaves its old
  ' value.
  If dlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
      Dim t As WinForm.TextBox = e.Form.Controls("TextBox1")
      t.Value = dlg.SelectedPath
  End If
End Sub

'28c2f09d43b1b80dda5b8af67e7f1a28
'菜单命令
Public Sub AS7MlK6roXugfRIFV(ByVal e As Evvivia.ControlEventArgs)
'编写你的代码
  Dim set2 As LayerTreeSetting = New LayerTreeSetting
  set2.PathCol = "编号"
  set2.Separator = "."c
  set2.TreeCol = "资料类别"
  ' ShowGridTree here sets no ExpandTo, while the other tree views set -1 or 1.
  OO_00oOO.Tables("资料").ShowGridTree(set2)
End Sub

'28c2f09d43b1b80dda5b8af67e7f1a28
'按钮命令
Public Sub AKcd6mpIlGSHX3Qev(ByVal e As Evvivia.ControlEventArgs)
'编写你的代码

Dim c1 As WinForm.ComboBox = e.Form.Controls("ComboBox1")         '一级
Dim c2 As WinForm.ComboBox = e.Form.Controls("ComboBox2")
Dim category As String
Dim subcategory As String
Dim content As String
Dim t1 As WinForm.TextBox = e.Form.Controls("TextBox1")         '增加内容
category = c1.Value
subcategory = c2.Value
content = t1.Value
' All three choices must be non-Nothing; otherwise only the prompt is shown, but the tree refresh
' and form close below still run.
If category IsNot Nothing AndAlso content IsNot Nothing AndAlso subcategory IsNot Nothing Then
    Dim dr As DataRow
    dr = OO_00oOO.DataTables("资料目录").Find("目录 = '" & subcategory & "'", "")

    If dr IsNot Nothing Then
      ' Subcategory numbers take the form "1.02", so the first character gives the top-level
      ' number.
      Dim subNo As String = dr("资料编号")  ' 获取编号
      ' Indexing a String yields a Char, which is widened back to String here: "1.02" gives "1".
      Dim topNo As String = subNo(0)
      Dim numbers As List(Of String)
      numbers = OO_00oOO.DataTables("资料").GetValues("编号")

      '新增目录
      If Not numbers.Contains(topNo) Then
          Dim topRow = OO_00oOO.Tables("资料").AddNew
          topRow.Item("编号") = topNo         ' main1
          topRow.Item("资料类别") = dr("资料类型") '  level1
      End If

          If Not numbers.Contains(subNo) Then
          Dim subRow = OO_00oOO.Tables("资料").AddNew
          subRow.Item("编号") = subNo         ' main2
          subRow.Item("资料类别") = dr("目录")     ' level2
          End If


      ' The new number follows the highest existing child, two digits wide: with "1.02.01" and
      ' "1.02.03" under "1.02" (1.02.02 deleted) the new entry becomes "1.02.04".
      Dim seq As Integer = Val(Microsoft.VisualBasic.Right(OO_00oOO.DataTables("资料").Compute("Max(编号)", "归属 = '" & subNo & "'") & "", 2)) + 1
      ' With no child rows yet, Compute gives null, "" after the concatenation, and Val returns 0,
      ' so the first entry becomes subNo & ".01", e.g. "1.02.01".
      Dim newNo As String = subNo & "." & Format(seq, "00")
      Dim row1 = OO_00oOO.Tables("资料").AddNew
      row1.Item("编号") = newNo
      row1.Item("资料内容") = content
      row1.Item("归属") = subNo
      ' The entry copies both category names, and "资料附件" later uses them to build its folder path.
      row1.Item("一级") = dr("资料类型")
      row1.Item("二级") = dr("目录")


    End If

    Else
    MessageBox.Show("请完善内容","提示")
    End If

    '定义分组
    Dim set2 As LayerTreeSetting = New LayerTreeSetting
    set2.PathCol = "编号"
    set2.Separator = "."c
    set2.TreeCol = "资料类别"
    ' ExpandTo -1 is also used by the standalone tree command, unlike the collapsed view that sets
    ' 1.
    set2.ExpandTo = -1
    OO_00oOO.Tables("资料").ShowGridTree(set2)
    ' The add form is closed by name whether or not a row was added.
    OO_00oOO.Forms("增加内容").Close
End Sub

'28c2f09d43b1b80dda5b8af67e7f1a28
'控件事件(值发生改变后)
Public Sub AFdq5Zup9VLq2fMHv(ByVal e As Evvivia.ControlEventArgs)
'编写你的代码
 Dim subcategory As String
 subcategory = e.Form.Controls("ComboBox2").Value
 Dim dr As DataRow
  ' If no catalogue row matches, TextBox2 keeps its previous hint.
  dr = OO_00oOO.DataTables("资料目录").Find("目录 = '" & subcategory & "' ",   "")
   If dr IsNot Nothing Then
      Dim cont As String = dr("包含内容")
      e.Form.Controls("TextBox2").Value = "包含内容提示：" & vbCrLf & vbLf & cont
   End If
End Sub

'28c2f09d43b1b80dda5b8af67e7f1a28
'菜单命令
Public Sub Asy3BxthInTPkP5M2(ByVal e As Evvivia.ControlEventArgs)
'编写你的代码
Evvivia.Syscmd.Filter.Advanced
End Sub

'28c2f09d43b1b80dda5b8af67e7f1a28
'按钮命令
Public Sub AXWx8jnlseKyJy7j2(ByVal e As Evvivia.ControlEventArgs)
'编写你的代码
Select Case OO_00oOO.CurrentTable.Name
    ' Only the "备忘录" table gets a new row; for any other current table the button does nothing.
    Case "备忘录"
        OO_00oOO.Tables("备忘录").AddNew()
        
End Select
End Sub

'28c2f09d43b1b80dda5b8af67e7f1a28
'按钮命令
Public Sub AtAywarU4Ku6KgRE9(ByVal e As Evvivia.ControlEventArgs)
'编写你的代码
  e.Form.Close
End Sub

'28c2f09d43b1b80dda5b8af67e7f1a28
'菜单命令
Public Sub Aylu9TYJ5Rjdyu0OM(ByVal e As Evvivia.ControlEventArgs)
'编写你的代码
  If e.Form.Controls("TextBox2").Value = e.Form.Controls("TextBox1").Value Then
    OO_00oOO.Forms("再读").Close()
    OO_00oOO.Forms("确定").Open()
  Else
    MessageBox.Show("输入有误","提示")
  End If
End Sub

'28c2f09d43b1b80dda5b8af67e7f1a28
'菜单命令
Public Sub Acsm1pOTkZiJm5cPj(ByVal e As Evvivia.ControlEventArgs)
'编写你的代码
  Dim t As WinForm.TextBox = e.Form.Controls("TextBox1")
  If t.Value = Nothing Then
     MessageBox.Show("未选择存放位置") 
  Else
  Dim path As String 
  path = t.Value
  ' The value saved under "mypath" is the one that the attachment copy and the focus handlers read
  ' back.
  ProjectConfig.SaveConfigValue("mypath",path)
  OO_00oOO.Forms("确定").Close()
  MessageBox.Show("默认存储位置设置成功","提示")
  End If
End Sub

'28c2f09d43b1b80dda5b8af67e7f1a28
'按钮命令
Public Sub ANfhkHAi53B3CjUjW(ByVal e As Evvivia.ControlEventArgs)
'编写你的代码
Dim r As Row = OO_00oOO.Tables("备忘录").Current
' The Row variable only guards the case of no current row; the deletion itself goes through the
' system command.
If r Is Nothing Then
Else
   SysCmd.Row.Delete 
End If
End Sub

'28c2f09d43b1b80dda5b8af67e7f1a28
'菜单命令
Public Sub AkrqvF0TmGlMHcGNX(ByVal e As Evvivia.ControlEventArgs)
'编写你的代码
  Dim set2 As LayerTreeSetting = New LayerTreeSetting
  set2.PathCol = "编号"
  set2.Separator = "."c
  set2.TreeCol = "资料类别"
  set2.ExpandTo = -1
  OO_00oOO.Tables("资料").ShowGridTree(set2)
End Sub

'28c2f09d43b1b80dda5b8af67e7f1a28
'按钮命令
Public Sub ABU2cuoGK5TUYSgFN(ByVal e As Evvivia.ControlEventArgs)
'编写你的代码
Dim r As Row = OO_00oOO.Tables("资料").Current
If r Is Nothing Then
Else
   SysCmd.Row.Delete 
End If
End Sub

'28c2f09d43b1b80dda5b8af67e7f1a28
'菜单命令
Public Sub Aun4LExPWJX58D6TP(ByVal e As Evvivia.ControlEventArgs)
'编写你的代码
OO_00oOO.Forms("增加内容").Open()
End Sub

'28c2f09d43b1b80dda5b8af67e7f1a28
'菜单命令
Public Sub ASwBLzUwvE7DX4uJH(ByVal e As Evvivia.ControlEventArgs)
'编写你的代码
    Dim dlg As FolderBrowserDialog = New FolderBrowserDialog()


    If dlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

        Dim foldername As String = dlg.SelectedPath
        Dim row As Row
        row = OO_00oOO.Tables("资料").Current

        Dim pathLength As Integer = foldername.Length

        ' Worked example: "D:\a\docs" has length 9 and its last slash at index 4, so Right takes
        ' 9-4-1 = 4 characters, giving "docs". With no slash the index is -1 and the whole string
        ' is kept. A root such as "C:\" yields "".
        Dim lastSlash As Integer = foldername.LastIndexOfAny({"\"c, "/"c})  '查找最后一个"\"或"/"的位置

        Dim dirName As String = Microsoft.VisualBasic.Right(foldername, pathLength - lastSlash - 1)  'dirName即为文件夹名
        Dim path As String
        path = ProjectConfig.GetConfigValue("mypath", "wu")
        ' "wu" means no storage folder is saved yet, "" that it was cleared; the path form opens and
        ' nothing is copied. Nor is anything copied while no row is current.
        If path = "wu" OrElse path = "" Then
            OO_00oOO.Forms("路径").Open()
        ElseIf row IsNot Nothing Then
            Dim subPath As String
            ' The copy lands under category, subcategory, entry text and then the folder's own
            ' name, so two entries with the same names share a folder.
            subPath = row.Item("一级") & "\" & row.Item("二级") & "\" & row.Item("资料内容") & "\"  & dirName

            Dim des As String
            des = path + "\" + subPath

            ' The directory is created first, then the copy runs with overwrite set to True, so
            ' files already there are replaced.
            OO_00oOO.FileSys.CreateDirectory(des)
            OO_00oOO.FileSys.CopyDirectory(foldername, des, True)
            Dim p1 As String
            p1 = "[" & subPath & "]"
            ' The relative path is appended in brackets on a new line, keeping earlier attachment
            ' entries in the field.
            row.Item("资料附件") = row.Item("资料附件") & vbLf & p1
        End If
    End If

End Sub

'28c2f09d43b1b80dda5b8af67e7f1a28
'菜单命令
Public Sub AkLX8uhmaaFvnf7bm(ByVal e As Evvivia.ControlEventArgs)
'编写你的代码

Dim r1 As Row
Dim r0 As Row
Dim ind As Integer
r0 = OO_00oOO.Tables("资料").Current
' The last row has no neighbour below, so the command stops there; it also stops when nothing is
' selected.
If r0 Is Nothing OrElse r0.Index() = OO_00oOO.Tables("资料").Rows.Count - 1 Then Exit Sub
ind = r0.Index()
r1 = OO_00oOO.Tables("资料").Rows(ind + 1)

' Only entry rows, which have a parent, are moved; category rows have an empty "归属".
If r0.IsNull("归属") = False Then
    If r1("归属") = r0("归属") Then
           Syscmd.Row.MoveDown
           Dim right As String  
           right = Microsoft.VisualBasic.Right (r0("编号"), 2)
           Dim seq As Integer
           seq = CInt(right) + 1
           ' The two rows trade numbers: "1.02.03" above "1.02.04" becomes "1.02.04" below
           ' "1.02.03". The new number keeps the first five characters, "1.02.", and adds the
           ' incremented two-digit suffix.
           r1("编号") = r0("编号")
           r0("编号") = Microsoft.VisualBasic.Left (r0("编号"), 5) & Format(seq, "00")
   
   End If
End If
End Sub

'28c2f09d43b1b80dda5b8af67e7f1a28
'按钮命令
Public Sub Arh3XDbbDT7Aizns5(ByVal e As Evvivia.ControlEventArgs)
'编写你的代码
Syscmd.Row.Insert()
End Sub

'28c2f09d43b1b80dda5b8af67e7f1a28
'菜单命令
Public Sub AdC4XYIn6R8CN8wUk(ByVal e As Evvivia.ControlEventArgs)
'编写你的代码
Dim set2 As LayerTreeSetting = New LayerTreeSetting
  set2.PathCol = "编号"
  set2.Separator = "."c
  set2.TreeCol = "资料类别"
  ' ExpandTo 1 opens the tree to a shallower depth than the -1 used by the other full-tree
  ' commands.
  set2.ExpandTo = 1
  OO_00oOO.Tables("资料").ShowGridTree(set2)
End Sub

'28c2f09d43b1b80dda5b8af67e7f1a28
'控件事件(窗体得到焦点时)
Public Sub AqQAiXSWOiGC4wKL7(ByVal e As Evvivia.FormEventArgs)
'编写你的代码
  Dim fm As WinForm.FileManager
  Dim path As String
  path = ProjectConfig.GetConfigValue("mypath", "you")
  ' "you" is the unset marker here, unlike "wu" elsewhere; either one means the same missing key,
  ' and "" a path cleared.
  If path = "you" OrElse path = "" Then
    OO_00oOO.Forms("路径").Open()
  Else
    ' The attachment column of "资料" opens in the saved folder. The FileManager setup below runs in
    ' both branches.
    OO_00oOO.DataTables("资料").DataCols("资料附件").DefaultFolder = path
  End If
   fm = e.Form.Controls("FileManager1")
  fm.AutoUpdate = True
  fm.AddFolderCommand.Visible = False
  fm.ManagerCommand.Visible = True
End Sub

'28c2f09d43b1b80dda5b8af67e7f1a28
'控件事件(窗体得到焦点时)
Public Sub A13b4c9cDawDSfNqd(ByVal e As Evvivia.FormEventArgs)
'编写你的代码
Dim fm As WinForm.FileManager
  Dim path As String
  path = ProjectConfig.GetConfigValue("mypath", "you")
  If path = "you" OrElse path = "" Then
   OO_00oOO.Forms("路径").Open()
  Else
    ' Same as the "资料" handler, but it sets the folder on the "附件" column of "备忘录".
    OO_00oOO.DataTables("备忘录").DataCols("附件").DefaultFolder = path
  End If
   fm = e.Form.Controls("FileManager1")
  fm.AutoUpdate = True
  fm.AddFolderCommand.Visible = False
  fm.ManagerCommand.Visible = True
End Sub

'28c2f09d43b1b80dda5b8af67e7f1a28
'控件事件(窗体得到焦点时)
Public Sub APV0IbqoMj3JAI2cc(ByVal e As Evvivia.FormEventArgs)
'编写你的代码
    e.Form.Controls("TextBox1").Value = OO_00oOO.ComputerId
    ' The stored value is keyed per machine by prefixing the computer id, and it is empty when
    ' nothing has been saved for this machine.
    e.Form.Controls("TextBox2").Value = ProjectConfig.GetConfigValue("Register2" & OO_00oOO.ComputerId, "")
End Sub

'28c2f09d43b1b80dda5b8af67e7f1a28
'控件事件(窗体得到焦点时)
Public Sub AuhUnHCKUgYNxjzXE(ByVal e As Evvivia.FormEventArgs)
'编写你的代码
   Dim mypath As String
   mypath = ProjectConfig.GetConfigValue("mypath", "")
   ' This handler uses "" as the default, so an unset key and a cleared one look the same. Button4
   ' is offered only then.
   If mypath = "" Then
      e.Form.Controls("TextBox1").Value = ""
      e.Form.Controls("Button4").Visible = True
      e.Form.Controls("Label3").Visible = False
   Else
       e.Form.Controls("TextBox1").Value = mypath
      e.Form.Controls("Button4").Visible = False
      e.Form.Controls("Label3").Visible = True
   End If
End Sub

'28c2f09d43b1b80dda5b8af67e7f1a28
'按钮命令
Public Sub ANW7DSzWo2XdA99BU(ByVal e As Evvivia.ControlEventArgs)
'编写你的代码
    ProjectConfig.SaveConfigValue("Register2" & OO_00oOO.ComputerId, e.Form.Controls("TextBox2").Value)
    e.Form.Close
End Sub

'28c2f09d43b1b80dda5b8af67e7f1a28
'控件事件(窗体得到焦点时)
Public Sub AWv0hwDAKyVYCcFod(ByVal e As Evvivia.FormEventArgs)
  '编写你的代码
      OO_00oOO.Tables("资料").DefaultRowHeight = 34
      OO_00oOO.Tables("备忘录").DefaultRowHeight = 34
End Sub

'28c2f09d43b1b80dda5b8af67e7f1a28
'按钮命令
Public Sub AzN08zry6U7M2bArq(ByVal e As Evvivia.ControlEventArgs)
'编写你的代码
  OO_00oOO.Forms("路径").Close()
  ' This step begins the chain "路径" → "再读" → "确定" that ends with the path being saved.
  OO_00oOO.Forms("再读").Open()  '可以注册再次弹出
End Sub

'28c2f09d43b1b80dda5b8af67e7f1a28
'菜单命令
Public Sub AbeZUr6HaCGjqC9Xw(ByVal e As Evvivia.ControlEventArgs)
'编写你的代码
Evvivia.SysCmd.Filter.UnFilter
End Sub

'28c2f09d43b1b80dda5b8af67e7f1a28
'控件事件(值发生改变后)
Public Sub ABjkjQbqduVZZofV3(ByVal e As Evvivia.ControlEventArgs)
 '编写你的代码
 Dim c1 As WinForm.ComboBox = e.Form.Controls("ComboBox1")     
 Dim category As String
 Dim c2 As WinForm.ComboBox = e.Form.Controls("ComboBox2")

  category = c1.Value
 ' The old subcategory is cleared before its list is reloaded, so a choice from another category
 ' cannot remain.
 c2.Value = Nothing
 ' Only catalogue rows whose "资料类型" equals the selected category supply choices.
 c2.ComboList = OO_00oOO.DataTables("资料目录").GetComboListString("目录", "资料类型 = '" & category & "'", "")
  
End Sub

'28c2f09d43b1b80dda5b8af67e7f1a28
'菜单命令
Public Sub AY1OEqI0VysY1H8We(ByVal e As Evvivia.ControlEventArgs)
'编写你的代码

Dim r1 As Row
Dim r0 As Row
Dim ind As Integer
r0 = OO_00oOO.Tables("资料").Current
' The first row has nothing above it, so the command exits there, as it does when no row is
' current.
If r0 Is Nothing OrElse r0.Index() = 0 Then Exit Sub
ind = r0.Index()
r1 = OO_00oOO.Tables("资料").Rows(ind - 1)

If r0.IsNull("归属") = False Then
    If r1("归属") = r0("归属") Then
           Syscmd.Row.MoveUp
           Dim right As String  
           right = Microsoft.VisualBasic.Right (r0("编号"), 2)
           Dim seq As Integer
           ' This mirrors the move-down command: "1.02.04" below "1.02.03" swaps so that the moved
           ' row becomes "1.02.03" and the other row "1.02.04".
           seq = CInt(right) - 1
           r1("编号") = r0("编号")
           r0("编号") = Microsoft.VisualBasic.Left (r0("编号"), 5) & Format(seq, "00")
   
   End If
End If
End Sub

End Module
