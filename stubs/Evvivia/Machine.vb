' Stand-in for the host's machine pieces the Printing application calls bare: the hard disk's id,
' the registry (Microsoft.Win32's, which Mono keeps under ~/.mono/registry) and the value prompt.

''' <summary>The hard disk's id: 8 hex digits of the MD5 of the disks' ids (/dev/disk/by-uuid), else of /etc/machine-id, else of the machine's name.</summary>
Friend Module Machine
    Friend Function DiskId() As String
        Dim d As String = "/dev/disk/by-uuid", f As String = "/etc/machine-id"
        Dim id As String = If(IO.Directory.Exists(d), String.Join(",", IO.Directory.GetFileSystemEntries(d).OrderBy(Function(x) x)),
                              If(IO.File.Exists(f), IO.File.ReadAllText(f).Trim(), Environment.MachineName))
        Using md5 As Security.Cryptography.MD5 = Security.Cryptography.MD5.Create()
            Return BitConverter.ToString(md5.ComputeHash(Text.Encoding.UTF8.GetBytes("disk:" & id))).Replace("-", "").Substring(0, 8)
        End Using
    End Function

    ''' <summary>Asks for a value in a small dialog showing the prompt; True (and the value set) on OK.</summary>
    Friend Function Ask(ByRef value As Object, title As String, prompt As String) As Boolean
        Using f As New Form With {.Text = title, .ClientSize = New Drawing.Size(300, 90), .FormBorderStyle = FormBorderStyle.FixedDialog}
            Dim box As New TextBox With {.Text = CStr(value), .Bounds = New Drawing.Rectangle(10, 30, 280, 23)}
            Dim ok As New Button With {.Text = "确定", .DialogResult = DialogResult.OK, .Bounds = New Drawing.Rectangle(130, 60, 75, 25)}
            f.Controls.AddRange({New Label With {.Text = prompt, .Bounds = New Drawing.Rectangle(10, 8, 280, 20)}, box, ok,
                                 New Button With {.Text = "取消", .DialogResult = DialogResult.Cancel, .Bounds = New Drawing.Rectangle(215, 60, 75, 25)}})
            f.AcceptButton = ok
            If f.ShowDialog() <> DialogResult.OK Then Return False
            value = box.Text
            Return True
        End Using
    End Function
End Module

''' <summary>The registry: values under a key's full name ("HKEY_CURRENT_USER\Software\...").</summary>
Public Class RegistryAccess
    Public Function GetValue(keyName As String, valueName As String, defaultValue As Object) As Object
        Return If(Microsoft.Win32.Registry.GetValue(keyName, valueName, defaultValue), defaultValue)
    End Function

    Public Sub SetValue(keyName As String, valueName As String, value As Object)
        Microsoft.Win32.Registry.SetValue(keyName, valueName, value)
    End Sub
End Class
