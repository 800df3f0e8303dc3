''' <summary>
''' One form instance serves every dialog kind: each public method reshapes the designer layout,
''' shows the form modally over MainForm, then puts the buttons, columns and panel height back so
''' that the next call starts from the same layout.
''' </summary>
Public Class MessageBoxEx

    ''' <summary>
    ''' Clicking a button with a DialogResult hands that value to ShowDialog as its return.
    ''' OK_Button carries OK, Yes or Retry depending on which method set it up.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Always returns Ok, whatever way the dialog was closed.
    ''' </summary>
    Public Function MyMsgBox(ByVal MyMessage As String, ByVal MyStyle As MsgBoxStyle, ByVal MyTitle As String) As MsgBoxResult

        'Main MsgBox function, accepts all parameters
        CheckBox.Visible = False
        ' RowStyles(1) is the 23-pixel checkbox row. Taking that much off the panel hides the
        ' empty row while the checkbox is not shown.
        Dim ButtonHeight As Integer = MyTableLayoutPanel.RowStyles(1).Height
        Dim NewHeight As Integer = MyTableLayoutPanel.Height - ButtonHeight
        ' For example, a 60-pixel panel becomes 37. The same ButtonHeight is added back after
        ' ShowDialog, so the shrink and the restore must stay paired.
        MyTableLayoutPanel.Size = New Size(MyTableLayoutPanel.Width, NewHeight)


        MessageLabel.Text = MyMessage 'label must be auto-size
        ' The label is auto-sized, so its width is only known after the text is set. The 60 clears
        ' the 54-pixel PictureBox and the 15 is right margin. A 200-pixel label gives 275; a short
        ' one is raised to the 140 floor.
        Dim NewWidth As Integer = 60 + MessageLabel.Width + 15
        NewWidth = Math.Max(NewWidth, 140)
        ' Example: a 13-pixel label over a 37-pixel panel gives 42+13+12+37 = 104, which Math.Max
        ' lifts to 123.
        NewHeight = 42 + MessageLabel.Height + 12 + NewHeight
        NewHeight = Math.Max(NewHeight, 123)
        Me.Size = New Size(NewWidth, NewHeight)
        Me.Text = MyTitle

        ' Plain equality means only a bare icon style matches. A style combined with button flags,
        ' or OkOnly, matches no branch. The picture then keeps whatever image an earlier call
        ' left, and no sound plays.
        If MyStyle = MsgBoxStyle.Critical Then
            SetPicture(System.Drawing.SystemIcons.Hand.ToBitmap())
            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Hand)
        ElseIf MyStyle = MsgBoxStyle.Exclamation Then
            SetPicture(System.Drawing.SystemIcons.Exclamation.ToBitmap())
            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)
        ElseIf MyStyle = MsgBoxStyle.Information Then
            SetPicture(System.Drawing.SystemIcons.Information.ToBitmap())
            ' Information pairs its icon with the Asterisk sound, since SystemSounds has no
            ' Information member.
            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)
        ElseIf MyStyle = MsgBoxStyle.Question Then
            SetPicture(System.Drawing.SystemIcons.Question.ToBitmap())
            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Question)
        End If

        ' Centring must come after the final Me.Size, because CenterMe uses the form's width and
        ' height.
        CenterMe()

        ' ShowDialog only hides a modal form rather than disposing it, which lets the lines after
        ' it restore the layout and lets the instance be shown again.
        Me.ShowDialog(MainForm)

        CheckBox.Visible = False

        ' This reverses the earlier shrink, so the next call measures from the full height again.
        NewHeight = MyTableLayoutPanel.Height + ButtonHeight
        MyTableLayoutPanel.Size = New Size(MyTableLayoutPanel.Width, NewHeight)

        Return MsgBoxResult.Ok

    End Function

    Public Function MyMsgBoxYN(ByVal MyMessage As String, ByVal MyStyle As MsgBoxStyle, ByVal MyTitle As String) As MsgBoxResult


        CheckBox.Visible = False
        Dim ButtonHeight As Integer = MyTableLayoutPanel.RowStyles(1).Height
        Dim NewHeight As Integer = MyTableLayoutPanel.Height - ButtonHeight
        MyTableLayoutPanel.Size = New Size(MyTableLayoutPanel.Width, NewHeight)

        ' OK_Button is reused as Yes. Its text and DialogResult are reset to OK just before the
        ' method returns.
        OK_Button.Text = "Yes"
        OK_Button.DialogResult = Windows.Forms.DialogResult.Yes

        ' The No button is built on every call and disposed after the dialog closes, so the panel
        ' holds only OK_Button between calls.
        Dim NoButton As New Button
        NoButton.Text = "No"
        NoButton.Name = "NoButton"
        NoButton.Anchor = Windows.Forms.AnchorStyles.None
        NoButton.DialogResult = Windows.Forms.DialogResult.No
        ' The button takes OK_Button's designer size so both buttons match.
        NoButton.Size = OK_Button.Size

        ' Two 50 percent columns split the panel in half, with one button centred in each, because
        ' both are anchored to None.
        MyTableLayoutPanel.ColumnCount = 2
        MyTableLayoutPanel.ColumnStyles.Add(New Windows.Forms.ColumnStyle(SizeType.Percent, 50))
        MyTableLayoutPanel.ColumnStyles(0).SizeType = SizeType.Percent
        MyTableLayoutPanel.ColumnStyles(0).Width = 50
        MyTableLayoutPanel.ColumnStyles(1).SizeType = SizeType.Percent
        MyTableLayoutPanel.ColumnStyles(1).Width = 50
        MyTableLayoutPanel.Controls.Add(NoButton, 1, 0)


        MessageLabel.Text = MyMessage 'label must be auto-size
        Dim NewWidth As Integer = 60 + MessageLabel.Width + 15
        ' The floor is 184 here rather than 140 so that two buttons fit side by side.
        NewWidth = Math.Max(NewWidth, 184)
        NewHeight = 42 + MessageLabel.Height + 12 + NewHeight
        NewHeight = Math.Max(NewHeight, 123)
        Me.Size = New Size(NewWidth, NewHeight)
        Me.Text = MyTitle

        If MyStyle = MsgBoxStyle.Critical Then
            PictureBox.Image = System.Drawing.SystemIcons.Hand.ToBitmap()
            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Hand)
        ElseIf MyStyle = MsgBoxStyle.Exclamation Then
            PictureBox.Image = System.Drawing.SystemIcons.Exclamation.ToBitmap()
            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)
        ElseIf MyStyle = MsgBoxStyle.Information Then
            PictureBox.Image = System.Drawing.SystemIcons.Information.ToBitmap()
            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)
        ElseIf MyStyle = MsgBoxStyle.Question Then
            PictureBox.Image = System.Drawing.SystemIcons.Question.ToBitmap()
            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Question)
        End If

        CenterMe()

        ' The returned value is Yes or No from the clicked button. Closing the form any other way,
        ' such as with the title-bar close box, returns Cancel.
        Dim Result As Windows.Forms.DialogResult = Me.ShowDialog(MainForm)

        CheckBox.Visible = False

        Dim NewHeight1 As Integer = MyTableLayoutPanel.Height + ButtonHeight
        MyTableLayoutPanel.Size = New Size(MyTableLayoutPanel.Width, NewHeight1)

        ' The No button is removed before the column count drops back to one, and disposed because
        ' the form's own Dispose will not see it once removed.
        MyTableLayoutPanel.Controls.Remove(NoButton)
        NoButton.Dispose()

        ' Column 0 goes back to 100 percent so that a single OK_Button is centred across the whole
        ' panel. The style added for column 1 goes too, so styles do not pile up from call to call.
        MyTableLayoutPanel.ColumnCount = 1
        MyTableLayoutPanel.ColumnStyles.RemoveAt(1)
        MyTableLayoutPanel.ColumnStyles(0).SizeType = SizeType.Percent
        MyTableLayoutPanel.ColumnStyles(0).Width = 100

        Dim ReturnResult As MsgBoxResult
        ' Any result other than Yes or No, such as closing the window, maps to Cancel.
        If Result = Windows.Forms.DialogResult.Yes Then
            ReturnResult = MsgBoxResult.Yes
        ElseIf Result = Windows.Forms.DialogResult.No Then
            ReturnResult = MsgBoxResult.No
        Else
            ReturnResult = MsgBoxResult.Cancel
        End If

        ' The text and result are restored last, so the next MyMsgBox shows an OK button.
        OK_Button.Text = "OK"
        OK_Button.DialogResult = Windows.Forms.DialogResult.OK

        Return ReturnResult

    End Function

    ''' <summary>
    ''' Same flow as MyMsgBoxYN, with OK_Button acting as Retry and a temporary Cancel button in
    ''' column 1.
    ''' </summary>
    Public Function MyMsgBoxRetryCancel(ByVal MyMessage As String, ByVal MyStyle As MsgBoxStyle, ByVal MyTitle As String) As MsgBoxResult

        CheckBox.Visible = False
        Dim ButtonHeight As Integer = MyTableLayoutPanel.RowStyles(1).Height
        Dim NewHeight As Integer = MyTableLayoutPanel.Height - ButtonHeight
        MyTableLayoutPanel.Size = New Size(MyTableLayoutPanel.Width, NewHeight)

        OK_Button.Text = "Retry"
        OK_Button.DialogResult = Windows.Forms.DialogResult.Retry

        ' This local is named CancelButton and so hides the form's CancelButton property inside
        ' this method. It is not assigned to the form.
        Dim CancelButton As New Button
        CancelButton.Text = "Cancel"
        CancelButton.Name = "MyCancelButton"
        CancelButton.Anchor = Windows.Forms.AnchorStyles.None
        CancelButton.DialogResult = Windows.Forms.DialogResult.Cancel
        CancelButton.Size = OK_Button.Size

        MyTableLayoutPanel.ColumnCount = 2
        MyTableLayoutPanel.ColumnStyles.Add(New Windows.Forms.ColumnStyle(SizeType.Percent, 50))
        MyTableLayoutPanel.ColumnStyles(0).SizeType = SizeType.Percent
        MyTableLayoutPanel.ColumnStyles(0).Width = 50
        MyTableLayoutPanel.ColumnStyles(1).SizeType = SizeType.Percent
        MyTableLayoutPanel.ColumnStyles(1).Width = 50

        MyTableLayoutPanel.Controls.Add(CancelButton, 1, 0)


        MessageLabel.Text = MyMessage 'label must be auto-size
        Dim NewWidth As Integer = 60 + MessageLabel.Width + 15
        NewWidth = Math.Max(NewWidth, 184)
        NewHeight = 42 + MessageLabel.Height + 12 + NewHeight
        NewHeight = Math.Max(NewHeight, 123)
        Me.Size = New Size(NewWidth, NewHeight)
        Me.Text = MyTitle

        If MyStyle = MsgBoxStyle.Critical Then
            PictureBox.Image = System.Drawing.SystemIcons.Hand.ToBitmap()
            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Hand)
        ElseIf MyStyle = MsgBoxStyle.Exclamation Then
            PictureBox.Image = System.Drawing.SystemIcons.Exclamation.ToBitmap()
            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)
        ElseIf MyStyle = MsgBoxStyle.Information Then
            PictureBox.Image = System.Drawing.SystemIcons.Information.ToBitmap()
            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)
        ElseIf MyStyle = MsgBoxStyle.Question Then
            PictureBox.Image = System.Drawing.SystemIcons.Question.ToBitmap()
            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Question)
        End If

        CenterMe()

        Dim Result As Windows.Forms.DialogResult = Me.ShowDialog(MainForm)

        CheckBox.Visible = False

        Dim NewHeight1 As Integer = MyTableLayoutPanel.Height + ButtonHeight
        MyTableLayoutPanel.Size = New Size(MyTableLayoutPanel.Width, NewHeight1)

        MyTableLayoutPanel.Controls.Remove(CancelButton)
        CancelButton.Dispose()

        MyTableLayoutPanel.ColumnCount = 1
        MyTableLayoutPanel.ColumnStyles.RemoveAt(1)
        MyTableLayoutPanel.ColumnStyles(0).SizeType = SizeType.Percent
        MyTableLayoutPanel.ColumnStyles(0).Width = 100

        Dim ReturnResult As MsgBoxResult
        ' Only Retry yields Retry. Every other outcome, including closing the window, returns
        ' Cancel.
        If Result = Windows.Forms.DialogResult.Retry Then
            ReturnResult = MsgBoxResult.Retry
        ElseIf Result = Windows.Forms.DialogResult.Cancel Then
            ReturnResult = MsgBoxResult.Cancel
        Else
            ReturnResult = MsgBoxResult.Cancel
        End If

        OK_Button.Text = "OK"
        OK_Button.DialogResult = Windows.Forms.DialogResult.OK

        Return ReturnResult


    End Function

    ''' <summary>
    ''' Yes and No behave as in MyMsgBoxYN. A third temporary button in column 2 returns Cancel.
    ''' </summary>
    Public Function MyMsgBoxYNCancel(ByVal MyMessage As String, ByVal MyStyle As MsgBoxStyle, ByVal MyTitle As String) As MsgBoxResult


        CheckBox.Visible = False
        Dim ButtonHeight As Integer = MyTableLayoutPanel.RowStyles(1).Height
        Dim NewHeight As Integer = MyTableLayoutPanel.Height - ButtonHeight
        MyTableLayoutPanel.Size = New Size(MyTableLayoutPanel.Width, NewHeight)

        OK_Button.Text = "Yes"
        OK_Button.DialogResult = Windows.Forms.DialogResult.Yes

        Dim NoButton As New Button
        NoButton.Text = "No"
        NoButton.Name = "NoButton"
        NoButton.Anchor = Windows.Forms.AnchorStyles.None
        NoButton.DialogResult = Windows.Forms.DialogResult.No
        NoButton.Size = OK_Button.Size

        Dim CancelButton As New Button
        CancelButton.Text = "Cancel"
        CancelButton.Name = "MyCancelButton"
        CancelButton.Anchor = Windows.Forms.AnchorStyles.None
        CancelButton.DialogResult = Windows.Forms.DialogResult.Cancel
        CancelButton.Size = OK_Button.Size

        ' Percent widths are relative, so three columns at 100 each share the panel in equal
        ' thirds.
        MyTableLayoutPanel.ColumnCount = 3
        MyTableLayoutPanel.ColumnStyles.Add(New Windows.Forms.ColumnStyle(SizeType.Percent, 100))
        MyTableLayoutPanel.ColumnStyles.Add(New Windows.Forms.ColumnStyle(SizeType.Percent, 100))
        MyTableLayoutPanel.ColumnStyles(0).SizeType = SizeType.Percent
        MyTableLayoutPanel.ColumnStyles(0).Width = 100
        MyTableLayoutPanel.ColumnStyles(1).SizeType = SizeType.Percent
        MyTableLayoutPanel.ColumnStyles(1).Width = 100
        MyTableLayoutPanel.ColumnStyles(2).SizeType = SizeType.Percent
        MyTableLayoutPanel.ColumnStyles(2).Width = 100
        MyTableLayoutPanel.Controls.Add(NoButton, 1, 0)
        MyTableLayoutPanel.Controls.Add(CancelButton, 2, 0)

        MessageLabel.Text = MyMessage 'label must be auto-size
        Dim NewWidth As Integer = 60 + MessageLabel.Width + 15
        ' The floor rises to 246 so that three buttons fit in one row.
        NewWidth = Math.Max(NewWidth, 246)
        NewHeight = 42 + MessageLabel.Height + 12 + NewHeight
        NewHeight = Math.Max(NewHeight, 123)
        Me.Size = New Size(NewWidth, NewHeight)
        Me.Text = MyTitle

        If MyStyle = MsgBoxStyle.Critical Then
            PictureBox.Image = System.Drawing.SystemIcons.Hand.ToBitmap()
            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Hand)
        ElseIf MyStyle = MsgBoxStyle.Exclamation Then
            PictureBox.Image = System.Drawing.SystemIcons.Exclamation.ToBitmap()
            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)
        ElseIf MyStyle = MsgBoxStyle.Information Then
            PictureBox.Image = System.Drawing.SystemIcons.Information.ToBitmap()
            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)
        ElseIf MyStyle = MsgBoxStyle.Question Then
            PictureBox.Image = System.Drawing.SystemIcons.Question.ToBitmap()
            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Question)
        End If

        CenterMe()

        Dim Result As Windows.Forms.DialogResult = Me.ShowDialog(MainForm)

        CheckBox.Visible = False

        Dim NewHeight1 As Integer = MyTableLayoutPanel.Height + ButtonHeight
        MyTableLayoutPanel.Size = New Size(MyTableLayoutPanel.Width, NewHeight1)

        MyTableLayoutPanel.Controls.Remove(NoButton)
        NoButton.Dispose()
        MyTableLayoutPanel.Controls.Remove(CancelButton)
        CancelButton.Dispose()

        MyTableLayoutPanel.ColumnCount = 1
        MyTableLayoutPanel.ColumnStyles.RemoveAt(2)
        MyTableLayoutPanel.ColumnStyles.RemoveAt(1)
        MyTableLayoutPanel.ColumnStyles(0).SizeType = SizeType.Percent
        MyTableLayoutPanel.ColumnStyles(0).Width = 100

        Dim ReturnResult As MsgBoxResult
        If Result = Windows.Forms.DialogResult.Yes Then
            ReturnResult = MsgBoxResult.Yes
        ElseIf Result = Windows.Forms.DialogResult.No Then
            ReturnResult = MsgBoxResult.No
        Else
            ' Cancel covers both the Cancel button and closing the window.
            ReturnResult = MsgBoxResult.Cancel
        End If

        OK_Button.Text = "OK"
        OK_Button.DialogResult = Windows.Forms.DialogResult.OK

        Return ReturnResult


    End Function

    ''' <summary>
    ''' Checked is ByRef: its value on entry sets the checkbox, and the box's final state is written
    ''' back to it. The method returns Ok whatever button or close path ends the dialog.
    ''' </summary>
    Public Function MyMsgBoxEx(ByVal MyMessage As String, ByVal MyStyle As MsgBoxStyle, ByVal MyTitle As String, ByVal CheckBoxText As String, ByRef Checked As Boolean) As MsgBoxResult

        ' Unlike the other methods, the checkbox row is shown here and the panel is not shrunk.
        CheckBox.Visible = True
        CheckBox.Text = CheckBoxText
        CheckBox.Checked = Checked

        ' The form is widened to 600 before CheckBox.Width is read. This gives the auto-sized
        ' checkbox room so that its measured width covers the whole caption.
        Me.Size = New Size(600, 146)
        Dim CheckBoxWidth As Integer = CheckBox.Width
        Me.Size = New Size(Me.Size.Width, Me.Size.Height)

        ' The panel is set straight to 60 pixels, the full height of all three rows, instead of
        ' being derived from its current height.
        MyTableLayoutPanel.Size = New Size(MyTableLayoutPanel.Width, 60)
        MessageLabel.Text = MyMessage 'label must be auto-size
        Dim NewWidth As Integer = 60 + MessageLabel.Width + 15
        NewWidth = Math.Max(NewWidth, 140)
        ' The width takes whichever is largest: the label-based width, the 140 floor, or the
        ' checkbox width plus 12. A 250-pixel checkbox yields 262.
        NewWidth = Math.Max(NewWidth, CheckBoxWidth + 12) 'add some padding
        ' The fixed 60 is the full panel height. With a 13-pixel label this gives 127, which is
        ' raised to the 146 floor.
        Dim NewHeight As Integer = 42 + MessageLabel.Height + 12 + 60
        NewHeight = Math.Max(NewHeight, 146)
        Me.Size = New Size(NewWidth, NewHeight)
        MyBase.Text = MyTitle

        If MyStyle = MsgBoxStyle.Critical Then
            PictureBox.Image = System.Drawing.SystemIcons.Hand.ToBitmap()
            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Hand)
        ElseIf MyStyle = MsgBoxStyle.Exclamation Then
            PictureBox.Image = System.Drawing.SystemIcons.Exclamation.ToBitmap()
            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)
        ElseIf MyStyle = MsgBoxStyle.Information Then
            PictureBox.Image = System.Drawing.SystemIcons.Information.ToBitmap()
            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)
        ElseIf MyStyle = MsgBoxStyle.Question Then
            PictureBox.Image = System.Drawing.SystemIcons.Question.ToBitmap()
            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Question)
        End If

        CenterMe()

        Me.ShowDialog(MainForm)

        ' Only a fully checked state counts. Unchecked or Indeterminate both write False.
        If CheckBox.CheckState = CheckState.Checked Then
            Checked = True
        Else
            Checked = False
        End If
        Return MsgBoxResult.Ok

    End Function

    ''' <summary>
    ''' Draws the icon at 0,0 on a new bitmap the size of the icon. The Graphics is disposed before
    ''' the bitmap is returned, and the caller owns the bitmap.
    ''' </summary>
    Function GetBitmap(ByVal MyIcon As Icon) As Bitmap

        Dim NewBitmap As New Bitmap(MyIcon.Width, MyIcon.Height)
        Dim G As Graphics = Graphics.FromImage(NewBitmap)
        G.DrawIcon(MyIcon, 0, 0)
        G.Dispose()
        Return NewBitmap

    End Function

    Private Sub SetPicture(ByVal NewImage As Image)
        Dim OldImage As Image = PictureBox.Image
        PictureBox.Image = NewImage
        If OldImage IsNot Nothing Then OldImage.Dispose()
    End Sub

    ''' <summary>
    ''' Places the dialog over the centre of MainForm, then moves it back inside the working area of
    ''' the screen it lands on.
    ''' </summary>
    Public Sub CenterMe()

        ' A minimized window reports a position far off-screen, so MainForm is restored first to
        ' get real coordinates.
        If MainForm.WindowState = Windows.Forms.FormWindowState.Minimized Then MainForm.WindowState = FormWindowState.Normal
        With MainForm.Location
            Dim X As Integer = .X
            Dim Y As Integer = .Y
            Dim width As Integer = MainForm.Width
            Dim height As Integer = MainForm.Height
            ' The divisions yield Doubles that are converted to Integer with banker's rounding.
            ' For example, X 100, width 801 and dialog width 200 give 100+400.5-100 = 400.5, which
            ' becomes 400.
            Me.Location = New Point((X + (width / 2) - (Me.Width / 2)), (Y + (height / 2) - (Me.Height / 2)))
        End With

        Me.TopLevel = True
        ' The screen is chosen from the dialog's new location, so it is the monitor showing most
        ' of the dialog.
        Dim scr As Screen = Screen.FromControl(Me)

        ' The right and bottom edges are measured against the working area's right and bottom
        ' bounds.
        If Me.Left + Me.Width >= scr.WorkingArea.Right Then
            Me.Left = scr.WorkingArea.Right - Me.Width
        End If

        If Me.Top + Me.Height >= scr.WorkingArea.Bottom Then
            Me.Top = scr.WorkingArea.Bottom - Me.Height
        End If

        ' Left and top are clamped after right and bottom, so a dialog larger than the working
        ' area keeps its top-left corner visible.
        If Me.Left < scr.WorkingArea.Left Then
            Me.Left = scr.WorkingArea.Left
        End If

        If Me.Top < scr.WorkingArea.Top Then
            Me.Top = scr.WorkingArea.Top
        End If
    End Sub

End Class
