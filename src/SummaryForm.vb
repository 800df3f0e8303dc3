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
        If (Me.Left + Me.Width) >= r.WorkingArea.Right Then Me.Left = CInt(r.WorkingArea.Right - Me.Width)
        If (Me.Top + Me.Height) >= r.WorkingArea.Bottom Then Me.Top = CInt(r.WorkingArea.Bottom - Me.Height)
        If Me.Left < r.WorkingArea.Left Then Me.Left = r.WorkingArea.Left
        If Me.Top < r.WorkingArea.Top Then Me.Top = r.WorkingArea.Top
    End Sub

End Class
