''' <summary>
''' Summary of the files that were rejected or must be converted: a message, a grid of numbered
''' files with a note each, and up to three buttons whose text, visibility and DialogResult the
''' caller sets before each showing.
''' </summary>
Public Class SummaryForm

    ' Show the dialog centered on the main form.
    ' For proper centering, the default Windows method of starting the form must be set to Manual in the designer.
    Public Sub ShowDialogCentered()
        CenterMe()
        Me.ShowDialog(MainForm)
    End Sub

    ' Centres the form on MainForm and keeps it on the screen, as ConversionForm.CenterMe does.
    Public Sub CenterMe()
        If MainForm.WindowState = FormWindowState.Minimized Then
            MainForm.WindowState = FormWindowState.Normal
        End If

        Me.Location = New Point(CInt(MainForm.Location.X + (MainForm.Width / 2) - (Me.Width / 2)),
                                CInt(MainForm.Location.Y + (MainForm.Height / 2) - (Me.Height / 2)))
        Me.TopLevel = True

        Dim r As System.Windows.Forms.Screen = Screen.FromControl(Me)
        If (Me.Left + Me.Width) >= r.WorkingArea.Width Then Me.Left = CInt(r.WorkingArea.Width - Me.Width)
        If (Me.Top + Me.Height) >= r.WorkingArea.Height Then Me.Top = CInt(r.WorkingArea.Height - Me.Height)
        If Me.Left < 0 Then Me.Left = 0
        If Me.Top < 0 Then Me.Top = 0
    End Sub

End Class
