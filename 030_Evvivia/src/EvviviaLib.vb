' Supports a WinForms host with several helpers. Ruler is a control that paints centimetre and
' millimetre ticks, and it can overlay a one-pixel marker at the mouse position. HardWare queries
' WMI once, in initialize, and fills its BaseBoard, Bios, CPU and two Disk objects; their setters
' are Friend, so outside code can only read them after that call. Lunar converts between Gregorian
' dates and ChineseLunisolarCalendar dates, storing the calendar's month index and turning it back
' into an ordinary month number for display. The remaining classes are plain holders of option and
' event flags.
Option Compare Text

Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel

''' <summary>
''' Ruler is a ruler strip that draws horizontally by default and vertically when Vert is set, with
''' all ticks shifted by StartValue pixels.
''' </summary>
<EditorBrowsable(EditorBrowsableState.Never)> _
Public Class Ruler
    Inherits System.Windows.Forms.Control

    ''' <summary>
    ''' Chooses which axis OnPaint measures along and which axis ShowMark spans.
    ''' </summary>
    Private VertValue As Boolean
    ''' <summary>
    ''' The marker label is created once per ruler and only added to Controls the first time
    ''' ShowMark runs.
    ''' </summary>
    Private Mark As New Label

    Public Sub New()
        Me.BackColor = Color.LightYellow
        ' An empty, non-autosized label lets the explicit width and height set in ShowMark give a
        ' thin red bar.
        Mark.Text = ""
        Mark.BackColor = Color.Red
        Mark.AutoSize = False
    End Sub
    Public Property Vert() As Boolean
        Get
            Return VertValue
        End Get
        Set(ByVal value As Boolean)
            VertValue = value
        End Set
    End Property

    Private _StartValue As Integer
    Public Property StartValue() As Integer
        Get
            Return Me._StartValue
        End Get
        Set(ByVal Value As Integer)
            Me._StartValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Paints in two passes: first long numbered centimetre lines, then short millimetre ticks.
    ''' Positions are computed from the device DPI and truncated into the Integer location, so each
    ''' mark is rounded to a whole pixel.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        Dim dpi, location, i As Integer
        If Vert Then
            ' DpiY is a Single, and assigning it to the Integer dpi rounds it; a 96 DPI screen
            ' stays 96.
            dpi = e.Graphics.DpiY
            ' The first numbered mark sits one centimetre past StartValue; at 96 DPI with
            ' StartValue 0, 96 / 2.54 ≈ 37.8 rounds to pixel 38.
            location = dpi / 2.54 + Me.StartValue
            i = 1
            ' Stops one pixel short of the client edge, so no mark is drawn on the last row.
            Do While location < Me.ClientSize.Height - 1
                e.Graphics.DrawLine(SystemPens.ControlDark, 0, location, 20, location)

                ' Single-digit labels start at x 14 and two-digit labels at x 8, so both end near
                ' the 20-pixel centimetre line.
                If i < 10 Then
                    e.Graphics.DrawString(i, Me.Font, SystemBrushes.ControlDark, 14, location + 2)
                Else

                    e.Graphics.DrawString(i, Me.Font, SystemBrushes.ControlDark, 8, location + 2)
                End If
                i += 1
                ' Each position is recomputed from i instead of adding a rounded step, so rounding
                ' error does not build up; at 96 DPI, i = 2 gives 75.6, which rounds to 76.
                location = dpi / 2.54 * i + Me.StartValue
            Loop

            Dim j As Integer
            ' The millimetre pass starts at StartValue itself, so j = 0 draws a short tick at the
            ' origin.
            location = Me.StartValue
            j = 0
            Do While location < Me.ClientSize.Height - 1
                ' Every tenth millimetre after the origin is skipped because the centimetre pass
                ' has already drawn a 20-pixel line there.
                If Not (j Mod 10 = 0 And j <> 0) Then
                    ' Half-centimetre ticks are 12 pixels long and the others 5; at 96 DPI, j = 5
                    ' gives 5 × 3.78 ≈ 18.9, which rounds to pixel 19.
                    If j Mod 10 = 5 Then
                        e.Graphics.DrawLine(SystemPens.ControlDark, 0, location, 12, location)
                    Else
                        e.Graphics.DrawLine(SystemPens.ControlDark, 0, location, 5, location)
                    End If
                End If
                j += 1
                location = dpi / 25.4 * j + Me.StartValue
            Loop
        Else
            ' The horizontal branch mirrors the vertical one, using DpiX and the client width.
            dpi = e.Graphics.DpiX

            location = dpi / 2.54 + Me.StartValue

            i = 1
            Do While location < Me.ClientSize.Width - 1
                e.Graphics.DrawLine(SystemPens.ControlDark, location, 0, location, 20)
                ' Labels sit 2 pixels right of the centimetre line and 10 pixels down, whatever
                ' the digit count.
                e.Graphics.DrawString(i, Me.Font, SystemBrushes.ControlDark, location + 2, 10)
                i += 1
                location = dpi / 2.54 * i + Me.StartValue
            Loop

            Dim j As Integer
            location = Me.StartValue
            j = 0
            Do While location < Me.ClientSize.Width - 1
                If Not (j Mod 10 = 0 And j <> 0) Then
                    If j Mod 10 = 5 Then
                        e.Graphics.DrawLine(SystemPens.ControlDark, location, 0, location, 12)
                    Else
                        e.Graphics.DrawLine(SystemPens.ControlDark, location, 0, location, 5)
                    End If
                End If
                j += 1
                location = dpi / 25.4 * j + Me.StartValue
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Moves the marker to the current mouse position in client coordinates. A vertical ruler gets
    ''' a full-width horizontal line at the mouse Y; a horizontal ruler gets a full-height vertical
    ''' line at the mouse X.
    ''' </summary>
    Public Sub ShowMark()

        Dim p As Point = Me.PointToClient(MousePosition)
        If Vert Then
            Mark.Width = Me.ClientSize.Width
            Mark.Height = 1
            Mark.Location = New Point(0, p.Y)
        Else
            Mark.Width = 1
            Mark.Height = Me.ClientSize.Height
            Mark.Location = New Point(p.X, 0)
        End If
        ' Adds the label only when it has no parent yet, so repeated calls move the same label
        ' instead of adding copies.
        If Mark.Parent Is Nothing Then
            Me.Controls.Add(Mark)
        End If

    End Sub

