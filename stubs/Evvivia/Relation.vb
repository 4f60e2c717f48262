' Stand-in for the host's related tables: a project file's <Relation Parent Child Column> makes the
' Table "Parent.Child", which shows the child table's rows whose Column holds the parent's current
' row's value; a row added there gets that value before DataRowAdding.
Imports System.Globalization

Partial Public Class Table
    ''' <summary>The relation this table shows; Nothing for a table of its own.</summary>
    Friend Relation As TableRelation
    ''' <summary>The related tables that show this table's child rows.</summary>
    Friend ReadOnly Children As New List(Of Table)
    Private RelationFilter As String = ""

    ''' <summary>Shows the child rows of the parent's current row.</summary>
    Friend Sub Follow()
        Dim f As String = Relation.Filter()
        If f = RelationFilter Then Return
        RelationFilter = f
        ApplyFilter()
    End Sub

    ''' <summary>Adds the project file's related tables to Tables.</summary>
    Friend Shared Sub LoadRelations(xml As XElement)
        For Each x As XElement In xml.Elements("Relation")
            Dim parent As Table = Tables(x.@Parent)
            Dim t As New Table(DataTables(x.@Child), x.@Parent & "." & x.@Child) With {.Relation = New TableRelation With {.Parent = parent, .Column = x.@Column}}
            parent.Children.Add(t)
            AddHandler parent.View.ListChanged, Sub() t.Follow()
            t.Follow()
            Tables.Add(t)
        Next
    End Sub
End Class

''' <summary>The link of a related table to its parent: the key column both tables hold.</summary>
Friend Class TableRelation
    Public Parent As Table
    Public Column As String

    ''' <summary>The parent's current row's key, or DBNull.</summary>
    Private Function Key() As Object
        Dim r As Row = Parent.Current
        Return If(r Is Nothing, DBNull.Value, r.DataRow.BaseRow(Column))
    End Function

    ''' <summary>The row filter of the child rows of the parent's current row (none without one).</summary>
    Public Function Filter() As String
        Dim k As Object = Key()
        Dim c As String = "[" & Column & "]"
        If IsDBNull(k) Then Return c & " IS NULL AND " & c & " IS NOT NULL"
        If TypeOf k Is String Then Return c & " = '" & CStr(k).Replace("'", "''") & "'"
        If TypeOf k Is Date Then Return c & " = #" & CDate(k).ToString("MM/dd/yyyy HH:mm:ss", CultureInfo.InvariantCulture) & "#"
        Return c & " = " & Convert.ToString(k, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Writes the parent's current key into a new child row.</summary>
    Public Sub SetKey(r As System.Data.DataRow)
        r(Column) = Key()
    End Sub
End Class
