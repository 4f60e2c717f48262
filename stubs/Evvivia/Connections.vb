' Stand-in for the host's external data sources (the global Connections): every connection the
' project file declares (<Connection Name>) is the application's own SQLite database.
Partial Public Class ConnectionSet
    Inherits NamedSet(Of Connection)

    Friend Sub Load(x As XElement)
        Clear()
        For Each c As XElement In x.Elements("Connection")
            Add(New Connection With {.Name = c.@Name})
        Next
    End Sub
End Class

Partial Public Class Connection
    Public Property Name As String

    ''' <summary>The kind of database: 2, whose SQL quotes dates ('2024-01-31') and writes booleans as 1/0.</summary>
    Public ReadOnly Property SourceType As Integer = 2

    ''' <summary>The tables in the database.</summary>
    Public Function GetTableNames() As List(Of String)
        Dim names As New List(Of String)
        Using r As Data.IDataReader = HostProject.Sql("SELECT name FROM sqlite_master WHERE type = 'table'").ExecuteReader()
            While r.Read()
                names.Add(r.GetString(0))
            End While
        End Using
        Return names
    End Function
End Class