End Class

''' <summary>
''' SaveExcelFlags holds Boolean options with defaults: fixed cells and visible-only are on, and the
''' rest are off.
''' </summary>
Public Class SaveExcelFlags
    Public CellStyle As Boolean = False
    Public FixedCells As Boolean = True
    Public RowNumber As Boolean = False
    Public MergedRanges As Boolean = False
    Public SelectedOnly As Boolean = False
    Public VisibleOnly As Boolean = True
End Class

''' <summary>
''' A StringCollection whose ToString gives a fixed non-empty label when it holds any entry and
''' Nothing when it is empty.
''' </summary>
<EditorBrowsable(EditorBrowsableState.Never)> _
Public Class EventString
    Inherits System.Collections.Specialized.StringCollection
    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Function ToString() As String
        If Me.Count > 0 Then
            Return "代码"
        Else
            Return Nothing
        End If
    End Function
End Class

''' <summary>
''' Holds one public Boolean per event name. Only CurrentChanged, PositionChanged, AfterSelChange
''' and AfterSelRangeChange start as True; every other flag starts False.
''' </summary>
<EditorBrowsable(EditorBrowsableState.Never)> _
Public Class GlobalEvents


    Public PrepareEdit As Boolean
    Public StartEdit As Boolean
    Public SetupEditor As Boolean
    Public ValidateEdit As Boolean
    Public AfterEdit As Boolean
    Public CellButtonClick As Boolean
    Public Click As Boolean
    Public DoubleClick As Boolean
    Public DoubleClickRowHeader As Boolean
    Public ChangeEdit As Boolean
    Public KeyPressEdit As Boolean
    Public KeyDownEdit As Boolean
    Public KeyUpEdit As Boolean
    Public BeforeAttachFile As Boolean
    Public BeforeOpenFile As Boolean
    Public BeforeAddFile As Boolean
    Public BeforeDeleteFile As Boolean
    Public CurrentChanged As Boolean = True
    Public PositionChanged As Boolean = True
    Public BeforeSelChange As Boolean
    Public BeforeSelRangeChange As Boolean
    Public AfterSelChange As Boolean = True
    Public AfterSelRangeChange As Boolean = True
    Public BeforeDragColumn As Boolean
    Public AfterDragColumn As Boolean
    Public BeforeFreezeColumn As Boolean
    Public AfterFreezeColumn As Boolean
    Public BeforeResizeColumn As Boolean
    Public AfterResizeColumn As Boolean
    Public BeforeResizeRow As Boolean
    Public AfterResizeRow As Boolean
    Public AfterMoveRow As Boolean
    Public DrawCell As Boolean
    Public BeforeDrawRow As Boolean
    Public DataColChanging As Boolean
    Public DataColChanged As Boolean
    Public DataRowAdding As Boolean
    Public DataRowAdded As Boolean
    Public DataRowDeleting As Boolean
    Public DataRowDeleted As Boolean
    Public BeforeAddDataRow As Boolean
    Public BeforeDeleteDataRow As Boolean
    Public DataRowLockedChanging As Boolean
    Public DataRowLockedChanged As Boolean
    Public BeforeShowContextMenu As Boolean
    Public BeforeSaveDataRow As Boolean
    Public AfterSaveDataRow As Boolean
    Public BeforeCheckRow As Boolean
    Public AfterCheckRow As Boolean
    Public KeyDown As Boolean
    Public KeyUp As Boolean
    Public BeforeLoad As Boolean
    Public AfterLoad As Boolean
    Public BeforeFilter As Boolean
    Public AfterFilter As Boolean
    Public BeforeSort As Boolean
    Public AfterSort As Boolean
    Public BeforeMoveRow As Boolean
    Public AfterScroll As Boolean
    Public MouseEnterCell As Boolean
    Public MouseLeaveCell As Boolean
    Public MouseHoverCell As Boolean


