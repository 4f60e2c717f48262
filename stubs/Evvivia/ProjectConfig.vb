' Stand-in for the host's project configuration (the global ProjectConfig) and the logged-in user:
' the configuration is a file of key/value pairs beside the project (<Name>.cfg, made on first save).
Imports System.IO

Partial Public Class ProjectConfigSet
    Private ReadOnly Property File As String
        Get
            Return ProjectPath & HostProject.Xml.@Name & ".cfg"
        End Get
    End Property

    Private Function Load() As XElement
        Return If(IO.File.Exists(File), XElement.Load(File), New XElement("Config"))
    End Function

    ''' <summary>The value saved under key, or defaultValue when there is none.</summary>
    Public Function GetConfigValue(key As String, Optional defaultValue As Object = "") As Object
        Dim v As XElement = Load().Elements("Value").FirstOrDefault(Function(x) x.@Key = key)
        Return If(v Is Nothing, defaultValue, CObj(v.Value))
    End Function

    Public Sub SaveConfigValue(key As String, value As Object)
        Dim x As XElement = Load()
        x.Elements("Value").Where(Function(v) v.@Key = key).Remove()
        x.Add(New XElement("Value", New XAttribute("Key", key), CStr(value)))
        x.Save(File)
    End Sub
End Class

''' <summary>The user the project runs as: the stand-in has no login, so it is the developer who starts it.</summary>
Partial Public Class UserInfo
    Public Property Type As UserTypeEnum = UserTypeEnum.Developer
End Class
