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
        ' The solid border is drawn around the control's client area, after the
        ' base class paints.
        MyBase.OnPaint(e)
        ControlPaint.DrawBorder(e.Graphics, Me.ClientRectangle, m_BorderColor, ButtonBorderStyle.Solid)
    End Sub

End Class