End Class

''' <summary>
''' Caches hardware details read through System.Management. The getters return whatever initialize
''' has stored, and before that call the string properties are Nothing.
''' </summary>
<EditorBrowsable(EditorBrowsableState.Never)> _
Public Class HardWare


    Private _BaseBoard As New BaseBoard
    Private _Bios As New Bios
    Private _CPU As New CPU
    Private _Disk As New Disk
    ''' <summary>
    ''' A second Disk instance receives the second drive that initialize encounters.
    ''' </summary>
    Private _Disk2 As New Disk



    ''' <summary>
    ''' Set at the start of initialize, so any later call does nothing, even if the first query
    ''' failed partway.
    ''' </summary>
    Private _Ready As Boolean

    Public ReadOnly Property BaseBoard() As BaseBoard
        Get
            Return Me._BaseBoard
        End Get
    End Property

    Public ReadOnly Property Bios() As Bios
        Get
            Return Me._Bios
        End Get
    End Property

    Public ReadOnly Property CPU() As CPU
        Get
            Return Me._CPU
        End Get
    End Property

    Public ReadOnly Property Disk() As Disk
        Get
            Return Me._Disk
        End Get
    End Property

    Public ReadOnly Property Disk2() As Disk
        Get
            Return Me._Disk2
        End Get
    End Property

    Public ReadOnly Property Ready() As Boolean
        Get
            Return Me._Ready
        End Get
    End Property

    ''' <summary>
    ''' Runs a new Win32_Share query on every read and maps each share name to its path.
    ''' Dictionary.Add throws on a repeated name, and ToString throws if a share reports no Path.
    ''' </summary>
    Public ReadOnly Property SharePath() As Dictionary(Of String, String)
        Get
            Dim d As New Dictionary(Of String, String)

            Dim mos As New Management.ManagementObjectSearcher("select * from win32_share")

            For Each mo As Management.ManagementObject In mos.Get
                d.Add(mo("Name").ToString, mo("Path").ToString)
            Next
            Return d
        End Get
    End Property


    ''' <summary>
    ''' Runs four WMI queries in a fixed order: processor, disk drives, BIOS, base board. Each field
    ''' is copied only when the property is non-null, so a missing value leaves the earlier value,
    ''' usually Nothing.
    ''' </summary>
    Public Sub initialize()


        If Not Me._Ready Then
            Me._Ready = True

            ' One Try covers all four queries, so an exception in one skips every later query; the
            ' details go to a message box, and ok is still set afterwards.
            Try

                Dim mos As New Management.ManagementObjectSearcher("SELECT * FROM Win32_Processor")


                For Each mo As Management.ManagementObject In mos.Get
                    If Not mo("Name") Is Nothing Then
                        Me.CPU.Name = mo("Name").ToString
                    End If

                    If Not mo("Manufacturer") Is Nothing Then
                        Me.CPU.Manufacturer = mo("Manufacturer").ToString
                    End If

                    If Not mo("ProcessorId") Is Nothing Then
                        Me.CPU.ProcessorId = mo("ProcessorId").ToString
                    End If


                    If Not mo("Description") Is Nothing Then
                        Me.CPU.Description = mo("Description").ToString
                    End If

                    ' Only the first processor returned is read.
                    Exit For
                Next

                mos = New Management.ManagementObjectSearcher("SELECT * FROM Win32_DiskDrive")


                For Each mo As Management.ManagementObject In mos.Get
                    ' Under VB string comparison, a Nothing Model equals "", so the first drive
                    ' fills Disk. If that drive reports no Model, the next drive also goes into
                    ' Disk and overwrites its Signature.
                    If Me.Disk.Model = "" Then
                        If Not mo("Model") Is Nothing Then
                            Me.Disk.Model = mo("Model").ToString
                        End If

                        If Not mo("Signature") Is Nothing Then
                            Me.Disk.Signature = mo("Signature").ToString
                        End If
                    ElseIf Disk2.Model = "" Then
                        If Not mo("Model") Is Nothing Then
                            Disk2.Model = mo("Model").ToString
                        End If

                        If Not mo("Signature") Is Nothing Then
                            Disk2.Signature = mo("Signature").ToString
                        End If
                    Else
                        ' Once both Disk objects have a model, the rest of the drives are ignored.
                        Exit For
                    End If

                Next

                mos = New Management.ManagementObjectSearcher("SELECT * FROM Win32_BIOS")


                For Each mo As Management.ManagementObject In mos.Get
                    If Not mo("Manufacturer") Is Nothing Then
                        Me.Bios.Manufacturer = mo("Manufacturer").ToString
                    End If


                    If Not mo("SerialNumber") Is Nothing Then
                        Me.Bios.SerialNumber = mo("SerialNumber").ToString
                    End If

                    ' Only the first BIOS and base board entries are read.
                    Exit For
                Next

                mos = New Management.ManagementObjectSearcher("SELECT * FROM Win32_BaseBoard")


                For Each mo As Management.ManagementObject In mos.Get
                    If Not mo("Manufacturer") Is Nothing Then
                        Me.BaseBoard.Manufacturer = mo("Manufacturer").ToString
                    End If

                    If Not mo("SerialNumber") Is Nothing Then
                        Me.BaseBoard.SerialNumber = mo("SerialNumber").ToString
                    End If


                    If Not mo("Product") Is Nothing Then
                        Me.BaseBoard.Product = mo("Product").ToString
                    End If

                    Exit For
                Next
            Catch ex As Exception
                MessageBox.Show(ex.ToString, "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try

            ' ok marks that initialize has finished its work, whether or not an exception was
            ' caught.
            ok = True
        End If
    End Sub

    Public ok As Boolean
    ''' <summary>
    ''' Returns the processor AddressWidth as an integer, for example 32 or 64. When there are
    ''' several processors, the last one enumerated wins; if none is returned, Parse gets an empty
    ''' string and throws.
    ''' </summary>
    Public Shared Function GetOSBit() As Integer
        Dim mos As New Management.ManagementObjectSearcher("SELECT * FROM Win32_Processor")
        Dim s As String = String.Empty

        For Each mo As Management.ManagementObject In mos.Get
            s = mo("AddressWidth").ToString

        Next
        Return Integer.Parse(s)
    End Function


End Class

''' <summary>
''' The hardware detail classes are read-only from outside the assembly, because their setters are
''' Friend and only HardWare.initialize assigns them.
''' </summary>
<EditorBrowsable(EditorBrowsableState.Never)> _
Public Class BaseBoard
    Private _Manufacturer As String
    Private _Product As String
    Private _SerialNumber As String
    Public Property Manufacturer() As String
        Get
            Return Me._Manufacturer
        End Get
        Friend Set(ByVal Value As String)
            Me._Manufacturer = Value
        End Set
    End Property

    Public Property Product() As String
        Get
            Return Me._Product
        End Get
        Friend Set(ByVal Value As String)
            Me._Product = Value
        End Set
    End Property

    Public Property SerialNumber() As String
        Get
            Return Me._SerialNumber
        End Get
        Friend Set(ByVal Value As String)
            Me._SerialNumber = Value
        End Set
    End Property

    Public Sub New()

    End Sub

End Class

<EditorBrowsable(EditorBrowsableState.Never)> _
Public Class Bios
    Private _Manufacturer As String
    Private _SerialNumber As String

    Public Property Manufacturer() As String
        Get
            Return Me._Manufacturer
        End Get
        Friend Set(ByVal Value As String)
            Me._Manufacturer = Value
        End Set
    End Property

    Public Property SerialNumber() As String
        Get
            Return Me._SerialNumber
        End Get
        Friend Set(ByVal Value As String)
            Me._SerialNumber = Value
        End Set
    End Property

    Public Sub New()
    End Sub

End Class

<EditorBrowsable(EditorBrowsableState.Never)> _
Public Class CPU


    Private _Manufacturer As String
    Private _Name As String
    Private _Description As String
    Private _ProcessorId As String
    Private _Revision As String

    Public Property Manufacturer() As String
        Get
            Return Me._Manufacturer
        End Get
        Friend Set(ByVal Value As String)
            Me._Manufacturer = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return Me._Name
        End Get
        Friend Set(ByVal Value As String)
            Me._Name = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return Me._Description
        End Get
        Friend Set(ByVal Value As String)
            Me._Description = Value
        End Set
    End Property

    Public Property ProcessorId() As String
        Get
            Return Me._ProcessorId
        End Get
        Friend Set(ByVal Value As String)
            Me._ProcessorId = Value
        End Set
    End Property

    Public Property Revision() As String
        Get
            Return Me._Revision
        End Get
        Friend Set(ByVal Value As String)
            Me._Revision = Value
        End Set
    End Property

    Public Sub New()
    End Sub

End Class

<EditorBrowsable(EditorBrowsableState.Never)> _
Public Class Disk


    Private _Signature As String

    Private _Model As String

    Public Property Model() As String
        Get
            Return Me._Model
        End Get
        Friend Set(ByVal Value As String)
            Me._Model = Value
        End Set
    End Property

    Public Property Signature() As String
        Get
            Return Me._Signature
        End Get
        Friend Set(ByVal Value As String)
            Me._Signature = Value
        End Set
    End Property

    Public Sub New()
    End Sub

End Class

''' <summary>
''' Year, Month and Day are kept as ChineseLunisolarCalendar values, where Month is the position in
''' the year counting a leap month as its own month, so a leap year has up to 13.
''' </summary>
Public Class Lunar
    Public ReadOnly Property Year() As Integer
        Get
            Return Me._Year
        End Get
    End Property

    Private _Year As Integer
    Public ReadOnly Property Month() As Integer
        Get
            Return Me._Month
        End Get
    End Property
    Private _Month As Integer
    Public ReadOnly Property Day() As Integer
        Get
            Return Me._Day
        End Get
    End Property
    Private _Day As Integer
    Private _Date As Date
    Public ReadOnly Property SolarDate() As Date
        Get
            Return Me._Date
        End Get
    End Property
    ''' <summary>
    ''' Turns the stored month index back into an ordinary month number. When the year has a leap
    ''' month at index L and Month ≥ L, it subtracts 1; for L = 5 (a leap month after the 4th),
    ''' index 5 shows as 4 and index 6 as 5.
    ''' </summary>
    Public ReadOnly Property LunarDate() As String
        Get
            '考虑闰月的影响
            If Me.IsLeapYear = True AndAlso Me.LeapMonth <= Me.Month Then
                Return Me.Year & "-" & Me.Month - 1 & "-" & Me.Day
            Else
                Return Me.Year & "-" & Me.Month & "-" & Me.Day
            End If

        End Get
    End Property

    ''' <summary>
    ''' Returns GetLeapMonth for the stored year: the index of the leap month, or 0 when the year
    ''' has none.
    ''' </summary>
    Public ReadOnly Property LeapMonth() As Integer
        Get
            Dim c As New Globalization.ChineseLunisolarCalendar
            Return c.GetLeapMonth(Me.Year)
        End Get
    End Property

    Public ReadOnly Property IsLeapMonth() As Boolean
        Get
            Dim c As New Globalization.ChineseLunisolarCalendar
            Return c.IsLeapMonth(Me.Year, Me.Month)
        End Get
    End Property

    Public ReadOnly Property IsLeapYear() As Boolean
        Get
            Dim c As New Globalization.ChineseLunisolarCalendar
            Return c.IsLeapYear(Me.Year)
        End Get
    End Property

    ''' <summary>
    ''' Converts a Gregorian date. Dates outside the calendar's supported range raise an exception
    ''' that reports the range; otherwise the year, month index and day come straight from the
    ''' calendar.
    ''' </summary>
    Public Sub New(ByVal [date] As Date)
        Me._Date = [date]
        Dim c As New Globalization.ChineseLunisolarCalendar
        If [date] > c.MaxSupportedDateTime OrElse [date] < c.MinSupportedDateTime Then
            MessageBox.Show("")
            Throw New Exception("参数日期时间不在支持的范围内,支持范围：" & c.MinSupportedDateTime.ToShortDateString & "到" & c.MaxSupportedDateTime.ToShortDateString)
        End If
        Me._Year = c.GetYear([date])
        Me._Month = c.GetMonth([date])
        Me._Day = c.GetDayOfMonth([date])
    End Sub

    ''' <summary>
    ''' Builds from an ordinary lunar month number M, with Leap selecting the leap copy of that
    ''' month. M is first converted to the calendar's month index, which is stored, and then the
    ''' Gregorian date is computed.
    ''' </summary>
    Public Sub New(ByVal Y As Integer, ByVal M As Integer, ByVal D As Integer, ByVal Leap As Boolean)


        Dim c As New Globalization.ChineseLunisolarCalendar

        ' With the leap month at index LP = 5, M = 4 becomes index 5 when Leap is set and stays 4
        ' when it is not. M = 6 becomes 7, and M = 3 stays 3.
        If c.IsLeapYear(Y) = True Then
            Dim LP As Integer = c.GetLeapMonth(Y)
            '需要考虑闰月 
            If LP = M + 1 Then
                If Leap <> False Then
                    M += 1
                End If
            ElseIf LP <= M Then
                M += 1
            End If

        End If

        ' Era 0 selects the calendar's current era. ToDateTime throws if the adjusted month or the
        ' day is out of range for that year.
        Me._Date = c.ToDateTime(Y, M, D, 0, 0, 0, 0, 0)
        Me._Year = Y
        Me._Month = M
        Me._Day = D
    End Sub

End Class
