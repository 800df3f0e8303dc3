<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SummaryForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SummaryForm))
        Me.MessageTextBox = New System.Windows.Forms.TextBox
        Me.MyDataGridView1 = New ChapterAndVerse.myDataGridView
        Me.Number = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.FileName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Notes = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.LeftButton = New System.Windows.Forms.Button
        Me.CenterButton = New System.Windows.Forms.Button
        Me.RightButton = New System.Windows.Forms.Button
        CType(Me.MyDataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MessageTextBox
        '
        Me.MessageTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MessageTextBox.BackColor = System.Drawing.SystemColors.Control
        Me.MessageTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.MessageTextBox.Location = New System.Drawing.Point(12, 12)
        Me.MessageTextBox.Multiline = True
        Me.MessageTextBox.Name = "MessageTextBox"
        Me.MessageTextBox.ReadOnly = True
        Me.MessageTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.MessageTextBox.Size = New System.Drawing.Size(576, 140)
        Me.MessageTextBox.TabIndex = 4
        Me.MessageTextBox.TabStop = False
        '
        'MyDataGridView1
        '
        Me.MyDataGridView1.AllowUserToAddRows = False
        Me.MyDataGridView1.AllowUserToDeleteRows = False
        Me.MyDataGridView1.AllowUserToResizeRows = False
        Me.MyDataGridView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MyDataGridView1.BackgroundColor = System.Drawing.SystemColors.Window
        Me.MyDataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.MyDataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Number, Me.FileName, Me.Notes})
        Me.MyDataGridView1.Location = New System.Drawing.Point(12, 158)
        Me.MyDataGridView1.MultiSelect = False
        Me.MyDataGridView1.Name = "MyDataGridView1"
        Me.MyDataGridView1.ReadOnly = True
        Me.MyDataGridView1.RowHeadersVisible = False
        Me.MyDataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.MyDataGridView1.Size = New System.Drawing.Size(576, 200)
        Me.MyDataGridView1.TabIndex = 3
        '
        'Number
        '
        Me.Number.HeaderText = "#"
        Me.Number.Name = "Number"
        Me.Number.ReadOnly = True
        Me.Number.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Number.Width = 35
        '
        'FileName
        '
        Me.FileName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.FileName.HeaderText = "File"
        Me.FileName.Name = "FileName"
        Me.FileName.ReadOnly = True
        '
        'Notes
        '
        Me.Notes.HeaderText = "Notes"
        Me.Notes.Name = "Notes"
        Me.Notes.ReadOnly = True
        Me.Notes.Width = 200
        '
        'LeftButton
        '
        Me.LeftButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LeftButton.DialogResult = System.Windows.Forms.DialogResult.Retry
        Me.LeftButton.Location = New System.Drawing.Point(12, 367)
        Me.LeftButton.Name = "LeftButton"
        Me.LeftButton.Size = New System.Drawing.Size(150, 25)
        Me.LeftButton.TabIndex = 0
        Me.LeftButton.Text = "Retry"
        Me.LeftButton.UseVisualStyleBackColor = True
        '
        'CenterButton
        '
        Me.CenterButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.CenterButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CenterButton.Location = New System.Drawing.Point(225, 367)
        Me.CenterButton.Name = "CenterButton"
        Me.CenterButton.Size = New System.Drawing.Size(150, 25)
        Me.CenterButton.TabIndex = 1
        Me.CenterButton.Text = "OK"
        Me.CenterButton.UseVisualStyleBackColor = True
        '
        'RightButton
        '
        Me.RightButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RightButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.RightButton.Location = New System.Drawing.Point(438, 367)
        Me.RightButton.Name = "RightButton"
        Me.RightButton.Size = New System.Drawing.Size(150, 25)
        Me.RightButton.TabIndex = 2
        Me.RightButton.Text = "Cancel"
        Me.RightButton.UseVisualStyleBackColor = True
        '
        'SummaryForm
        '
        Me.AcceptButton = Me.CenterButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.RightButton
        Me.ClientSize = New System.Drawing.Size(600, 404)
        Me.Controls.Add(Me.RightButton)
        Me.Controls.Add(Me.CenterButton)
        Me.Controls.Add(Me.LeftButton)
        Me.Controls.Add(Me.MyDataGridView1)
        Me.Controls.Add(Me.MessageTextBox)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(500, 350)
        Me.Name = "SummaryForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Summary"
        CType(Me.MyDataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MessageTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MyDataGridView1 As ChapterAndVerse.myDataGridView
    Friend WithEvents Number As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FileName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Notes As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LeftButton As System.Windows.Forms.Button
    Friend WithEvents CenterButton As System.Windows.Forms.Button
    Friend WithEvents RightButton As System.Windows.Forms.Button
End Class
