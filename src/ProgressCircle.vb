''' <summary>
''' A spinning busy mark: NumberSpoke spokes from InnerCircleRadius to OuterCircleRadius, the
''' leading one in Color and the ones behind it fading out. While Active, a timer moves the lead
''' on by one spoke every RotationSpeed milliseconds.
''' </summary>
Public Class ProgressCircle
    Inherits System.Windows.Forms.Control

    ''' <summary>Ready-made sets of radii, spoke count and thickness.</summary>
    Public Enum StylePresets
        MacOSX
    End Enum

    Private WithEvents SpinTimer As New System.Windows.Forms.Timer()
    Private MyColor As Color = Color.DarkGray
    Private MyInnerCircleRadius As Integer = 5
    Private MyOuterCircleRadius As Integer = 11
    Private MyNumberSpoke As Integer = 12
    Private MySpokeThickness As Integer = 2
    Private MyStylePreset As StylePresets = StylePresets.MacOSX
    Private LeadSpoke As Integer = 0

    Public Sub New()
        SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.OptimizedDoubleBuffer Or
                 ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
        SpinTimer.Interval = 80
    End Sub

    ''' <summary>Starts (True) or stops (False) the spinning.</summary>
    Public Property Active() As Boolean
        Get
            Return SpinTimer.Enabled
        End Get
        Set(ByVal value As Boolean)
            SpinTimer.Enabled = value
            Invalidate()
        End Set
    End Property

    ''' <summary>Colour of the leading spoke; the others fade towards transparent.</summary>
    Public Property Color() As Color
        Get
            Return MyColor
        End Get
        Set(ByVal value As Color)
            MyColor = value
            Invalidate()
        End Set
    End Property

    Public Property InnerCircleRadius() As Integer
        Get
            Return MyInnerCircleRadius
        End Get
        Set(ByVal value As Integer)
            MyInnerCircleRadius = value
            Invalidate()
        End Set
    End Property

    Public Property OuterCircleRadius() As Integer
        Get
            Return MyOuterCircleRadius
        End Get
        Set(ByVal value As Integer)
            MyOuterCircleRadius = value
            Invalidate()
        End Set
    End Property

    Public Property NumberSpoke() As Integer
        Get
            Return MyNumberSpoke
        End Get
        Set(ByVal value As Integer)
            MyNumberSpoke = Math.Max(1, value)
            LeadSpoke = LeadSpoke Mod MyNumberSpoke
            Invalidate()
        End Set
    End Property

    Public Property SpokeThickness() As Integer
        Get
            Return MySpokeThickness
        End Get
        Set(ByVal value As Integer)
            MySpokeThickness = Math.Max(1, value)
            Invalidate()
        End Set
    End Property

    ''' <summary>Milliseconds between two steps of the spin.</summary>
    Public Property RotationSpeed() As Integer
        Get
            Return SpinTimer.Interval
        End Get
        Set(ByVal value As Integer)
            SpinTimer.Interval = Math.Max(1, value)
        End Set
    End Property

    ''' <summary>Sets radii, spoke count and thickness to the preset's.</summary>
    Public Property StylePreset() As StylePresets
        Get
            Return MyStylePreset
        End Get
        Set(ByVal value As StylePresets)
            MyStylePreset = value
            Select Case value
                Case StylePresets.MacOSX
                    SetShape(5, 11, 12, 2)
            End Select
        End Set
    End Property

    Private Sub SetShape(ByVal Inner As Integer, ByVal Outer As Integer, ByVal Spokes As Integer, ByVal Thickness As Integer)
        MyInnerCircleRadius = Inner
        MyOuterCircleRadius = Outer
        NumberSpoke = Spokes
        SpokeThickness = Thickness
    End Sub

    Private Sub SpinTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles SpinTimer.Tick
        LeadSpoke = (LeadSpoke + 1) Mod MyNumberSpoke
        Invalidate()
    End Sub

    ''' <summary>
    ''' Spokes go clockwise from the top; spoke i behind the lead gets alpha falling from 255 to
    ''' about a tenth of it. When not active all spokes are drawn faint.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim g As Graphics = e.Graphics
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        Dim cx As Single = ClientSize.Width / 2.0F
        Dim cy As Single = ClientSize.Height / 2.0F
        For i As Integer = 0 To MyNumberSpoke - 1
            Dim Angle As Double = 2 * Math.PI * i / MyNumberSpoke - Math.PI / 2
            Dim Behind As Integer = (LeadSpoke - i + MyNumberSpoke) Mod MyNumberSpoke
            Dim Alpha As Integer = If(Active, 255 - CInt(230 * Behind / MyNumberSpoke), 40)
            Using p As New Pen(Color.FromArgb(Alpha * MyColor.A \ 255, MyColor), MySpokeThickness)
                p.StartCap = Drawing2D.LineCap.Round
                p.EndCap = Drawing2D.LineCap.Round
                g.DrawLine(p, cx + CSng(MyInnerCircleRadius * Math.Cos(Angle)), cy + CSng(MyInnerCircleRadius * Math.Sin(Angle)),
                           cx + CSng(MyOuterCircleRadius * Math.Cos(Angle)), cy + CSng(MyOuterCircleRadius * Math.Sin(Angle)))
            End Using
        Next
        MyBase.OnPaint(e)
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then SpinTimer.Dispose()
        MyBase.Dispose(disposing)
    End Sub

End Class
