#Region "Namespaces and Options"

Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Windows.Forms

#Region "Namespace"
#End Region

#End Region

'''<exclude />
Public Class LineControl

    ''' <summary>
    ''' Backing fields for Thickness and AntiAlias. The constructor sets them to 1 and True, and
    ''' neither setter checks the range of the value it stores.
    ''' </summary>
    Private ThicknessValue As Single
    Private IsAntiAliasValue As Boolean

#Region "Enums"
    ''' <summary>
    ''' Chooses which of the four draw routines OnPaint calls. Horizontal and Vertical run
    ''' through the control's centre, and the diagonals run from corner to corner.
    ''' </summary>
    Enum StraightLineTypes
        Horizontal
        Vertical
        DiagonalDescending
        DiagonalAscending
    End Enum

    Enum StraightLineStyles
        Solid
        Dash
        DashDot
        DashDotDot
        Dot
    End Enum

    Enum StraightLineCaps
        None
        Arrow
    End Enum

#End Region

    ''' <summary>
    ''' Backing fields for the line properties. Each property setter stores its value and calls
    ''' Invalidate, so the next paint reflects the change.
    ''' </summary>
    Private myLineType As StraightLineTypes
    Private myLineStyle As StraightLineStyles
    Private myLineStartCap As StraightLineCaps
    Private myLineEndCap As StraightLineCaps

    ''' <summary>
    ''' Holds a usable pen only while OnPaint runs. It is created at the start of each paint and
    ''' disposed at the end, so outside OnPaint it is Nothing or a disposed pen.
    ''' </summary>
    Protected pen As Pen

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor, True)
        ' Keeps the control out of tab order and click focus, since it only draws.
        SetStyle(ControlStyles.Selectable, False)

        ThicknessValue = 1
        IsAntiAliasValue = True

        ' This assignment must come after the SupportsTransparentBackColor style is set above,
        ' because Windows Forms rejects a transparent BackColor on a control without that
        ' style.
        MyBase.BackColor = Color.Transparent
        ' Each assignment goes through its property, so it also calls Invalidate, which does
        ' no harm before the control is shown.
        LineType = StraightLineTypes.Horizontal
        LineStyle = StraightLineStyles.Solid
        LineStartCap = StraightLineCaps.None
        LineEndCap = StraightLineCaps.None
    End Sub

#Region "Properties"
    Public Property AntiAlias() As Boolean
        Get
            Return IsAntiAliasValue
        End Get
        Set(ByVal Value As Boolean)
            IsAntiAliasValue = Value
            Invalidate()
        End Set
    End Property

    Public Property Thickness() As Single
        Get
            Return ThicknessValue
        End Get
        Set(ByVal Value As Single)
            ThicknessValue = Value
            Invalidate()
        End Set
    End Property

    Shadows Property LineType() As StraightLineTypes
        Get
            Return myLineType
        End Get
        Set(ByVal Value As StraightLineTypes)
            myLineType = Value
            Invalidate()
        End Set
    End Property

    Shadows Property LineStyle() As StraightLineStyles
        Get
            Return myLineStyle
        End Get
        Set(ByVal Value As StraightLineStyles)
            myLineStyle = Value
            Invalidate()
        End Set
    End Property

    Shadows Property LineStartCap() As StraightLineCaps
        Get
            Return myLineStartCap
        End Get
        Set(ByVal Value As StraightLineCaps)
            myLineStartCap = Value
            Invalidate()
        End Set
    End Property

    Shadows Property LineEndCap() As StraightLineCaps
        Get
            Return myLineEndCap
        End Get
        Set(ByVal Value As StraightLineCaps)
            myLineEndCap = Value
            Invalidate()
        End Set
    End Property


#End Region

#Region "Functions"
    Private Sub DrawCenteredHorizontalLine(ByVal g As Graphics)
        ' CInt rounds halves to even, so a height of 7 puts the line on row 4 and a height of
        ' 5 puts it on row 2.
        Dim Y As Integer = CInt(Me.Height / 2)
        g.DrawLine(pen, 0, Y, Me.Width, Y)
    End Sub

    Private Sub DrawCenteredVerticalLine(ByVal g As Graphics)
        Dim X As Integer = CInt(Me.Width / 2)
        g.DrawLine(pen, X, 0, X, Me.Height)
    End Sub

    Private Sub DrawCenteredDiagonalAscendingLine(ByVal g As Graphics)
        ' Runs from the bottom-left corner to the top-right, while the descending form below
        ' runs from top-left to bottom-right.
        g.DrawLine(pen, 0, Me.Height, Me.Width, 0)
    End Sub

    Private Sub DrawCenteredDiagonalDescendingLine(ByVal g As Graphics)
        g.DrawLine(pen, 0, 0, Me.Width, Me.Height)
    End Sub
#End Region

#Region "Overridden Methods"
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        ' A new pen is built from ForeColor and Thickness on every paint, so a changed
        ' ForeColor also shows on the next repaint.
        pen = New Pen(ForeColor, Thickness)

        Select Case LineStyle
            Case StraightLineStyles.Solid
                pen.DashStyle = Drawing2D.DashStyle.Solid
            Case StraightLineStyles.Dash
                pen.DashStyle = Drawing2D.DashStyle.Custom
                ' Dash pattern lengths are multiples of the pen width, so a Thickness of 2
                ' gives 8-pixel dashes with 4-pixel gaps.
                pen.DashPattern = New Single() {4, 2}
            Case StraightLineStyles.DashDot
                pen.DashStyle = Drawing2D.DashStyle.DashDot
            Case StraightLineStyles.DashDotDot
                pen.DashStyle = Drawing2D.DashStyle.DashDotDot
            Case StraightLineStyles.Dot
                pen.DashStyle = Drawing2D.DashStyle.Dot
        End Select

        'LineCap arrow
        Dim lCap1 As CustomLineCap
        Dim gp As New GraphicsPath
        ' Four segments form a closed arrowhead outline in cap units, which scale with pen
        ' width. The negative Y values reach back along the line from its end point.
        gp.AddLine(New Point(0, 0), New Point(-1, -3))
        gp.AddLine(New Point(-1, -3), New Point(0, -1))
        gp.AddLine(New Point(0, -1), New Point(1, -3))
        gp.AddLine(New Point(1, -3), New Point(0, 0))
        ' Passing Nothing as the fill path makes the cap draw only the outline traced by gp.
        lCap1 = New CustomLineCap(Nothing, gp)

        Select Case LineStartCap
            Case StraightLineCaps.None
                ' A flat cap ends the line exactly at its end point, with nothing drawn beyond
                ' it.
                pen.StartCap = LineCap.Flat
            Case StraightLineCaps.Arrow
                pen.CustomStartCap = lCap1
        End Select

        Dim lCap As CustomLineCap
        'LineCap arrow
        Dim BlueArrow As New GraphicsPath
        BlueArrow.AddLine(0, 0, -4, -4)
        BlueArrow.AddLine(0, 0, 4, -4)
        lCap = New CustomLineCap(Nothing, BlueArrow)

        Select Case LineEndCap
            Case StraightLineCaps.None
                pen.EndCap = LineCap.Flat
            Case StraightLineCaps.Arrow
                pen.CustomEndCap = lCap1
        End Select

        ' When AntiAlias is False, the Graphics keeps whatever smoothing mode it already has.
        If AntiAlias Then
            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
        End If

        Select Case LineType
            Case StraightLineTypes.Horizontal
                DrawCenteredHorizontalLine(e.Graphics)
            Case StraightLineTypes.Vertical
                DrawCenteredVerticalLine(e.Graphics)
            Case StraightLineTypes.DiagonalAscending
                DrawCenteredDiagonalAscendingLine(e.Graphics)
            Case StraightLineTypes.DiagonalDescending
                DrawCenteredDiagonalDescendingLine(e.Graphics)
        End Select

        ' These GDI+ objects are created on every paint, so releasing them here stops repeated
        ' repaints from piling up handles.
        pen.Dispose()
        gp.Dispose()
        lCap1.Dispose()
        BlueArrow.Dispose()
        lCap.Dispose()
    End Sub
#End Region

End Class
#Region "End Namespace"
#End Region
