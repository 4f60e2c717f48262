' Reads facts about the machine, the current user and the primary screen, and passes embedded
' resource strings straight back to callers. SysInfo does this through My.Computer, Windows Forms
' SystemInformation and GDI+, and keeps no state, so every getter reads again on each access.
' ValidateInputTextEventArgs carries a sender, a proposed value and the prior value through a
' validation step. ZipFile wraps C1ZipFile and sends every add, query and extract call to its
' Entries collection. The remaining enums give named numeric codes, and their explicit values
' matter wherever integers are cast to or from them.
Imports System.ComponentModel
Imports System.Management


''' <summary>
''' Module members can be called without qualification anywhere in the project. Each property
''' computes its value on demand and caches nothing, so repeated reads can differ when the system
''' changes.
''' </summary>
Public Module SysInfo

    Public ReadOnly Property ComputerName() As String
        Get
            Return My.Computer.Name
        End Get
    End Property

    Public ReadOnly Property OSVersion() As String
        Get
            ' Returns the version text held by My.Computer.Info. OSFullName gives the product name
            ' without a version, so callers needing both must combine the two.
            Return My.Computer.Info.OSVersion

        End Get
    End Property


    ''' <summary>
    ''' 返回不含版本号的操作系统名称
    ''' </summary>
    Public ReadOnly Property OSFullName() As String
        Get
            Return My.Computer.Info.OSFullName
        End Get
    End Property

    Public ReadOnly Property UserName() As String
        Get
            ' Comes from Windows Forms SystemInformation and gives the user name of the logged-on
            ' session the process runs in.
            Return SystemInformation.UserName
        End Get
    End Property


    Public ReadOnly Property AvailablePhysicalMemory() As ULong
        Get
            ' The value is in bytes and is sampled at the moment of the call, so two reads seconds
            ' apart can differ.
            Return My.Computer.Info.AvailablePhysicalMemory
        End Get
    End Property

    Public ReadOnly Property TotalPhysicalMemory() As ULong
        Get
            ' The value is in bytes; ULong keeps totals above 4 GB intact.
            Return My.Computer.Info.TotalPhysicalMemory
        End Get
    End Property

    Public ReadOnly Property ScreenWidth() As Long
        Get
            ' Bounds covers the whole primary screen in pixels. The Integer width widens to Long
            ' without loss.
            Return My.Computer.Screen.Bounds.Width
        End Get
    End Property

    Public ReadOnly Property ScreenHeight() As Long
        Get
            Return My.Computer.Screen.Bounds.Height
        End Get
    End Property

    Public ReadOnly Property WorkingAreaWidth() As Long
        Get
            ' WorkingArea leaves out the taskbar and docked toolbars, so it is never larger than
            ' Bounds.
            Return My.Computer.Screen.WorkingArea.Width
        End Get
    End Property

    Public ReadOnly Property WorkingAreaHeight() As Long
        Get
            Return My.Computer.Screen.WorkingArea.Height
        End Get
    End Property


    ''' <summary>
    ''' 发布的文件列表
    ''' </summary>
    <EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
    Public ReadOnly Property PublishFiles() As String
        Get
            ' Returns the resource text exactly as stored, with no parsing. EditorBrowsable Never
            ' hides it from IntelliSense in other projects but does not restrict access.
            Return My.Resources.String1
        End Get
    End Property




    ''' <summary>
    ''' 汉字转化拼音的脚本
    ''' </summary>
    <EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
    Public ReadOnly Property ChineseScript() As String
        Get
            Return My.Resources.String2
        End Get
    End Property
    ''' <summary>
    ''' Hidden from IntelliSense like the other resource pass-through properties; the stored text is
    ''' returned unchanged.
    ''' </summary>
    <EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
    Public ReadOnly Property FormatCode() As String
        Get
            Return My.Resources.String11
        End Get
    End Property

    ''' <summary>
    ''' 公式脚本转换为Net脚本
    ''' </summary>
    <EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
    Public ReadOnly Property ConvertScript() As String
        Get
            Return My.Resources.String3
        End Get
    End Property

    ''' <summary>
    ''' A plain resource pass-through with no caching or transformation.
    ''' </summary>
    <EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
    Public ReadOnly Property ConnectName() As String
        Get
            Return My.Resources.String8
        End Get
    End Property

    <EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
    Public ReadOnly Property ConnectType() As String
        Get
            Return My.Resources.String9
        End Get
    End Property
    <EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
    Public ReadOnly Property referFiles() As String
        Get
            Return My.Resources.String5
        End Get
    End Property

    <EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
    Public ReadOnly Property spaceNames() As String
        Get
            Return My.Resources.String6
        End Get
    End Property

    <EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
    Public ReadOnly Property ImportsStrings() As String
        Get
            Return My.Resources.String7
        End Get
    End Property

    Public ReadOnly Property ScreenDpiX() As Single
        Get
            ' The local starts at 0 on every call, so the test below always passes and each read
            ' creates, queries and disposes a new Graphics.
            Dim dpiX As Single = 0

            If dpiX = 0 Then
                ' FromHwnd with IntPtr.Zero yields a Graphics for the desktop, so DpiX reports the
                ' screen's horizontal DPI, for example 96 at 100% scaling or 144 at 150%. The
                ' Using block releases the GDI+ handle even if the read throws.
                Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromHwnd(IntPtr.Zero)
                    dpiX = g.DpiX
                End Using
            End If

            Return dpiX
        End Get
    End Property

    Public ReadOnly Property ScreenDpiY() As Single
        Get
            ' As in ScreenDpiX, the zero start means every read queries the desktop Graphics
            ' afresh.
            Dim dpiY As Single = 0

            If dpiY = 0 Then
                Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromHwnd(IntPtr.Zero)
                    dpiY = g.DpiY
                End Using
            End If

            Return dpiY
        End Get
    End Property
    <EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
    Public ReadOnly Property SourceString4 As String
        Get
            Return My.Resources.String4
        End Get
    End Property

    <EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
    Public ReadOnly Property SourceString10 As String
        Get
            Return My.Resources.String10
        End Get
    End Property

    <EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
    Public ReadOnly Property DataIdentify As String
        Get
            Return My.Resources.String12
        End Get
    End Property

    ''' <summary>
    ''' The property has no As clause, so its type is Object. Callers compiled with Option Strict On
    ''' must convert the returned resource string explicitly.
    ''' </summary>
    Public ReadOnly Property EvviviaString
        Get
            Return My.Resources.String13
        End Get
    End Property

    ''' <summary>
    ''' 文本型系统成员列表 
    ''' </summary>
    <EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
    Public ReadOnly Property StringMembers As String
        Get
            Return My.Resources.StringMembers
        End Get
    End Property


    ''' <summary>
    ''' 日期性型系统成员列表 
    ''' </summary>
    <EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
    Public ReadOnly Property DateMembers As String
        Get
            Return My.Resources.DateMembers
        End Get
    End Property
