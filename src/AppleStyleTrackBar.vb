' Draws a slider entirely in OnPaint and lets the user set its value with the mouse. PositionOf
' turns a value into a pixel position along the bar, and ValueAt turns a mouse point back into a
' value. Both use the same TrackStart and TrackEnd, so the drawn tracker and hit-testing line up.
' Along, Across, Rect and PointAt describe positions as along the bar and across it, then swap X
' and Y for a vertical bar, so one layout serves both orientations. A left-button press captures
' the mouse, and each move while dragging goes through MoveTo, which sets Value and raises Scroll.
' The property setters only store the value and repaint.
Namespace XComponent.SliderBar

    ''' <summary>
    ''' A flat slider: a thin track line, filled up to the value in TrackLineValueColor, with a
    ''' round tracker at the value. Clicking or dragging on the bar moves the value and raises Scroll;
    ''' setting Value in code only repaints.
    ''' </summary>
    Public Class AppleStyleTrackBar
        Inherits System.Windows.Forms.Control

        ''' <summary>Raised when the user moves the value by clicking or dragging.</summary>
        Public Event Scroll As EventHandler

        ''' <summary>
        ''' The Minimum, Maximum and Value setters together keep Minimum &lt;= Value &lt;= Maximum
        ''' at all times.
        ''' </summary>
        Private MyMinimum As Integer = 0
        Private MyMaximum As Integer = 100
        Private MyValue As Integer = 0
        Private MyOrientation As Orientation = Orientation.Horizontal
        Private MyBorderColor As Color = SystemColors.ActiveBorder
        Private MyIndentHeight As Integer = 6
        Private MyIndentWidth As Integer = 6
        Private MyShowFocus As Boolean = True
        Private MyTextTickStyle As TickStyle = TickStyle.None
        Private MyTickStyle As TickStyle = TickStyle.None
        Private MyTickColor As Color = Color.Gray
        Private MyTickHeight As Integer = 4
        Private MyTrackerColor As Color = Color.White
        Private MyTrackerSize As New Size(8, 8)
        Private MyTrackLineColor As Color = Color.Gray
        Private MyTrackLineHeight As Integer = 4
        Private MyTrackLineValueColor As Color = Color.DimGray
        ''' <summary>
        ''' Set only by a left-button press and cleared on its release; OnMouseMove ignores movement
        ''' unless it is set.
        ''' </summary>
        Private Dragging As Boolean = False

        Public Sub New()
            ' UserPaint with AllPaintingInWmPaint leaves every pixel to OnPaint, and double
            ' buffering stops the flicker. ResizeRedraw is needed because the whole layout is
            ' computed from ClientSize. SupportsTransparentBackColor allows a transparent
            ' BackColor.
            SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.OptimizedDoubleBuffer Or
                     ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
        End Sub

