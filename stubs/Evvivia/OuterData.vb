' Stand-in for the host's outer data source: a project file's <Connection> is the application's
' SQLite database, whose file BeforeConnectOuterDataSource may name in its connection string
' ("Data Source=..."); a table of a connection (<Table Connection>) loads the rows of the
' SelectString that BeforeLoadOuterTable sets, a query table (<Table Select>) the rows of its
' Select over the project's tables, read as loaded. A drive letter the parts name is a folder of the
' project (<Drive Letter Folder>).
Imports System.Text.RegularExpressions

Namespace Database
    ''' <summary>The project is about to connect to its data source: a handler may prepare files and set ConnectionString.</summary>
    Partial Public Class BeforeConnectOuterDataSourceEventArgs
        Inherits EventArgs
        Public Property ProjectPath As String
        Public Property ConnectionString As String
    End Class

    ''' <summary>A table of the data source is about to load the rows of SelectString ({T} read as [T]).</summary>
    Partial Public Class BeforeLoadOuterTableEventArgs
        Inherits EventArgs
        Public Property DataTableName As String
        Public Property SelectString As String
    End Class
End Namespace

Partial Public NotInheritable Class HostProject
    ''' <summary>The database file: the one the connection string names (raising BeforeConnectOuterDataSource first), else &lt;Name&gt;.db.</summary>
    Private Shared Function DataFile() As String
        Dim e As New Database.BeforeConnectOuterDataSourceEventArgs With {.ProjectPath = ProjectPath, .ConnectionString = "Data Source=" & ProjectPath & Xml.@Name & ".db"}
        RaiseProjectEvent("BeforeConnectOuterDataSource", e)
        Return LocalPath(Regex.Match(e.ConnectionString, "Data Source=([^;]*)", RegexOptions.IgnoreCase).Groups(1).Value)
    End Function

    ''' <summary>The select string of a table's first load: a query table's Select, or for a table of a connection what BeforeLoadOuterTable sets.</summary>
    Private Shared Function FirstSelect(x As XElement) As String
        If x.@Select IsNot Nothing Then Return x.@Select
        If x.@Connection Is Nothing Then Return ""
        Dim e As New Database.BeforeLoadOuterTableEventArgs With {.DataTableName = x.@Name, .SelectString = "Select * From {" & x.@Name & "}"}
        RaiseProjectEvent("BeforeLoadOuterTable", e)
        Return e.SelectString
    End Function

    ''' <summary>A path as this machine has it: a drive letter that the project file maps (&lt;Drive Letter Folder&gt;) becomes that folder of the project, \ becomes /, and a name that is there in another case is that one.</summary>
    Public Shared Function LocalPath(p As String) As String
        Dim m As Match = Regex.Match(p, "^([A-Za-z]):[\\/]")
        Dim d As XElement = If(m.Success, Xml?.Elements("Drive").FirstOrDefault(Function(x) String.Equals(x.@Letter, m.Groups(1).Value, StringComparison.OrdinalIgnoreCase)), Nothing)
        If d IsNot Nothing Then p = ProjectPath & d.@Folder & p.Substring(2)
        p = p.Replace("\"c, IO.Path.DirectorySeparatorChar)
        ' A name is found as Windows finds it, whatever its case.
        Dim dir As String = IO.Path.GetDirectoryName(p)
        If IO.File.Exists(p) OrElse IO.Directory.Exists(p) OrElse Not IO.Directory.Exists(dir) Then Return p
        Return If(IO.Directory.EnumerateFileSystemEntries(dir).FirstOrDefault(Function(f) String.Equals(IO.Path.GetFileName(f), IO.Path.GetFileName(p), StringComparison.OrdinalIgnoreCase)), p)
    End Function
End Class