End Module

''' <summary>
''' Its members are public fields rather than properties, so a handler can overwrite Value or set
''' Cancel directly on the instance it receives.
''' </summary>
<EditorBrowsable(ComponentModel.EditorBrowsableState.Never)>
Public Class ValidateInputTextEventArgs
    Public Value As String
    Public OriginalValue As String
    ''' <summary>
    ''' The constructor never sets this, so it starts False until a handler sets it.
    ''' </summary>
    Public Cancel As Boolean
    Public Sender As Object
    ''' <summary>
    ''' The constructor leaves this Nothing; code that needs a tree context must assign it after
    ''' construction.
    ''' </summary>
    Public parentNode As TreeNode

    ''' <summary>
    ''' The parameter order is Sender, Value, OriginalValue, which differs from the field order, so
    ''' swapping the two strings would compile silently.
    ''' </summary>
    Public Sub New(ByVal Sender As Object, ByVal Value As String, ByVal OriginalValue As String)
        Me.Value = Value
        Me.Sender = Sender
        Me.OriginalValue = OriginalValue
    End Sub
End Class

''' <summary>
''' Zip文件类
''' </summary>
Public Class ZipFile
    Inherits C1.C1Zip.C1ZipFile

    ''' <summary>
    ''' 添加一个文件
    ''' </summary>
    ''' <param name="Filename">具体的文件名</param>
    Public Sub AddFile(ByVal Filename As String)
        ' Sends the call to C1's Entries collection, which names the entry from the file path.
        Me.Entries.Add(Filename)
    End Sub

    ''' <summary>
    ''' 添加一个文件
    ''' </summary>
    ''' <param name="Filename">具体的文件名</param>
    ''' <param name="NewFileName">在压缩文件中的新文件名</param>
    Public Sub AddFile(ByVal Filename As String, ByVal NewFileName As String)
        ' NewFileName becomes the entry's name inside the archive instead of the source path.
        Me.Entries.Add(Filename, NewFileName)
    End Sub

    ''' <summary>
    ''' 添加一个文件,保留指定的路径级别
    ''' </summary>
    ''' <param name="FileName">具体文件名</param>
    ''' <param name="StartPathLevel">起始的路径级别，从盘符序号开始为0，相对路径则从主文件序号开始为0</param>
    <EditorBrowsable(ComponentModel.EditorBrowsableState.Never)>
    Public Sub AddFile(ByVal FileName As String, ByVal StartPathLevel As Integer)
        ' Counts the segments of the parent folder and subtracts StartPathLevel. For example, with
        ' C:\a\b\c.txt the parent C:\a\b splits into C:, a and b, giving 3; with StartPathLevel 1
        ' the result is 2, meaning folders a and b. Both \ and / act as separators.
        Dim PathLevel As Integer = My.Computer.FileSystem.GetParentPath(FileName).Split(New Char() {"\"c, "/"c}).Length - StartPathLevel
        ' An Integer second argument selects this overload over the (String, String) one. If
        ' StartPathLevel exceeds the depth, the count passed on is zero or negative.
        Me.Entries.Add(FileName, PathLevel)
    End Sub

    ''' <summary>
    ''' 将指定路径下面的所有文件添加到压缩文件中
    ''' </summary>
    ''' <param name="Path">文件路径</param>
    Public Sub AddFolder(ByVal Path As String)
        ' Adds the folder's files using C1's default pattern and subfolder behaviour for this
        ' overload.
        Me.Entries.AddFolder(Path)
    End Sub

    ''' <summary>
    ''' 将指定路径下面的所有文件添加到压缩文件中
    ''' </summary>
    ''' <param name="Path">文件路径</param>
    ''' <param name="Pattern">文件过滤器,如"*.txt"表示只添加txt文件</param>
    Public Sub AddFolder(ByVal Path As String, ByVal Pattern As String)
        ' Pattern is a wildcard filter such as *.txt, applied by C1 when it enumerates the folder.
        Me.Entries.AddFolder(Path, Pattern)
    End Sub

    ''' <summary>
    ''' 将指定路径下面的所有文件添加到压缩文件中
    ''' </summary>
    ''' <param name="Path">文件路径</param>
    ''' <param name="Pattern">文件过滤器,如"*.txt"表示只添加txt文件</param>
    ''' <param name="includeSubfolders">是否添加子目录，True表示添加</param>
    Public Sub AddFolder(ByVal Path As String, ByVal Pattern As String, ByVal includeSubfolders As Boolean)
        ' With includeSubfolders True the folder is walked recursively; with False only its
        ' top-level files matching Pattern are added.
        Me.Entries.AddFolder(Path, Pattern, includeSubfolders)
    End Sub

    ''' <summary>
    ''' 测试是否包含指定的文件
    ''' </summary>
    ''' <param name="FileName">文件名</param>
    Public Function Contains(ByVal FileName As String) As Boolean
        ' Lookup and removal both work by name through Entries; the Files property shows the names
        ' the entries are stored under.
        Return Me.Entries.Contains(FileName)
    End Function

    ''' <summary>
    ''' 删除指定的文件
    ''' </summary>
    ''' <param name="FileName">文件名</param>
    Public Sub Remove(ByVal FileName As String)
        Me.Entries.Remove(FileName)
    End Sub

    ''' <summary>
    ''' 获取文件数
    ''' </summary>
    Public ReadOnly Property Count() As Integer
        Get
            ' Equals the number of names Files would return at the same moment.
            Return Me.Entries.Count
        End Get
    End Property

    ''' <summary>
    ''' 获取压缩文件中的所有文件路径
    ''' </summary>
    Public ReadOnly Property Files() As List(Of String)
        Get
            ' Builds a new list on every read, so adding to or removing from it never changes the
            ' archive. The order follows the Entries enumeration.
            Dim List As New List(Of String)
            For Each Entry As C1.C1Zip.C1ZipEntry In Me.Entries
                List.Add(Entry.FileName)
            Next
            Return List
        End Get
    End Property

    ''' <summary>
    ''' 解压文件
    ''' </summary>
    ''' <param name="FileName">具体的文件名</param>
    Public Sub Extract(ByVal FileName As String)
        ' Extracts the single named entry; C1 chooses the output location for this overload.
        Me.Entries.Extract(FileName)
    End Sub

    ''' <summary>
    ''' 解压文件
    ''' </summary>
    ''' <param name="FileName">具体的文件名</param>
    ''' <param name="NewFileName">解压后的新文件名</param>
    Public Sub Extract(ByVal FileName As String, ByVal NewFileName As String)
        ' NewFileName gives the output path for the extracted entry.
        Me.Entries.Extract(FileName, NewFileName)
    End Sub

    ''' <summary>
    ''' 解压所有文件
    ''' </summary>
    ''' <param name="Path">解压到的目录</param>
    Public Sub ExtractAll(ByVal Path As String)
        ' Extracts every entry into the Path directory through ExtractFolder.
        Me.Entries.ExtractFolder(Path)
    End Sub

End Class

''' <summary>
''' 聚合方式
''' </summary>
Public Enum AggregateEnum
    ''' <summary>
    ''' 平均值
    ''' </summary>
    Average = 6
    ''' <summary>
    ''' 记录数
    ''' </summary>
    Count = 4
    ''' <summary>
    ''' 最大值
    ''' </summary>
    Max = 7
    ''' <summary>
    ''' 最小值
    ''' </summary>
    Min = 8
    ''' <summary>
    ''' 百分比（求和的百分比）
    ''' </summary>
    Percent = 3
    ''' <summary>
    ''' 标准偏差
    ''' </summary>
    Std = 9
    ''' <summary>
    ''' 基于整个总体的标准偏差
    ''' </summary>
    StdPop = 11
    ''' <summary>
    ''' 求和
    ''' </summary>
    Sum = 2
    ''' <summary>
    ''' 方差
    ''' </summary>
    Var = 10
    ''' <summary>
    ''' 基于整个总体的方差
    ''' </summary>
    VarPop = 12
End Enum

''' <summary>
''' 布尔值枚举
''' </summary>
Public Enum BooleanEnum
    ''' <summary>
    ''' 默认值
    ''' </summary>
    [Default]
    ''' <summary>
    ''' True
    ''' </summary>
    [True]
    ''' <summary>
    ''' False
    ''' </summary>
    [False]
End Enum

''' <summary>
''' 虚线类型
''' </summary>
Public Enum DashStyleEnum
    ''' <summary>
    ''' 点线
    ''' </summary>
    Dot = 2
    ''' <summary>
    ''' 横线
    ''' </summary>
    Dash = 1
    ''' <summary>
    ''' 点横线
    ''' </summary>
    DashDot = 3
    ''' <summary>
    ''' 点点横线
    ''' </summary>
    DashDotDot = 4
    ''' <summary>
    ''' 实线 
    ''' </summary>
    Solid = 0
End Enum

''' <summary>
''' 映射类型枚举
''' </summary>
<EditorBrowsable(ComponentModel.EditorBrowsableState.Never)>
Public Enum DataMapTypeEnum
    无 = 0
    标准 = 1
    多列 = 2
    数据表 = 3
    代码项目 = 4
End Enum

''' <summary>
''' 行状态
''' </summary>
Public Enum DataRowState
    ''' <summary>
    ''' The numbers equal those of System.Data.DataRowState (Detached 1 up to Modified 16) and are
    ''' powers of two, so casting by value between the two keeps each meaning. Files that import
    ''' System.Data must qualify the shared name.
    ''' </summary>
    Added = 4
    Deleted = 8
    Modified = 16
    Unchanged = 2
    Detached = 1
End Enum

''' <summary>
''' 分组方式条件
''' </summary>
Public Enum DateGroupEnum
    ''' <summary>
    ''' None is 0, so an unset field reads as no date grouping; the other members run from 1 to 10
    ''' in order.
    ''' </summary>
    None = 0
    Year = 1
    Quarter = 2
    Month = 3
    Week = 4
    Day = 5
    Hour = 6
    Minute = 7
    Second = 8
    DayOfYear = 9
    DayOfWeek = 10
End Enum

''' <summary>
''' 日期时间格式枚举
''' </summary>
Public Enum DateTimeFormatEnum
    ''' <summary>
    ''' 日期（年月日)
    ''' </summary>
    [Date]
    ''' <summary>
    ''' 短时间(时分）
    ''' </summary>
    Time
    ''' <summary>
    ''' 长时间(时分秒)
    ''' </summary>
    LongTime
    ''' <summary>
    ''' 日期和时间(年月日　时分）
    ''' </summary>
    [DateTime]
    ''' <summary>
    ''' 日期和长时间(年月日　时分秒）
    ''' </summary>
    DateLongTime
End Enum

''' <summary>
''' The values 0 to 3 are fixed explicitly, so stored integers stay valid if members are reordered.
''' </summary>
<EditorBrowsable(ComponentModel.EditorBrowsableState.Never)>
Public Enum DockAreaEnum
    右 = 0
    底 = 1
    左 = 2
    上 = 3
End Enum

''' <summary>
''' TabPage is 0, so it is the value of an unset field.
''' </summary>
<EditorBrowsable(ComponentModel.EditorBrowsableState.Never)>
Public Enum DockArrageTypeEnum
    TabPage = 0
    NavBar = 1
End Enum

''' <summary>
''' 下拉框模式
''' </summary>
<EditorBrowsable(ComponentModel.EditorBrowsableState.Never)>
Public Enum DropDownListTypeEnum
    ''' <summary>
    ''' 标准模式
    ''' </summary>
    Standard
    ''' <summary>
    ''' 字典模式
    ''' </summary>
    Dictionary
    ''' <summary>
    ''' 数据表模式  
    ''' </summary>
    DataTable
    ''' <summary>
    ''' 按钮模式
    ''' </summary>
    Button
End Enum

''' <summary>
''' 扩展列类型
''' </summary>
<EditorBrowsable(ComponentModel.EditorBrowsableState.Never)>
Public Enum ExtendColumnTypeEnum
    无 = 0
    邮件 = 1
    网址 = 2
    文件 = 3
    图片 = 4
    色彩 = 5
    多文件 = 6
    多值字段 = 7
    时段 = 8
    ''' <summary>
    ''' This enum and ExtendTypeEnum both number 0 to 10 in the same order, so casting by value
    ''' pairs members at the same position; for example, 9 is QQ in both.
    ''' </summary>
    QQ = 9
    旺旺 = 10
End Enum

''' <summary>
''' 扩展表属性类型
''' </summary>
<EditorBrowsable(ComponentModel.EditorBrowsableState.Never)>
Public Enum ExtendTablePropertyTypeEnum
    ''' <summary>
    ''' 本表设置
    ''' </summary>
    View
    ''' <summary>
    ''' 分组表
    ''' </summary>
    GroupTable
    ''' <summary>
    ''' 交叉表
    ''' </summary>
    CrossTable
    ''' <summary>
    ''' 按分组表进行小计和汇总
    ''' </summary>
    SubtotalMode
    ''' <summary>
    ''' 窗口设置
    ''' </summary>
    DockSetting
    ''' <summary>
    ''' Excel模板报表
    ''' </summary>
    ExcelReport
    ''' <summary>
    ''' 代码报表
    ''' </summary>
    CodeReport
    ''' <summary>
    ''' 高级筛选
    ''' </summary>
    AdvancedFilter
    ''' <summary>
    ''' 自动序号
    ''' </summary>
    SEQUENCE
    ''' <summary>
    ''' Word模板报表
    ''' </summary>
    WordReport
End Enum

''' <summary>
''' 扩展类型
''' </summary>
Public Enum ExtendTypeEnum
    ''' <summary>
    ''' The numbering matches ExtendColumnTypeEnum member for member; keep the two in step when
    ''' adding values.
    ''' </summary>
    None = 0
    Email = 1
    Web = 2
    File = 3
    Images = 4
    Color = 5
    Files = 6
    Values = 7
    TimeSpan = 8
    QQ = 9
    WangWang = 10
End Enum

''' <summary>
''' None is 5, not 0, so an unset field reads as Light.
''' </summary>
<EditorBrowsable(ComponentModel.EditorBrowsableState.Never)>
Public Enum FocusRectEnum
    Light = 0
    Heavy = 1
    Solid = 2
    Raised = 3
    Inset = 4
    None = 5
End Enum

''' <summary>
''' Both is 0, so it is the value of an unset field.
''' </summary>
<EditorBrowsable(ComponentModel.EditorBrowsableState.Never)>
Public Enum GridLineDirectionEnum
    Both = 0
    Horizontal = 1
    Vertical = 2
End Enum

''' <summary>
''' Default is 0, so it is the value of an unset field.
''' </summary>
<EditorBrowsable(ComponentModel.EditorBrowsableState.Never)>
Public Enum GridStyleEnum
    [Default] = 0
    Dotted = 1
    [Double] = 2
    Fillet = 3
    Flat = 4
    Groove = 5
    Inset = 6
    None = 7
    Raised = 8
End Enum

''' <summary>
''' Member names don't equal their numbers: One is 2 and Two is 3, so a raw line width cast straight
''' to this enum lands one step off.
''' </summary>
<EditorBrowsable(ComponentModel.EditorBrowsableState.Never)>
Public Enum GridWidthEnum
    [Default] = 0
    Zero = 1
    One = 2
    Two = 3
    Three = 4
End Enum

''' <summary>
''' 点击类型
''' </summary>
Public Enum HitTypeEnum
    ''' <summary>
    ''' 行
    ''' </summary>
    Row = 0
    ''' <summary>
    ''' 列
    ''' </summary>
    Column = 1
    ''' <summary>
    ''' 单元格
    ''' </summary>
    Cell = 2
    ''' <summary>
    ''' 区域
    ''' </summary>
    Range = 3
    ''' <summary>
    ''' 空白
    ''' </summary>
    Empty = 4
End Enum

''' <summary>
''' 映射类型枚举
''' </summary>
<EditorBrowsable(ComponentModel.EditorBrowsableState.Never)>
Public Enum ImageMapTypeEnum
    无 = 0
    有 = 1
End Enum


''' <summary>
''' 关联模式
''' </summary>
Public Enum JoinModeEnum
    ''' <summary>
    ''' Inner is 0, so an unset join mode behaves as an inner join.
    ''' </summary>
    Inner = 0
    Left = 1
    Right = 2
End Enum

''' <summary>
''' Right is 0, so it is the value of an unset field.
''' </summary>
<EditorBrowsable(ComponentModel.EditorBrowsableState.Never)>
Public Enum KeyActionEnum
    Right = 0
    Down = 1
End Enum

''' <summary>
''' 线条方向
''' </summary>
Public Enum LineDirectionEnum
    ''' <summary>
    ''' 横向
    ''' </summary>
    Horizontal
    ''' <summary>
    ''' 纵向
    ''' </summary>
    Vertical
    ''' <summary>
    ''' 对角，左上到右下
    ''' </summary>
    DiagonalDescending
    ''' <summary>
    ''' 对角，左下到右上
    ''' </summary>
    DiagonalAscending
End Enum

''' <summary>
''' 合并模式
''' </summary>
Public Enum MergeModeEnum
    ''' <summary>
    ''' 不合并单元格
    ''' </summary>
    None
    ''' <summary>
    ''' 标准合并
    ''' </summary>
    Standard
    ''' <summary>
    ''' 自由合并
    ''' </summary>
    Free
End Enum

''' <summary>
''' Table is 0, so it is the value of an unset field.
''' </summary>
<EditorBrowsable(ComponentModel.EditorBrowsableState.Never)>
Public Enum OtherTableTypeEnum
    Table = 0
    Query = 1
    InnerQuery = 2
End Enum

''' <summary>
''' The values rise from 0 by period length, so comparing numbers orders day below week below month.
''' </summary>
<EditorBrowsable(ComponentModel.EditorBrowsableState.Never)>
Public Enum PeriodEnum
    无 = 0
    天 = 1
    周 = 2
    月 = 3
    季 = 4
    年 = 5
End Enum

''' <summary>
''' 提示框图标
''' </summary>
Public Enum PopiconEnum
    ''' <summary>
    ''' 信息
    ''' </summary>
    Infomation = 0
    ''' <summary>
    ''' 成功
    ''' </summary>
    OK = 1
    ''' <summary>
    ''' 警告
    ''' </summary>
    Alert = 2
    ''' <summary>
    ''' 错误
    ''' </summary>
    [Error] = 3
    ''' <summary>
    ''' 疑问
    ''' </summary>
    Question = 4
End Enum

''' <summary>
''' One is 0, so it is the value of an unset field.
''' </summary>
Public Enum RelationPathEnum
    One = 0
    Both = 1
    None = 2
End Enum

''' <summary>
''' The values 0 to 4 are explicit, so stored states keep their meaning across edits.
''' </summary>
<EditorBrowsable(ComponentModel.EditorBrowsableState.Never)>
Public Enum SplashFormStateEnum
    Normal = 0
    Show = 1
    DelayClose = 2
    Close = 3
    Hide = 4
End Enum

''' <summary>
''' Default and None share 0, so they compare equal, and converting 0 to text may produce either
''' name.
''' </summary>
Public Enum StateFilterEnum
    [Default] = 0
    None = 0
    Added = 1
    Modified = 2
    UnChanged = 3
    Original = 4
    ModifiedOriginal = 5
End Enum

''' <summary>
''' None and MainTableChanged are both 0, so a zero value cannot tell them apart. The others are 1,
''' 4, 8, 16 and 32, and 2 is unused.
''' </summary>
<EditorBrowsable(ComponentModel.EditorBrowsableState.Never)>
Public Enum SystemEventTypeEnum
    None = 0
    MainTableChanged = 0
    CurrentTableChanged = 1
    CurrentChanged = 4
    PositionChanged = 8
    AfterSelRangeChange = 16
    AfterSelChange = 32
End Enum

''' <summary>
''' Default is 0, so it is the value of an unset field.
''' </summary>
<EditorBrowsable(ComponentModel.EditorBrowsableState.Never)>
Public Enum TableLookAndFeelEnum
    [Default] = 0
    WindowsXP = 1
    Office2003 = 2
    Office2007 = 3
    Vista = 4
    Mac = 5
    Shadow = 6
    Steel = 7
    Glass = 8
End Enum

''' <summary>
''' UpdateExistRow is 0, so it is the value of an unset field.
''' </summary>
<EditorBrowsable(ComponentModel.EditorBrowsableState.Never)>
Public Enum TableMergeTypeEnum
    UpdateExistRow = 0
    SkipExistRow = 1
    IgnorePrimaryKey = 2
End Enum


''' <summary>
''' No values are given, so they are 0, 1 and 2 in declaration order, and Normal is the value of an
''' unset field.
''' </summary>
Public Enum TableTypeEnum
    Normal
    SQLTable
    SQLQuery
End Enum

''' <summary>
''' Powers of two let settings combine with Or and be tested with And. For example, Sort Or Filter
''' Or ColWidth = 1 + 2 + 64 = 67. Without the Flags attribute, converting 67 to text gives "67"
''' rather than member names.
''' </summary>
<EditorBrowsable(ComponentModel.EditorBrowsableState.Never)>
Public Enum TableViewSettingEnum
    None = 0
    Sort = 1
    Filter = 2
    Merge = 4
    Subtotal = 8
    PrintInfo = 16
    ColPosition = 32
    ColWidth = 64
    ColVisible = 128
    RowHeight = 256
End Enum

''' <summary>
''' The implicit values are Default 0, Left 1, Center 2 and Right 3; inserting a member would
''' renumber every member after it.
''' </summary>
Public Enum TextAlignEnum
    [Default]
    [Left]
    [Center]
    [Right]
End Enum

''' <summary>
''' Default is 4, not 0, so an uninitialized UserTypeEnum field reads as Developer rather than
''' Default.
''' </summary>
Public Enum UserTypeEnum
    Developer = 0
    Administrator = 1
    User = 2
    None = 3
    [Default] = 4
    Groups = 5
    Roles = 6
    AttatchInfo = 7
End Enum
