' Stand-in for the host's Functions: the named functions the project file registers.
Partial Public Class FunctionSet
    ''' <summary>Calls the function registered under name (&lt;Function Name Handler&gt;) and returns its result.</summary>
    Public Function Execute(name As String, ParamArray args() As Object) As Object
        Dim x As XElement = HostProject.Xml.Elements("Function").First(Function(f) String.Equals(f.@Name, name, StringComparison.OrdinalIgnoreCase))
        Return HostProject.Invoke(HostProject.Bind(x.@Handler), New Object() {args})
    End Function
End Class
