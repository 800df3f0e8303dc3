<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChapterProperties
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ChapterProperties))
        Me.NumberingValueGroupBoxEX = New Dotnetrix.Controls.GroupBoxEX
        Me.ContinueFromPreviousRadioButton = New System.Windows.Forms.RadioButton
        Me.StartNewListRadioButton = New System.Windows.Forms.RadioButton
        Me.SetValueToLabel = New System.Windows.Forms.Label
        Me.ChapterNumberingValueNumericUpDown = New System.Windows.Forms.NumericUpDown
        Me.ChapterTypeGroupBoxEX = New Dotnetrix.Controls.GroupBoxEX
        Me.NoneImportedRadioButton = New System.Windows.Forms.RadioButton
        Me.NoneUserRadioButton = New System.Windows.Forms.RadioButton
        Me.Level2RadioButton = New System.Windows.Forms.RadioButton
        Me.Level1RadioButton = New System.Windows.Forms.RadioButton
        Me.ChapterPrefixGroupBoxEX = New Dotnetrix.Controls.GroupBoxEX
        Me.CustomChapterPrefixComboBox = New System.Windows.Forms.ComboBox
        Me.CustomChapterPrefixLabel = New System.Windows.Forms.Label
        Me.UseCustomRadioButton = New System.Windows.Forms.RadioButton
        Me.UseDefaultRadioButton = New System.Windows.Forms.RadioButton
        Me.OkButton = New System.Windows.Forms.Button
        Me.MyCancelButton = New System.Windows.Forms.Button
        Me.NumberingValueGroupBoxEX.SuspendLayout()
        CType(Me.ChapterNumberingValueNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ChapterTypeGroupBoxEX.SuspendLayout()
        Me.ChapterPrefixGroupBoxEX.SuspendLayout()
        Me.SuspendLayout()
        '
        'NumberingValueGroupBoxEX
        '
        Me.NumberingValueGroupBoxEX.Controls.Add(Me.ContinueFromPreviousRadioButton)
        Me.NumberingValueGroupBoxEX.Controls.Add(Me.StartNewListRadioButton)
        Me.NumberingValueGroupBoxEX.Controls.Add(Me.SetValueToLabel)
        Me.NumberingValueGroupBoxEX.Controls.Add(Me.ChapterNumberingValueNumericUpDown)
        Me.NumberingValueGroupBoxEX.ForeColor = System.Drawing.Color.Black
        Me.NumberingValueGroupBoxEX.Location = New System.Drawing.Point(360, 12)
        Me.NumberingValueGroupBoxEX.Name = "NumberingValueGroupBoxEX"
        Me.NumberingValueGroupBoxEX.Size = New System.Drawing.Size(168, 116)
        Me.NumberingValueGroupBoxEX.TabIndex = 38
        Me.NumberingValueGroupBoxEX.TabStop = False
        Me.NumberingValueGroupBoxEX.Text = "Chapter Numbering Value"
        Me.NumberingValueGroupBoxEX.UseVisualStylesForeColor = False
        '
        'ContinueFromPreviousRadioButton
        '
        Me.ContinueFromPreviousRadioButton.AutoSize = True
        Me.ContinueFromPreviousRadioButton.Location = New System.Drawing.Point(14, 65)
        Me.ContinueFromPreviousRadioButton.Name = "ContinueFromPreviousRadioButton"
        Me.ContinueFromPreviousRadioButton.Size = New System.Drawing.Size(137, 17)
        Me.ContinueFromPreviousRadioButton.TabIndex = 29
        Me.ContinueFromPreviousRadioButton.TabStop = True
        Me.ContinueFromPreviousRadioButton.Text = "Continue From Previous"
        Me.ContinueFromPreviousRadioButton.UseVisualStyleBackColor = True
        '
        'StartNewListRadioButton
        '
        Me.StartNewListRadioButton.AutoSize = True
        Me.StartNewListRadioButton.Location = New System.Drawing.Point(14, 19)
        Me.StartNewListRadioButton.Name = "StartNewListRadioButton"
        Me.StartNewListRadioButton.Size = New System.Drawing.Size(91, 17)
        Me.StartNewListRadioButton.TabIndex = 28
        Me.StartNewListRadioButton.TabStop = True
        Me.StartNewListRadioButton.Text = "Start New List"
        Me.StartNewListRadioButton.UseVisualStyleBackColor = True
        '
        'SetValueToLabel
        '
        Me.SetValueToLabel.AutoSize = True
        Me.SetValueToLabel.Location = New System.Drawing.Point(30, 44)
        Me.SetValueToLabel.Name = "SetValueToLabel"
        Me.SetValueToLabel.Size = New System.Drawing.Size(72, 13)
        Me.SetValueToLabel.TabIndex = 17
        Me.SetValueToLabel.Text = "Set Value To:"
        '
        'ChapterNumberingValueNumericUpDown
        '
        Me.ChapterNumberingValueNumericUpDown.Location = New System.Drawing.Point(106, 40)
        Me.ChapterNumberingValueNumericUpDown.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.ChapterNumberingValueNumericUpDown.Name = "ChapterNumberingValueNumericUpDown"
        Me.ChapterNumberingValueNumericUpDown.Size = New System.Drawing.Size(49, 20)
        Me.ChapterNumberingValueNumericUpDown.TabIndex = 27
        Me.ChapterNumberingValueNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ChapterNumberingValueNumericUpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'ChapterTypeGroupBoxEX
        '
        Me.ChapterTypeGroupBoxEX.Controls.Add(Me.NoneImportedRadioButton)
        Me.ChapterTypeGroupBoxEX.Controls.Add(Me.NoneUserRadioButton)
        Me.ChapterTypeGroupBoxEX.Controls.Add(Me.Level2RadioButton)
        Me.ChapterTypeGroupBoxEX.Controls.Add(Me.Level1RadioButton)
        Me.ChapterTypeGroupBoxEX.ForeColor = System.Drawing.Color.Black
        Me.ChapterTypeGroupBoxEX.Location = New System.Drawing.Point(12, 12)
        Me.ChapterTypeGroupBoxEX.Name = "ChapterTypeGroupBoxEX"
        Me.ChapterTypeGroupBoxEX.Size = New System.Drawing.Size(168, 116)
        Me.ChapterTypeGroupBoxEX.TabIndex = 38
        Me.ChapterTypeGroupBoxEX.TabStop = False
        Me.ChapterTypeGroupBoxEX.Text = "Chapter Indent Level / Type"
        Me.ChapterTypeGroupBoxEX.UseVisualStylesForeColor = False
        '
        'NoneImportedRadioButton
        '
        Me.NoneImportedRadioButton.AutoSize = True
        Me.NoneImportedRadioButton.Location = New System.Drawing.Point(14, 88)
        Me.NoneImportedRadioButton.Name = "NoneImportedRadioButton"
        Me.NoneImportedRadioButton.Size = New System.Drawing.Size(103, 17)
        Me.NoneImportedRadioButton.TabIndex = 29
        Me.NoneImportedRadioButton.TabStop = True
        Me.NoneImportedRadioButton.Text = "None / Imported"
        Me.NoneImportedRadioButton.UseVisualStyleBackColor = True
        '
        'NoneUserRadioButton
        '
        Me.NoneUserRadioButton.AutoSize = True
        Me.NoneUserRadioButton.Location = New System.Drawing.Point(14, 65)
        Me.NoneUserRadioButton.Name = "NoneUserRadioButton"
        Me.NoneUserRadioButton.Size = New System.Drawing.Size(131, 17)
        Me.NoneUserRadioButton.TabIndex = 29
        Me.NoneUserRadioButton.TabStop = True
        Me.NoneUserRadioButton.Text = "None / User Specified"
        Me.NoneUserRadioButton.UseVisualStyleBackColor = True
        '
        'Level2RadioButton
        '
        Me.Level2RadioButton.AutoSize = True
        Me.Level2RadioButton.Location = New System.Drawing.Point(14, 42)
        Me.Level2RadioButton.Name = "Level2RadioButton"
        Me.Level2RadioButton.Size = New System.Drawing.Size(111, 17)
        Me.Level2RadioButton.TabIndex = 29
        Me.Level2RadioButton.TabStop = True
        Me.Level2RadioButton.Text = "Level 2 / Intervals"
        Me.Level2RadioButton.UseVisualStyleBackColor = True
        '
        'Level1RadioButton
        '
        Me.Level1RadioButton.AutoSize = True
        Me.Level1RadioButton.Location = New System.Drawing.Point(14, 19)
        Me.Level1RadioButton.Name = "Level1RadioButton"
        Me.Level1RadioButton.Size = New System.Drawing.Size(119, 17)
        Me.Level1RadioButton.TabIndex = 28
        Me.Level1RadioButton.TabStop = True
        Me.Level1RadioButton.Text = "Level 1 / Input Files"
        Me.Level1RadioButton.UseVisualStyleBackColor = True
        '
        'ChapterPrefixGroupBoxEX
        '
        Me.ChapterPrefixGroupBoxEX.Controls.Add(Me.CustomChapterPrefixComboBox)
        Me.ChapterPrefixGroupBoxEX.Controls.Add(Me.CustomChapterPrefixLabel)
        Me.ChapterPrefixGroupBoxEX.Controls.Add(Me.UseCustomRadioButton)
        Me.ChapterPrefixGroupBoxEX.Controls.Add(Me.UseDefaultRadioButton)
        Me.ChapterPrefixGroupBoxEX.ForeColor = System.Drawing.Color.Black
        Me.ChapterPrefixGroupBoxEX.Location = New System.Drawing.Point(186, 12)
        Me.ChapterPrefixGroupBoxEX.Name = "ChapterPrefixGroupBoxEX"
        Me.ChapterPrefixGroupBoxEX.Size = New System.Drawing.Size(168, 116)
        Me.ChapterPrefixGroupBoxEX.TabIndex = 39
        Me.ChapterPrefixGroupBoxEX.TabStop = False
        Me.ChapterPrefixGroupBoxEX.Text = "Chapter Prefix"
        Me.ChapterPrefixGroupBoxEX.UseVisualStylesForeColor = False
        '
        'CustomChapterPrefixComboBox
        '
        Me.CustomChapterPrefixComboBox.FormattingEnabled = True
        Me.CustomChapterPrefixComboBox.Items.AddRange(New Object() {"Chapter", "Disc", "File", "Interval", "Marker", "Part", "Segment", "Track", "<Filename>", "<Filename #>", "<Metadata Title>", "<Metadata Title #>"})
        Me.CustomChapterPrefixComboBox.Location = New System.Drawing.Point(19, 85)
        Me.CustomChapterPrefixComboBox.Name = "CustomChapterPrefixComboBox"
        Me.CustomChapterPrefixComboBox.Size = New System.Drawing.Size(121, 21)
        Me.CustomChapterPrefixComboBox.TabIndex = 30
        '
        'CustomChapterPrefixLabel
        '
        Me.CustomChapterPrefixLabel.AutoSize = True
        Me.CustomChapterPrefixLabel.Location = New System.Drawing.Point(16, 65)
        Me.CustomChapterPrefixLabel.Name = "CustomChapterPrefixLabel"
        Me.CustomChapterPrefixLabel.Size = New System.Drawing.Size(114, 13)
        Me.CustomChapterPrefixLabel.TabIndex = 15
        Me.CustomChapterPrefixLabel.Text = "Custom Chapter Prefix:"
        '
        'UseCustomRadioButton
        '
        Me.UseCustomRadioButton.AutoSize = True
        Me.UseCustomRadioButton.Location = New System.Drawing.Point(14, 42)
        Me.UseCustomRadioButton.Name = "UseCustomRadioButton"
        Me.UseCustomRadioButton.Size = New System.Drawing.Size(82, 17)
        Me.UseCustomRadioButton.TabIndex = 29
        Me.UseCustomRadioButton.TabStop = True
        Me.UseCustomRadioButton.Text = "Use Custom"
        Me.UseCustomRadioButton.UseVisualStyleBackColor = True
        '
        'UseDefaultRadioButton
        '
        Me.UseDefaultRadioButton.AutoSize = True
        Me.UseDefaultRadioButton.Location = New System.Drawing.Point(14, 19)
        Me.UseDefaultRadioButton.Name = "UseDefaultRadioButton"
        Me.UseDefaultRadioButton.Size = New System.Drawing.Size(126, 17)
        Me.UseDefaultRadioButton.TabIndex = 28
        Me.UseDefaultRadioButton.TabStop = True
        Me.UseDefaultRadioButton.Text = "Use Default For Type"
        Me.UseDefaultRadioButton.UseVisualStyleBackColor = True
        '
        'OkButton
        '
        Me.OkButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OkButton.Location = New System.Drawing.Point(170, 140)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 40
        Me.OkButton.Text = "OK"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'MyCancelButton
        '
        Me.MyCancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.MyCancelButton.Location = New System.Drawing.Point(296, 140)
        Me.MyCancelButton.Name = "MyCancelButton"
        Me.MyCancelButton.Size = New System.Drawing.Size(75, 23)
        Me.MyCancelButton.TabIndex = 40
        Me.MyCancelButton.Text = "Cancel"
        Me.MyCancelButton.UseVisualStyleBackColor = True
        '
        'ChapterProperties
        '
        Me.AcceptButton = Me.OkButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.MyCancelButton
        Me.ClientSize = New System.Drawing.Size(540, 176)
        Me.Controls.Add(Me.MyCancelButton)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.ChapterPrefixGroupBoxEX)
        Me.Controls.Add(Me.ChapterTypeGroupBoxEX)
        Me.Controls.Add(Me.NumberingValueGroupBoxEX)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ChapterProperties"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Chapter Properties"
        Me.NumberingValueGroupBoxEX.ResumeLayout(False)
        Me.NumberingValueGroupBoxEX.PerformLayout()
        CType(Me.ChapterNumberingValueNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ChapterTypeGroupBoxEX.ResumeLayout(False)
        Me.ChapterTypeGroupBoxEX.PerformLayout()
        Me.ChapterPrefixGroupBoxEX.ResumeLayout(False)
        Me.ChapterPrefixGroupBoxEX.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents NumberingValueGroupBoxEX As Dotnetrix.Controls.GroupBoxEX
    Friend WithEvents SetValueToLabel As System.Windows.Forms.Label
    Friend WithEvents ChapterNumberingValueNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents ContinueFromPreviousRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents StartNewListRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ChapterTypeGroupBoxEX As Dotnetrix.Controls.GroupBoxEX
    Friend WithEvents Level2RadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Level1RadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents NoneUserRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents NoneImportedRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ChapterPrefixGroupBoxEX As Dotnetrix.Controls.GroupBoxEX
    Friend WithEvents CustomChapterPrefixComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents CustomChapterPrefixLabel As System.Windows.Forms.Label
    Friend WithEvents UseCustomRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents UseDefaultRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents MyCancelButton As System.Windows.Forms.Button
End Class
