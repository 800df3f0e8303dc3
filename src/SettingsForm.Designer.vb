<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SettingsForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SettingsForm))
        Me.SettingsLabel = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CurrentSettingsGroupBox = New System.Windows.Forms.GroupBox()
        Me.iTunesVersionLabel = New System.Windows.Forms.Label()
        Me.UseHECheckBox = New System.Windows.Forms.CheckBox()
        Me.MyCancelButton = New System.Windows.Forms.Button()
        Me.UpdateSettingsButton = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.AACEncoderSettingsGroupBox = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.EncoderSettingTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.BitRateComboBox = New System.Windows.Forms.ComboBox()
        Me.UseVBRCheckBox = New System.Windows.Forms.CheckBox()
        Me.SampleRateComboBox = New System.Windows.Forms.ComboBox()
        Me.OptimizeCheckBox = New System.Windows.Forms.CheckBox()
        Me.ChannelsComboBox = New System.Windows.Forms.ComboBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.CurrentSettingsGroupBox.SuspendLayout()
        Me.AACEncoderSettingsGroupBox.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SettingsLabel
        '
        Me.SettingsLabel.Location = New System.Drawing.Point(6, 20)
        Me.SettingsLabel.Name = "SettingsLabel"
        Me.SettingsLabel.Size = New System.Drawing.Size(297, 44)
        Me.SettingsLabel.TabIndex = 2
        Me.SettingsLabel.Text = "Line1" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Line2" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Line3"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(20, 114)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(71, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Sample Rate:"
        '
        'CurrentSettingsGroupBox
        '
        Me.CurrentSettingsGroupBox.Controls.Add(Me.iTunesVersionLabel)
        Me.CurrentSettingsGroupBox.Controls.Add(Me.SettingsLabel)
        Me.CurrentSettingsGroupBox.Location = New System.Drawing.Point(12, 12)
        Me.CurrentSettingsGroupBox.Name = "CurrentSettingsGroupBox"
        Me.CurrentSettingsGroupBox.Size = New System.Drawing.Size(309, 96)
        Me.CurrentSettingsGroupBox.TabIndex = 11
        Me.CurrentSettingsGroupBox.TabStop = False
        Me.CurrentSettingsGroupBox.Text = "Current Settings"
        '
        'iTunesVersionLabel
        '
        Me.iTunesVersionLabel.AutoSize = True
        Me.iTunesVersionLabel.Location = New System.Drawing.Point(6, 72)
        Me.iTunesVersionLabel.Name = "iTunesVersionLabel"
        Me.iTunesVersionLabel.Size = New System.Drawing.Size(86, 13)
        Me.iTunesVersionLabel.TabIndex = 2
        Me.iTunesVersionLabel.Text = "iTunes Version:  "
        '
        'UseHECheckBox
        '
        Me.UseHECheckBox.AutoSize = True
        Me.UseHECheckBox.Location = New System.Drawing.Point(97, 188)
        Me.UseHECheckBox.Name = "UseHECheckBox"
        Me.UseHECheckBox.Size = New System.Drawing.Size(119, 17)
        Me.UseHECheckBox.TabIndex = 8
        Me.UseHECheckBox.Text = "Use High Efficiency"
        Me.UseHECheckBox.UseVisualStyleBackColor = True
        '
        'MyCancelButton
        '
        Me.MyCancelButton.Location = New System.Drawing.Point(198, 360)
        Me.MyCancelButton.Name = "MyCancelButton"
        Me.MyCancelButton.Size = New System.Drawing.Size(103, 23)
        Me.MyCancelButton.TabIndex = 9
        Me.MyCancelButton.Text = "Cancel"
        Me.MyCancelButton.UseVisualStyleBackColor = True
        '
        'UpdateSettingsButton
        '
        Me.UpdateSettingsButton.Location = New System.Drawing.Point(32, 360)
        Me.UpdateSettingsButton.Name = "UpdateSettingsButton"
        Me.UpdateSettingsButton.Size = New System.Drawing.Size(103, 23)
        Me.UpdateSettingsButton.TabIndex = 8
        Me.UpdateSettingsButton.Text = "Update Settings"
        Me.UpdateSettingsButton.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(37, 141)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(54, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Channels:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(48, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(43, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Setting:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'AACEncoderSettingsGroupBox
        '
        Me.AACEncoderSettingsGroupBox.Controls.Add(Me.UseHECheckBox)
        Me.AACEncoderSettingsGroupBox.Controls.Add(Me.Label3)
        Me.AACEncoderSettingsGroupBox.Controls.Add(Me.Label2)
        Me.AACEncoderSettingsGroupBox.Controls.Add(Me.Label4)
        Me.AACEncoderSettingsGroupBox.Controls.Add(Me.Label5)
        Me.AACEncoderSettingsGroupBox.Controls.Add(Me.Label1)
        Me.AACEncoderSettingsGroupBox.Controls.Add(Me.EncoderSettingTypeComboBox)
        Me.AACEncoderSettingsGroupBox.Controls.Add(Me.BitRateComboBox)
        Me.AACEncoderSettingsGroupBox.Controls.Add(Me.UseVBRCheckBox)
        Me.AACEncoderSettingsGroupBox.Controls.Add(Me.SampleRateComboBox)
        Me.AACEncoderSettingsGroupBox.Controls.Add(Me.OptimizeCheckBox)
        Me.AACEncoderSettingsGroupBox.Controls.Add(Me.ChannelsComboBox)
        Me.AACEncoderSettingsGroupBox.Location = New System.Drawing.Point(12, 114)
        Me.AACEncoderSettingsGroupBox.Name = "AACEncoderSettingsGroupBox"
        Me.AACEncoderSettingsGroupBox.Size = New System.Drawing.Size(309, 240)
        Me.AACEncoderSettingsGroupBox.TabIndex = 10
        Me.AACEncoderSettingsGroupBox.TabStop = False
        Me.AACEncoderSettingsGroupBox.Text = "AAC Encoder Settings"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(9, 63)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(134, 13)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Custom Setting Parameters"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 87)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(82, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Stereo Bit Rate:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'EncoderSettingTypeComboBox
        '
        Me.EncoderSettingTypeComboBox.AllowDrop = True
        Me.EncoderSettingTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.EncoderSettingTypeComboBox.FormattingEnabled = True
        Me.EncoderSettingTypeComboBox.Items.AddRange(New Object() {"High Quality (128 kbps)", "iTunes Plus", "Spoken Podcast", "Custom..."})
        Me.EncoderSettingTypeComboBox.Location = New System.Drawing.Point(97, 21)
        Me.EncoderSettingTypeComboBox.Name = "EncoderSettingTypeComboBox"
        Me.EncoderSettingTypeComboBox.Size = New System.Drawing.Size(134, 21)
        Me.EncoderSettingTypeComboBox.TabIndex = 4
        '
        'BitRateComboBox
        '
        Me.BitRateComboBox.AllowDrop = True
        Me.BitRateComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.BitRateComboBox.FormattingEnabled = True
        Me.BitRateComboBox.Items.AddRange(New Object() {"16 kbps", "20 kbps", "24 kbps", "32 kbps", "40 kbps", "48 kbps", "56 kbps", "64 kbps", "80 kbps", "96 kbps", "128 kbps", "160 kbps", "192 kbps", "224 kbps", "256 kbps", "288 kbps", "320 kbps"})
        Me.BitRateComboBox.Location = New System.Drawing.Point(97, 84)
        Me.BitRateComboBox.Name = "BitRateComboBox"
        Me.BitRateComboBox.Size = New System.Drawing.Size(121, 21)
        Me.BitRateComboBox.TabIndex = 4
        '
        'UseVBRCheckBox
        '
        Me.UseVBRCheckBox.AutoSize = True
        Me.UseVBRCheckBox.Location = New System.Drawing.Point(97, 165)
        Me.UseVBRCheckBox.Name = "UseVBRCheckBox"
        Me.UseVBRCheckBox.Size = New System.Drawing.Size(206, 17)
        Me.UseVBRCheckBox.TabIndex = 5
        Me.UseVBRCheckBox.Text = "Use Variable Bit Rate Encoding (VBR)"
        Me.UseVBRCheckBox.UseVisualStyleBackColor = True
        '
        'SampleRateComboBox
        '
        Me.SampleRateComboBox.AllowDrop = True
        Me.SampleRateComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SampleRateComboBox.FormattingEnabled = True
        Me.SampleRateComboBox.Items.AddRange(New Object() {"Auto", "8.000 kHz", "11.025 kHz", "12.000 kHz", "16.000 kHz", "22.050 kHz", "24.000 kHz", "32.000 kHz", "44.100 kHz", "48.000 kHz"})
        Me.SampleRateComboBox.Location = New System.Drawing.Point(97, 111)
        Me.SampleRateComboBox.Name = "SampleRateComboBox"
        Me.SampleRateComboBox.Size = New System.Drawing.Size(121, 21)
        Me.SampleRateComboBox.TabIndex = 4
        '
        'OptimizeCheckBox
        '
        Me.OptimizeCheckBox.AutoSize = True
        Me.OptimizeCheckBox.Location = New System.Drawing.Point(97, 211)
        Me.OptimizeCheckBox.Name = "OptimizeCheckBox"
        Me.OptimizeCheckBox.Size = New System.Drawing.Size(111, 17)
        Me.OptimizeCheckBox.TabIndex = 5
        Me.OptimizeCheckBox.Text = "Optimize for Voice"
        Me.OptimizeCheckBox.UseVisualStyleBackColor = True
        '
        'ChannelsComboBox
        '
        Me.ChannelsComboBox.AllowDrop = True
        Me.ChannelsComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ChannelsComboBox.FormattingEnabled = True
        Me.ChannelsComboBox.Items.AddRange(New Object() {"Auto", "Mono", "Stereo"})
        Me.ChannelsComboBox.Location = New System.Drawing.Point(97, 138)
        Me.ChannelsComboBox.Name = "ChannelsComboBox"
        Me.ChannelsComboBox.Size = New System.Drawing.Size(121, 21)
        Me.ChannelsComboBox.TabIndex = 4
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 394)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(335, 22)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 12
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'StatusLabel1
        '
        Me.StatusLabel1.Name = "StatusLabel1"
        Me.StatusLabel1.Size = New System.Drawing.Size(0, 17)
        '
        'SettingsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(335, 416)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.CurrentSettingsGroupBox)
        Me.Controls.Add(Me.MyCancelButton)
        Me.Controls.Add(Me.UpdateSettingsButton)
        Me.Controls.Add(Me.AACEncoderSettingsGroupBox)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "SettingsForm"
        Me.Text = "Encoder Settings"
        Me.CurrentSettingsGroupBox.ResumeLayout(False)
        Me.CurrentSettingsGroupBox.PerformLayout()
        Me.AACEncoderSettingsGroupBox.ResumeLayout(False)
        Me.AACEncoderSettingsGroupBox.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SettingsLabel As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CurrentSettingsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents iTunesVersionLabel As System.Windows.Forms.Label
    Friend WithEvents UseHECheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents MyCancelButton As System.Windows.Forms.Button
    Friend WithEvents UpdateSettingsButton As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents AACEncoderSettingsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents EncoderSettingTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents BitRateComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents UseVBRCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SampleRateComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents OptimizeCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ChannelsComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents StatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
End Class
