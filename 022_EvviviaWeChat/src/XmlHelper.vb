Imports System.IO
Imports System.Text
Imports System.Xml

Public NotInheritable Class XmlHelper

    Public Shared Function LoadXmlDocumentFromXml(ByVal xml As String) As XmlDocument
        Dim doc As New XmlDocument
        ' Malformed input throws XmlException instead of returning Nothing.
        doc.LoadXml(xml)
        Return doc
    End Function

    ''' <summary>
    ''' 读出流中的全部文本（默认UTF8）
    ''' </summary>
    Public Shared Function LoadStringFromStream(ByVal stream As Stream, ByVal encoding As Encoding) As String
        ' A Nothing stream gives Nothing instead of throwing.
        If stream Is Nothing Then Return Nothing
        ' Disposing the reader also closes the stream, so the stream cannot be read again
        ' afterwards.
        Using sr As New StreamReader(stream, If(encoding, Encoding.UTF8))
            Return sr.ReadToEnd()
        End Using
    End Function
End Class