#Region "Properties"
        Public Property Minimum() As Integer
            Get
                Return MyMinimum
            End Get
            Set(ByVal value As Integer)
                MyMinimum = value
                ' Raising Maximum and Value to the new minimum keeps the range valid. The fields
                ' are written directly, so there is no second clamp and Scroll is not raised.
                If MyMaximum < value Then MyMaximum = value
                If MyValue < value Then MyValue = value
                Invalidate()
            End Set
        End Property

        Public Property Maximum() As Integer
            Get
                Return MyMaximum
            End Get
            Set(ByVal value As Integer)
                MyMaximum = value
                ' The mirror of the Minimum setter: lowering Maximum pulls Minimum and Value down
                ' with it.
                If MyMinimum > value Then MyMinimum = value
                If MyValue > value Then MyValue = value
                Invalidate()
            End Set
        End Property

        ''' <summary>The value, kept within Minimum..Maximum.</summary>
        Public Property Value() As Integer
            Get
                Return MyValue
            End Get
            Set(ByVal value As Integer)
                ' Out-of-range values are clamped, not rejected. For example, 150 with a range of
                ' 0..100 becomes 100. Setting Value in code never raises Scroll.
                value = Math.Max(MyMinimum, Math.Min(MyMaximum, value))
                ' Repaints only on a real change.
                If value <> MyValue Then
                    MyValue = value
                    Invalidate()
                End If
            End Set
        End Property

        Public Property Orientation() As Orientation
            Get
                Return MyOrientation
            End Get
            Set(ByVal value As Orientation)
                MyOrientation = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Outline of the track line and the tracker.</summary>
        Public Property BorderColor() As Color
            Get
                Return MyBorderColor
            End Get
            Set(ByVal value As Color)
                MyBorderColor = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Margin across the bar (above and below a horizontal bar).</summary>
        Public Property IndentHeight() As Integer
            Get
                Return MyIndentHeight
            End Get
            Set(ByVal value As Integer)
                MyIndentHeight = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Margin along the bar (left and right of a horizontal bar), besides half the tracker.</summary>
        Public Property IndentWidth() As Integer
            Get
                Return MyIndentWidth
            End Get
            Set(ByVal value As Integer)
                MyIndentWidth = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Draws a focus rectangle while the bar has the focus.</summary>
        Public Property ShowFocus() As Boolean
            Get
                Return MyShowFocus
            End Get
            Set(ByVal value As Boolean)
                MyShowFocus = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Where the tick values are written (in Font and ForeColor).</summary>
        Public Property TextTickStyle() As TickStyle
            Get
                Return MyTextTickStyle
            End Get
            Set(ByVal value As TickStyle)
                MyTextTickStyle = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Where the tick marks are drawn: one every tenth of the range.</summary>
        Public Property TickStyle() As TickStyle
            Get
                Return MyTickStyle
            End Get
            Set(ByVal value As TickStyle)
                MyTickStyle = value
                Invalidate()
            End Set
        End Property

        Public Property TickColor() As Color
            Get
                Return MyTickColor
            End Get
            Set(ByVal value As Color)
                MyTickColor = value
                Invalidate()
            End Set
        End Property

        Public Property TickHeight() As Integer
            Get
                Return MyTickHeight
            End Get
            Set(ByVal value As Integer)
                MyTickHeight = value
                Invalidate()
            End Set
        End Property

        Public Property TrackerColor() As Color
            Get
                Return MyTrackerColor
            End Get
            Set(ByVal value As Color)
                MyTrackerColor = value
                Invalidate()
            End Set
        End Property

        Public Property TrackerSize() As Size
            Get
                Return MyTrackerSize
            End Get
            Set(ByVal value As Size)
                MyTrackerSize = value
                Invalidate()
            End Set
        End Property

        Public Property TrackLineColor() As Color
            Get
                Return MyTrackLineColor
            End Get
            Set(ByVal value As Color)
                MyTrackLineColor = value
                Invalidate()
            End Set
        End Property

        Public Property TrackLineHeight() As Integer
            Get
                Return MyTrackLineHeight
            End Get
            Set(ByVal value As Integer)
                MyTrackLineHeight = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Colour of the track line from Minimum up to Value.</summary>
        Public Property TrackLineValueColor() As Color
            Get
                Return MyTrackLineValueColor
            End Get
            Set(ByVal value As Color)
                MyTrackLineValueColor = value
                Invalidate()
            End Set
        End Property
#End Region

#Region "Geometry"
        Private ReadOnly Property Horizontal() As Boolean
            Get
                Return MyOrientation = Orientation.Horizontal
            End Get
        End Property

        ''' <summary>Length along the bar and thickness across it.</summary>
        Private ReadOnly Property Along() As Integer
            Get
                Return If(Horizontal, ClientSize.Width, ClientSize.Height)
            End Get
        End Property

        Private ReadOnly Property Across() As Integer
            Get
                Return If(Horizontal, ClientSize.Height, ClientSize.Width)
            End Get
        End Property

        ''' <summary>First and last positions along the bar that the tracker centre can reach.</summary>
        Private ReadOnly Property TrackStart() As Integer
            Get
                ' The tracker centre stops half a tracker short of the indent so the circle is not
                ' clipped. For example, IndentWidth 6 with a tracker 8 wide gives 6 + 4 = 10.
                Return MyIndentWidth + If(Horizontal, MyTrackerSize.Width, MyTrackerSize.Height) \ 2
            End Get
        End Property

        Private ReadOnly Property TrackEnd() As Integer
            Get
                ' With Along 200 this is 199 - 10 = 189. Math.Max keeps the track length at zero
                ' or more when the control is too small.
                Return Math.Max(TrackStart, Along - 1 - TrackStart)
            End Get
        End Property

        ''' <summary>Position along the bar of a value (a vertical bar runs from the bottom up).</summary>
        Private Function PositionOf(ByVal v As Integer) As Integer
            ' An empty range (Maximum = Minimum) puts every value at TrackStart instead of
            ' dividing by zero. For example, v = 50 in 0..100 with track 10..189 gives 10 +
            ' Round(0.5 * 179) = 10 + 90 = 100.
            Dim Fraction As Double = If(MyMaximum > MyMinimum, (v - MyMinimum) / CDbl(MyMaximum - MyMinimum), 0.0)
            Dim p As Integer = TrackStart + CInt(Math.Round(Fraction * (TrackEnd - TrackStart)))
            ' A vertical bar is mirrored so that Minimum sits at the bottom.
            Return If(Horizontal, p, Along - 1 - p)
        End Function

        ''' <summary>Value at a client point, clamped to the range.</summary>
        Private Function ValueAt(ByVal pt As Point) As Integer
            ' Undoes the vertical mirroring of PositionOf so that both functions use the same
            ' along coordinate.
            Dim p As Integer = If(Horizontal, pt.X, Along - 1 - pt.Y)
            ' A collapsed track has no length to divide by, so every point maps to Minimum.
            If TrackEnd <= TrackStart Then Return MyMinimum
            Dim Fraction As Double = (p - TrackStart) / CDbl(TrackEnd - TrackStart)
            ' Clicks in the margins or outside the control (while captured) clamp to Minimum or
            ' Maximum.
            Fraction = Math.Max(0.0, Math.Min(1.0, Fraction))
            ' For example, a click at p = 100 on track 10..189 gives 90 / 179 ≈ 0.503, and 0.503 *
            ' 100 rounds to 50.
            Return MyMinimum + CInt(Math.Round(Fraction * (MyMaximum - MyMinimum)))
        End Function

        ''' <summary>Rectangle from along/across coordinates, turned for a vertical bar.</summary>
        Private Function Rect(ByVal a As Integer, ByVal c As Integer, ByVal LengthAlong As Integer, ByVal LengthAcross As Integer) As Rectangle
            ' Horizontal keeps the order given; vertical swaps the position and the size pairs.
            If Horizontal Then Return New Rectangle(a, c, LengthAlong, LengthAcross)
            Return New Rectangle(c, a, LengthAcross, LengthAlong)
        End Function
