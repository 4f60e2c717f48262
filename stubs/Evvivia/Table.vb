' Stand-in for the host's Table (the grid view of a DataTable): the host program is not in the
' repo. 030's Table.vb adds the ImportMapping lookup to this class.
Partial Public Class Table

    ''' <summary>The table's import mappings, by name.</summary>
    Friend _ImportMappings As New Dictionary(Of String, ImportMappingInfo)(StringComparer.OrdinalIgnoreCase)

End Class

''' <summary>A named import mapping of a table (stand-in: its name only).</summary>
Public Class ImportMappingInfo
    Public Property Name As String
End Class
