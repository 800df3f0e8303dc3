''' <summary>
''' A player button drawn from its ImageList: image 0 is the normal picture and image 1 the
''' pressed ("_press") picture, shown while the left mouse button is held on it. Set on the
''' player picture, it paints the part of ParentImage that lies behind it first, so the button
''' looks transparent over that picture.
''' </summary>
Public Class PlayerControlsButton
    Inherits System.Windows.Forms.Button

    Private Pressed As Boolean = False
    Private MyParentImage As Image
    Private MyShortText As String

    Public Sub New()
        SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.OptimizedDoubleBuffer Or
                 ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
    End Sub

    ''' <summary>
    ''' The picture this button sits on, drawn at the parent's origin (a picture box showing its
    ''' image unscaled). Only the part under the button is painted.
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property ParentImage() As Image
        Get
            Return MyParentImage
        End Get
        Set(ByVal value As Image)
            MyParentImage = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' A short form of the button's text, kept for the caller.
    ''' </summary>
    Public Property ShortText() As String
        Get
            Return MyShortText
        End Get
        Set(ByVal value As String)
            MyShortText = value
        End Set
    End Property

    ''' <summary>
    ''' Presses the button as a mouse press does: the pressed image shows and MouseDown handlers run.
    ''' </summary>
    Public Sub DoMouseDown(ByVal e As MouseEventArgs)
        OnMouseDown(e)
    End Sub

    ''' <summary>
    ''' Releases the button as a mouse release does: the normal image shows and MouseUp handlers run.
    ''' The caller clicks the button itself (PerformClick), so the mouse capture is let go first:
    ''' a button that still holds it counts a release over itself as a second click.
    ''' </summary>
    Public Sub DoMouseUp(ByVal e As MouseEventArgs)
        Capture = False
        OnMouseUp(e)
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal mevent As MouseEventArgs)
        If mevent.Button = MouseButtons.Left Then
            Pressed = True
            Invalidate()
        End If
        MyBase.OnMouseDown(mevent)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal mevent As MouseEventArgs)
        If mevent.Button = MouseButtons.Left Then
            Pressed = False
            Invalidate()
        End If
        MyBase.OnMouseUp(mevent)
    End Sub

    Protected Overrides Sub OnMouseCaptureChanged(ByVal e As EventArgs)
        ' A press that loses the capture (e.g. to a dialog) is no longer held.
        If Pressed AndAlso Not Capture AndAlso Control.MouseButtons <> MouseButtons.Left Then
            Pressed = False
            Invalidate()
        End If
        MyBase.OnMouseCaptureChanged(e)
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal pevent As PaintEventArgs)
        ' Back colour (a transparent one shows the parent's background), then the parent's
        ' picture behind the button.
        MyBase.OnPaintBackground(pevent)
        If MyParentImage IsNot Nothing Then pevent.Graphics.DrawImageUnscaled(MyParentImage, -Left, -Top)
    End Sub

    Protected Overrides Sub OnPaint(ByVal pevent As PaintEventArgs)
        Dim g As Graphics = pevent.Graphics

        ' The normal or pressed image, centred.
        If ImageList IsNot Nothing AndAlso ImageList.Images.Count > 0 Then
            Dim Index As Integer = If(Pressed AndAlso ImageList.Images.Count > 1, 1, 0)
            Dim Img As Image = ImageList.Images(Index)
            g.DrawImage(Img, (Width - Img.Width) \ 2, (Height - Img.Height) \ 2, Img.Width, Img.Height)
        ElseIf Image IsNot Nothing Then
            g.DrawImage(Image, (Width - Image.Width) \ 2, (Height - Image.Height) \ 2, Image.Width, Image.Height)
        End If

        ' The text, if any, inside the padding.
        If Text <> "" Then
            Dim r As New Rectangle(Padding.Left, Padding.Top, Width - Padding.Horizontal, Height - Padding.Vertical)
            Dim Flags As TextFormatFlags = TextFormatFlags.SingleLine Or TextFormatFlags.VerticalCenter
            Select Case TextAlign
                Case ContentAlignment.TopCenter, ContentAlignment.MiddleCenter, ContentAlignment.BottomCenter
                    Flags = Flags Or TextFormatFlags.HorizontalCenter
                Case ContentAlignment.TopRight, ContentAlignment.MiddleRight, ContentAlignment.BottomRight
                    Flags = Flags Or TextFormatFlags.Right
            End Select
            If AutoEllipsis Then Flags = Flags Or TextFormatFlags.EndEllipsis
            TextRenderer.DrawText(g, Text, Font, r, If(Enabled, ForeColor, SystemColors.GrayText), Flags)
        End If
    End Sub

End Class
