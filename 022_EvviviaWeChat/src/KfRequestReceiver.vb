' Plain entity carrying a receiver's Type and Id as strings; nothing is parsed here.
Imports System.Xml.Serialization

''' <summary>
''' 一个消息组可以有多个接收者
''' </summary>
''' <remarks></remarks>
Public Class KfRequestReceiver
    Inherits EntityBase

    Public Property Type As String
    Public Property Id As String

End Class
