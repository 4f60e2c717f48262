' Exposes the settings of a BarcodeProfessional instance, held in the Bar field, as properties a
' property grid can edit. Every property except Symbology and CodeType reads and writes the
' same-named member of Bar directly, so this class keeps no copy of those values and adds no
' checks of its own. The barcode type instead lives in the auto-implemented CodeType string, and
' Symbology converts that string to and from the library enum. Attributes group the properties
' into one category per symbology, sort them inside a category by PropertyOrder, and give each a
' caption and the default the grid treats as unchanged and restores on Reset.
Option Compare Text

Imports Neodynamic.WinControls.BarcodeProfessional
Imports System.ComponentModel

Public Class BarcodeProfessionalProperty
  ''' <summary>
  ''' Declared without New, so it stays Nothing until assigned; any forwarding getter or setter that
  ''' runs before then throws NullReferenceException.
  ''' </summary>
  Dim Bar As BarcodeProfessional

  ''' <summary>
  ''' 获取或设置条码类型
  ''' </summary>
  <Browsable(False)> _
  Public Property Symbology() As Symbology
    Get
      ' Derived on every read, not stored. Enum.Parse without an ignoreCase argument matches names
      ' case-sensitively, so CodeType must spell a member exactly as the enum does; a numeric
      ' string is also accepted, an unknown name throws ArgumentException, and Nothing throws
      ' ArgumentNullException.
      Return CType([Enum].Parse(GetType(Symbology), Me.CodeType), Symbology)
    End Get
    Set(ByVal value As Symbology)
      ' Stores the member name, so setting Symbology and reading it back round-trips through
      ' CodeType. A value with no named member makes GetName return Nothing, which leaves CodeType
      ' Nothing and makes the next read of Symbology throw.
      Me.CodeType = [Enum].GetName(GetType(Symbology), value)
    End Set
  End Property

  ''' <summary>
  ''' The one property with its own backing state instead of Bar. The grid shows and edits this
  ''' string through the converter named on it, while Symbology stays hidden; it sorts first in the
  ''' main category, ahead of Code at 2.
  ''' </summary>
  <OnlyForDesigner(True), TypeConverter(GetType(Evvivia.BarCodeTypeSelector)), Category("条码设置"), PropertyOrder(1), MergableProperty(True), DisplayName("条码类型")> _
  Public Property CodeType() As String

  ''' <summary>
  ''' 条码内容
  ''' </summary>
  <PropertyOrder(2), MergableProperty(True), Category("条码设置"), DisplayName("条码内容"), Browsable(False)> _
  Public Overridable Property Code() As String
    Get
      ' Hidden by Browsable(False) even though it carries a caption and order. Overridable, so a
      ' derived class can take the content from elsewhere and need not keep it in Bar.
      Return Bar.Code
    End Get
    Set(ByVal value As String)
      Bar.Code = value
    End Set
  End Property

  ''' <summary>
  ''' 获取或设置窄条宽度（以毫米为单位）
  ''' </summary>
  <PropertyOrder(3), MergableProperty(True), DisplayName("窄条宽度"), DefaultValue(0.2642), Category("条码设置")> _
  Public Property BarWidth() As Double
    Get
      ' Read live from Bar each time, so a change made directly on Bar appears here without any
      ' refresh step.
      Return Bar.BarWidth
    End Get
    Set(ByVal value As Double)
      ' No range check: the value the grid passes goes straight to Bar, so any rejection or
      ' clamping is Bar's behaviour.
      Bar.BarWidth = value
    End Set
  End Property


  ''' <summary>
  ''' 获取或设置宽窄比例，最小为2.0。即宽条宽度为宽条宽度的2倍。对于 4-State 4State_RoyalMail和 4-State Australia Post ,该属性为跟踪条高度。
  ''' </summary>
  <PropertyOrder(4), MergableProperty(True), DisplayName("宽窄比例"), DefaultValue(2.0R), Category("条码设置")> _
  Public Property BarRatio() As Double
    Get
      ' The DefaultValue of 2.0 equals the minimum the summary gives; this wrapper does not
      ' enforce that lower bound.
      Return Bar.BarRatio
    End Get
    Set(ByVal value As Double)
      Bar.BarRatio = value
    End Set
  End Property


  ''' <summary>
  ''' 获取或设置条码的高度（以毫米为单位，默认为12.7毫米，相当于0.5英寸）
  ''' </summary>
  <PropertyOrder(5), MergableProperty(True), DisplayName("条码高度"), DefaultValue(5.08R), Category("条码设置")> _
  Public Property BarHeight() As Double
    Get
      ' Held in millimetres like BarWidth; 5.08 is the value the grid shows unbolded and restores
      ' on Reset.
      Return Bar.BarHeight
    End Get
    Set(ByVal value As Double)
      Bar.BarHeight = value
    End Set
  End Property

  ''' <summary>
  ''' 获取或设置条码的静区宽度（以模块大小的倍数表示，默认为0），有效值范围：0到15，不会缩小现有的旁白空间
  ''' </summary>
  <PropertyOrder(5.1), MergableProperty(True), DisplayName("静区宽度"), DefaultValue(0), Category("条码设置")> _
  Public Property QuietZoneWidth() As Double
    Get
      ' Order 5.1 places this between BarHeight at 5 and Rotate at 6 in the same category without
      ' renumbering either.
      Return Bar.QuietZoneWidth
    End Get
    Set(ByVal value As Double)
      Bar.QuietZoneWidth = value
    End Set
  End Property

  ''' <summary>
  ''' 获取或设置旋转角度
  ''' </summary>
  <PropertyOrder(6), MergableProperty(True), DisplayName("旋转角度"), DefaultValue(Rotate.None), Category("条码设置")> _
  Public Property Rotate() As Rotate
    Get
      ' The default is the None member, so an unrotated barcode counts as unchanged.
      Return Bar.Rotate
    End Get
    Set(ByVal value As Rotate)
      Bar.Rotate = value
    End Set
  End Property

  ''' <summary>
  ''' 获取或设置一个指示符，表示是否要向条码添加校验（默认为True）(Not support for Intelligent Mail Barcode)
  ''' </summary>
  <PropertyOrder(7), MergableProperty(True), DisplayName("增加校验"), DefaultValue(True), Category("条码设置")> _
  Public Property AddCheckSum() As Boolean
    Get
      ' Forwarded whatever CodeType holds; which symbologies honour the flag is left to Bar.
      Return Bar.AddCheckSum
    End Get
    Set(ByVal value As Boolean)
      Bar.AddCheckSum = value
    End Set
  End Property


  ''' <summary>
  ''' 获取或设置条码周围的保护框类型
  ''' </summary>
  <PropertyOrder(8), MergableProperty(True), DisplayName("保护框"), DefaultValue(CType(0, BearerBarStyle)), Category("条码设置")> _
  Public Property BearBarStyle() As BearerBarStyle
    Get
      ' The wrapper and Bar use the member name BearBarStyle while the type is BearerBarStyle; the
      ' default is the enum member whose value is 0.
      Return Bar.BearBarStyle
    End Get
    Set(ByVal value As BearerBarStyle)
      Bar.BearBarStyle = value
    End Set
  End Property

  ''' <summary>
  ''' 获取或设置保护框宽度
  ''' </summary>
  <PropertyOrder(9), MergableProperty(True), DisplayName("保护框宽度"), DefaultValue(1.27R), Category("条码设置")> _
  Public Property BearerBarWidth() As Double
    Get
      ' Pairs with BearBarStyle just above it, at orders 8 and 9; the default is 1.27 mm.
      Return Bar.BearerBarWidth
    End Get
    Set(ByVal value As Double)
      Bar.BearerBarWidth = value
    End Set
  End Property

  ''' <summary>
  ''' 获取或设置一个指示符，表示是否显示文本
  ''' </summary>
  <PropertyOrder(1), MergableProperty(True), DisplayName("显示文本"), DefaultValue(True), Category("条码设置 - 文本")> _
  Public Property DisplayCode() As Boolean
    Get
      ' Opens the text category, so its order restarts at 1 and is not ranked against CodeType's 1
      ' in the main category.
      Return Bar.DisplayCode
    End Get
    Set(ByVal value As Boolean)
      Bar.DisplayCode = value
    End Set
  End Property

  ''' <summary>
  ''' 获取或设置一个指示符，表示是否显示校验靠,或者，是否在人类可读文本的末尾添加校验码,仅限于Code39,Code93,Code11,JapanesePostal,RM4SCC,VIN
  ''' </summary>
  <PropertyOrder(2), MergableProperty(True), DisplayName("显示校验符"), DefaultValue(True), Category("条码设置 - 文本")> _
  Public Property DisplayChecksum() As Boolean
    Get
      ' Independent of AddCheckSum: that flag decides whether a check character is encoded, this
      ' one whether it is shown in the readable text.
      Return Bar.DisplayChecksum
    End Get
    Set(ByVal value As Boolean)
      Bar.DisplayChecksum = value
    End Set
  End Property

  ''' <summary>
  ''' 获取或设置一个指示符，表示是否显示条码的起止符号
  ''' </summary>
  <PropertyOrder(3), MergableProperty(True), DisplayName("显示起止符"), DefaultValue(True), Category("条码设置 - 文本")> _
  Public Property DisplayStartStopChar() As Boolean
    Get
      ' Defaults to True like the other display flags in this category, so all three read as
      ' unchanged when left on.
      Return Bar.DisplayStartStopChar
    End Get
    Set(ByVal value As Boolean)
      Bar.DisplayStartStopChar = value
    End Set
  End Property

  ''' <summary>
  ''' 获取或设置一个人类可读的文本
  ''' </summary>
  <PropertyOrder(4), MergableProperty(True), DisplayName("替换文本"), DefaultValue(""), Category("条码设置 - 文本")> _
  Public Overridable Property HumanReadableText() As String
    Get
      ' Overridable like Code and Text; the empty-string default is what the grid treats as
      ' unchanged.
      Return Bar.HumanReadableText
    End Get
    Set(ByVal value As String)
      Bar.HumanReadableText = value
    End Set
  End Property


  ''' <summary>
  ''' 获取或设置一个对齐表示条码文本位置的文本
  ''' </summary>
  <PropertyOrder(5), MergableProperty(True), DisplayName("文本位置"), DefaultValue(CType(4, Alignment)), Category("条码设置 - 文本")> _
  Public Property CodeAlignment() As Alignment
    Get
      ' Defaults to the Alignment member with value 4, while TextAlignment defaults to the member
      ' with value 0, so the code text and the extra Text start with different placements.
      Return Bar.CodeAlignment
    End Get
    Set(ByVal value As Alignment)
      Bar.CodeAlignment = value
    End Set
  End Property

  ''' <summary>
  '''  获取或设置条码的附加文本
  ''' </summary>
  <PropertyOrder(6), MergableProperty(True), DisplayName("说明文本"), DefaultValue(""), Category("条码设置 - 文本")> _
  Public Overridable Property Text() As String
    Get
      ' The extra caption has its own placement, font and colour (TextAlignment, TextFont,
      ' TextForeColor), separate from CodeAlignment, Font and ForeColor used for the code text.
      Return Bar.Text
    End Get
    Set(ByVal value As String)
      Bar.Text = value
    End Set
  End Property

  ''' <summary>
  ''' 获取或设置一个文本对齐方式，该对齐方式指示条码的附加文本应放置的位置
  ''' </summary>
  <PropertyOrder(7), MergableProperty(True), DisplayName("说明位置"), DefaultValue(CType(0, Alignment)), Category("条码设置 - 文本")> _
  Public Property TextAlignment() As Alignment
    Get
      Return Bar.TextAlignment
    End Get
    Set(ByVal value As Alignment)
      Bar.TextAlignment = value
    End Set
  End Property

  ''' <summary>
  ''' 获取或设置文本和条码的上边缘之间的边距（以毫米为单位）
  ''' </summary>
  <PropertyOrder(8), MergableProperty(True), DisplayName("上文本间距"), DefaultValue(0), Category("条码设置 - 文本")> _
  Public Property TopMargin() As Double
    Get
      ' Pairs with BottomMargin at orders 8 and 9; both default to 0 and are set independently.
      Return Bar.TopMargin
    End Get
    Set(ByVal value As Double)
      Bar.TopMargin = value
    End Set
  End Property


  ''' <summary>
  ''' 获取或设置文本和条码的下边缘之间的边距（以毫米为单位）
  ''' </summary>
  <PropertyOrder(9), MergableProperty(True), DisplayName("下文本间距"), DefaultValue(0), Category("条码设置 - 文本")> _
  Public Property BottomMargin() As Double
    Get
      Return Bar.BottomMargin
    End Get
    Set(ByVal value As Double)
      Bar.BottomMargin = value
    End Set
  End Property

  ''' <summary>
  ''' 获取或设置文本的字型
  ''' </summary>
  <PropertyOrder(10), MergableProperty(True), DisplayName("文本字体"), DefaultValue("宋体,9"), Category("条码设置 - 文本")> _
  Public Property Font() As Font
    Get
      ' Governs the code text only; TextFont at order 12 forwards to a different Bar member, so
      ' setting one leaves the other untouched.
      Return Bar.Font
    End Get
    Set(ByVal value As Font)
      Bar.Font = value
    End Set
  End Property
  ''' <summary>
  ''' 获取或设置文本颜色
  ''' </summary>
  <PropertyOrder(11), MergableProperty(True), DisplayName("文本颜色"), DefaultValue(&HFF000000), Category("条码设置 - 文本")> _
  Public Property ForeColor() As System.Drawing.Color
    Get
      ' Colour for the code text; TextForeColor at order 13 colours the extra Text separately.
      Return Bar.ForeColor
    End Get
    Set(ByVal value As System.Drawing.Color)
      Bar.ForeColor = value
    End Set
  End Property

  ''' <summary>
  ''' 获取或设置一个字体，用于定义条码的附加文本
  ''' </summary>
  <PropertyOrder(12), MergableProperty(True), DisplayName("说明字体"), DefaultValue("宋体,9"), Category("条码设置 - 文本")> _
  Public Property TextFont() As Font
    Get
      ' Each font forwards to its own Bar member, so the two must be set separately even when they
      ' should match.
      Return Bar.TextFont
    End Get
    Set(ByVal value As Font)
      Bar.TextFont = value
    End Set
  End Property
  ''' <summary>
  ''' 获取或设置一个颜色，用于定义条码的附加文本
  ''' </summary>
  <PropertyOrder(13), MergableProperty(True), DisplayName("说明颜色"), DefaultValue(&HFF000000), Category("条码设置 - 文本")> _
  Public Property TextForeColor() As System.Drawing.Color
    Get
      Return Bar.TextForeColor
    End Get
    Set(ByVal value As System.Drawing.Color)
      Bar.TextForeColor = value
    End Set
  End Property


  ''' <summary>
  ''' 获取或设置 Aztec Code 的编码格式
  ''' </summary>
  <PropertyOrder(1), MergableProperty(True), DisplayName("编码格式"), DefaultValue(CType(0, AztecCodeFormat)), Category("条码设置 - AztecCode")> _
  Public Property AztecCodeFormat() As AztecCodeFormat
    Get
      ' Opens the Aztec category; the default is the enum member whose value is 0.
      Return Bar.AztecCodeFormat
    End Get
    Set(ByVal value As AztecCodeFormat)
      Bar.AztecCodeFormat = value
    End Set
  End Property

  ''' <summary>
  ''' 获取或设置单个模块大小（以毫米为单位）(此属性仅适用于 Aztec Code)
  ''' </summary>
  <PropertyOrder(2), MergableProperty(True), DisplayName("模组尺寸"), DefaultValue(1.0592R), Category("条码设置 - AztecCode")> _
  Public Property AztecCodeModuleSize() As Double
    Get
      ' Same 1.0592 mm default as DataMatrixModuleSize and QRCodeModuleSize, but each forwards to
      ' its own Bar member, so changing one does not change the others.
      Return Bar.AztecCodeModuleSize
    End Get
    Set(ByVal value As Double)
      Bar.AztecCodeModuleSize = value
    End Set
  End Property


  ''' <summary>
  ''' 获取或设置额外其保留的错误更正代码字的百分比
  ''' </summary>
  <PropertyOrder(3), MergableProperty(True), DisplayName("容错比例"), DefaultValue(23), Category("条码设置 - AztecCode")> _
  Public Property AztecCodeErrorCorrection() As Integer
    Get
      ' An Integer percentage with a default of 23; any range limit is applied by Bar, not here.
      Return Bar.AztecCodeErrorCorrection
    End Get
    Set(ByVal value As Integer)
      Bar.AztecCodeErrorCorrection = value
    End Set
  End Property

  ''' <summary>
  ''' Carries no DisplayName, so the grid shows the raw property name; the default is -1.
  ''' </summary>
  <PropertyOrder(4), MergableProperty(True), DefaultValue(-1), Category("条码设置 - AztecCode")> _
  Public Property AztecCodeRune() As Integer
    Get
      Return Bar.AztecCodeRune
    End Get
    Set(ByVal value As Integer)
      Bar.AztecCodeRune = value
    End Set
  End Property


  ''' <summary>
  ''' 获取或设置指示Codabar 起始字符
  ''' </summary>
  <PropertyOrder(1), MergableProperty(True), DisplayName("起始字符"), DefaultValue(CType(0, CodabarStartStopChar)), Category("条码设置 - Codabar")> _
  Public Property CodabarStartChar() As CodabarStartStopChar
    Get
      ' Start and stop characters are set independently; both default to the enum member whose
      ' value is 0.
      Return Bar.CodabarStartChar
    End Get
    Set(ByVal value As CodabarStartStopChar)
      Bar.CodabarStartChar = value
    End Set
  End Property
  ''' <summary>
  ''' 获取或设置指示Codabar 结束符
  ''' </summary>
  <PropertyOrder(2), MergableProperty(True), DisplayName("结束字符"), DefaultValue(CType(0, CodabarStartStopChar)), Category("条码设置 - Codabar")> _
  Public Property CodabarStopChar() As CodabarStartStopChar
    Get
      Return Bar.CodabarStopChar
    End Get
    Set(ByVal value As CodabarStartStopChar)
      Bar.CodabarStopChar = value
    End Set
  End Property

  ''' <summary>
  ''' 获取或设置code128的字符集
  ''' </summary>
  <PropertyOrder(1), MergableProperty(True), DisplayName("字符集"), DefaultValue(Code128.Auto), Category("条码设置 - Code128")> _
  Public Property Code128CharSet() As Code128
    Get
      ' The default Auto leaves the choice of character set to Bar.
      Return Bar.Code128CharSet
    End Get
    Set(ByVal value As Code128)
      Bar.Code128CharSet = value
    End Set
  End Property

  ''' <summary>
  ''' 获取或设置16k编码模式
  ''' </summary>
  <PropertyOrder(2), MergableProperty(True), DisplayName("编码模式"), DefaultValue(Code16k.Auto), Category("条码设置 - Code16K")> _
  Public Property Code16kMode() As Code16k
    Get
      ' The only property in its category, so its order of 2 has nothing to sort against.
      Return Bar.Code16kMode
    End Get
    Set(ByVal value As Code16k)
      Bar.Code16kMode = value
    End Set
  End Property


  ''' <summary>
  ''' 获取或设置源编码模式
  ''' </summary>
  <PropertyOrder(1), MergableProperty(True), DisplayName("编码方式"), DefaultValue(DataMatrixEncoding.Auto), Category("条码设置 - DataMatrix")> _
  Public Property DataMatrixEncoding() As DataMatrixEncoding
    Get
      ' Opens the Data Matrix category; Auto leaves the choice of encoding to Bar.
      Return Bar.DataMatrixEncoding
    End Get
    Set(ByVal value As DataMatrixEncoding)
      Bar.DataMatrixEncoding = value
    End Set
  End Property

  ''' <summary>
  ''' 获取或设置编码格式
  ''' </summary>
  <PropertyOrder(2), MergableProperty(True), DisplayName("编码格式"), DefaultValue(DataMatrixFormat.Auto), Category("条码设置 - DataMatrix")> _
  Public Property DataMatrixFormat() As DataMatrixFormat
    Get
      Return Bar.DataMatrixFormat
    End Get
    Set(ByVal value As DataMatrixFormat)
      Bar.DataMatrixFormat = value
    End Set
  End Property

  ''' <summary>
  ''' 获取或设置单个模块大小（以毫米为单位）(此属性仅适用于 Data Matrix ,QR.Code)
  ''' </summary>
  <PropertyOrder(3), MergableProperty(True), DisplayName("模组尺寸"), DefaultValue(1.0592R), Category("条码设置 - DataMatrix")> _
  Public Property DataMatrixModuleSize() As Double
    Get
      ' Despite the summary naming QR Code too, this forwards only to Bar's Data Matrix member; QR
      ' Code has its own module size below.
      Return Bar.DataMatrixModuleSize
    End Get
    Set(ByVal value As Double)
      Bar.DataMatrixModuleSize = value
    End Set
  End Property

  ''' <summary>
  ''' 获取或设置是否处理Tilde与 ASCII 值的转义序列
  ''' </summary>
  <PropertyOrder(4), MergableProperty(True), DisplayName("处理波形符"), DefaultValue(False), Category("条码设置 - DataMatrix")> _
  Public Property DataMatrixProcessTilde() As Boolean
    Get
      ' Separate from MaxiCodeProcessTilde; each flag lives on its own Bar member and defaults to
      ' False.
      Return Bar.DataMatrixProcessTilde
    End Get
    Set(ByVal value As Boolean)
      Bar.DataMatrixProcessTilde = value
    End Set
  End Property

  ''' <summary>
  ''' 额外的附加条码的符号（符号的添加或隐藏）
  ''' </summary>
  <PropertyOrder(1), MergableProperty(True), DisplayName("附加码数"), DefaultValue(Supplement.None), Category("条码设置 - Ean And Upc")> _
  Public Property EanUpcSupplement() As Supplement
    Get
      ' Chooses whether a supplement is drawn; its digits, gap and top margin are the next three
      ' properties in this category.
      Return Bar.EanUpcSupplement
    End Get
    Set(ByVal value As Supplement)
      Bar.EanUpcSupplement = value
    End Set
  End Property

  ''' <summary>
  ''' 获取或设置附加符号的值
  ''' </summary>
  <PropertyOrder(2), MergableProperty(True), DisplayName("附加码值"), DefaultValue("0"), Category("条码设置 - Ean And Upc")> _
  Public Property EanUpcSupplementCode() As String
    Get
      ' Kept as a String with default "0", so leading zeros survive; its length is not checked
      ' against EanUpcSupplement here.
      Return Bar.EanUpcSupplementCode
    End Get
    Set(ByVal value As String)
      Bar.EanUpcSupplementCode = value
    End Set
  End Property


  ''' <summary>
  ''' 附加符号与主条码之间的分离（以毫米为单位）
  ''' </summary>
  <PropertyOrder(3), MergableProperty(True), DisplayName("附加码左距"), DefaultValue(3.81R), Category("条码设置 - Ean And Upc")> _
  Public Property EanUpcSupplementSeparation() As Double
    Get
      ' Both supplement distances default to 3.81 mm and are set independently.
      Return Bar.EanUpcSupplementSeparation
    End Get
    Set(ByVal value As Double)
      Bar.EanUpcSupplementSeparation = value
    End Set
  End Property

  ''' <summary>
  ''' 获取或设置附加符号与主条码顶部之间的边距（以毫米为单位）
  ''' </summary>
  <PropertyOrder(4), MergableProperty(True), DisplayName("附加码上距"), DefaultValue(3.81R), Category("条码设置 - Ean And Upc")> _
  Public Property EanUpcSupplementTopMargin() As Double
    Get
      Return Bar.EanUpcSupplementTopMargin
    End Get
    Set(ByVal value As Double)
      Bar.EanUpcSupplementTopMargin = value
    End Set
  End Property


  ''' <summary>
  ''' 是显示防护条
  ''' </summary>
  <PropertyOrder(5), MergableProperty(True), DisplayName("显示防护条"), DefaultValue(True), Category("条码设置 - Ean And Upc")> _
  Public Property GuardBar() As Boolean
    Get
      ' Pairs with GuardBarHeight at order 6; the height is forwarded whether or not guard bars
      ' are on.
      Return Bar.GuardBar
    End Get
    Set(ByVal value As Boolean)
      Bar.GuardBar = value
    End Set
  End Property

  ''' <summary>
  ''' 指示防护条的高度（以毫米为单位），默认为6.35毫米
  ''' </summary>
  <PropertyOrder(6), MergableProperty(True), DisplayName("防护条高度"), DefaultValue(6.35R), Category("条码设置 - Ean And Upc")> _
  Public Property GuardBarHeight() As Double
    Get
      Return Bar.GuardBarHeight
    End Get
    Set(ByVal value As Double)
      Bar.GuardBarHeight = value
    End Set
  End Property

  ''' <summary>
  ''' 允许以 E0 或 E1 系统对 UPC-E 条码 (ZBC.UPC-E)进行编码
  ''' </summary>
  <PropertyOrder(7), MergableProperty(True), DisplayName("编码方式"), DefaultValue(CType(0, UpcE)), Category("条码设置 - Ean And Upc")> _
  Public Property UpcESystem() As UpcE
    Get
      ' The default is the UpcE member whose value is 0.
      Return Bar.UpcESystem
    End Get
    Set(ByVal value As UpcE)
      Bar.UpcESystem = value
    End Set
  End Property

  ''' <summary>
  ''' 指示每行段数。该属性仅适用于 GS1 Databar Expanded Stacked 符号体系
  ''' </summary>
  <PropertyOrder(1), MergableProperty(True), DisplayName("每行段数"), DefaultValue(4), Category("条码设置 - ExpandedStacked")> _
  Public Property SegmentsPerRow() As Integer
    Get
      ' An Integer with a default of 4; no range is checked here.
      Return Bar.SegmentsPerRow
    End Get
    Set(ByVal value As Integer)
      Bar.SegmentsPerRow = value
    End Set
  End Property


  ''' <summary>
  ''' 指示是否格式化条码的人类可读文本（根据 HIBC 格式），默认值：True
  ''' </summary>
  <PropertyOrder(1), MergableProperty(True), DisplayName("格式化替换文本"), DefaultValue(True), Category("条码设置 - HIBC")> _
  Public Property HibcFormatHumanReadableText() As Boolean
    Get
      ' Defaults to True, so HIBC formatting of the readable text counts as unchanged when left
      ' on.
      Return Bar.HibcFormatHumanReadableText
    End Get
    Set(ByVal value As Boolean)
      Bar.HibcFormatHumanReadableText = value
    End Set
  End Property

  ''' <summary>
  ''' 获取或设置ISBT 128 数据结构
  ''' </summary>
  <PropertyOrder(1), MergableProperty(True), DisplayName("数据结构"), DefaultValue(CType(0, Isbt128DataStructure)), Category("条码设置 - ISBT")> _
  Public Property Isbt128DataStructure() As Isbt128DataStructure
    Get
      ' The default is the Isbt128DataStructure member whose value is 0.
      Return Bar.Isbt128DataStructure
    End Get
    Set(ByVal value As Isbt128DataStructure)
      Bar.Isbt128DataStructure = value
    End Set
  End Property

  ''' <summary>
  ''' 获取或设置指示 MaxiCode 符号编码器正使用的编码模式
  ''' </summary>
  <PropertyOrder(1), MergableProperty(True), DisplayName("编码模式"), DefaultValue(MaxiCodeModes.Mode4), Category("条码设置 - MaxiCode")> _
  Public Property MaxiCodeMode() As MaxiCodeModes
    Get
      ' Defaults to Mode4.
      Return Bar.MaxiCodeMode
    End Get
    Set(ByVal value As MaxiCodeModes)
      Bar.MaxiCodeMode = value
    End Set
  End Property

  ''' <summary>
  ''' 指示结构方式单一符号中的总符号
  ''' </summary>
  <PropertyOrder(2), MergableProperty(True), DisplayName("模式字符数量"), DefaultValue(1), Category("条码设置 - MaxiCode")> _
  Public Property MaxiCodeSymbolCount() As Integer
    Get
      ' Count and index both default to 1, a single symbol that is the first of one; the pair is
      ' not cross-checked here, so an index above the count reaches Bar unchanged.
      Return Bar.MaxiCodeSymbolCount
    End Get
    Set(ByVal value As Integer)
      Bar.MaxiCodeSymbolCount = value
    End Set
  End Property


  ''' <summary>
  ''' 在该结构方式单一符号中指示当前符号
  ''' </summary>
  <PropertyOrder(3), MergableProperty(True), DisplayName("模式字符位置"), DefaultValue(1), Category("条码设置 - MaxiCode")> _
  Public Property MaxiCodeSymbolIndex() As Integer
    Get
      Return Bar.MaxiCodeSymbolIndex
    End Get
    Set(ByVal value As Integer)
      Bar.MaxiCodeSymbolIndex = value
    End Set
  End Property

  ''' <summary>
  ''' 是否处理Tilde与 ASCII 值的转义序列，默认情况下，该属性设置为False， 小于等于5的数字位数建议使用Mode2
  ''' </summary>
  <PropertyOrder(4), MergableProperty(True), DisplayName("处理波浪符"), DefaultValue(False), Category("条码设置 - MaxiCode")> _
  Public Property MaxiCodeProcessTilde() As Boolean
    Get
      Return Bar.MaxiCodeProcessTilde
    End Get
    Set(ByVal value As Boolean)
      Bar.MaxiCodeProcessTilde = value
    End Set
  End Property

  ''' <summary>
  ''' 指示校验模式
  ''' </summary>
  <PropertyOrder(1), MergableProperty(True), DisplayName("校验模式"), DefaultValue(CType(0, MsiChecksum)), Category("条码设置 - MSI")> _
  Public Property MsiChecksum() As MsiChecksum
    Get
      ' The default is the MsiChecksum member whose value is 0.
      Return Bar.MsiChecksum
    End Get
    Set(ByVal value As MsiChecksum)
      Bar.MsiChecksum = value
    End Set
  End Property

  ''' <summary>
  ''' PDF417的压缩方式（默认为自动）
  ''' </summary>
  <PropertyOrder(1), MergableProperty(True), DisplayName("编码类型"), DefaultValue(Pdf417CompactionType.Auto), Category("条码设置 - PDF417")> _
  Public Property Pdf417CompactionType() As Pdf417CompactionType
    Get
      ' Auto is the default, leaving the compaction choice to Bar.
      Return Bar.Pdf417CompactionType
    End Get
    Set(ByVal value As Pdf417CompactionType)
      Bar.Pdf417CompactionType = value
    End Set
  End Property


  ''' <summary>
  ''' 获取或设置MicroPdf417的版本
  ''' </summary>
  <PropertyOrder(2), MergableProperty(True), DisplayName("编码版号"), DefaultValue(MicroPdf417Version.Auto), Category("条码设置 - PDF417")> _
  Public Property MicroPdf417Version() As MicroPdf417Version
    Get
      ' Shares order 2 with nothing else in this category; the error-correction level at 2.1 sorts
      ' right after it.
      Return Bar.MicroPdf417Version
    End Get
    Set(ByVal value As MicroPdf417Version)
      Bar.MicroPdf417Version = value
    End Set
  End Property

  ''' <summary>
  ''' 指示Pdf417错误校正级别，当Auto 校验级别为 2时，可使用零到八
  ''' </summary>
  <PropertyOrder(2.1), MergableProperty(True), DisplayName("容错级别"), DefaultValue(Pdf417ErrorCorrection.Level2), Category("条码设置 - PDF417")> _
  Public Property Pdf417ErrorCorrectionLevel() As Pdf417ErrorCorrection
    Get
      ' Order 2.1 sits between MicroPdf417Version at 2 and Pdf417AspectRatio at 3.
      Return Bar.Pdf417ErrorCorrectionLevel
    End Get
    Set(ByVal value As Pdf417ErrorCorrection)
      Bar.Pdf417ErrorCorrectionLevel = value
    End Set
  End Property

  ''' <summary>
  ''' 指示PDF417 高度：宽度比率，设置为 0 (Default Auto) 至禁用
  ''' </summary>
  <PropertyOrder(3), MergableProperty(True), DisplayName("高度比例"), DefaultValue(0), Category("条码设置 - PDF417")> _
  Public Property Pdf417AspectRatio() As Double
    Get
      ' A Double whose default of 0 is, per the summary, the automatic setting.
      Return Bar.Pdf417AspectRatio
    End Get
    Set(ByVal value As Double)
      Bar.Pdf417AspectRatio = value
    End Set
  End Property

  ''' <summary>
  ''' 获取或设置PDF417数据列的数量,和行数对应
  ''' </summary>
  <PropertyOrder(4), MergableProperty(True), DisplayName("列数"), DefaultValue(0), Category("条码设置 - PDF417")> _
  Public Property Pdf417Columns() As Integer
    Get
      ' Columns and rows both default to 0 and are forwarded separately; any check that the pair
      ' fits is Bar's.
      Return Bar.Pdf417Columns
    End Get
    Set(ByVal value As Integer)
      Bar.Pdf417Columns = value
    End Set
  End Property
  ''' <summary>
  ''' 获取或设置PDF417数据行的数量(3到90),和列数对应
  ''' </summary>
  <PropertyOrder(5), MergableProperty(True), DisplayName("行数"), DefaultValue(0), Category("条码设置 - PDF417")> _
  Public Property Pdf417Rows() As Integer
    Get
      Return Bar.Pdf417Rows
    End Get
    Set(ByVal value As Integer)
      Bar.Pdf417Rows = value
    End Set
  End Property

  ''' <summary>
  ''' 指示条码符号是否应该有右侧截断（对MicroPdf417，应该有两个符号）
  ''' </summary>
  <PropertyOrder(6), MergableProperty(True), DisplayName("右侧截断"), DefaultValue(False), Category("条码设置 - PDF417")> _
  Public Property Pdf417Truncated() As Boolean
    Get
      ' Defaults to False, so a full-width symbol counts as unchanged.
      Return Bar.Pdf417Truncated
    End Get
    Set(ByVal value As Boolean)
      Bar.Pdf417Truncated = value
    End Set
  End Property

  ''' <summary>
  ''' 指示 Macro PDF417文件ID，文件ID是显示Macro PDF417的分段标识符的三个字符一体化且范围为（000至899,900至899被保留）
  ''' </summary>
  <PropertyOrder(7), MergableProperty(True), DisplayName("文件ID"), DefaultValue("000"), Category("条码设置 - PDF417")> _
  Public Property Pdf417FileId() As String
    Get
      ' A String so the three-digit form keeps its leading zeros, as in the default "000"; its
      ' range is not checked here.
      Return Bar.Pdf417FileId
    End Get
    Set(ByVal value As String)
      Bar.Pdf417FileId = value
    End Set
  End Property

  ''' <summary>
  ''' 获取或设置分段总数
  ''' </summary>
  <PropertyOrder(8), MergableProperty(True), DisplayName("分段总数"), DefaultValue(0), Category("条码设置 - PDF417")> _
  Public Property Pdf417SegmentCount() As Integer
    Get
      ' Segment count and segment index both default to 0 and are not compared with each other
      ' here.
      Return Bar.Pdf417SegmentCount
    End Get
    Set(ByVal value As Integer)
      Bar.Pdf417SegmentCount = value
    End Set
  End Property

  ''' <summary>
  ''' 获取或设置Pdf417分段位置
  ''' </summary>
  <PropertyOrder(9), MergableProperty(True), DisplayName("分段位置"), DefaultValue(0), Category("条码设置 - PDF417")> _
  Public Property Pdf417SegmentIndex() As Integer
    Get
      Return Bar.Pdf417SegmentIndex
    End Get
    Set(ByVal value As Integer)
      Bar.Pdf417SegmentIndex = value
    End Set
  End Property

  ''' <summary>
  ''' 指示两个条码之间的间距
  ''' </summary>
  <PropertyOrder(1), MergableProperty(True), DisplayName("条间距"), DefaultValue(1.0592R), Category("条码设置 - Pharmacode")> _
  Public Property PharmacodeBarsSpacing() As Double
    Get
      ' Defaults to 1.0592 mm between bars.
      Return Bar.PharmacodeBarsSpacing
    End Get
    Set(ByVal value As Double)
      Bar.PharmacodeBarsSpacing = value
    End Set
  End Property

  ''' <summary>
  ''' 获取或设置最大宽条尺寸
  ''' </summary>
  <PropertyOrder(2), MergableProperty(True), DisplayName("宽条尺寸"), DefaultValue(1.5875R), Category("条码设置 - Pharmacode")> _
  Public Property PharmacodeThickBarWidth() As Double
    Get
      ' Default thick width 1.5875 is about three times the default thin width 0.5283 (1.5875 /
      ' 0.5283 ≈ 3.0).
      Return Bar.PharmacodeThickBarWidth
    End Get
    Set(ByVal value As Double)
      Bar.PharmacodeThickBarWidth = value
    End Set
  End Property

  ''' <summary>
  ''' 获取或设置最大窄条尺寸
  ''' </summary>
  <PropertyOrder(3), MergableProperty(True), DisplayName("窄条尺寸"), DefaultValue(0.5283R), Category("条码设置 - Pharmacode")> _
  Public Property PharmacodeThinBarWidth() As Double
    Get
      Return Bar.PharmacodeThinBarWidth
    End Get
    Set(ByVal value As Double)
      Bar.PharmacodeThinBarWidth = value
    End Set
  End Property

  ''' <summary>
  ''' 获取或设置上边缘位时跟踪条高度
  ''' </summary>
  <PropertyOrder(1), MergableProperty(True), DisplayName("短条高度"), DefaultValue(CDbl(5)), Category("条码设置 - Planet")> _
  Public Property PlanetHeightShortBar() As Double
    Get
      ' Default short bar 5 is half the default tall bar 10; CDbl makes both defaults Doubles like
      ' the property.
      Return Bar.PlanetHeightShortBar
    End Get
    Set(ByVal value As Double)
      Bar.PlanetHeightShortBar = value
    End Set
  End Property

  ''' <summary>
  ''' 获取或设置下边缘位，上边缘位和帧位的跟踪条高度
  ''' </summary>
  <PropertyOrder(2), MergableProperty(True), DisplayName("长条高度"), DefaultValue(CDbl(10)), Category("条码设置 - Planet")> _
  Public Property PlanetHeightTallBar() As Double
    Get
      Return Bar.PlanetHeightTallBar
    End Get
    Set(ByVal value As Double)
      Bar.PlanetHeightTallBar = value
    End Set
  End Property

  ''' <summary>
  ''' 设置一个指示符是否添加其起始-停止代码的改向四态（荷兰 KIX码）
  ''' </summary>
  <PropertyOrder(1), MergableProperty(True), DisplayName("起止标记"), DefaultValue(True), Category("条码设置 - Postal 4-State")> _
  Public Property Postal4StateAddStartStopChar() As Boolean
    Get
      ' Defaults to True; forwarded whatever CodeType holds.
      Return Bar.Postal4StateAddStartStopChar
    End Get
    Set(ByVal value As Boolean)
      Bar.Postal4StateAddStartStopChar = value
    End Set
  End Property

  ''' <summary>
  ''' 获取或设置两个条码之间间距
  ''' </summary>
  <PropertyOrder(2), MergableProperty(True), DisplayName("条间距"), DefaultValue(0.795R), Category("条码设置 - Postal 4-State")> _
  Public Property Postal4StateBarsSpacing() As Double
    Get
      ' Defaults to 0.795 mm between bars.
      Return Bar.Postal4StateBarsSpacing
    End Get
    Set(ByVal value As Double)
      Bar.Postal4StateBarsSpacing = value
    End Set
  End Property

  ''' <summary>
  ''' 获取或设置跟踪栏的高度
  ''' </summary>
  <PropertyOrder(3), MergableProperty(True), DisplayName("条高度"), DefaultValue(2.032R), Category("条码设置 - Postal 4-State")> _
  Public Property Postal4StateTrackerBarHeight() As Double
    Get
      ' Tracker height and width are set separately; defaults 2.032 and 0.5283.
      Return Bar.Postal4StateTrackerBarHeight
    End Get
    Set(ByVal value As Double)
      Bar.Postal4StateTrackerBarHeight = value
    End Set
  End Property

  ''' <summary>
  ''' 获取或设置追踪器的宽度
  ''' </summary>
  <PropertyOrder(4), MergableProperty(True), DisplayName("条宽度"), DefaultValue(0.5283R), Category("条码设置 - Postal 4-State")> _
  Public Property Postal4StateTrackerBarWidth() As Double
    Get
      Return Bar.Postal4StateTrackerBarWidth
    End Get
    Set(ByVal value As Double)
      Bar.Postal4StateTrackerBarWidth = value
    End Set
  End Property


  ''' <summary>
  ''' 获取或设置枝威（邮政签名）的编码中使用的短跟踪栏的高度
  ''' </summary>
  <PropertyOrder(1), MergableProperty(True), DisplayName("短条高度"), DefaultValue(CDbl(5)), Category("条码设置 - Postnet")> _
  Public Property PostnetHeightShortBar() As Double
    Get
      ' Same 5 and 10 defaults as the Planet pair, but these forward to separate Bar members, so
      ' setting one pair leaves the other unchanged.
      Return Bar.PostnetHeightShortBar
    End Get
    Set(ByVal value As Double)
      Bar.PostnetHeightShortBar = value
    End Set
  End Property


  ''' <summary>
  ''' 获取或设置枝威（邮政签名）的编码中使用的跟踪栏高度
  ''' </summary>
  <PropertyOrder(2), MergableProperty(True), DisplayName("长条高度"), DefaultValue(CDbl(10)), Category("条码设置 - Postnet")> _
  Public Property PostnetHeightTallBar() As Double
    Get
      Return Bar.PostnetHeightTallBar
    End Get
    Set(ByVal value As Double)
      Bar.PostnetHeightTallBar = value
    End Set
  End Property


  ''' <summary>
  ''' Micro QR Code 版本（快速反应码）
  ''' </summary>
  <PropertyOrder(1), MergableProperty(True), DisplayName("编码版号"), DefaultValue(CInt(MicroQRCodeVersion.Auto)), Category("条码设置 - QR Code")> _
  Public Property MicroQRCodeVersion() As MicroQRCodeVersion
    Get
      ' Shares the caption "编码版号" with QRCodeVersion in the same category; the two rows are told
      ' apart in the grid only by their orders 1 and 3.
      Return Bar.MicroQRCodeVersion
    End Get
    Set(ByVal value As MicroQRCodeVersion)
      Bar.MicroQRCodeVersion = value
    End Set
  End Property

  ''' <summary>
  ''' Has no summary; the default Auto leaves the choice of encoding to Bar.
  ''' </summary>
  <PropertyOrder(2), MergableProperty(True), DisplayName("编码方式"), DefaultValue(QRCodeEncoding.Auto), Category("条码设置 - QR Code")> _
  Public Property QRCodeEncoding() As QRCodeEncoding
    Get
      Return Bar.QRCodeEncoding
    End Get
    Set(ByVal value As QRCodeEncoding)
      Bar.QRCodeEncoding = value
    End Set
  End Property

  ''' <summary>
  ''' QR Code 版本（快速反应码）
  ''' </summary>
  <PropertyOrder(3), MergableProperty(True), DisplayName("编码版号"), DefaultValue(CInt(QRCodeVersion.Auto)), Category("条码设置 - QR Code")> _
  Public Property QRCodeVersion() As QRCodeVersion
    Get
      Return Bar.QRCodeVersion
    End Get
    Set(ByVal value As QRCodeVersion)
      Bar.QRCodeVersion = value
    End Set
  End Property

  ''' <summary>
  ''' 指示QR Code 的错误校正级别
  ''' </summary>
  <PropertyOrder(4), MergableProperty(True), DisplayName("容错级别"), DefaultValue(CInt(QRCodeErrorCorrectionLevel.M)), Category("条码设置 - QR Code")> _
  Public Property QRCodeErrorCorrectionLevel() As QRCodeErrorCorrectionLevel
    Get
      ' The default error-correction level is M.
      Return Bar.QRCodeErrorCorrectionLevel
    End Get
    Set(ByVal value As QRCodeErrorCorrectionLevel)
      Bar.QRCodeErrorCorrectionLevel = value
    End Set
  End Property
  ''' <summary>
  ''' 支持字符编码.有以下GB2312、 UNICODE(Windows CE 不支持),UTF8, ISO8859-1, RAW(默认 ISO8859-1, 会影响到中文编码)
  ''' </summary>
  <PropertyOrder(5), MergableProperty(True), DisplayName("字符编码"), DefaultValue("gb2312"), TypeConverter(GetType(Evvivia.EncodingNameSelector)), Category("条码设置 - QR Code")> _
  Public Property QRCodeByteEncodingName() As String
    Get
      ' A plain String, edited through the converter named on it; the default "gb2312" is passed
      ' to Bar as a name.
      Return Bar.QRCodeByteEncodingName
    End Get
    Set(ByVal value As String)
      Bar.QRCodeByteEncodingName = value
    End Set
  End Property

  ''' <summary>
  ''' 获取或设置单个模块大小（以毫米为单位）(此属性仅适用于 Data Matrix ,QR.Code)
  ''' </summary>
  <PropertyOrder(7), MergableProperty(True), DisplayName("模组尺寸"), DefaultValue(1.0592R), Category("条码设置 - QR Code")> _
  Public Property QRCodeModuleSize() As Double
    Get
      ' Order 7 follows 5 in this category with nothing at 6; compared by value, the gap changes
      ' nothing.
      Return Bar.QRCodeModuleSize
    End Get
    Set(ByVal value As Double)
      Bar.QRCodeModuleSize = value
    End Set
  End Property

  ''' <summary>
  ''' 指示Telepen数据压缩方式，如果是纯数字，请设置为Numeric 以提升压缩率
  ''' </summary>
  <PropertyOrder(1), MergableProperty(True), DisplayName("编码方式"), DefaultValue(CType(0, TelepenEncoding)), Category("条码设置 - Telepen")> _
  Public Property TelepenEncoding() As TelepenEncoding
    Get
      ' The default is the TelepenEncoding member whose value is 0.
      Return Bar.TelepenEncoding
    End Get
    Set(ByVal value As TelepenEncoding)
      Bar.TelepenEncoding = value
    End Set
  End Property

  ''' <summary>
  ''' 指示用于邮政处理的USPS FIM条码模式
  ''' </summary>
  <PropertyOrder(1), MergableProperty(True), DisplayName("编码方式"), DefaultValue(CType(0, FIM)), Category("条码设置 - USPS FIM")> _
  Public Property UspsFimPattern() As FIM
    Get
      ' The default is the FIM member whose value is 0.
      Return Bar.UspsFimPattern
    End Get
    Set(ByVal value As FIM)
      Bar.UspsFimPattern = value
    End Set
  End Property

  ''' <summary>
  ''' 指示USPS印后条形码上水平条的数量
  ''' </summary>
  <PropertyOrder(1), MergableProperty(True), DefaultValue(10), Category("条码设置 - USPS Horizontal Bars")> _
  Public Property UspsHorizontalBarsCount() As Integer
    Get
      ' Carries no DisplayName, so the grid shows the property name; the default is 10.
      Return Bar.UspsHorizontalBarsCount
    End Get
    Set(ByVal value As Integer)
      Bar.UspsHorizontalBarsCount = value
    End Set
  End Property

End Class
