' Stand-in for the Dotnetrix.Controls library (TabControlEX, TabPageEX, GroupBoxEX): small working
' WinForms subclasses written from the program's designer files; not the real library.
Imports System.Drawing
Imports System.Windows.Forms

Namespace Dotnetrix.Controls

    ''' <summary>How TabControlEX draws its tabs when it does not use visual styles.</summary>
    Public Enum TabAppearanceEX
        ''' <summary>Tabs as the base TabControl draws them.</summary>
        Normal = 0
        ''' <summary>Flat filled tabs with a thin border.</summary>
        Flat = 3
        ''' <summary>Filled tabs with a raised 3D border (MainForm's designer stores it as 4).</summary>
        Raised = 4
    End Enum

    ''' <summary>
    ''' A TabControl whose tabs are owner-drawn unless UseVisualStyles is True: the selected tab is
    ''' filled with SelectedTabColor and its text drawn in SelectedTabFontStyle; the others are
    ''' filled with BackColor.
    ''' </summary>
    Public Class TabControlEX
        Inherits TabControl

        Private _appearance As TabAppearanceEX = TabAppearanceEX.Normal
        Private _selectedTabColor As Color = SystemColors.Window
        Private _selectedTabFontStyle As FontStyle = FontStyle.Regular
        Private _useVisualStyles As Boolean = True

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        End Sub

        Public Shadows Property Appearance As TabAppearanceEX
            Get
                Return _appearance
            End Get
            Set(ByVal value As TabAppearanceEX)
                _appearance = value
                Invalidate()
            End Set
        End Property

        Public Property SelectedTabColor As Color
            Get
                Return _selectedTabColor
            End Get
            Set(ByVal value As Color)
                _selectedTabColor = value
                Invalidate()
            End Set
        End Property

        Public Property SelectedTabFontStyle As FontStyle
            Get
                Return _selectedTabFontStyle
            End Get
            Set(ByVal value As FontStyle)
                _selectedTabFontStyle = value
                Invalidate()
            End Set
        End Property

        ''' <summary>True: the base control draws the tabs; False: this class draws them.</summary>
        Public Property UseVisualStyles As Boolean
            Get
                Return _useVisualStyles
            End Get
            Set(ByVal value As Boolean)
                _useVisualStyles = value
                DrawMode = If(value, TabDrawMode.Normal, TabDrawMode.OwnerDrawFixed)
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
            Dim selected As Boolean = (e.Index = SelectedIndex)
            Dim bounds As Rectangle = GetTabRect(e.Index)
            Dim fill As Color = If(selected, SelectedTabColor, BackColor)
            If fill.A > 0 Then
                Using brush As New SolidBrush(fill)
                    e.Graphics.FillRectangle(brush, bounds)
                End Using
            End If
            If Appearance = TabAppearanceEX.Flat Then
                ControlPaint.DrawBorder(e.Graphics, bounds, SystemColors.ControlDark, ButtonBorderStyle.Solid)
            ElseIf Appearance = TabAppearanceEX.Raised Then
                ControlPaint.DrawBorder3D(e.Graphics, bounds, If(selected, Border3DStyle.Raised, Border3DStyle.Etched))
            End If
            Using tabFont As New Font(Font, If(selected, SelectedTabFontStyle, Font.Style))
                TextRenderer.DrawText(e.Graphics, TabPages(e.Index).Text, tabFont, bounds, TabPages(e.Index).ForeColor,
                                      TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine)
            End Using
            MyBase.OnDrawItem(e)
        End Sub
    End Class

    ''' <summary>A TabPage for TabControlEX.</summary>
    Public Class TabPageEX
        Inherits TabPage
    End Class

    ''' <summary>
    ''' A GroupBox whose caption is drawn in the visual style's colour when UseVisualStylesForeColor
    ''' is True, and in ForeColor when it is False.
    ''' </summary>
    Public Class GroupBoxEX
        Inherits GroupBox

        Private _useVisualStylesForeColor As Boolean = True

        Public Property UseVisualStylesForeColor As Boolean
            Get
                Return _useVisualStylesForeColor
            End Get
            Set(ByVal value As Boolean)
                _useVisualStylesForeColor = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim state As VisualStyles.GroupBoxState = If(Enabled, VisualStyles.GroupBoxState.Normal, VisualStyles.GroupBoxState.Disabled)
            If UseVisualStylesForeColor Then
                GroupBoxRenderer.DrawGroupBox(e.Graphics, ClientRectangle, Text, Font, state)
            Else
                GroupBoxRenderer.DrawGroupBox(e.Graphics, ClientRectangle, Text, Font, If(Enabled, ForeColor, SystemColors.GrayText), state)
            End If
        End Sub
    End Class

End Namespace
