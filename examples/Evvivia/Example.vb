' Example of the platform library (030): prints what its helpers compute and opens each dialog and
' control; a timer clicks each dialog's OK button (or closes the form), so it runs unattended.
Imports System.IO
Imports System.Windows.Forms
Imports Evvivia

Module Example

    Private Function Open(f As Form) As Form
        ' The timer ticks on the UI thread after 0.7 s and stops itself first, so it acts only
        ' once.
        Dim t As New Timer With {.Interval = 700}
        AddHandler t.Tick, Sub()
                               t.Stop()
                               ' A dialog with Button1 is confirmed through its own click handler;
                               ' any other form is simply closed.
                               If f.Controls.ContainsKey("Button1") Then CType(f.Controls("Button1"), Button).PerformClick() Else f.Close()
                           End Sub
        t.Start()
        ' ShowDialog blocks until the timer ends it; the DialogResult is then printed and f is
        ' returned so the caller can read its properties.
        Console.WriteLine(f.GetType().Name & ": " & f.ShowDialog().ToString())
        Return f
    End Function

    Sub Main()
        Console.WriteLine("Lunar date of 2023-04-20: " & New Lunar(#4/20/2023#).LunarDate)
        Console.WriteLine("Computer: {0}, {1}, memory {2:N0} of {3:N0} bytes free", SysInfo.ComputerName, SysInfo.OSFullName, SysInfo.AvailablePhysicalMemory, SysInfo.TotalPhysicalMemory)
        Console.WriteLine("Working area {0}x{1}, DPI {2}", SysInfo.WorkingAreaWidth, SysInfo.WorkingAreaHeight, SysInfo.ScreenDpiX)

        ' CreateDirectory does nothing for an existing folder and WriteAllText overwrites the
        ' files, so the example can be rerun.
        Dim dir As String = Path.Combine(Path.GetTempPath(), "EvviviaExample")
        Directory.CreateDirectory(Path.Combine(dir, "files"))
        File.WriteAllText(Path.Combine(dir, "files", "a.txt"), "A")
        File.WriteAllText(Path.Combine(dir, "files", "b.txt"), "B")
        Dim zip As New ZipFile
        zip.Create(Path.Combine(dir, "files.zip"))
        zip.AddFolder(Path.Combine(dir, "files"))
        zip.Remove("a.txt")
        zip.ExtractAll(Path.Combine(dir, "out"))
        ' Prints the archive's file list after a.txt was removed and reads back b.txt from the
        ' extraction folder.
        Console.WriteLine("Zip holds {0}; extracted b.txt reads {1}", String.Join(", ", zip.Files), File.ReadAllText(Path.Combine(dir, "out", "b.txt")))
        zip.Close()

        ' The trailing separator is appended to dir before it is passed to the dialog.
        Console.WriteLine("Folder chosen: " & CType(Open(New frmSelectFolder(dir & Path.DirectorySeparatorChar, "files")), frmSelectFolder).Path)
        Console.WriteLine("File kept as: " & CType(Open(New frmRenameFile(Path.Combine(dir, "out", "b.txt"))), frmRenameFile).FileName)
        Console.WriteLine("Integer: " & CType(Open(New frmInputInteger("整数", "请输入1到10之间的整数", 5, 1, 10, "超出范围")), frmInputInteger).Value)

        Dim form As New Form With {.Width = 460, .Height = 260}
        form.Controls.Add(New Ruler With {.Width = 440, .Height = 30})
        For Each d As LineDirectionEnum In [Enum].GetValues(GetType(LineDirectionEnum))
            ' Each enum value d sets the left edge at 110 * d, so a value of 2 sits at 220 and is
            ' solid, while 3 sits at 330 and is dashed.
            form.Controls.Add(New LineControl With {.Direction = d, .Left = 110 * d, .Top = 60, .Height = 100, .DashStyle = If(d Mod 2 = 0, DashStyleEnum.Solid, DashStyleEnum.Dash)})
        Next
        ' This form has no Button1, so the timer closes it.
        Open(form)
    End Sub

End Module
