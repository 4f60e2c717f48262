Imports System.Text.RegularExpressions

''' <summary>
'''  验证数据有效性
''' </summary>
Friend Module Verification

  ''' <summary>
  ''' 验证代码段名称
  ''' </summary>
  ''' <param name="name">验证的代码段名称</param>
  ''' <param name="codes">代码段列表</param>
  Public Function CheckCodeName(ByVal name As String, ByVal existName As String, ByVal codes As DataEventDefinitionList) As Boolean
    '验证名称是否合法
    If Not CheckCodeName(name) Then Return False

    ' A name equal to existName passes before the list is scanned, so keeping an entry's current
    ' name is not reported as a clash with itself.
    If name = existName Then Return True
    ' Any other name fails if some entry in codes already uses it. An empty list lets every
    ' well-formed name through, and a Nothing list throws at For Each.
    For Each d As DataEventDefinition In codes
      If d.Name = name Then
        Return False
      End If
    Next
    Return True
  End Function

  ''' <summary>
  ''' 验证代码段名称是否合法；以字母或下划线开头,只能包含字母，数字，下划线
  ''' </summary>
  ''' <param name="name">验证的代码段名称</param>
  Public Function CheckCodeName(ByVal name As String) As Boolean
    ' An empty string fails because the class must match at least one character. Nothing makes
    ' Regex.IsMatch throw ArgumentNullException. The first character is a letter or underscore,
    ' the rest letters, digits or underscores.
    If Not System.Text.RegularExpressions.Regex.IsMatch(name, "^[\p{L}_]\w*$") Then
      Return False
    End If
    Return True
  End Function

  ''' <summary>
  ''' 检查名称是否合法
  ''' </summary>
  Private Function CheckDataNameValid(ByVal name As String) As Boolean
    ' ignoreSpace is False here, so a name that starts with a space fails.
    Return CheckDataNameValid(name, False)
  End Function

  ''' <summary>
  ''' 检查自定义名称是否合法
  ''' </summary>
  Private Function CheckDataNameValid(ByVal name As String, ByVal existName As String) As Boolean
    ' ignoreSpace is False here, so spaces are kept for both the character check and the
    ' comparison.
    Return CheckDataNameValid(name, existName, False)
  End Function


  ''' <summary>
  ''' 检查不能包含/*\[]{}:;"'-=+? 字符,不能以空格开头
  ''' </summary>
  ''' <param name="ignoreSpace">忽略头尾空格</param>
  Private Function CheckDataNameValid(ByVal name As String, ByVal ignoreSpace As Boolean) As Boolean
    ' Trimming first means the ^\s+ branch can never fire when ignoreSpace is True. An empty name
    ' matches neither branch and passes, and so does an all-space name once it is trimmed.
    If ignoreSpace Then name = name.Trim()
    '名称中不能有特殊字符
    If Regex.IsMatch(name, "[/*\\\[\]{}:;""'\-+=?]|^\s+") Then Return False
    Return True
  End Function


  ''' <summary>
  ''' 检查自定义名称是否合法
  ''' </summary>
  ''' <param name="ignoreSpace">忽略头尾空格</param>
  Private Function CheckDataNameValid(ByVal name As String, ByVal existName As String, ByVal ignoreSpace As Boolean) As Boolean
    ' Only name is trimmed; existName is compared as given. With ignoreSpace set, a padded
    ' existName never equals the trimmed name.
    If ignoreSpace Then name = name.Trim()
    '名称中不能有特殊字符
    If Regex.IsMatch(name, "[/*\\\[\]{}:;""'\-+=?]|^\s+") Then Return False
    ' Once the character check passes, the name is valid, whether kept (case ignored) or new.
    If name = existName Then Return True
    If StringComparer.OrdinalIgnoreCase.Compare(name, existName) = 0 Then Return True
    Return True
  End Function

  ''' <summary>
  ''' 检查键名的合法性
  ''' </summary>
  Public Function IsKeyNameValid(ByVal keyName As String) As Boolean
    Return CheckDataNameValid(keyName)
  End Function

  ''' <summary>
  ''' 检查插件图标名合法
  ''' </summary>
  Public Function IsImageNameValid(ByVal imageName As String) As Boolean
    Return CheckDataNameValid(imageName)
  End Function

  ''' <summary>
  ''' 检查控件自定义名称的合法性
  ''' </summary>
  Public Function IsControlAliasValid(ByVal name As String) As Boolean
    ' Aliases are trimmed before the check, so surrounding spaces never fail it.
    Return CheckDataNameValid(name, True)
  End Function

  ''' <summary>
  ''' 检查控件自定义名称的合法性
  ''' </summary>
  Public Function IsControlAliasValid(ByVal name As String, ByVal existName As String) As Boolean
    ' Aliases are trimmed before the check, so surrounding spaces never fail it.
    Return CheckDataNameValid(name, existName, True)
  End Function

  ''' <summary>
  ''' 检查树节点名称是否合法
  ''' </summary>
  Public Function IsTreeNodeNameValid(ByVal name As String) As Boolean
    Return CheckDataNameValid(name, True)
  End Function

  ''' <summary>
  ''' 检查树节点名称是否合法
  ''' </summary>
  Public Function IsTreeNodeNameValid(ByVal name As String, ByVal existName As String) As Boolean
    Return CheckDataNameValid(name, True)
  End Function

  ''' <summary>
  ''' 检查均衡布局单元格名称是否合法
  ''' </summary>
  Public Function IsBalanceCellNameValid(ByVal name As String) As Boolean
    Return CheckDataNameValid(name, True)
  End Function

  ''' <summary>
  ''' 检查均衡布局单元格名称是否合法
  ''' </summary>
  Public Function IsBalanceCellNameValid(ByVal name As String, ByVal existName As String) As Boolean
    ' Same rule as the alias overload: the name is trimmed before the check.
    Return CheckDataNameValid(name, existName, True)
  End Function

End Module
