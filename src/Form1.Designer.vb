<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.FileStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SettingsLabel = New System.Windows.Forms.Label()
        Me.CheckSettingsButton = New System.Windows.Forms.Button()
        Me.ChangeSettingsButton = New System.Windows.Forms.Button()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(12, 253)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Convert"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.ProgressBar1, Me.FileStatusLabel})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 285)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(437, 22)
        Me.StatusStrip1.TabIndex = 1
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(45, 17)
        Me.ToolStripStatusLabel1.Text = "Status: "
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(100, 16)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar1.Visible = False
        '
        'FileStatusLabel
        '
        Me.FileStatusLabel.Name = "FileStatusLabel"
        Me.FileStatusLabel.Size = New System.Drawing.Size(39, 17)
        Me.FileStatusLabel.Text = "Ready"
        '
        'SettingsLabel
        '
        Me.SettingsLabel.Location = New System.Drawing.Point(12, 9)
        Me.SettingsLabel.Name = "SettingsLabel"
        Me.SettingsLabel.Size = New System.Drawing.Size(275, 215)
        Me.SettingsLabel.TabIndex = 2
        Me.SettingsLabel.Text = "Current Settings"
        '
        'CheckSettingsButton
        '
        Me.CheckSettingsButton.Location = New System.Drawing.Point(93, 253)
        Me.CheckSettingsButton.Name = "CheckSettingsButton"
        Me.CheckSettingsButton.Size = New System.Drawing.Size(103, 23)
        Me.CheckSettingsButton.TabIndex = 3
        Me.CheckSettingsButton.Text = "Check Settings"
        Me.CheckSettingsButton.UseVisualStyleBackColor = True
        '
        'ChangeSettingsButton
        '
        Me.ChangeSettingsButton.Location = New System.Drawing.Point(202, 253)
        Me.ChangeSettingsButton.Name = "ChangeSettingsButton"
        Me.ChangeSettingsButton.Size = New System.Drawing.Size(103, 23)
        Me.ChangeSettingsButton.TabIndex = 7
        Me.ChangeSettingsButton.Text = "Change Settings"
        Me.ChangeSettingsButton.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(437, 307)
        Me.Controls.Add(Me.ChangeSettingsButton)
        Me.Controls.Add(Me.CheckSettingsButton)
        Me.Controls.Add(Me.SettingsLabel)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.Button1)
        Me.Name = "Form1"
        Me.Text = "Form1"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents FileStatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SettingsLabel As System.Windows.Forms.Label
    Friend WithEvents CheckSettingsButton As System.Windows.Forms.Button
    Friend WithEvents ChangeSettingsButton As System.Windows.Forms.Button

End Class
