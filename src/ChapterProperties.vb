''' <summary>
''' Edits one row of MainForm.ChaptersGridView through its ChapterType, SpecialPrefix and SetValue
''' cells. ShowMyDialog loads those cells into the radio buttons, the prefix combo box and the
''' numeric box, then shows the form modally over MainForm. The CheckedChanged handlers keep the
''' prefix and numbering groups enabled to match the chosen type and refill the prefix list from the
''' matching MainForm combo box. OkButton_Click writes the choices back to the remembered row and
''' has MainForm rebuild its names and chapter track.
''' </summary>
Public Class ChapterProperties
    ''' <summary>
    ''' The row's stored custom prefix as read when the dialog opened; empty means the default
    ''' prefix for the type. Only types F and V load it, all other types set it to "", and the level
    ''' handlers use it to restore the custom text after the user switches levels.
    ''' </summary>
    Private InitialSpecialPrefix As String

    ''' <summary>
    ''' Set by ShowMyDialog and read by OkButton_Click, so OK writes back to the same row that was
    ''' loaded.
    ''' </summary>
    Private MyMainFormRowIndex As Integer

    ''' <summary>
    ''' Replaces the destination's items with the source's, but only when the source has at least
    ''' one item; an empty source leaves the destination's current list untouched.
    ''' </summary>
    Public Sub CopyComboBoxItems(ByVal cmbFrOBJ As ComboBox, ByVal cmbToOBJ As ComboBox)

        If cmbFrOBJ.Items.Count > 0 Then
            'Clear any current entries in the destination combobox
            cmbToOBJ.Items.Clear()

            Dim i As Integer
            'Loop for every entry in the first combobox and add it to the other combobox
            For i = 0 To cmbFrOBJ.Items.Count - 1
                cmbToOBJ.Items.Add(cmbFrOBJ.Items(i))
            Next
        End If

    End Sub

    Public Sub ShowMyDialog(ByVal MyRowIndex As Integer)

        MyMainFormRowIndex = MyRowIndex

        Select Case MainForm.ChaptersGridView.Rows(MyMainFormRowIndex).Cells("ChapterType").Value.ToString

            Case "F"

                Level1RadioButton.Checked = True
                ChapterPrefixGroupBoxEX.Enabled = True
                NumberingValueGroupBoxEX.Enabled = True
                CopyComboBoxItems(MainForm.InputFilePrefixComboBox, CustomChapterPrefixComboBox)
                ' A Nothing cell gives Nothing, which VB compares as equal to "", so a missing
                ' prefix is treated as the default.
                InitialSpecialPrefix = CStr(MainForm.ChaptersGridView.Rows(MyMainFormRowIndex).Cells("SpecialPrefix").Value)

                ' With no custom prefix, the box shows MainForm's current default for input files.
                If InitialSpecialPrefix = "" Then
                    CustomChapterPrefixComboBox.Text = MainForm.InputFilePrefixComboBox.Text
                Else
                    CustomChapterPrefixComboBox.Text = InitialSpecialPrefix
                End If

            Case "V"

                Level2RadioButton.Checked = True
                ChapterPrefixGroupBoxEX.Enabled = True
                NumberingValueGroupBoxEX.Enabled = True
                CopyComboBoxItems(MainForm.IntervalsPrefixComboBox, CustomChapterPrefixComboBox)
                InitialSpecialPrefix = CStr(MainForm.ChaptersGridView.Rows(MyMainFormRowIndex).Cells("SpecialPrefix").Value)

                If InitialSpecialPrefix = "" Then
                    CustomChapterPrefixComboBox.Text = MainForm.IntervalsPrefixComboBox.Text
                Else
                    CustomChapterPrefixComboBox.Text = InitialSpecialPrefix
                End If

            Case "U"

                NoneUserRadioButton.Checked = True
                ChapterPrefixGroupBoxEX.Enabled = False
                NumberingValueGroupBoxEX.Enabled = False
                ' Types without a prefix clear the stored prefix so the block below selects Use
                ' Default.
                InitialSpecialPrefix = ""

            Case "I"

                NoneImportedRadioButton.Checked = True
                ChapterPrefixGroupBoxEX.Enabled = False
                NumberingValueGroupBoxEX.Enabled = False
                InitialSpecialPrefix = ""


            Case Else

                NoneUserRadioButton.Checked = True
                ChapterPrefixGroupBoxEX.Enabled = False
                NumberingValueGroupBoxEX.Enabled = False
                InitialSpecialPrefix = ""

        End Select

        ' Checking UseCustomRadioButton fires its handler, which already copies the stored prefix;
        ' the explicit copy covers the case where it was already checked and no event fires.
        If InitialSpecialPrefix = "" Then
            UseDefaultRadioButton.Checked = True
            CustomChapterPrefixComboBox.Enabled = False
            CustomChapterPrefixLabel.Enabled = False
        Else
            UseCustomRadioButton.Checked = True
            CustomChapterPrefixComboBox.Enabled = True
            CustomChapterPrefixLabel.Enabled = True
            CustomChapterPrefixComboBox.Text = InitialSpecialPrefix
        End If

        ' An empty SetValue means numbering continues from the previous chapter; the box is reset
        ' to 1 so switching to Start New List begins at 1.
        If MainForm.ChaptersGridView.Rows(MyMainFormRowIndex).Cells("SetValue").Value.ToString = "" Then
            ContinueFromPreviousRadioButton.Checked = True
            SetValueToLabel.Enabled = False
            ChapterNumberingValueNumericUpDown.Enabled = False
            ChapterNumberingValueNumericUpDown.Value = 1
        Else
            StartNewListRadioButton.Checked = True
            SetValueToLabel.Enabled = True
            ChapterNumberingValueNumericUpDown.Enabled = True
            Try
                ' The cell may hold a Decimal written by OK or text; either way it goes through
                ' CDbl, then CDec. Text that is not a number, or a value outside the box's range
                ' of 0 to 999 (for example 1000), throws and falls back to 1.
                ChapterNumberingValueNumericUpDown.Value = CDec(CDbl(MainForm.ChaptersGridView.Rows(MyMainFormRowIndex).Cells("SetValue").Value))
            Catch ex As Exception
                ChapterNumberingValueNumericUpDown.Value = 1
            End Try
        End If

        ' StartPosition is Manual, so the location CenterMe sets is kept; ShowDialog blocks until
        ' OK or Cancel closes the form.
        CenterMe()
        ShowDialog(MainForm)

    End Sub

    ''' <summary>
    ''' Both numbering buttons share one group box, so unchecking this one also fires the handler
    ''' and disables the value box when Continue From Previous is picked.
    ''' </summary>
    Private Sub StartNewListRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewListRadioButton.CheckedChanged

        If StartNewListRadioButton.Checked = True Then
            ChapterNumberingValueNumericUpDown.Enabled = True
            SetValueToLabel.Enabled = True
        Else
            ChapterNumberingValueNumericUpDown.Enabled = False
            SetValueToLabel.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' The stored prefix is restored only when there is one; otherwise the box keeps the default
    ''' text put there by the level handlers.
    ''' </summary>
    Private Sub UseCustomRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseCustomRadioButton.CheckedChanged
        If UseCustomRadioButton.Checked = True Then
            CustomChapterPrefixComboBox.Enabled = True
            CustomChapterPrefixLabel.Enabled = True

            If InitialSpecialPrefix <> "" Then
                CustomChapterPrefixComboBox.Text = InitialSpecialPrefix
            End If

        Else
            CustomChapterPrefixComboBox.Enabled = False
            CustomChapterPrefixLabel.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Acts only when this button becomes checked; the newly checked type's handler does the rest.
    ''' The list is refilled from MainForm's input-file prefixes.
    ''' </summary>
    Private Sub Level1RadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Level1RadioButton.CheckedChanged

        If Level1RadioButton.Checked = True Then
            ChapterPrefixGroupBoxEX.Enabled = True
            NumberingValueGroupBoxEX.Enabled = True
            CopyComboBoxItems(MainForm.InputFilePrefixComboBox, CustomChapterPrefixComboBox)

            If InitialSpecialPrefix = "" Then
                CustomChapterPrefixComboBox.Text = MainForm.InputFilePrefixComboBox.Text
            Else
                CustomChapterPrefixComboBox.Text = InitialSpecialPrefix
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same as the Level 1 handler, but it uses MainForm's interval prefixes.
    ''' </summary>
    Private Sub Level2RadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Level2RadioButton.CheckedChanged

        If Level2RadioButton.Checked = True Then
            ChapterPrefixGroupBoxEX.Enabled = True
            NumberingValueGroupBoxEX.Enabled = True
            CopyComboBoxItems(MainForm.IntervalsPrefixComboBox, CustomChapterPrefixComboBox)

            'If same prefix is chosen then restore old value!!
            If InitialSpecialPrefix = "" Then
                CustomChapterPrefixComboBox.Text = MainForm.IntervalsPrefixComboBox.Text
            Else
                CustomChapterPrefixComboBox.Text = InitialSpecialPrefix
            End If

        End If

    End Sub


    ''' <summary>
    ''' The prefix text is cleared; OK writes "" for this type whatever the box holds.
    ''' </summary>
    Private Sub NoneUserRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoneUserRadioButton.CheckedChanged

        If NoneUserRadioButton.Checked = True Then
            ChapterPrefixGroupBoxEX.Enabled = False
            NumberingValueGroupBoxEX.Enabled = False
            CustomChapterPrefixComboBox.Text = ""
        End If

    End Sub

    Private Sub NoneImportedRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoneImportedRadioButton.CheckedChanged

        If NoneImportedRadioButton.Checked = True Then
            ChapterPrefixGroupBoxEX.Enabled = False
            NumberingValueGroupBoxEX.Enabled = False
            CustomChapterPrefixComboBox.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' The button's DialogResult is OK, so the form closes after this handler runs. For F and V,
    ''' SpecialPrefix gets the box text only when Use Custom is checked, otherwise "". SetValue gets
    ''' the numeric value only when Start New List is checked, otherwise "". For U and I, both cells
    ''' are cleared.
    ''' </summary>
    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click

        'set appropriate ChapterType
        If Level1RadioButton.Checked = True Then

            MainForm.ChaptersGridView.Rows(MyMainFormRowIndex).Cells("ChapterType").Value = "F"

            'Level 1 prefix
            If UseCustomRadioButton.Checked = True Then
                MainForm.ChaptersGridView.Rows(MyMainFormRowIndex).Cells("SpecialPrefix").Value = CustomChapterPrefixComboBox.Text
            Else
                MainForm.ChaptersGridView.Rows(MyMainFormRowIndex).Cells("SpecialPrefix").Value = ""
            End If

            'Level 1 NumberingValue
            If StartNewListRadioButton.Checked = True Then
                ' This stores a Decimal, not a string; ShowMyDialog reads it back through ToString
                ' and CDbl.
                MainForm.ChaptersGridView.Rows(MyMainFormRowIndex).Cells("SetValue").Value = ChapterNumberingValueNumericUpDown.Value
            Else
                MainForm.ChaptersGridView.Rows(MyMainFormRowIndex).Cells("SetValue").Value = ""
            End If

        ElseIf Level2RadioButton.Checked = True Then

            MainForm.ChaptersGridView.Rows(MyMainFormRowIndex).Cells("ChapterType").Value = "V"

            'Level 2 prefix
            If UseCustomRadioButton.Checked = True Then
                MainForm.ChaptersGridView.Rows(MyMainFormRowIndex).Cells("SpecialPrefix").Value = CustomChapterPrefixComboBox.Text
            Else
                MainForm.ChaptersGridView.Rows(MyMainFormRowIndex).Cells("SpecialPrefix").Value = ""
            End If

            'Level 2 NumberingValue
            If StartNewListRadioButton.Checked = True Then
                MainForm.ChaptersGridView.Rows(MyMainFormRowIndex).Cells("SetValue").Value = ChapterNumberingValueNumericUpDown.Value
            Else
                MainForm.ChaptersGridView.Rows(MyMainFormRowIndex).Cells("SetValue").Value = ""
            End If

        ElseIf NoneUserRadioButton.Checked = True Then

            MainForm.ChaptersGridView.Rows(MyMainFormRowIndex).Cells("ChapterType").Value = "U"
            MainForm.ChaptersGridView.Rows(MyMainFormRowIndex).Cells("SpecialPrefix").Value = ""
            MainForm.ChaptersGridView.Rows(MyMainFormRowIndex).Cells("SetValue").Value = ""

        ElseIf NoneImportedRadioButton.Checked = True Then

            MainForm.ChaptersGridView.Rows(MyMainFormRowIndex).Cells("ChapterType").Value = "I"
            MainForm.ChaptersGridView.Rows(MyMainFormRowIndex).Cells("SpecialPrefix").Value = ""
            MainForm.ChaptersGridView.Rows(MyMainFormRowIndex).Cells("SetValue").Value = ""

        End If

        ' Runs on every OK, after all three cells are written, so the rebuilt names see the new
        ' type, prefix and numbering.
        MainForm.ReBuildChapterNames()
        MainForm.UpdateChapterTrack()

    End Sub

    ''' <summary>
    ''' A minimized MainForm is restored first, so its location and size are those of a normal
    ''' window. The dialog is then centered on MainForm, for example MainForm at (100,50) sized
    ''' 800x600 with a 560x200 dialog gives (100+400-280, 50+300-100) = (220,250), and is then
    ''' pulled back inside the screen's working area.
    ''' </summary>
    Public Sub CenterMe()

        If MainForm.WindowState = FormWindowState.Minimized Then
            MainForm.WindowState = FormWindowState.Normal
        End If

        Dim MainFormLocation As System.Drawing.Point

        Dim X As Integer
        Dim Y As Integer
        Dim G As Integer
        Dim H As Integer
        Dim I As Integer
        Dim J As Integer

        'obtain new x,y coordinates
        MainFormLocation = MainForm.Location
        X = MainFormLocation.X
        Y = MainFormLocation.Y
        G = MainForm.Width
        H = MainForm.Height
        I = CInt(X + (G / 2) - (Me.Width / 2))
        J = CInt(Y + (H / 2) - (Me.Height / 2))

        'move the form
        Me.Location = New Point(I, J)

        Me.TopLevel = True

        'If the form is not visible then move it within the visible screen area
        Dim MyScreen As Screen = Screen.FromControl(Me)

        ' An edge past the working-area right edge is moved back. For example, with a right edge of 1920,
        ' Left 1500 and Width 560, the sum is 2060, so Left becomes 1360. The left and top checks below
        ' run last, so a dialog wider than the area ends up at the area's left edge.
        If Me.Left + Me.Width >= MyScreen.WorkingArea.Right Then
            Me.Left = MyScreen.WorkingArea.Right - Me.Width
        End If

        If Me.Top + Me.Height >= MyScreen.WorkingArea.Bottom Then
            Me.Top = MyScreen.WorkingArea.Bottom - Me.Height
        End If

        If Me.Left < MyScreen.WorkingArea.Left Then
            Me.Left = MyScreen.WorkingArea.Left
        End If

        If Me.Top < MyScreen.WorkingArea.Top Then
            Me.Top = MyScreen.WorkingArea.Top
        End If

    End Sub

End Class
