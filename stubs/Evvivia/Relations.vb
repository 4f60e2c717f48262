' Stand-in for the host's related tables and form tables: a Table over another's DataTable.
' <Relation Parent="P" ParentColumn="a" Child="C" ChildColumn="b"/> makes the Table "P.C", which
' shows the rows of C whose b is a of P's current row and gives a row added to it that value
' before DataRowAdding; a form's <Control Type="Table" Name="Table1" DataTable="T"/> makes the
' Table "<Form>_Table1" over T.
Partial Public Class Table
    Friend Parent As Table
    Friend ParentCol, ChildCol As String

    ''' <summary>Another Table, called name, over the DataTable dt.</summary>
    Friend Sub New(dt As DataTable, name As String)
        Me.New(dt)
        _Name = name
    End Sub

    Private Sub PositionChanged()
        For Each t As Table In Tables.Where(Function(x) x.Parent Is Me)
            t.Follow()
        Next
    End Sub

    ''' <summary>Shows the child rows of the parent's current row.</summary>
    Friend Sub Follow()
        Dim p As Row = Parent.Current
        Filter = If(p Is Nothing, "1 = 0", "[" & ChildCol & "] = '" & CStr(p(ParentCol)).Replace("'", "''") & "'")
    End Sub

    ''' <summary>A row added here has the parent's key from the start, before DataRowAdding.</summary>
    Private Sub Link(r As System.Data.DataRow)
        If Parent?.Current IsNot Nothing Then r(ChildCol) = Parent.Current.DataRow.BaseRow(ParentCol)
    End Sub
End Class

Partial Public NotInheritable Class HostProject
    ''' <summary>Adds the Table of each &lt;Relation&gt; of the project file.</summary>
    Friend Shared Sub AddRelations()
        For Each x As XElement In Xml.Elements("Relation")
            Dim t As New Table(DataTables(x.@Child), x.@Parent & "." & x.@Child)
            t.Parent = Tables(x.@Parent)
            t.ParentCol = x.@ParentColumn
            t.ChildCol = x.@ChildColumn
            Tables.Add(t)
            t.Follow()
        Next
    End Sub
End Class
