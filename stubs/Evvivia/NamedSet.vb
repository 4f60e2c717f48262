' Stand-in for the host's named collections (DataTables, Tables, Forms, DataCols, Cols, Controls):
' items by name (case-insensitive) or by index.
Public Class NamedSet(Of T)
    Inherits ObjectModel.KeyedCollection(Of String, T)

    Public Sub New()
        MyBase.New(StringComparer.OrdinalIgnoreCase)
    End Sub

    Protected Overrides Function GetKeyForItem(item As T) As String
        Return CStr(CallByName(item, "Name", CallType.Get))
    End Function
End Class
