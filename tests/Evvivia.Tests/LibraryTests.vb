' The platform library's jobs (030): its dialogs worked as a person does, its helpers and controls.
Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports Evvivia
Imports Xunit

''' <summary>
''' Exercises the platform library's dialogs, zip archive, lunar date, system info and drawing
''' controls without a person at the keyboard. Dialog tests queue answers with Dialogs.Answer before
''' ShowDialog. Each answer built by Work acts on the open form and then clicks a named button, and
''' a Nothing queued between two answers sits where the refusal message appears, so the dialog then
''' takes the second answer. NewFolder gives each test its own temporary folder. Paint renders a
''' control onto a white bitmap so drawing tests can read its pixels.
''' </summary>
Public Class LibraryTests

    Private Shared Function NewFolder(ParamArray files As String()) As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        For Each f As String In files
            ' Each file holds its own name as text, so an extracted file's content identifies it.
            File.WriteAllText(Path.Combine(dir, f), f)
        Next
        Return dir
    End Function

    ''' <summary>A dialog answer that does work, then clicks a button.</summary>
    Private Shared Function Work(act As Action(Of Form), button As String) As Action(Of Form)
        Return Sub(f As Form)
                   act(f)
                   ' CType throws if the named control is not a Button.
                   CType(f.Controls(button), Button).PerformClick()
               End Sub
    End Function

    Private Shared Function Ctl(Of T As Control)(f As Form, name As String) As T
        Return CType(f.Controls(name), T)
    End Function

    <Fact>
    Public Sub SelectFolderListsChoosesAndCreates()
        Dialogs.Reset()
        ' root ends with a separator, so folder names can be appended with &.
        Dim root As String = NewFolder() & Path.DirectorySeparatorChar
        Directory.CreateDirectory(root & "a")
        Directory.CreateDirectory(root & "b")
        Dim items As String() = Nothing, chosen As String = Nothing
        Dim dlg As New frmSelectFolder(root, "B")
        Dialogs.Answer(Work(Sub(f)
                                Dim c As ComboBox = Ctl(Of ComboBox)(f, "ComboBox1")
                                items = c.Items.Cast(Of String).OrderBy(Function(s) s).ToArray()
                                chosen = CStr(c.SelectedItem)
                                Ctl(Of CheckBox)(f, "CheckBox1").Checked = True
                            End Sub, "Button1"))
        Assert.Equal(DialogResult.OK, dlg.ShowDialog())
        ' The list holds "\" for the root itself plus each subfolder. The preselection "B" matched
        ' "b" despite the different case.
        Assert.Equal({"\", "a", "b"}, items)
        Assert.Equal("b", chosen)
        ' The chosen Path also ends with a separator.
        Assert.Equal(root & "b\", dlg.Path)
        Assert.True(dlg.CheckBox1.Checked)

        ' A new name that is taken is refused with a message and the dialog stays open.
        dlg = New frmSelectFolder(root, "")
        Dialogs.Answer(Work(Sub(f)
                                dlg.rdoCreate.Checked = True
                                Ctl(Of TextBox)(f, "TextBox1").Text = "a"
                            End Sub, "Button1"), Nothing, Work(Sub(f) Ctl(Of TextBox)(f, "TextBox1").Text = "新目录", "Button1"))
        Assert.Equal(DialogResult.OK, dlg.ShowDialog())
        Assert.Contains("目录a已经存在！", Dialogs.Shown)
        Assert.True(Directory.Exists(root & "新目录"))
        Assert.Equal(root & "新目录\", dlg.Path)
    End Sub

    <Fact>
    Public Sub RenameFileOverwritesOrRenames()
        Dialogs.Reset()
        Dim dir As String = NewFolder("a.txt", "b.txt")
        Dim dlg As New frmRenameFile(Path.Combine(dir, "a.txt"))
        Dialogs.Answer(Work(Sub(f) Return, "Button1"))
        Assert.Equal(DialogResult.OK, dlg.ShowDialog())
        ' Confirming without changing anything leaves a.txt gone.
        Assert.False(File.Exists(Path.Combine(dir, "a.txt")))

        ' Renaming to a name that is taken is refused with a message, and the dialog stays open.
        dlg = New frmRenameFile(Path.Combine(dir, "b.txt"))
        Dialogs.Answer(Work(Sub(f)
                                dlg.rdoRename.Checked = True
                                Ctl(Of TextBox)(f, "TextBox1").Text = "b.txt"
                            End Sub, "Button1"), Nothing, Work(Sub(f) Ctl(Of TextBox)(f, "TextBox1").Text = "c.txt", "Button1"))
        Assert.Equal(DialogResult.OK, dlg.ShowDialog())
        Assert.Contains("文件已经存在，请输入新的文件名！", Dialogs.Shown)
        Assert.Equal("c.txt", Path.GetFileName(dlg.FileName))
        ' The dialog returns the new name, while b.txt itself stays in place.
        Assert.True(File.Exists(Path.Combine(dir, "b.txt")))
    End Sub

    <Fact>
    Public Sub InputIntegerKeepsWithinBounds()
        Dialogs.Reset()
        Dim dlg As New frmInputInteger("数量", "请输入数量", 5, 1, 10, "数量须在1到10之间")
        Dialogs.Answer(Work(Sub(f) f.Controls("C1NumericEdit1").Text = "11", "Button1"), Nothing,
                       Work(Sub(f) f.Controls("C1NumericEdit1").Text = "10", "Button1"))
        Assert.Equal(DialogResult.OK, dlg.ShowDialog())
        Assert.Contains("数量须在1到10之间", Dialogs.Shown)
        ' 11 lies above the bound of 10 and brings up the range message. 10 is accepted, while
        ' OriginaValue keeps the initial 5.
        Assert.Equal(10, dlg.Value)
        Assert.Equal(5, dlg.OriginaValue)
    End Sub

    <Fact>
    Public Sub ZipRoundTripsAFolder()
        Dim src As String = NewFolder("a.txt", "b.txt")
        Dim zip As New ZipFile
        zip.Create(Path.Combine(NewFolder(), "t.zip"))
        zip.AddFolder(src)
        Assert.Equal({"a.txt", "b.txt"}, zip.Files.OrderBy(Function(s) s).ToArray())
        ' Files added by AddFolder are named by their bare file name, so Remove and Contains take
        ' "a.txt".
        zip.Remove("a.txt")
        Assert.False(zip.Contains("a.txt"))
        Dim out As String = NewFolder()
        zip.ExtractAll(out)
        Assert.Equal({"b.txt"}, Directory.GetFiles(out).Select(AddressOf Path.GetFileName).ToArray())
        Assert.Equal("b.txt", File.ReadAllText(Path.Combine(out, "b.txt")))

        ' A file added from a start level keeps the folders below that level in its name.
        zip.AddFile(Path.Combine(src, "a.txt"), src.Split("/"c).Length - 1)
        ' The entry name keeps src's own folder name before "\a.txt".
        Assert.True(zip.Contains(Path.GetFileName(src) & "\a.txt"))
        zip.Close()
    End Sub

    <Fact>
    Public Sub LunarDateOfADay()
        Dim l As New Lunar(#4/20/2023#)
        ' 2023 has a leap second month, so the third month is the calendar's fourth.
        Assert.Equal("2023-3-1", l.LunarDate)
        Assert.False(l.IsLeapMonth)
    End Sub

    <Fact>
    Public Sub SysInfoReadsTheMachine()
        ' Only presence and positive values are checked, since the actual values differ per
        ' machine.
        Assert.NotEmpty(SysInfo.ComputerName)
        Assert.NotEmpty(SysInfo.OSFullName)
        Assert.True(SysInfo.TotalPhysicalMemory > 0UL)
        Assert.True(SysInfo.WorkingAreaWidth > 0 AndAlso SysInfo.WorkingAreaHeight > 0)
        Assert.True(SysInfo.ScreenDpiX > 0)
    End Sub

    Private Shared Function Paint(c As Control) As Bitmap
        Dim bmp As New Bitmap(c.Width, c.Height)
        ' A white background first, so the brightness tests see only what the control draws.
        Graphics.FromImage(bmp).Clear(Color.White)
        c.DrawToBitmap(bmp, New Rectangle(Point.Empty, c.Size))
        Return bmp
    End Function

    <Fact>
    Public Sub RulerAndLinesPaintOnAForm()
        Dim form As New Form With {.Width = 500}
        Dim ruler As New Ruler With {.Width = 400, .Height = 30}
        form.Controls.Add(ruler)
        Dim lines = {LineDirectionEnum.Horizontal, LineDirectionEnum.Vertical, LineDirectionEnum.DiagonalDescending,
                     LineDirectionEnum.DiagonalAscending, LineDirectionEnum.Horizontal}.Select(
                     Function(d, i) New LineControl With {.Direction = d, .Top = 40 * i + 40, .Thickness = 2, .ForeColor = Color.Black}).ToArray()
        lines(4).DashStyle = DashStyleEnum.Dash
        form.Controls.AddRange(lines)
        form.Show()
        Dim bmp As Bitmap = Paint(ruler)
        ' A pixel counts as dark when its brightness is under 0.8.
        Dim dark = Function(x As Integer, y As Integer) bmp.GetPixel(x, y).GetBrightness() < 0.8
        ' A 20-pixel tick each centimetre, nothing just before it.
        Dim cm As Double = Graphics.FromImage(bmp).DpiX / 2.54
        ' At 96 dpi, cm is about 37.8 pixels, so ticks are expected at x = 38, 76 and so on. That
        ' gives floor(399 / 37.8) = 10 ticks, each dark at y 18 while two pixels to the left is
        ' light.
        For i As Integer = 1 To CInt(Math.Floor(399 / cm))
            Dim x As Integer = CInt(cm * i)
            Assert.True(dark(x, 18) AndAlso Not dark(x - 2, 18), "cm " & i)
        Next

        ' A point on each 100x30 line and one off it; the dashed line has gaps.
        For Each p In {(0, 50, 15, 50, 5), (1, 50, 15, 20, 15), (2, 20, 6, 20, 24), (3, 20, 24, 20, 6)}
            bmp = Paint(lines(p.Item1))
            Assert.True(dark(p.Item2, p.Item3) AndAlso Not dark(p.Item4, p.Item5), lines(p.Item1).Direction.ToString())
        Next
        bmp = Paint(lines(4))
        ' A solid line would darken all 100 columns. A dark count between 30 and 90 shows gaps
        ' without the line being empty.
        Assert.InRange(Enumerable.Range(0, 100).Count(Function(x) dark(x, 15)), 30, 90)
        ' A diagonal line dragged down to no height still paints.
        lines(2).Height = 0
        ' Drawing at zero height must not throw.
        lines(2).DrawToBitmap(New Bitmap(1, 1), New Rectangle(0, 0, 1, 1))
        form.Close()
    End Sub

End Class
