''' <summary>
''' Plain pair of an integer tagid and a string tagname.
''' </summary>
Public Class TagValue
    Public Property tagid As Integer

    Public Property tagname As String


End Class
