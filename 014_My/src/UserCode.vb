' Points a form's WebBrowser1 control at the project's Help.htm.
Option Compare Text
Imports Evvivia
Imports Evvivia.WinForm

Public Module UserCode


    Public Sub AhqbybgXiGLyPFL5W(ByVal e As FormEventArgs)
        Dim htmlfile As String
        Dim wb As WebBrowser = CType(e.Form.Controls("WebBrowser1"), WebBrowser)
        htmlfile = ProjectPath & "Help.htm"
        ' If the file is missing, the browser's address is left as it was.
        If FileSys.FileExists(htmlfile) Then wb.Address = htmlfile
    End Sub

End Module
