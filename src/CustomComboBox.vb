Public Class CustomComboBox
    Inherits System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Border colour used by OnPaint; it stays black unless BorderColor is set.
    ''' </summary>
    Private m_BorderColor As Color = Color.Black ' Set this to whatever default you like

    Public Sub New()
        Me.SetStyle(ControlStyles.UserPaint, False)
        Me.DoubleBuffered = True ' .NET 2.0 or higher
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
    End Sub

    Public Property BorderColor() As Color
        Get
            Return m_BorderColor
        End Get
        Set(ByVal value As Color)
            m_BorderColor = value
        End Set
    End Property


    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' The solid border is drawn around e.ClipRectangle, the area being repainted, before the
        ' base class paints.
        ControlPaint.DrawBorder(e.Graphics, e.ClipRectangle, m_BorderColor, ButtonBorderStyle.Solid)
        MyBase.OnPaint(e)
    End Sub

End Class
