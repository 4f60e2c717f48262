' Test helper: answers the modal dialogs that a job opens (MessageBox, MsgBox, a dialog form)
' so that no run waits for a person, and keeps what each one said.
Imports System.Windows.Forms

Public Module Dialogs

    ''' <summary>The message (or, for a form, the title) of each modal dialog answered so far.</summary>
    Public ReadOnly Shown As New List(Of String)
    Private ReadOnly Answers As New Queue(Of Object)
    Private Poll As Timer
    Private Answering As Boolean

    ''' <summary>
    ''' Queues the answers to the next modal dialogs, in order: a button's text to click, or a
    ''' Sub(Form) that works the dialog. A dialog with no answer queued gets its first button.
    ''' </summary>
    Public Sub Answer(ParamArray replies As Object())
        For Each a As Object In replies
            Answers.Enqueue(a)
        Next
        Watch()
    End Sub

    ''' <summary>Forgets the dialogs shown and the answers not used; keeps answering.</summary>
    Public Sub Reset()
        Shown.Clear()
        Answers.Clear()
        Answering = False
        Watch()
    End Sub

    Private Sub Watch()
        If Poll IsNot Nothing Then Return
        Poll = New Timer With {.Interval = 30}
        AddHandler Poll.Tick, AddressOf Tick
        Poll.Start()
    End Sub

    Private Sub Tick(sender As Object, e As EventArgs)
        Dim dialog As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal AndAlso f.Visible)
        If dialog Is Nothing OrElse Answering Then Return
        Answering = True
        Dim text As Reflection.FieldInfo = dialog.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Shown.Add(If(text IsNot Nothing, CStr(text.GetValue(dialog)), dialog.Text))
        Dim a As Object = If(Answers.Count > 0, Answers.Dequeue(), Nothing)
        ' The answer runs after this tick, so a dialog that it opens is answered in turn.
        dialog.BeginInvoke(New Action(
            Sub()
                Answering = False
                If TypeOf a Is [Delegate] Then
                    DirectCast(a, [Delegate]).DynamicInvoke(dialog)
                Else
                    Dim buttons As List(Of Button) = AllControls(dialog).OfType(Of Button)().ToList()
                    Dim b As Button = If(a Is Nothing, buttons.FirstOrDefault(), buttons.FirstOrDefault(Function(x) x.Text.Replace("&", "") = CStr(a)))
                    If b IsNot Nothing Then b.PerformClick() Else dialog.Close()
                End If
            End Sub))
    End Sub

    ''' <summary>An answer to a folder dialog: opens the folders of path one by one from the file system's root, selects the last and clicks OK.</summary>
    Public Function PickFolder(path As String) As Action(Of Form)
        Return Sub(dialog As Form)
                   Dim tree As TreeView = AllControls(dialog).OfType(Of TreeView)().First()
                   tree.Nodes(0).Expand()
                   Dim computer As TreeNode = tree.Nodes(0).Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = "My Computer")
                   computer.Expand()
                   Dim node As TreeNode = computer.Nodes(0)
                   For Each name As String In path.Split({"/"c}, StringSplitOptions.RemoveEmptyEntries)
                       node.Expand()
                       node = node.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = name)
                   Next
                   tree.SelectedNode = node
                   AllControls(dialog).OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
               End Sub
    End Function

    ''' <summary>An answer to a file dialog: types the file's path and clicks Open (or the button named, e.g. Save).</summary>
    Public Function PickFile(file As String, Optional button As String = "Open") As Action(Of Form)
        Return Sub(dialog As Form)
                   AllControls(dialog).OfType(Of ComboBox)().ElementAt(1).Text = file
                   AllControls(dialog).OfType(Of Button)().First(Function(b) b.Text = button).PerformClick()
               End Sub
    End Function

    ''' <summary>Every control on a form, nested ones included.</summary>
    Public Function AllControls(parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

End Module
