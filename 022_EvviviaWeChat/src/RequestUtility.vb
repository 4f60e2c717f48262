Imports System.IO
Imports System.Net
Imports System.Text

''' <summary>
''' 访问微信接口的HTTP请求。设置 __WeChatApiBase__（如 http://127.0.0.1:52081/）时，
''' 请求改发到该地址，原主机名作为路径的第一段；未设置时按原地址请求。
''' </summary>
Public NotInheritable Class RequestUtility

    ''' <summary>
    ''' Read once when the class is first used, so a later change to the setting has no effect until
    ''' the process restarts; a null or empty value leaves every request at its own address.
    ''' </summary>
    Private Shared ReadOnly _apibase As String = ConfigHelper.GetConfigurationSetting("__WeChatApiBase__")

    ''' <summary>
    ''' 实际请求的地址
    ''' </summary>
    Private Shared Function Address(ByVal url As String) As String
        If String.IsNullOrEmpty(_apibase) Then Return url
        Dim u As New Uri(url)
        Return _apibase.TrimEnd("/"c) & "/" & u.Host & u.PathAndQuery
    End Function

    Private Shared Function Request(ByVal url As String, ByVal timeout As Integer) As HttpWebRequest
        ' Every method here, including DownloadFile, builds its target through Address, so the
        ' redirect applies to all of them.
        Dim req = DirectCast(WebRequest.Create(Address(url)), HttpWebRequest)
        req.Timeout = timeout
        Return req
    End Function

    Private Shared Function ReadText(ByVal req As HttpWebRequest, ByVal encoding As Encoding) As String
        ' Both the response and the reader are disposed, and a Nothing encoding falls back to
        ' UTF8; GetResponse throws WebException on an error status, so no error body is returned
        ' from here.
        Using resp = req.GetResponse(), sr As New StreamReader(resp.GetResponseStream(), If(encoding, Encoding.UTF8))
            Return sr.ReadToEnd()
        End Using
    End Function

    Public Shared Function HttpGet(ByVal url As String, Optional ByVal encoding As Encoding = Nothing) As String
        ' Uses the default timeout ReadOnlyValues.WebTimeOut in milliseconds.
        Return ReadText(Request(url, ReadOnlyValues.WebTimeOut), encoding)
    End Function

    ''' <summary>
    ''' 以UTF8提交文本；第四个参数（调用处都传"nothing"）不使用
    ''' </summary>
    Public Shared Function HttpPost(ByVal url As String, ByVal data As String, Optional ByVal timeout As Integer = ReadOnlyValues.WebTimeOut, Optional ByVal s_unused As String = Nothing) As String
        ' A Nothing data posts an empty body; the memory stream lives only until the stream
        ' overload returns.
        Using s As New MemoryStream(Encoding.UTF8.GetBytes(If(data, "")))
            Return HttpPost(url, s, timeout)
        End Using
    End Function

    Public Shared Function HttpPost(ByVal url As String, ByVal data As Stream, Optional ByVal timeout As Integer = ReadOnlyValues.WebTimeOut) As String
        Dim req = Request(url, timeout)
        req.Method = "POST"
        Using rs = req.GetRequestStream()
            ' The stream is copied from its current position, so a caller that already read it
            ' must rewind it first.
            data.CopyTo(rs)
        End Using
        ' The reply to a post is always decoded as UTF8.
        Return ReadText(req, Encoding.UTF8)
    End Function

    ''' <summary>
    ''' 以multipart/form-data上传文件，formdata的值为本地文件路径（不是文件时作为普通字段）
    ''' </summary>
    Public Shared Function HttpPostFile(ByVal url As String, ByVal formdata As Dictionary(Of String, String), ByVal encoding As Encoding, ByVal timeout As Integer) As String
        ' The boundary is built from the current ticks in hex, opens every part and, followed by
        ' "--", closes the body.
        Dim boundary As String = "----" & DateTime.Now.Ticks.ToString("x")
        Dim req = Request(url, timeout)
        req.Method = "POST"
        req.ContentType = "multipart/form-data; boundary=" & boundary
        ' The whole body is assembled in memory before sending, so each file is read fully into
        ' memory.
        Using ms As New MemoryStream
            For Each kv In formdata
                ' Example: {"media": "C:\a.jpg", "type": "image"} with a.jpg present gives a file
                ' part named a.jpg and a text field type=image.
                If Not File.Exists(kv.Value) Then
                    Dim field = Encoding.UTF8.GetBytes(String.Format("--{0}" & vbCrLf & "Content-Disposition: form-data; name=""{1}""" & vbCrLf & vbCrLf & "{2}" & vbCrLf, boundary, kv.Key, kv.Value))
                    ms.Write(field, 0, field.Length)
                    Continue For
                End If
                ' Only the file name is sent, not its directory.
                Dim head = String.Format("--{0}" & vbCrLf & "Content-Disposition: form-data; name=""{1}""; filename=""{2}""" & vbCrLf & "Content-Type: application/octet-stream" & vbCrLf & vbCrLf, boundary, kv.Key, Path.GetFileName(kv.Value))
                Dim b = Encoding.UTF8.GetBytes(head)
                ms.Write(b, 0, b.Length)
                b = File.ReadAllBytes(kv.Value)
                ms.Write(b, 0, b.Length)
                b = Encoding.UTF8.GetBytes(vbCrLf)
                ms.Write(b, 0, b.Length)
            Next
            Dim tail = Encoding.UTF8.GetBytes("--" & boundary & "--" & vbCrLf)
            ms.Write(tail, 0, tail.Length)
            ' Rewinding is needed; otherwise CopyTo starts at the end and sends nothing.
            ms.Position = 0
            Using rs = req.GetRequestStream()
                ms.CopyTo(rs)
            End Using
        End Using
        ' A Nothing encoding here decodes the reply as UTF8 through ReadText.
        Return ReadText(req, encoding)
    End Function

    ''' <summary>
    ''' 下载文件（有data时以POST提交）：文件名取自Content-Disposition；返回JSON回复（出错时）或空字符串
    ''' </summary>
    Public Shared Function Download(ByVal url As String, ByRef filename As String, ByRef filebytes As Byte(), ByVal timeout As Integer, Optional ByVal isvideo As Boolean = False, Optional ByVal data As String = Nothing) As String
        Dim req = Request(url, timeout)
        If data IsNot Nothing Then
            req.Method = "POST"
            ' Disposing the writer flushes it and closes the request stream before GetResponse is
            ' called.
            Using rs = req.GetRequestStream(), sw As New StreamWriter(rs)
                sw.Write(data)
            End Using
        End If
        Using resp = req.GetResponse(), ms As New MemoryStream
            resp.GetResponseStream().CopyTo(ms)
            Dim bytes = ms.ToArray()
            ' A JSON or plain-text reply is taken as an error and returned as text, leaving
            ' filename and filebytes unchanged; the comparison is case-sensitive.
            If resp.ContentType.StartsWith("application/json") OrElse resp.ContentType.StartsWith("text/plain") Then
                Return Encoding.UTF8.GetString(bytes)
            End If
            Dim disposition = resp.Headers("Content-Disposition")
            If disposition IsNot Nothing AndAlso disposition.Contains("filename=") Then
                ' For attachment; filename="a.jpg" the text after filename= becomes "a.jpg", and
                ' Trim strips the quotes at both ends to give a.jpg.
                filename = disposition.Substring(disposition.IndexOf("filename=") + 9).Trim(""""c)
            End If
            filebytes = bytes
            ' An empty string tells the caller that the bytes were filled.
            Return String.Empty
        End Using
    End Function

    Public Shared Function DownloadFile(ByVal url As String) As Byte()
        Using wc As New WebClient
            ' No timeout is passed here, so WebClient's own default applies instead of WebTimeOut.
            Return wc.DownloadData(Address(url))
        End Using
    End Function
End Class
