Partial Public Class Table

  ''' <summary>
  ''' 查找导入映射
  ''' </summary>
  Default Public ReadOnly Property ImportMapping(ByVal mappingname As String) As ImportMappingInfo
    Get
      ' Default property, so table(name) reads here. CType throws InvalidCastException if the
      ' stored item is of another type.
      Return CType(Me._ImportMappings(mappingname), ImportMappingInfo)
    End Get
  End Property


End Class
