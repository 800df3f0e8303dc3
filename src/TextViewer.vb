''' <summary>
''' Read-only text window (the build log, a record's full text). The caller sets the title and
''' RichTextBox1's text, then calls ShowDialogCentered.
''' </summary>
Public Class TextViewer

    ' Show the dialog centered on the main form.
    ' For proper centering, the default Windows method of starting the form must be set to Manual in the designer.
    Public Sub ShowDialogCentered()
        CenterMe()
        RichTextBox1.SelectionStart = 0
        RichTextBox1.ScrollToCaret()
        ' The window that opened the viewer (MainForm or the metadata dialog) owns it, so closing
        ' the viewer returns to that window.
        Dim OwnerForm As Form = Form.ActiveForm
        If OwnerForm Is Nothing OrElse OwnerForm Is Me Then OwnerForm = MainForm
        Me.ShowDialog(OwnerForm)
    End Sub

    Private Sub CloseViewerButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloseViewerButton.Click
        Me.Close()
    End Sub

    ' Centres the form on MainForm and keeps it on the screen, as ConversionForm.CenterMe does.
    Private Sub CenterMe()
        If MainForm.WindowState = FormWindowState.Minimized Then
            MainForm.WindowState = FormWindowState.Normal
        End If

        Me.Location = New Point(CInt(MainForm.Location.X + (MainForm.Width / 2) - (Me.Width / 2)),
                                CInt(MainForm.Location.Y + (MainForm.Height / 2) - (Me.Height / 2)))
        Me.TopLevel = True

        Dim r As System.Windows.Forms.Screen = Screen.FromControl(Me)
        If (Me.Left + Me.Width) >= r.WorkingArea.Right Then Me.Left = CInt(r.WorkingArea.Right - Me.Width)
        If (Me.Top + Me.Height) >= r.WorkingArea.Bottom Then Me.Top = CInt(r.WorkingArea.Bottom - Me.Height)
        If Me.Left < r.WorkingArea.Left Then Me.Left = r.WorkingArea.Left
        If Me.Top < r.WorkingArea.Top Then Me.Top = r.WorkingArea.Top
    End Sub

End Class