#End Region

#Region "Painting"
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            ' The line and the tracker are centred across the control.
            Dim Middle As Integer = Across \ 2
            Dim LineTop As Integer = Middle - MyTrackLineHeight \ 2

            ' Ticks and tick values: one every tenth of the range.
            If MyTickStyle <> TickStyle.None OrElse MyTextTickStyle <> TickStyle.None Then
                Dim TrackerAcross As Integer = If(Horizontal, MyTrackerSize.Height, MyTrackerSize.Width)
                Dim Near As Integer = Middle - Math.Max(TrackerAcross, MyTrackLineHeight) \ 2 - MyIndentHeight
                ' Adding 1 before halving rounds odd thicknesses toward the far side. For the same
                ' numbers Far = 15 + 4 + 6 = 25.
                Dim Far As Integer = Middle + (Math.Max(TrackerAcross, MyTrackLineHeight) + 1) \ 2 + MyIndentHeight
                Using TickPen As New Pen(MyTickColor), TextBrush As New SolidBrush(ForeColor)
                    For i As Integer = 0 To 10
                        ' Eleven ticks at rounded tenths of the range. With 0..100 they are 0, 10,
                        ' …, 100. With a range under 10, several ticks round to the same value and
                        ' are drawn on top of each other.
                        Dim v As Integer = MyMinimum + CInt(Math.Round((MyMaximum - MyMinimum) * i / 10.0))
                        Dim p As Integer = PositionOf(v)
                        If MyTickStyle = TickStyle.TopLeft OrElse MyTickStyle = TickStyle.Both Then
                            g.DrawLine(TickPen, PointAt(p, Near - MyTickHeight), PointAt(p, Near))
                        End If
                        If MyTickStyle = TickStyle.BottomRight OrElse MyTickStyle = TickStyle.Both Then
                            g.DrawLine(TickPen, PointAt(p, Far), PointAt(p, Far + MyTickHeight))
                        End If
                        ' Measured once per tick and shared by both text sides.
                        Dim Label As String = v.ToString()
                        Dim LabelSize As Size = TextRenderer.MeasureText(Label, Font)
                        If MyTextTickStyle = TickStyle.TopLeft OrElse MyTextTickStyle = TickStyle.Both Then
                            ' Text goes beyond the end of the tick mark so the two do not overlap.
                            DrawTickText(g, Label, LabelSize, TextBrush, p, Near - MyTickHeight, True)
                        End If
                        If MyTextTickStyle = TickStyle.BottomRight OrElse MyTextTickStyle = TickStyle.Both Then
                            DrawTickText(g, Label, LabelSize, TextBrush, p, Far + MyTickHeight, False)
                        End If
                    Next
                End Using
            End If

            ' Track line: the whole line, then the part up to the value.
            Dim LineRect As Rectangle = Rect(TrackStart, LineTop, TrackEnd - TrackStart, MyTrackLineHeight)
            ' The filled part runs from TrackStart to the value on a horizontal bar. On a vertical
            ' bar it runs from the value down to the bottom end, because values grow upward. That
            ' is why the vertical rectangle is built directly rather than through Rect.
            Dim ValuePos As Integer = PositionOf(MyValue)
            Dim ValueRect As Rectangle = If(Horizontal,
                                            Rect(TrackStart, LineTop, ValuePos - TrackStart, MyTrackLineHeight),
                                            New Rectangle(LineTop, ValuePos, MyTrackLineHeight, Along - 1 - TrackStart - ValuePos))
            Using b As New SolidBrush(MyTrackLineColor)
                g.FillRectangle(b, LineRect)
            End Using
            ' At Minimum the filled part has zero size, so no fill is drawn.
            If ValueRect.Width > 0 AndAlso ValueRect.Height > 0 Then
                Using b As New SolidBrush(MyTrackLineValueColor)
                    g.FillRectangle(b, ValueRect)
                End Using
            End If
            ' The outline is drawn after both fills so it stays on top of them.
            Using p As New Pen(MyBorderColor)
                g.DrawRectangle(p, LineRect)
            End Using

            ' Tracker centred on the value.
            Dim Centre As Point = PointAt(ValuePos, Middle)
            ' The tracker rectangle uses TrackerSize as given in both orientations, while
            ' TrackStart picks the width or the height by orientation.
            Dim TrackerRect As New Rectangle(Centre.X - MyTrackerSize.Width \ 2, Centre.Y - MyTrackerSize.Height \ 2, MyTrackerSize.Width, MyTrackerSize.Height)
            ' A disabled bar shows the tracker in the system control colour instead of
            ' TrackerColor.
            Using b As New SolidBrush(If(Enabled, MyTrackerColor, SystemColors.Control)), p As New Pen(MyBorderColor)
                g.FillEllipse(b, TrackerRect)
                g.DrawEllipse(p, TrackerRect)
            End Using

            ' The focus rectangle frames the whole client area, not just the track.
            If MyShowFocus AndAlso Focused Then
                ControlPaint.DrawFocusRectangle(g, ClientRectangle)
            End If
            ' Called last, so Paint event handlers draw over the slider.
            MyBase.OnPaint(e)
        End Sub

        ''' <summary>Point from along/across coordinates.</summary>
        Private Function PointAt(ByVal a As Integer, ByVal c As Integer) As Point
            Return If(Horizontal, New Point(a, c), New Point(c, a))
        End Function

        ''' <summary>Writes a tick value beside the tick, on the near or far side of the line.</summary>
        Private Sub DrawTickText(ByVal g As Graphics, ByVal Label As String, ByVal LabelSize As Size, ByVal b As Brush, ByVal p As Integer, ByVal c As Integer, ByVal NearSide As Boolean)
            Dim x, y As Integer
            If Horizontal Then
                ' On a horizontal bar the label is centred on the tick. On the near side it ends
                ' at c, and on the far side it starts at c.
                x = p - LabelSize.Width \ 2
                y = If(NearSide, c - LabelSize.Height, c)
            Else
                ' The vertical case is the same with the axes swapped.
                x = If(NearSide, c - LabelSize.Width, c)
                y = p - LabelSize.Height \ 2
            End If
            g.DrawString(Label, Font, b, x, y)
        End Sub
#End Region

#Region "Mouse"
        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If e.Button = MouseButtons.Left Then
                Dragging = True
                ' Capturing keeps mouse moves arriving after the pointer leaves the control, so a
                ' drag past either end clamps to the limit.
                Capture = True
                ' A click jumps the value straight to the pointer, with no stepping.
                MoveTo(e.Location)
            End If
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            ' The button check skips moves that arrive without the left button still down.
            If Dragging AndAlso e.Button = MouseButtons.Left Then MoveTo(e.Location)
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            If Dragging AndAlso e.Button = MouseButtons.Left Then
                Dragging = False
                ' Releases the capture taken in OnMouseDown.
                Capture = False
            End If
        End Sub

        ''' <summary>Sets the value under the mouse and tells the form.</summary>
        Private Sub MoveTo(ByVal pt As Point)
            ' Goes through the Value setter, so the result is clamped and the bar repaints only on
            ' change.
            Value = ValueAt(pt)
            ' Raised on every drag move, even when the value did not change.
            RaiseEvent Scroll(Me, EventArgs.Empty)
        End Sub
#End Region

    End Class

End Namespace
