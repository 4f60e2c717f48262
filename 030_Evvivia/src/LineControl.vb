' Draws a straight line inside a transparent control: horizontal, vertical, or along either
' diagonal, in ForeColor with a set thickness and dash style. Each property setter stores its
' value and calls Invalidate, and ResizeRedraw also repaints on resize, so OnPaint runs after any
' change. On each paint, OnPaint strokes the line and builds a path covering a band of that
' thickness around it. It then assigns the path as the control's Region, so the visible and
' clickable area shrinks to the band. The Region is rebuilt on every paint, so it follows size and
' property changes.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' 线条控件
''' </summary>
<EditorBrowsable(EditorBrowsableState.Never)> _
Public Class LineControl
    Inherits Control

#Region "Constructor"

    ''' <summary>
    ''' Creates a new instance of the LineControl class.
    ''' </summary>
    Public Sub New()
        Me.Width = 100
        Me.Height = 30
        ' SupportsTransparentBackColor must be on before BackColor is set to Transparent below,
        ' because WinForms rejects a transparent back color otherwise. ResizeRedraw makes a resize
        ' repaint, which rebuilds the Region for the new client size.
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.ResizeRedraw, True)
        ' The line cannot take focus or be reached with Tab.
        Me.SetStyle(ControlStyles.Selectable, False)
        Me.BackColor = Color.Transparent
        DoubleBuffered = True
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' 宽度.
    ''' </summary>
    Public Property Thickness() As Integer
        Get
            Return ThicknessValue
        End Get
        Set(ByVal value As Integer)
            ' Values below 1 are raised to 1, e.g. 0 or -5 become 1, so the pen width and band
            ' size are never zero or negative.
            ThicknessValue = Math.Max(1, value)
            Me.Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' 方向.
    ''' </summary>
    Public Property Direction() As LineDirectionEnum
        Get
            Return DirectionValue
        End Get
        Set(ByVal value As LineDirectionEnum)
            DirectionValue = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' 样式
    ''' </summary>
    Public Property DashStyle() As DashStyleEnum
        Get
            Return DashStyleValue
        End Get
        Set(ByVal value As DashStyleEnum)
            DashStyleValue = value
            Me.Invalidate()
        End Set
    End Property

#End Region

#Region "Private Fields"

    Private DirectionValue As LineDirectionEnum
    Private ThicknessValue As Integer = 1
    Private DashStyleValue As DashStyleEnum = DashStyleEnum.Solid

#End Region

#Region "Methods"

    ''' <summary>
    ''' Draws the control.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)

        Dim regionPath As New GraphicsPath
        ' The pen width equals Thickness, so the stroke matches the width of the band added to
        ' regionPath.
        Dim pen As New Pen(Me.ForeColor, Thickness)
        pen.DashStyle = DashStyleValue

        ' Paint the control to screen.
        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias


        ' Each case both draws the line and adds its band shape to regionPath; a Direction value
        ' matching no case leaves the path empty, so the Region set below covers nothing.
        Select Case Direction
            Case LineDirectionEnum.DiagonalDescending
                Dim diagonalLength As Double
                Dim offsetY As Double
                Dim offsetX As Double
                ' The band's edges sit at a horizontal distance of t/2·d/h and a vertical distance
                ' of t/2·d/w from the diagonal. For example, with 100×30 and thickness 4, d≈104.4,
                ' offsetY≈6.96 and offsetX≈2.09, which gives the points (7,0), (100,28), (100,30),
                ' (93,30), (0,2), (0,0). A zero height or width counts as 1, so no offset is infinite.
                diagonalLength = (Me.ClientSize.Height ^ 2 +
                                  Me.ClientSize.Width ^ 2) ^ 0.5
                offsetY = (Me.Thickness / 2) * diagonalLength /
                                                Math.Max(1, Me.ClientSize.Height)
                offsetX = (Me.Thickness / 2) * diagonalLength /
                                                Math.Max(1, Me.ClientSize.Width)
                ' Create points that define line.
                Dim points(5) As Point
                points(0) = New Point(CInt(offsetY), 0)
                points(1) = New Point(Me.ClientSize.Width,
                        CInt(Me.ClientSize.Height - offsetX))
                points(2) = New Point(Me.ClientSize.Width,
                        Me.ClientSize.Height)
                points(3) = New Point(
                        CInt(Me.ClientSize.Width - offsetY),
                        Me.ClientSize.Height)
                points(4) = New Point(0, CInt(offsetX))
                points(5) = New Point(0, 0)
                e.Graphics.DrawLine(pen, points(5), points(2))
                ' Create line.
                regionPath.AddPolygon(points)

            ' Mirrors the descending case with y flipped; for 100×30 and thickness 4 the points
            ' are (7,30), (100,2), (100,0), (93,0), (0,28), (0,30), and the line runs from (0,30)
            ' to (100,0).
            Case LineDirectionEnum.DiagonalAscending
                Dim diagonalLength As Double
                Dim offsetY As Double
                Dim offsetX As Double
                diagonalLength = (Me.ClientSize.Height ^ 2 +
                                  Me.ClientSize.Width ^ 2) ^ 0.5
                offsetY = (Me.Thickness / 2) * diagonalLength /
                                                Math.Max(1, Me.ClientSize.Height)
                offsetX = (Me.Thickness / 2) * diagonalLength /
                                                Math.Max(1, Me.ClientSize.Width)
                ' Create points that define line.
                Dim points(5) As Point
                points(0) = New Point(CInt(offsetY), Me.ClientSize.Height)
                points(1) = New Point(Me.ClientSize.Width, CInt(offsetX))
                points(2) = New Point(Me.ClientSize.Width, 0)
                points(3) = New Point(
                        CInt(Me.ClientSize.Width - offsetY), 0)
                points(4) = New Point(0, CInt(Me.ClientSize.Height - offsetX))
                points(5) = New Point(0, Me.ClientSize.Height)
                e.Graphics.DrawLine(pen, points(5), points(2))
                ' Create line.
                regionPath.AddPolygon(points)

            Case LineDirectionEnum.Horizontal
                Dim centerY As Integer
                ' Integer division centres the band; e.g. height 30 and thickness 4 give centerY
                ' 15 and a rectangle starting at y 13, covering rows 13 to 16.
                centerY = Me.ClientSize.Height \ 2

                regionPath.AddRectangle(New Rectangle(0,
                   centerY - Thickness \ 2, Me.ClientSize.Width, Thickness))

                ' Paint line.
                e.Graphics.DrawLine(pen, 0, centerY, Me.ClientSize.Width,
                   centerY)
            Case LineDirectionEnum.Vertical
                Dim centerX As Integer
                ' E.g. width 100 and thickness 3 give centerX 50, so the band starts at x 49 (3\2
                ' is 1) and is 3 wide.
                centerX = Me.ClientSize.Width \ 2

                ' Paint line.
                e.Graphics.DrawLine(pen, centerX, 0, centerX,
                   Me.ClientSize.Height)
                regionPath.AddRectangle(New Rectangle(
                  centerX - Thickness \ 2, 0, Thickness, Me.Height))

        End Select

        Dim transparentPen As New Pen(Color.Transparent)
        ' Create region for line.
        e.Graphics.DrawPath(transparentPen, regionPath)
        ' A control Region clips both painting and mouse hit-testing, so the transparent area
        ' beside the line lets clicks reach whatever lies underneath.
        Me.Region = New Region(regionPath)
        ' Every paint creates new pens and a new path, so they are disposed here each time to
        ' avoid leaking GDI+ objects.
        pen.Dispose()
        transparentPen.Dispose()
        regionPath.Dispose()

    End Sub

#End Region

End Class
