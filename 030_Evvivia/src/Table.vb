Partial Public Class Table

  ''' <summary>
  ''' 查找导入映射
  ''' </summary>
  Default Public ReadOnly Property ImportMapping(ByVal mappingname As String) As ImportMappingInfo
    Get
      ' Default property, so table(name) reads here.
      Return Me._ImportMappings(mappingname)
    End Get
  End Property


End Class
