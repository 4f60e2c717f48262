' The Samples application's topic bar (007) and help page (014) forms, opened as a person opens them.
Imports System.IO
Imports System.Windows.Forms
Imports Evvivia
Imports Xunit

''' <summary>
''' Opens the Form1 and 帮助 forms and checks their controls. The topic bar test clicks two page
''' headers in a row, waits while the form's timer runs, and checks that only the last page is open
''' and its name is in the title. The help test checks that the browser shows Help.htm, then shows
''' nothing once the file is deleted.
''' </summary>
Public Class TopicBarHelpTests
    Inherits AppProject

    Public Sub New()
        MyBase.New("Samples")
    End Sub

    <Fact>
    Public Sub Topic_bar_keeps_only_the_last_selected_page_open()
        Dim f As WinForm.Form = Forms("Form1")
        f.Open()
        Dim bar As WinForm.TopicBar = CType(f.Controls("TopicBar1"), WinForm.TopicBar)
        Assert.Equal(14, bar.Pages.Count)
        ' All 14 pages start collapsed, with animation on.
        Assert.True(bar.Animation AndAlso bar.Pages.All(Function(p) p.Collapsed))
        Assert.Equal({28, 10, 1}, {bar.Pages("特色功能").Links.Count, bar.Pages("分级数据").Links.Count, bar.Pages("帮助文件").Links.Count})
        For Each page As String In {"特色功能", "交叉统计"}
            CType(bar.BaseControl.Controls(page), Button).PerformClick()
        Next
        ' Waits while the form's timer runs, up to ten seconds, so the tests cannot hang.
        Dim until As Date = Now.AddSeconds(10)
        While f.TimerEnabled AndAlso Now < until
            Application.DoEvents()
        End While
        Assert.Equal("交叉统计", f.Text)
        Assert.Equal({"交叉统计"}, bar.Pages.Where(Function(p) Not p.Collapsed).Select(Function(p) p.Name))
    End Sub

    <Fact>
    Public Sub Help_page_shows_Help_htm_when_it_is_there()
        Dim f As WinForm.Form = Forms("帮助")
        f.Open()
        Dim wb As WinForm.WebBrowser = CType(f.Controls("WebBrowser1"), WinForm.WebBrowser)
        Assert.Equal(Path.Combine(Folder, "Help.htm"), wb.Address)
        Assert.StartsWith("Samples 帮助", wb.Text)
        f.Close()
        File.Delete(Path.Combine(Folder, "Help.htm"))
        f.Open()
        wb = CType(f.Controls("WebBrowser1"), WinForm.WebBrowser)
        ' Without Help.htm the browser gets neither an address nor any text.
        Assert.Equal("", wb.Address & wb.Text)
    End Sub
End Class
