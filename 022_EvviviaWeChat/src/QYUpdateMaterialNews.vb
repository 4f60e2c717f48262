''' <summary>
''' Extends QYMaterialNews with a media_id string alongside its inherited fields.
''' </summary>
Public Class QYUpdateMaterialNews
    Inherits QYMaterialNews
    Public Property media_id As String
End Class
