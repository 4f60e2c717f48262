' Stand-in for the host's SQLCommand: runs its text on the application's database (every
' connection name maps to it), with {T} read as [T]. ExecuteReader gives a DataTable of the
' result; one read with store = True can be changed and saved back to the table it reads.
Imports System.Text.RegularExpressions

Public Class SQLCommand
    Public Property ConnectionName As String = ""
    Public Property CommandText As String = ""

    Private Function Command() As Mono.Data.Sqlite.SqliteCommand
        Return HostProject.Sql(Regex.Replace(CommandText, "\{([^}]*)\}", "[$1]"))
    End Function

    ''' <summary>The rows of the query; with store the table can be changed and saved, else it is read-only.</summary>
    Public Function ExecuteReader(Optional store As Boolean = False) As DataTable
        Dim source As Match = Regex.Match(CommandText, "\bfrom\s+(\{[^}]+\}|\[[^\]]+\]|[^\s;]+)", RegexOptions.IgnoreCase)
        Using r As Data.IDataReader = Command().ExecuteReader()
            Return New DataTable(source.Groups(1).Value.Trim("{"c, "}"c, "["c, "]"c), r, store)
        End Using
    End Function

    Public Function ExecuteNonQuery() As Integer
        Return Command().ExecuteNonQuery()
    End Function

    Public Function ExecuteScalar() As Object
        Return Command().ExecuteScalar()
    End Function
End Class

Partial Public Class DataTable
    ''' <summary>A table of a query's rows, named after the table the query reads (no part: it raises no events).</summary>
    Friend Sub New(source As String, r As Data.IDataReader, store As Boolean)
        Name = source
        BaseTable.TableName = source
        For i As Integer = 0 To r.FieldCount - 1
            BaseTable.Columns.Add(r.GetName(i), r.GetFieldType(i)).ReadOnly = Not store
            DataCols.Add(New DataCol(Me, r.GetName(i)))
        Next
        While r.Read()
            Dim values(r.FieldCount - 1) As Object
            r.GetValues(values)
            BaseTable.LoadDataRow(values, True)
        End While
    End Sub

    ''' <summary>Adds count rows as the last ones; the last one added.</summary>
    Public Function AddNew(count As Integer) As DataRow
        Dim r As DataRow = Nothing
        For i As Integer = 1 To count
            r = AddNew()
        Next
        Return r
    End Function
End Class

Partial Public Class DataRow
    ''' <summary>Writes this row back to its table.</summary>
    Public Sub Save()
        DataTable.SaveRows({BaseRow})
    End Sub
End Class
