' Dialog that handles a file name clash by either renaming the incoming file within the same
' folder or deleting the existing file. The constructor splits the given full path into the name
' shown for editing and its parent folder. Button1 validates the choice, rebuilds FileName as the
' final full path and returns OK for the caller to read.
Option Compare Text
Public Class frmRenameFile
    Public Sub New(ByVal FileName As String)
        MyBase.New()
        Me.InitializeComponent()
        Me.TextBox1.Text = My.Computer.FileSystem.GetName(FileName)
        Me.FileName = FileName
        Me.Path = My.Computer.FileSystem.GetParentPath(FileName)
    End Sub
    Private Path As String
    Public FileName As String
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Me.rdoRename.Checked = True Then
            ' A blank name jumps to the label without setting DialogResult, so the form stays
            ' open.
            If Me.TextBox1.Text.Trim = "" Then GoTo CancelDialog
            ' The new name is checked in the original folder; a clash shows a notice and keeps the
            ' dialog open.
            If My.Computer.FileSystem.FileExists(Me.Path & "\" & Me.TextBox1.Text.Trim) Then
                MessageBox.Show("文件已经存在，请输入新的文件名！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Else
            ' The other option deletes the original file, and any failure leaves without OK; the
            ' text box, disabled unless rename is chosen, normally still holds the original name,
            ' so FileName is rebuilt to the same path.
            Try
                My.Computer.FileSystem.DeleteFile(Me.FileName)
            Catch ex As Exception
                Exit Sub
            End Try
        End If

        Me.FileName = Me.Path & "\" & Me.TextBox1.Text.Trim
        ' Setting DialogResult closes the modal form and reports OK.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
CancelDialog:
        Exit Sub
    End Sub
    ''' <summary>
    ''' 选中“重命名”控件时，启用文本框
    ''' </summary>
    Private Sub rdoRename_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoRename.CheckedChanged
        Me.TextBox1.Enabled = Me.rdoRename.Checked
    End Sub
End Class
