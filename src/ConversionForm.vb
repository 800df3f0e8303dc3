Public Class ConversionForm

    ' Show the dialog centered on the main form.
    ' For proper centering, the default Windows method of starting the form must be set to Manual in the designer.
    Public Sub ShowDialogCentered()

        CenterMe()
        Me.ShowDialog(MainForm)
    End Sub

    ' Show the dialog centered on the main form.
    ' For proper centering, the default Windows method of starting the form must be set to Manual in the designer.
    Public Sub ShowCentered()
        ' Cancel leaves DialogResult set to Cancel on the hidden form, so it is reset to None
        ' before a modeless show; otherwise a stale Cancel from an earlier run would still be
        ' readable.
        Me.DialogResult = DialogResult.None
        CenterMe()
        Me.Show(MainForm)
    End Sub

    Private Sub CancelConversionButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelConversionButton.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub


    ''' <summary>
    ''' Cancelling the close and hiding instead keeps this instance alive so it can be shown again.
    ''' Setting DialogResult to Cancel gives closing through the title bar or Alt+F4 the same result
    ''' as the Cancel button, so a modal ShowDialog returns Cancel either way.
    ''' </summary>
    Private Sub ConversionForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = Windows.Forms.CloseReason.UserClosing Then
            e.Cancel = True
            DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Hide()
        End If
    End Sub


    ' I absolutely hate implementing forms and dialogs this way... but this is what you HAVE to do to get a form
    ' to reliably center itself on a parent form
    Public Sub CenterMe()
        Dim x As Integer
        Dim y As Integer
        Dim w As Integer
        Dim h As Integer
        Dim r As System.Windows.Forms.Screen

        ' A minimized window reports an off-screen location, so MainForm is restored first to get
        ' real coordinates to centre on.
        If MainForm.WindowState = FormWindowState.Minimized Then
            MainForm.WindowState = FormWindowState.Normal
        End If

        x = MainForm.Location.X
        y = MainForm.Location.Y
        w = MainForm.Width
        h = MainForm.Height

        ' Example: MainForm at (100, 50) and 800x600, with this form 220x140, gives x = 100 + 400
        ' - 110 = 390 and y = 50 + 300 - 70 = 280.
        Me.Location = New Point(CInt(x + (w / 2) - (Me.Width / 2)), CInt(y + (h / 2) - (Me.Height / 2)))
        Me.TopLevel = True

        r = Screen.FromControl(Me)

        ' Check to see if the form goes beyond the right or bottom edge of the screen
        If (Me.Left + Me.Width) >= r.WorkingArea.Right Then Me.Left = CInt(r.WorkingArea.Right - Me.Width)
        ' The right and bottom checks compare against the working area's right and bottom edges,
        ' pulling the form back so its far edge sits at that limit.
        If (Me.Top + Me.Height) >= r.WorkingArea.Bottom Then Me.Top = CInt(r.WorkingArea.Bottom - Me.Height)

        ' Check to see if the form goes beyond the left or top edge of the screen 
        If Me.Left < r.WorkingArea.Left Then Me.Left = r.WorkingArea.Left
        ' The left and top checks run last, so when the form is larger than the working area its
        ' top-left corner wins and stays on screen.
        If Me.Top < r.WorkingArea.Top Then Me.Top = r.WorkingArea.Top
    End Sub


End Class
