' Declares the custom attributes that tag properties and classes with editor metadata: whether a
' property is an event, a relation or designer-only, plus a code category, a caption and prompt, a
' file-dialog filter, a help ID and a sort position. The flag attributes share one pattern: a bare
' attribute means True, and the Boolean constructor lets a property state False explicitly.
' PropertyOrderPair pairs a property name with the Double from PropertyOrderAttribute so a list of
' pairs can be sorted by that number through IComparable. Option Compare Text only affects string
' comparisons made with VB operators in this file.
Option Compare Text

Imports System.ComponentModel

''' <summary>
''' 标记该属性是一个事件
''' </summary>
<AttributeUsage(AttributeTargets.Property)> _
Public Class IsEventPropertyAttribute
  Inherits Attribute

  ''' <summary>
  ''' With no argument the flag is True, so writing the attribute bare on a property is enough to
  ''' mark it.
  ''' </summary>
  Public Sub New()
    _IsEvent = True
  End Sub

  ''' <summary>
  ''' Lets a derived or overriding property carry the attribute with False, stating the opposite
  ''' explicitly.
  ''' </summary>
  Public Sub New(ByVal IsEvent As Boolean)
    _IsEvent = IsEvent

  End Sub

  Private _IsEvent As Boolean
  ''' <summary>
  ''' 获取一个值，表示该属性是事件
  ''' </summary>
  Public ReadOnly Property IsEvent() As Boolean
    Get
      Return _IsEvent
    End Get
  End Property

End Class


''' <summary>
''' 标记该属性是一个关联属性
''' </summary>
<AttributeUsage(AttributeTargets.Property)> _
Friend Class IsRelationPropertyAttribute
  Inherits Attribute

  ''' <summary>
  ''' Same bare-means-True pattern as the event flag; the class is Friend, so only this assembly can
  ''' apply or read it.
  ''' </summary>
  Public Sub New()
    _IsRelationProperty = True
  End Sub

  Public Sub New(ByVal IsRelationProperty As Boolean)
    _IsRelationProperty = IsRelationProperty

  End Sub

  Private _IsRelationProperty As Boolean

  ''' <summary>
  ''' 获取一个值，表示该属性是关联属性
  ''' </summary>
  Public ReadOnly Property IsRelationProperty() As Boolean
    Get
      Return _IsRelationProperty
    End Get
  End Property

End Class


''' <summary>
''' 标记该属性只用于设计界面
''' </summary>
<AttributeUsage(AttributeTargets.Property)> _
Public Class OnlyForDesignerAttribute
  Inherits Attribute

  Public Sub New()
    _OnlyForDesigner = True
  End Sub

  Public Sub New(ByVal OnlyForDesigner As Boolean)
    _OnlyForDesigner = OnlyForDesigner

  End Sub

  Private _OnlyForDesigner As Boolean

  ''' <summary>
  ''' 获取一个值，表示该属性只用于设计界面
  ''' </summary>
  Public ReadOnly Property OnlyForDesigner() As Boolean
    Get
      Return _OnlyForDesigner
    End Get
  End Property

End Class

''' <summary>
''' 标记该属性代码分类
''' </summary>
<AttributeUsage(AttributeTargets.Class)> _
Public Class CodeCategoryAttribute
  Inherits Attribute


  Public Sub New(ByVal Category As String)
    _Category = Category
  End Sub

  Private _Category As String

  ''' <summary>
  ''' 获取代码分类
  ''' </summary>
  Public ReadOnly Property Category() As String
    Get
      Return _Category
    End Get
  End Property

End Class

''' <summary>
''' 属性在编辑器中显示的标题和工具提示字符串
''' </summary>
<AttributeUsage(AttributeTargets.Property)> _
Friend Class EditorUIStringAttribute
  Inherits Attribute


  ''' <summary>
  ''' Both strings are stored as given; nothing here rejects Nothing or empty text.
  ''' </summary>
  Public Sub New(ByVal Caption As String, ByVal Prompt As String)
    _Caption = Caption
    _Prompt = Prompt
  End Sub


  Private _Caption, _Prompt As String

  ''' <summary>
  ''' 获取属性在编辑器中显示的标题
  ''' </summary>
  Public ReadOnly Property Caption() As String
    Get
      Return _Caption
    End Get
  End Property

  ''' <summary>
  ''' 获取属性在编辑器中显示的工具提示字符串
  ''' </summary>
  Public ReadOnly Property Prompt() As String
    Get
      Return _Prompt
    End Get
  End Property


End Class

''' <summary>
''' 指定文件选择对话框的过滤条件
''' </summary>
<AttributeUsage(AttributeTargets.Property)> _
Public Class FileFilterAttribute
  Inherits Attribute

  Public Sub New(ByVal Filter As String)
    _Filter = Filter
  End Sub


  Private _Filter As String
  ''' <summary>
  ''' 过滤条件
  ''' </summary>
  Public ReadOnly Property Filter() As String
    Get
      Return _Filter
    End Get
  End Property
End Class

''' <summary>
''' Id号
''' </summary>
<AttributeUsage(AttributeTargets.All)> _
Public Class HelpIDAttribute
  Inherits Attribute

  Public WriteOnly Property ID() As String
    Set(ByVal value As String)
      _Id = value
    End Set
  End Property

  Private _Id As String


End Class


''' <summary>
''' 排序属性
''' </summary>
<AttributeUsage(AttributeTargets.Property), MergableProperty(True)> _
Public Class PropertyOrderAttribute
  Inherits Attribute

  ''' <summary>
  ''' A Double rather than an Integer so a new property can be slotted in without renumbering, e.g.
  ''' 5.1 sorts between 5 and 6.
  ''' </summary>
  Public Sub New(ByVal Order As Double)
    _Order = Order
  End Sub

  Private _Order As Double
  Public ReadOnly Property Order() As Double
    Get
      Return _Order
    End Get
  End Property
End Class

''' <summary>
''' 属性名称和排序值对
''' </summary>
Public Class PropertyOrderPair
  Implements System.IComparable

  Private _Order As Double
  Public Property Order() As Double
    Get
      Return _Order
    End Get
    Set(ByVal value As Double)
      _Order = value
    End Set
  End Property

  Private _Name As String
  Public Property Name() As String
    Get
      Return _Name
    End Get
    Set(ByVal value As String)
      _Name = value
    End Set
  End Property


  ''' <summary>
  ''' Private implementation reached only through IComparable, e.g. when a sort compares boxed
  ''' pairs. CType throws InvalidCastException for an object of another type, and a Nothing argument
  ''' casts to Nothing, so the overload's obj.Order then throws NullReferenceException.
  ''' </summary>
  Private Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
    Return CompareTo(CType(obj, PropertyOrderPair))
  End Function


  ''' <summary>
  ''' Ascending by Order only: 5.1 against 6 gives -1, 6 against 5.1 gives 1. Equal orders give 0
  ''' whatever the names, so Name never breaks a tie.
  ''' </summary>
  Private Function CompareTo(ByVal obj As PropertyOrderPair) As Integer
    If _Order = obj.Order Then
      Return 0
    ElseIf _Order > obj.Order Then
      Return 1
    Else
      Return -1
    End If
  End Function

End Class
