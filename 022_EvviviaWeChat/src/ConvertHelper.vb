Imports System.IO
Imports System.Text
Imports System.Collections.Specialized
Imports Newtonsoft.Json
Imports System.Data

Public Class ConvertHelper
    ''' <summary>
    ''' Unix epoch with Unspecified kind, shared by both timestamp conversions below.
    ''' </summary>
    Private Shared BaseDatetime As DateTime = New DateTime(1970, 1, 1)

    ''' <summary>
    ''' 将微信的消息的创建时间转换成DateTime
    ''' </summary>
    Public Shared Function MsgCtToDatetime(ByVal createtime As Long) As DateTime
        ' Seconds since the epoch plus 8 hours for UTC+8; for example 3600 gives the epoch plus 9
        ' hours.
        Return BaseDatetime.AddSeconds(CDbl(createtime)).AddHours(8)
    End Function

    ''' <summary>
    ''' 将DateTime转换为微信消息的创建时间
    ''' </summary>
    Public Shared Function DatetimeToMsgCt(ByVal createtime As DateTime) As Long
        ' Inverse of MsgCtToDatetime: epoch plus 9 hours gives 3600; any fractional TotalSeconds
        ' is rounded when narrowed to Long.
        Return (createtime.AddHours(-8) - BaseDatetime).TotalSeconds
    End Function

    ''' <summary>
    ''' NameValueCollection转为Dictionary
    ''' </summary>
    ''' <param name="nvc">NameValueCollection</param>
    ''' <returns>Dictionary</returns>
    Public Shared Function NameValueCollectionToDictionary(ByVal nvc As NameValueCollection)
        ' The function has no As clause, so callers receive Object. Keys and values are read by
        ' index; a key holding several values yields them joined by commas, and a Nothing key
        ' makes Dictionary.Add throw.
        Dim dictionary As New Dictionary(Of String, String)()
        For i As Integer = 0 To nvc.Keys.Count - 1
            dictionary.Add(nvc.Keys(i), nvc(i))
        Next
        Return dictionary
    End Function
    ''' <summary>
    ''' 转换为Json，可忽略Null的属性
    ''' </summary>
    Public Shared Function ToJson(o_fromObject As Object, Optional ByVal b_isIgnoreNullValue As Boolean = False) As String
        ' When set, properties that are Nothing are left out of the JSON; otherwise Json.NET
        ' defaults are used.
        If b_isIgnoreNullValue Then
            Dim o_setting As New JsonSerializerSettings

            With o_setting
                .NullValueHandling = NullValueHandling.Ignore

            End With

            Return JsonConvert.SerializeObject(o_fromObject, o_setting)
        Else
            Return JsonConvert.SerializeObject(o_fromObject)
        End If
    End Function

    Public Shared Function FromJson(Of T)(ByVal jsonString As String) As T
        Return JsonConvert.DeserializeObject(Of T)(jsonString)
    End Function
    ''' <summary>
    ''' 根据匿名类型反序列化瘾类型
    ''' samplDesction=Convert.AnonymousTypeFromJson.Of(new{Id="",Age=0,Sex=0})
    ''' </summary>
    Public Shared Function AnonymousTypeFromJson(Of T)(ByVal jsonString As String, o_anonymousobj As T) As T
        ' The anonymous object only supplies the shape to deserialize into; its values are not
        ' used.
        Return JsonConvert.DeserializeAnonymousType(Of T)(jsonString, o_anonymousobj)
    End Function
    Public Shared Function EncodingToBytes(s As String, Optional encode As Encoding = Nothing) As Byte()
        ' Defaults to UTF-16 little-endian (Encoding.Unicode); EncodingToString uses the same
        ' default, so a round trip needs matching encodings.
        Return CType(IIf(encode Is Nothing, Encoding.Unicode, encode), Encoding).GetBytes(s)
    End Function


    Public Shared Function EncodingToString(bytes As Byte(), Optional encode As Encoding = Nothing) As String
        Return CType(IIf(encode Is Nothing, Encoding.Unicode, encode), Encoding).GetString(bytes)
    End Function
    ''' <summary>
    ''' 从一个datarow转到实体类
    ''' </summary>
    ''' <param name="row">DataRow</param>
    ''' <param name="entity">实体类</param>
    ''' <remarks></remarks>
    Public Shared Sub FromDataRow(row As System.Data.DataRow, ByRef entity As EntityBase)

        ' Public properties are matched to columns by exact name; columns without a matching
        ' property are ignored.
        Dim pis As Reflection.PropertyInfo() = entity.[GetType]().GetProperties()
        For Each pi As Reflection.PropertyInfo In pis
            If (row.Table IsNot Nothing AndAlso row.Table.Columns.Contains(pi.Name)) Then
                Dim val As Object = row(pi.Name)
                ' A DBNull cell leaves the property at its current value; a value of an
                ' incompatible type makes SetValue throw.
                If val IsNot System.DBNull.Value Then
                    pi.SetValue(entity, val, Nothing)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' 从实体类到一个datarow
    ''' </summary>
    ''' <param name="entity">实体类</param>
    ''' <param name="row">DataRow</param>
    ''' <remarks></remarks>
    Public Shared Sub ToDataRow(entity As EntityBase, ByRef row As System.Data.DataRow)


        Dim pis As Reflection.PropertyInfo() = entity.[GetType]().GetProperties()


        For Each pi As Reflection.PropertyInfo In pis
            If (row.Table IsNot Nothing AndAlso row.Table.Columns.Contains(pi.Name)) Then
                Dim val As Object = pi.GetValue(entity, Nothing)
                ' Nothing is stored as DBNull so the row accepts it.
                If val Is Nothing Then
                    row(pi.Name) = DBNull.Value
                Else
                    row(pi.Name) = val
                End If
            End If

        Next
    End Sub

    Public Shared Function BytesToStream(bytes As Byte()) As Stream
        ' An empty array yields Nothing rather than an empty stream.
        If bytes.Length > 0 Then

            Return New MemoryStream(bytes)
        Else
            Return Nothing
        End If
    End Function
End Class
