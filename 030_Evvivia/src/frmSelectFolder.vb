' Dialog that picks a target folder under RootPath: either an existing top-level subfolder or a
' newly created one. On Load the combo box lists "\" for the root itself plus each subfolder name,
' and the subfolder matching DefaultPath is preselected. Under Option Compare Text that match
' ignores case. Button1 turns the choice into Path and returns OK. RootPath is joined to names
' without a separator, so it must already end with one.
Option Compare Text


Public Class frmSelectFolder

    Private Sub rdoCurrent_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoCurrent.CheckedChanged
        Me.ComboBox1.Enabled = Me.rdoCurrent.Checked
    End Sub

    Private Sub rdoCreate_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoCreate.CheckedChanged
        Me.TextBox1.Enabled = Me.rdoCreate.Checked
    End Sub
    ''' <summary>
    ''' 根目录
    ''' </summary>
    Private RootPath As String
    ''' <summary>
    ''' 返回用户选择的目录
    ''' </summary>
    Public Path As String
    ''' <summary>
    ''' 默认路径
    ''' </summary>
    Private DefaultPath As String
    Private Sub frmSelectFolder_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.ComboBox1.Items.Add("\")
        Me.ComboBox1.SelectedIndex = 0
        ' For example, DefaultPath "docs" selects a folder named "Docs"; with no match, index 0
        ' (the root) stays selected.
        For Each dir As String In My.Computer.FileSystem.GetDirectories(RootPath, FileIO.SearchOption.SearchTopLevelOnly)
            Me.ComboBox1.Items.Add(My.Computer.FileSystem.GetName(dir))
            If My.Computer.FileSystem.GetName(dir) = DefaultPath Then Me.ComboBox1.SelectedIndex = Me.ComboBox1.Items.Count - 1
        Next
    End Sub

    Public Sub New(ByVal RootPath As String, ByVal DefaultPath As String)

        ' 此调用是 Windows 窗体设计器所必需的。
        Me.InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Me.RootPath = RootPath
        Me.DefaultPath = DefaultPath
        ' The default name is also offered as the name for a new folder.
        Me.TextBox1.Text = DefaultPath
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Me.rdoCreate.Checked = True Then
            ' The check trims, but the untrimmed text is used below; an empty name leaves without
            ' OK and keeps the form open.
            If Me.TextBox1.Text.Trim = "" Then GoTo CancelDialog
            ' With RootPath "C:\Root\" and text "A" this tests "C:\Root\A"; an existing folder
            ' keeps the dialog open.
            If My.Computer.FileSystem.DirectoryExists(Me.RootPath & Me.TextBox1.Text) Then
                MessageBox.Show("目录" & Me.TextBox1.Text & "已经存在！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                My.Computer.FileSystem.CreateDirectory(Me.RootPath & Me.TextBox1.Text)
                ' Path ends with a backslash here and in the existing-subfolder branch.
                Me.Path = Me.RootPath & Me.TextBox1.Text & "\"
            End If
        Else
            ' Index 0 is the "\" entry added on Load and means RootPath itself.
            If Me.ComboBox1.SelectedIndex = 0 Then
                Me.Path = Me.RootPath
            Else
                Me.Path = Me.RootPath & Me.ComboBox1.SelectedItem.ToString & "\"
            End If
        End If
        ' Path is set only on the routes that reach this line.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
CancelDialog:
    End Sub

End Class
