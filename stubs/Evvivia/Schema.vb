' Stand-in for the host's schema builder (ADOXBuilder, ADOXTable, ADOXType) and for loading what it
' makes: it changes the application's SQLite database itself; DataTables.Load brings in a table of
' the database that the project file does not declare, DataTable.Fill reloads a table with the
' columns added since.
Imports System.Text.RegularExpressions

''' <summary>A column's type in the schema builder.</summary>
Public Enum ADOXType
    Text
    LongText
    [Integer]
    SmallInt
    UnsignedTinyInt
    Real
    [Double]
    Currency
    DateTime
    BoolInt
End Enum

''' <summary>Builds tables and columns in the application's database (the project's open connection).</summary>
Public Class ADOXBuilder
    Public Sub Open()
    End Sub

    Public Sub Close()
    End Sub

    ''' <summary>A table not yet in the database: its columns are made with it by AddTable.</summary>
    Public Function NewTable(name As String) As ADOXTable
        Return New ADOXTable(name, False)
    End Function

    ''' <summary>Makes a new table with its columns and the host's system columns _Identify and _SortKey that it asks for.</summary>
    Public Sub AddTable(table As ADOXTable, Optional identify As Boolean = True, Optional sortKey As Boolean = True)
        Dim cols As New List(Of String)
        If identify Then cols.Add("_Identify INTEGER PRIMARY KEY")
        If sortKey Then cols.Add("_SortKey INTEGER")
        cols.AddRange(table.Pending)
        HostProject.Sql("CREATE TABLE [" & table.Name & "] (" & String.Join(", ", cols) & ")").ExecuteNonQuery()
        table.Pending.Clear()
        table.Made = True
    End Sub

    ''' <summary>A table of the database.</summary>
    Public ReadOnly Property Tables(name As String) As ADOXTable
        Get
            Return New ADOXTable(name, True)
        End Get
    End Property
End Class

Public Class ADOXTable
    Public ReadOnly Property Name As String
    Friend Made As Boolean
    Friend ReadOnly Pending As New List(Of String)

    Friend Sub New(name As String, made As Boolean)
        Me.Name = name
        Me.Made = made
    End Sub

    ''' <summary>Adds a column (size: a text column's length, which SQLite does not hold to).</summary>
    Public Sub AddColumn(name As String, type As ADOXType, Optional size As Integer = 0)
        Dim col As String = "[" & name & "] " & ADOXTable.SqlType(type)
        If Made Then
            HostProject.Sql("ALTER TABLE [" & Me.Name & "] ADD COLUMN " & col).ExecuteNonQuery()
        Else
            Pending.Add(col)
        End If
    End Sub

    ''' <summary>The column type the database declares, named as the project file names types.</summary>
    Private Shared Function SqlType(type As ADOXType) As String
        Select Case type
            Case ADOXType.Text, ADOXType.LongText : Return "TEXT"
            Case ADOXType.Integer : Return "Integer"
            Case ADOXType.SmallInt : Return "Int16"
            Case ADOXType.UnsignedTinyInt : Return "Byte"
            Case ADOXType.Real : Return "Single"
            Case ADOXType.Double : Return "Double"
            Case ADOXType.Currency : Return "Decimal"
            Case ADOXType.DateTime : Return "Date"
            Case Else : Return "Boolean"
        End Select
    End Function
End Class

Partial Public Class DataTableSet
    ''' <summary>Loads a table of the database that the project file does not declare (it has no part) and adds its Table.</summary>
    Public Sub Load(name As String)
        Dim x As New XElement("Table", New XAttribute("Name", name))
        For Each c As KeyValuePair(Of String, String) In DataTable.Columns(name).Where(Function(v) Not v.Key.StartsWith("_"))
            x.Add(New XElement("Column", New XAttribute("Name", c.Key), New XAttribute("Type", DataTable.TypeName(c.Value))))
        Next
        Dim dt As New DataTable(x, "")
        Add(dt)
        Tables.Add(New Table(dt))
    End Sub
End Class

Partial Public Class DataTable
    ''' <summary>The database's columns of a table and their declared types.</summary>
    Friend Shared Function Columns(table As String) As List(Of KeyValuePair(Of String, String))
        Dim list As New List(Of KeyValuePair(Of String, String))
        Using r As Data.IDataReader = HostProject.Sql("PRAGMA table_info([" & table & "])").ExecuteReader()
            While r.Read()
                list.Add(New KeyValuePair(Of String, String)(CStr(r("name")), If(IsDBNull(r("type")), "", CStr(r("type")))))
            End While
        End Using
        Return list
    End Function

    ''' <summary>The .NET type of a type the project file or the database names (String/TEXT, Integer, Date, Double ...).</summary>
    Friend Shared Function TypeOfColumn(name As String) As Type
        Select Case name.ToUpperInvariant()
            Case "", "STRING", "TEXT" : Return GetType(String)
            Case "INTEGER" : Return GetType(Integer)
            Case "DATE" : Return GetType(Date)
            Case Else : Return If(Type.GetType("System." & name, False, True), GetType(String))
        End Select
    End Function

    ''' <summary>The project file's name of a type the database declares (SQLite may give it in capitals).</summary>
    Friend Shared Function TypeName(declared As String) As String
        Dim t As Type = TypeOfColumn(declared)
        Return If(t Is GetType(String), "String", If(t Is GetType(Integer), "Integer", If(t Is GetType(Date), "Date", t.Name)))
    End Function

    ''' <summary>Reloads the table with the rows of a query ({T} read as [T]); columns the table lacks
    ''' (added to the database since it was loaded) join it first.</summary>
    Public Sub Fill(sql As String)
        Dim declared As Dictionary(Of String, String) = Columns(Name).ToDictionary(Function(c) c.Key, Function(c) c.Value)
        Using r As Data.IDataReader = HostProject.Sql(Regex.Replace(sql, "\{([^}]*)\}", "[$1]")).ExecuteReader()
            For i As Integer = 0 To r.FieldCount - 1
                Dim col As String = r.GetName(i)
                If BaseTable.Columns.Contains(col) Then Continue For
                BaseTable.Columns.Add(col, If(declared.ContainsKey(col), TypeOfColumn(declared(col)), r.GetFieldType(i)))
                DataCols.Add(New DataCol(Me, col))
                For Each t As Table In Tables.Where(Function(v) v.DataTable Is Me)
                    t.Cols.Add(New Col With {.Table = t, .Name = col})
                Next
            Next
            BaseTable.Clear()
            ReadRows(r)
        End Using
    End Sub
End Class
