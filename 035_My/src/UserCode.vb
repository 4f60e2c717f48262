' Ribbon button handlers that open a form, save the data tables, export the project to Excel and
' overwrite the stored mypath setting; Option Compare Text makes string comparisons
' case-insensitive.
Option Compare Text
Imports Evvivia

Namespace My
    Partial Friend Class MyApplication

    End Class
End Namespace

Public Module UserCode
    Public Sub Aaj1Gi5EpBJy9hDVW(ByVal e As Evvivia.RibbonButtonEventArgs)
      Forms("路径").open
    End Sub
    Public Sub APyUgzeC43Zgd4cLN(ByVal e As Evvivia.RibbonButtonEventArgs)
     ' Saves each table in DataTables one after another.
     For Each dt As Evvivia.DataTable In DataTables
    dt.save
next
    End Sub
    Public Sub AQi1f8veweV12kfxc(ByVal e As Evvivia.RibbonButtonEventArgs)
       Syscmd.Project.ExportToExcel
    End Sub
    Public Sub ACDoJts9Lz9R1BzTG(ByVal e As Evvivia.RibbonButtonEventArgs)
       ProjectConfig.SaveConfigValue("mypath", "")
    End Sub

End Module
