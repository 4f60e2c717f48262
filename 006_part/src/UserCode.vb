' Startup routine that shows the 资料 table as a tree, opens the main window, sets default
' attachment folders from a saved path, hides admin-only controls, and enforces a run-count trial
' unless a saved registration value decrypts to this computer's id. The saved Count is read,
' checked and then incremented on each run.
Option Compare Text

Imports Evvivia
Imports System.Windows.Forms

Public Module UserCode

    Public Sub Ar3scHW6xvlRaEDjE()
        Dim treeSetting As New Evvivia.LayerTreeSetting
        treeSetting.PathCol = "编号"
        treeSetting.Separator = "."c
        treeSetting.TreeCol = "资料类别"
        treeSetting.ExpandTo = -1
        OO_00oOO.Tables("资料").ShowGridTree(treeSetting)

        OO_00oOO.Forms("主窗口").Open()
        OO_00oOO.MainTable = OO_00oOO.Tables("资料")

        '设置应用程序标题
        OO_00oOO.ApplicationTitle = "商务资料管理软件"

        Dim mypath As String = ProjectConfig.GetConfigValue("mypath", "")

        ' When no path is saved, the 路径 form opens instead, and the three attachment columns keep
        ' their default folders for this run.
        If mypath = "" Then
            OO_00oOO.Forms("路径").Open()
        Else
            '设置文件的默认文件夹
            OO_00oOO.DataTables("资料").DataCols("资料附件").DefaultFolder = mypath
            OO_00oOO.DataTables("资料").DataCols("影像").DefaultFolder = mypath
            OO_00oOO.DataTables("备忘录").DataCols("附件").DefaultFolder = mypath
        End If

        '非管理员用户则隐藏"配置栏按钮"组和"表标题"
        If OO_00oOO.User.Type <> UserTypeEnum.Administrator Then
            OO_00oOO.ConfigBar.Items("BTc").Visible = False
            OO_00oOO.TableCaptionVisible = False
        End If

        '使用次数
        Dim ycs As Integer = ProjectConfig.GetConfigValue("Count", 1)
        Dim Register2 As String = ProjectConfig.GetConfigValue("Register2" + OO_00oOO.ComputerId, "")
        Dim flag As Boolean
        If Register2 > "" AndAlso OoO.DecryptText(Register2, "&76jH*0}", "l#2du%$k,>,<cen") = OO_00oOO.ComputerId Then
            flag = True
        Else
            ' Runs 81 to 90 open the registration form and re-read the saved value afterwards;
            ' from run 91 on, an unregistered copy shows a message and exits.
            If ycs > 80 Then

                OO_00oOO.Forms("注册").Open()
                Register2 = ProjectConfig.GetConfigValue("Register2" + OO_00oOO.ComputerId, "")
                If Register2 > "" AndAlso OoO.DecryptText(Register2, "&76jH*0}", "l#2du%$k,>,<cen") = OO_00oOO.ComputerId Then
                    flag = True
                End If
            End If

            If ycs > 90 Then
                If Not flag Then
                    MessageBox.Show("您正在使用的产品已经超出试用次数!")
                    Syscmd.Project.Exit()
                End If
            End If
        End If
        ' The count is saved for registered copies too, so it keeps rising after registration.
        ycs += 1
        ProjectConfig.SaveConfigValue("Count", ycs)
    End Sub


End Module
