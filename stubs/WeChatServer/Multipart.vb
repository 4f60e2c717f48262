' Part of the WeChat server stand-in: reads the file and the text fields of a
' multipart/form-data upload.
Imports System.Text

Friend Module Multipart
    Private Function Parts(raw As Byte(), contentType As String) As IEnumerable(Of String)
        ' Everything after "boundary=" is taken as the boundary, so quotes or any later parameter
        ' stay in it, unlike MIME, where a boundary value may be quoted.
        Dim boundary = "--" & contentType.Substring(contentType.IndexOf("boundary=") + 9)
        Return Encoding.GetEncoding(28591).GetString(raw).Split({boundary}, StringSplitOptions.None).Where(Function(p) p.Contains(vbCrLf & vbCrLf))
    End Function

    Private Function Content(part As String) As String
        Dim start = part.IndexOf(vbCrLf & vbCrLf) + 4
        Return part.Substring(start, part.Length - start - 2)
    End Function

    ''' <summary>The uploaded file (name, bytes), or Nothing.</summary>
    Function File(raw As Byte(), contentType As String) As Tuple(Of String, Byte())
        Dim p = Parts(raw, contentType).FirstOrDefault(Function(x) x.Contains("filename="""))
        If p Is Nothing Then Return Nothing
        Dim i = p.IndexOf("filename=""") + 10
        Dim name = Encoding.UTF8.GetString(Encoding.GetEncoding(28591).GetBytes(p.Substring(i, p.IndexOf(""""c, i) - i)))
        Return Tuple.Create(name, Encoding.GetEncoding(28591).GetBytes(Content(p)))
    End Function

    ''' <summary>A text field's value, or Nothing.</summary>
    Function Field(raw As Byte(), contentType As String, name As String) As String
        Dim p = Parts(raw, contentType).FirstOrDefault(Function(x) x.Contains("name=""" & name & """") AndAlso Not x.Contains("filename="))
        Return If(p Is Nothing, Nothing, Encoding.UTF8.GetString(Encoding.GetEncoding(28591).GetBytes(Content(p))))
    End Function
End Module
