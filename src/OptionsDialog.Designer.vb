Partial Class OptionsDialog
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(OptionsDialog))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.Save_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.UseLastInputDirCheckBox = New System.Windows.Forms.CheckBox
        Me.InputGroupBoxEX = New Dotnetrix.Controls.GroupBoxEX
        Me.InputBrowseButton = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.InputDirTextBox = New System.Windows.Forms.TextBox
        Me.OutputGroupBoxEX = New Dotnetrix.Controls.GroupBoxEX
        Me.OutputBrowseButton = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.UseLastOutputDirCheckBox = New System.Windows.Forms.CheckBox
        Me.OutputDirTextBox = New System.Windows.Forms.TextBox
        Me.GroupBoxEX1 = New Dotnetrix.Controls.GroupBoxEX
        Me.GroupBoxEX5 = New Dotnetrix.Controls.GroupBoxEX
        Me.QT600RadioButton = New System.Windows.Forms.RadioButton
        Me.QT300RadioButton = New System.Windows.Forms.RadioButton
        Me.QT160RadioButton = New System.Windows.Forms.RadioButton
        Me.GroupBoxEX4 = New Dotnetrix.Controls.GroupBoxEX
        Me.IT600RadioButton = New System.Windows.Forms.RadioButton
        Me.IT300RadioButton = New System.Windows.Forms.RadioButton
        Me.IT160RadioButton = New System.Windows.Forms.RadioButton
        Me.GroupBoxEX2 = New Dotnetrix.Controls.GroupBoxEX
        Me.DoNotSaveRadioButton = New System.Windows.Forms.RadioButton
        Me.AskBeforeSaveRadioButton = New System.Windows.Forms.RadioButton
        Me.SaveWithInputRadioButton = New System.Windows.Forms.RadioButton
        Me.ChangeColorButton = New System.Windows.Forms.Button
        Me.ChapterImageBackColorPictureBox = New System.Windows.Forms.PictureBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.ResizeCoverArtGroupBoxEX = New Dotnetrix.Controls.GroupBoxEX
        Me.ResizeArtworkCheckBox = New System.Windows.Forms.CheckBox
        Me.PixelsNumericUpDown = New System.Windows.Forms.NumericUpDown
        Me.MaxHeightorWidthLabel = New System.Windows.Forms.Label
        Me.PixelsLabel = New System.Windows.Forms.Label
        Me.ChapterMoveGroupBoxEX = New Dotnetrix.Controls.GroupBoxEX
        Me.AdjustForOverShootCheckBox = New System.Windows.Forms.CheckBox
        Me.OvershootLabel = New System.Windows.Forms.Label
        Me.OvershootNumericUpDown = New System.Windows.Forms.NumericUpDown
        Me.MillisecondsLabel = New System.Windows.Forms.Label
        Me.AddToiTunesGroupBoxEX = New Dotnetrix.Controls.GroupBoxEX
        Me.DoNotAddRadioButton = New System.Windows.Forms.RadioButton
        Me.AskBeforeAddingRadioButton = New System.Windows.Forms.RadioButton
        Me.AddAutomaticallyRadioButton = New System.Windows.Forms.RadioButton
        Me.DefaultIntervalsPrefixComboBox = New System.Windows.Forms.ComboBox
        Me.DefaultInputFilePrefixComboBox = New System.Windows.Forms.ComboBox
        Me.CheckForUpdatesCheckBox = New System.Windows.Forms.CheckBox
        Me.ShowSplashScreenCheckBox = New System.Windows.Forms.CheckBox
        Me.SizeWarningCheckBox = New System.Windows.Forms.CheckBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.AutoExtractAnnoCheckBox = New System.Windows.Forms.CheckBox
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog
        Me.TabControlEX1 = New Dotnetrix.Controls.TabControlEX
        Me.ProgramOptionsTabPageEX = New Dotnetrix.Controls.TabPageEX
        Me.GroupBoxEX7 = New Dotnetrix.Controls.GroupBoxEX
        Me.ClearMRUButton = New System.Windows.Forms.Button
        Me.MRUListNumericUpDown = New System.Windows.Forms.NumericUpDown
        Me.RecentProjectsLabel = New System.Windows.Forms.Label
        Me.GroupBoxEX8 = New Dotnetrix.Controls.GroupBoxEX
        Me.AutoBuildOnStartupCheckBox = New System.Windows.Forms.CheckBox
        Me.DefaultSortGroupBoxEX = New Dotnetrix.Controls.GroupBoxEX
        Me.DoNotSortRadioButton = New System.Windows.Forms.RadioButton
        Me.SortDescendingRadioButton = New System.Windows.Forms.RadioButton
        Me.SortAscendingRadioButton = New System.Windows.Forms.RadioButton
        Me.FixTimescaleGroupBoxEX = New Dotnetrix.Controls.GroupBoxEX
        Me.DoNotFixRadioButton = New System.Windows.Forms.RadioButton
        Me.AskBeforeFixingRadioButton = New System.Windows.Forms.RadioButton
        Me.FixAutomaticallyRadioButton = New System.Windows.Forms.RadioButton
        Me.ConversionOptionsTabPageEX = New Dotnetrix.Controls.TabPageEX
        Me.GroupBoxEX9 = New Dotnetrix.Controls.GroupBoxEX
        Me.BrowseConvertDirButton = New System.Windows.Forms.Button
        Me.Label13 = New System.Windows.Forms.Label
        Me.UseSourceDirCheckBox = New System.Windows.Forms.CheckBox
        Me.ConvertDirTextBox = New System.Windows.Forms.TextBox
        Me.AACEncoderSettingsGroupBoxEX = New Dotnetrix.Controls.GroupBoxEX
        Me.SettingsErrorLabel = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.UseHECheckBox = New System.Windows.Forms.CheckBox
        Me.ChannelsComboBox = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.OptimizeCheckBox = New System.Windows.Forms.CheckBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.SampleRateComboBox = New System.Windows.Forms.ComboBox
        Me.UseVBRCheckBox = New System.Windows.Forms.CheckBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.BitRateComboBox = New System.Windows.Forms.ComboBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.EncoderSettingTypeComboBox = New System.Windows.Forms.ComboBox
        Me.AdvancedOptionsGroupBoxEX = New Dotnetrix.Controls.GroupBoxEX
        Me.KeepiTunesOpenAfterConvCheckBox = New System.Windows.Forms.CheckBox
        Me.UseiTunesEncoderSettingsCheckBox = New System.Windows.Forms.CheckBox
        Me.ForceConversionCheckBox = New System.Windows.Forms.CheckBox
        Me.NotesGroupBoxEX = New Dotnetrix.Controls.GroupBoxEX
        Me.HENotesLabel = New System.Windows.Forms.Label
        Me.NotesLabel = New System.Windows.Forms.Label
        Me.CurrentSettingsGroupBoxEX = New Dotnetrix.Controls.GroupBoxEX
        Me.iTunesVersionLabel = New System.Windows.Forms.Label
        Me.SettingsLabel = New System.Windows.Forms.Label
        Me.ChapterOptionsTabPageEX = New Dotnetrix.Controls.TabPageEX
        Me.GroupBoxEX10 = New Dotnetrix.Controls.GroupBoxEX
        Me.LeadingZerosCheckBox = New System.Windows.Forms.CheckBox
        Me.OutlineRadioButton = New System.Windows.Forms.RadioButton
        Me.CombinedRadioButton = New System.Windows.Forms.RadioButton
        Me.IndependentRadioButton = New System.Windows.Forms.RadioButton
        Me.GroupBoxEX11 = New Dotnetrix.Controls.GroupBoxEX
        Me.ODChapSpecialHandlingCheckBox = New System.Windows.Forms.CheckBox
        Me.ExtractFromFilesCheckBox = New System.Windows.Forms.CheckBox
        Me.GroupBoxEX6 = New Dotnetrix.Controls.GroupBoxEX
        Me.ChapterIntervalNumericUpDown = New System.Windows.Forms.NumericUpDown
        Me.GroupBoxEX3 = New Dotnetrix.Controls.GroupBoxEX
        Me.MetadataOptionsTabPageEX = New Dotnetrix.Controls.TabPageEX
        Me.GroupBoxEX12 = New Dotnetrix.Controls.GroupBoxEX
        Me.AudibleCheckBox = New System.Windows.Forms.CheckBox
        Me.OverDriveCheckBox = New System.Windows.Forms.CheckBox
        Me.MaxResultsRecordsNumericUpDown = New System.Windows.Forms.NumericUpDown
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.ShowNoArtworkErrorCheckBox = New System.Windows.Forms.CheckBox
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.TableLayoutPanel1.SuspendLayout()
        Me.InputGroupBoxEX.SuspendLayout()
        Me.OutputGroupBoxEX.SuspendLayout()
        Me.GroupBoxEX1.SuspendLayout()
        Me.GroupBoxEX5.SuspendLayout()
        Me.GroupBoxEX4.SuspendLayout()
        Me.GroupBoxEX2.SuspendLayout()
        CType(Me.ChapterImageBackColorPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ResizeCoverArtGroupBoxEX.SuspendLayout()
        CType(Me.PixelsNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ChapterMoveGroupBoxEX.SuspendLayout()
        CType(Me.OvershootNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.AddToiTunesGroupBoxEX.SuspendLayout()
        Me.TabControlEX1.SuspendLayout()
        Me.ProgramOptionsTabPageEX.SuspendLayout()
        Me.GroupBoxEX7.SuspendLayout()
        CType(Me.MRUListNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxEX8.SuspendLayout()
        Me.DefaultSortGroupBoxEX.SuspendLayout()
        Me.FixTimescaleGroupBoxEX.SuspendLayout()
        Me.ConversionOptionsTabPageEX.SuspendLayout()
        Me.GroupBoxEX9.SuspendLayout()
        Me.AACEncoderSettingsGroupBoxEX.SuspendLayout()
        Me.AdvancedOptionsGroupBoxEX.SuspendLayout()
        Me.NotesGroupBoxEX.SuspendLayout()
        Me.CurrentSettingsGroupBoxEX.SuspendLayout()
        Me.ChapterOptionsTabPageEX.SuspendLayout()
        Me.GroupBoxEX10.SuspendLayout()
        Me.GroupBoxEX11.SuspendLayout()
        Me.GroupBoxEX6.SuspendLayout()
        CType(Me.ChapterIntervalNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxEX3.SuspendLayout()
        Me.MetadataOptionsTabPageEX.SuspendLayout()
        Me.GroupBoxEX12.SuspendLayout()
        CType(Me.MaxResultsRecordsNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Save_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(436, 511)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Save_Button
        '
        Me.Save_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Save_Button.BackColor = System.Drawing.SystemColors.Control
        Me.Save_Button.Location = New System.Drawing.Point(3, 3)
        Me.Save_Button.Name = "Save_Button"
        Me.Save_Button.Size = New System.Drawing.Size(67, 23)
        Me.Save_Button.TabIndex = 0
        Me.Save_Button.Text = "Save"
        Me.Save_Button.UseVisualStyleBackColor = True
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.BackColor = System.Drawing.SystemColors.Control
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.UseVisualStyleBackColor = True
        '
        'UseLastInputDirCheckBox
        '
        Me.UseLastInputDirCheckBox.AutoSize = True
        Me.UseLastInputDirCheckBox.Location = New System.Drawing.Point(15, 19)
        Me.UseLastInputDirCheckBox.Name = "UseLastInputDirCheckBox"
        Me.UseLastInputDirCheckBox.Size = New System.Drawing.Size(163, 17)
        Me.UseLastInputDirCheckBox.TabIndex = 2
        Me.UseLastInputDirCheckBox.Text = "Use Last Directory Accessed"
        Me.UseLastInputDirCheckBox.UseVisualStyleBackColor = True
        '
        'InputGroupBoxEX
        '
        Me.InputGroupBoxEX.Controls.Add(Me.InputBrowseButton)
        Me.InputGroupBoxEX.Controls.Add(Me.Label1)
        Me.InputGroupBoxEX.Controls.Add(Me.UseLastInputDirCheckBox)
        Me.InputGroupBoxEX.Controls.Add(Me.InputDirTextBox)
        Me.InputGroupBoxEX.ForeColor = System.Drawing.Color.Black
        Me.InputGroupBoxEX.Location = New System.Drawing.Point(12, 11)
        Me.InputGroupBoxEX.Name = "InputGroupBoxEX"
        Me.InputGroupBoxEX.Size = New System.Drawing.Size(538, 74)
        Me.InputGroupBoxEX.TabIndex = 1
        Me.InputGroupBoxEX.TabStop = False
        Me.InputGroupBoxEX.Text = "Default Input File Directory "
        Me.InputGroupBoxEX.UseVisualStylesForeColor = False
        '
        'InputBrowseButton
        '
        Me.InputBrowseButton.Location = New System.Drawing.Point(462, 42)
        Me.InputBrowseButton.Name = "InputBrowseButton"
        Me.InputBrowseButton.Size = New System.Drawing.Size(67, 20)
        Me.InputBrowseButton.TabIndex = 5
        Me.InputBrowseButton.Text = "Browse..."
        Me.InputBrowseButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 45)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(79, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "User Specified:"
        '
        'InputDirTextBox
        '
        Me.InputDirTextBox.BackColor = System.Drawing.SystemColors.Control
        Me.InputDirTextBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.InputDirTextBox.Location = New System.Drawing.Point(93, 42)
        Me.InputDirTextBox.Name = "InputDirTextBox"
        Me.InputDirTextBox.ReadOnly = True
        Me.InputDirTextBox.Size = New System.Drawing.Size(362, 20)
        Me.InputDirTextBox.TabIndex = 4
        Me.InputDirTextBox.TabStop = False
        '
        'OutputGroupBoxEX
        '
        Me.OutputGroupBoxEX.Controls.Add(Me.OutputBrowseButton)
        Me.OutputGroupBoxEX.Controls.Add(Me.Label2)
        Me.OutputGroupBoxEX.Controls.Add(Me.UseLastOutputDirCheckBox)
        Me.OutputGroupBoxEX.Controls.Add(Me.OutputDirTextBox)
        Me.OutputGroupBoxEX.ForeColor = System.Drawing.Color.Black
        Me.OutputGroupBoxEX.Location = New System.Drawing.Point(12, 91)
        Me.OutputGroupBoxEX.Name = "OutputGroupBoxEX"
        Me.OutputGroupBoxEX.Size = New System.Drawing.Size(538, 74)
        Me.OutputGroupBoxEX.TabIndex = 6
        Me.OutputGroupBoxEX.TabStop = False
        Me.OutputGroupBoxEX.Text = "Default Output File Directory "
        Me.OutputGroupBoxEX.UseVisualStylesForeColor = False
        '
        'OutputBrowseButton
        '
        Me.OutputBrowseButton.Location = New System.Drawing.Point(462, 42)
        Me.OutputBrowseButton.Name = "OutputBrowseButton"
        Me.OutputBrowseButton.Size = New System.Drawing.Size(67, 20)
        Me.OutputBrowseButton.TabIndex = 10
        Me.OutputBrowseButton.Text = "Browse..."
        Me.OutputBrowseButton.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(11, 45)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(79, 13)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "User Specified:"
        '
        'UseLastOutputDirCheckBox
        '
        Me.UseLastOutputDirCheckBox.AutoSize = True
        Me.UseLastOutputDirCheckBox.Location = New System.Drawing.Point(15, 19)
        Me.UseLastOutputDirCheckBox.Name = "UseLastOutputDirCheckBox"
        Me.UseLastOutputDirCheckBox.Size = New System.Drawing.Size(163, 17)
        Me.UseLastOutputDirCheckBox.TabIndex = 7
        Me.UseLastOutputDirCheckBox.Text = "Use Last Directory Accessed"
        Me.UseLastOutputDirCheckBox.UseVisualStyleBackColor = True
        '
        'OutputDirTextBox
        '
        Me.OutputDirTextBox.BackColor = System.Drawing.SystemColors.Control
        Me.OutputDirTextBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.OutputDirTextBox.Location = New System.Drawing.Point(93, 42)
        Me.OutputDirTextBox.Name = "OutputDirTextBox"
        Me.OutputDirTextBox.ReadOnly = True
        Me.OutputDirTextBox.Size = New System.Drawing.Size(362, 20)
        Me.OutputDirTextBox.TabIndex = 9
        Me.OutputDirTextBox.TabStop = False
        '
        'GroupBoxEX1
        '
        Me.GroupBoxEX1.Controls.Add(Me.GroupBoxEX5)
        Me.GroupBoxEX1.Controls.Add(Me.GroupBoxEX4)
        Me.GroupBoxEX1.Controls.Add(Me.GroupBoxEX2)
        Me.GroupBoxEX1.Controls.Add(Me.ChangeColorButton)
        Me.GroupBoxEX1.Controls.Add(Me.ChapterImageBackColorPictureBox)
        Me.GroupBoxEX1.Controls.Add(Me.Label4)
        Me.GroupBoxEX1.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxEX1.Location = New System.Drawing.Point(12, 204)
        Me.GroupBoxEX1.Name = "GroupBoxEX1"
        Me.GroupBoxEX1.Size = New System.Drawing.Size(534, 122)
        Me.GroupBoxEX1.TabIndex = 35
        Me.GroupBoxEX1.TabStop = False
        Me.GroupBoxEX1.Text = "Chapter Image Options"
        Me.GroupBoxEX1.UseVisualStylesForeColor = False
        '
        'GroupBoxEX5
        '
        Me.GroupBoxEX5.Controls.Add(Me.QT600RadioButton)
        Me.GroupBoxEX5.Controls.Add(Me.QT300RadioButton)
        Me.GroupBoxEX5.Controls.Add(Me.QT160RadioButton)
        Me.GroupBoxEX5.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxEX5.Location = New System.Drawing.Point(410, 19)
        Me.GroupBoxEX5.Name = "GroupBoxEX5"
        Me.GroupBoxEX5.Size = New System.Drawing.Size(117, 96)
        Me.GroupBoxEX5.TabIndex = 35
        Me.GroupBoxEX5.TabStop = False
        Me.GroupBoxEX5.Text = "QT Playback Size"
        Me.GroupBoxEX5.UseVisualStylesForeColor = False
        '
        'QT600RadioButton
        '
        Me.QT600RadioButton.AutoSize = True
        Me.QT600RadioButton.Location = New System.Drawing.Point(14, 65)
        Me.QT600RadioButton.Name = "QT600RadioButton"
        Me.QT600RadioButton.Size = New System.Drawing.Size(72, 17)
        Me.QT600RadioButton.TabIndex = 2
        Me.QT600RadioButton.Text = "600 x 600"
        Me.QT600RadioButton.UseVisualStyleBackColor = True
        '
        'QT300RadioButton
        '
        Me.QT300RadioButton.AutoSize = True
        Me.QT300RadioButton.Location = New System.Drawing.Point(14, 42)
        Me.QT300RadioButton.Name = "QT300RadioButton"
        Me.QT300RadioButton.Size = New System.Drawing.Size(72, 17)
        Me.QT300RadioButton.TabIndex = 1
        Me.QT300RadioButton.Text = "300 x 300"
        Me.QT300RadioButton.UseVisualStyleBackColor = True
        '
        'QT160RadioButton
        '
        Me.QT160RadioButton.AutoSize = True
        Me.QT160RadioButton.Checked = True
        Me.QT160RadioButton.Location = New System.Drawing.Point(14, 19)
        Me.QT160RadioButton.Name = "QT160RadioButton"
        Me.QT160RadioButton.Size = New System.Drawing.Size(72, 17)
        Me.QT160RadioButton.TabIndex = 0
        Me.QT160RadioButton.TabStop = True
        Me.QT160RadioButton.Text = "160 x 160"
        Me.QT160RadioButton.UseVisualStyleBackColor = True
        '
        'GroupBoxEX4
        '
        Me.GroupBoxEX4.Controls.Add(Me.IT600RadioButton)
        Me.GroupBoxEX4.Controls.Add(Me.IT300RadioButton)
        Me.GroupBoxEX4.Controls.Add(Me.IT160RadioButton)
        Me.GroupBoxEX4.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxEX4.Location = New System.Drawing.Point(287, 19)
        Me.GroupBoxEX4.Name = "GroupBoxEX4"
        Me.GroupBoxEX4.Size = New System.Drawing.Size(117, 96)
        Me.GroupBoxEX4.TabIndex = 35
        Me.GroupBoxEX4.TabStop = False
        Me.GroupBoxEX4.Text = "Image Track Size"
        Me.GroupBoxEX4.UseVisualStylesForeColor = False
        '
        'IT600RadioButton
        '
        Me.IT600RadioButton.AutoSize = True
        Me.IT600RadioButton.Location = New System.Drawing.Point(14, 65)
        Me.IT600RadioButton.Name = "IT600RadioButton"
        Me.IT600RadioButton.Size = New System.Drawing.Size(72, 17)
        Me.IT600RadioButton.TabIndex = 2
        Me.IT600RadioButton.Text = "600 x 600"
        Me.IT600RadioButton.UseVisualStyleBackColor = True
        '
        'IT300RadioButton
        '
        Me.IT300RadioButton.AutoSize = True
        Me.IT300RadioButton.Checked = True
        Me.IT300RadioButton.Location = New System.Drawing.Point(14, 42)
        Me.IT300RadioButton.Name = "IT300RadioButton"
        Me.IT300RadioButton.Size = New System.Drawing.Size(72, 17)
        Me.IT300RadioButton.TabIndex = 1
        Me.IT300RadioButton.TabStop = True
        Me.IT300RadioButton.Text = "300 x 300"
        Me.IT300RadioButton.UseVisualStyleBackColor = True
        '
        'IT160RadioButton
        '
        Me.IT160RadioButton.AutoSize = True
        Me.IT160RadioButton.Location = New System.Drawing.Point(14, 19)
        Me.IT160RadioButton.Name = "IT160RadioButton"
        Me.IT160RadioButton.Size = New System.Drawing.Size(72, 17)
        Me.IT160RadioButton.TabIndex = 0
        Me.IT160RadioButton.Text = "160 x 160"
        Me.IT160RadioButton.UseVisualStyleBackColor = True
        '
        'GroupBoxEX2
        '
        Me.GroupBoxEX2.Controls.Add(Me.DoNotSaveRadioButton)
        Me.GroupBoxEX2.Controls.Add(Me.AskBeforeSaveRadioButton)
        Me.GroupBoxEX2.Controls.Add(Me.SaveWithInputRadioButton)
        Me.GroupBoxEX2.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxEX2.Location = New System.Drawing.Point(144, 19)
        Me.GroupBoxEX2.Name = "GroupBoxEX2"
        Me.GroupBoxEX2.Size = New System.Drawing.Size(137, 96)
        Me.GroupBoxEX2.TabIndex = 35
        Me.GroupBoxEX2.TabStop = False
        Me.GroupBoxEX2.Text = "Save Extracted Images"
        Me.GroupBoxEX2.UseVisualStylesForeColor = False
        '
        'DoNotSaveRadioButton
        '
        Me.DoNotSaveRadioButton.AutoSize = True
        Me.DoNotSaveRadioButton.Location = New System.Drawing.Point(14, 65)
        Me.DoNotSaveRadioButton.Name = "DoNotSaveRadioButton"
        Me.DoNotSaveRadioButton.Size = New System.Drawing.Size(87, 17)
        Me.DoNotSaveRadioButton.TabIndex = 2
        Me.DoNotSaveRadioButton.Text = "Do Not Save"
        Me.DoNotSaveRadioButton.UseVisualStyleBackColor = True
        '
        'AskBeforeSaveRadioButton
        '
        Me.AskBeforeSaveRadioButton.AutoSize = True
        Me.AskBeforeSaveRadioButton.Checked = True
        Me.AskBeforeSaveRadioButton.Location = New System.Drawing.Point(14, 42)
        Me.AskBeforeSaveRadioButton.Name = "AskBeforeSaveRadioButton"
        Me.AskBeforeSaveRadioButton.Size = New System.Drawing.Size(113, 17)
        Me.AskBeforeSaveRadioButton.TabIndex = 1
        Me.AskBeforeSaveRadioButton.TabStop = True
        Me.AskBeforeSaveRadioButton.Text = "Ask Before Saving"
        Me.AskBeforeSaveRadioButton.UseVisualStyleBackColor = True
        '
        'SaveWithInputRadioButton
        '
        Me.SaveWithInputRadioButton.AutoSize = True
        Me.SaveWithInputRadioButton.Location = New System.Drawing.Point(14, 19)
        Me.SaveWithInputRadioButton.Name = "SaveWithInputRadioButton"
        Me.SaveWithInputRadioButton.Size = New System.Drawing.Size(118, 17)
        Me.SaveWithInputRadioButton.TabIndex = 0
        Me.SaveWithInputRadioButton.Text = "Save with Input File"
        Me.SaveWithInputRadioButton.UseVisualStyleBackColor = True
        '
        'ChangeColorButton
        '
        Me.ChangeColorButton.Location = New System.Drawing.Point(6, 91)
        Me.ChangeColorButton.Name = "ChangeColorButton"
        Me.ChangeColorButton.Size = New System.Drawing.Size(132, 23)
        Me.ChangeColorButton.TabIndex = 33
        Me.ChangeColorButton.Text = "Change Color"
        Me.ChangeColorButton.UseVisualStyleBackColor = True
        '
        'ChapterImageBackColorPictureBox
        '
        Me.ChapterImageBackColorPictureBox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ChapterImageBackColorPictureBox.Location = New System.Drawing.Point(47, 37)
        Me.ChapterImageBackColorPictureBox.Name = "ChapterImageBackColorPictureBox"
        Me.ChapterImageBackColorPictureBox.Size = New System.Drawing.Size(50, 50)
        Me.ChapterImageBackColorPictureBox.TabIndex = 34
        Me.ChapterImageBackColorPictureBox.TabStop = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 19)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(132, 13)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "Default Background Color:"
        '
        'ResizeCoverArtGroupBoxEX
        '
        Me.ResizeCoverArtGroupBoxEX.Controls.Add(Me.ResizeArtworkCheckBox)
        Me.ResizeCoverArtGroupBoxEX.Controls.Add(Me.PixelsNumericUpDown)
        Me.ResizeCoverArtGroupBoxEX.Controls.Add(Me.MaxHeightorWidthLabel)
        Me.ResizeCoverArtGroupBoxEX.Controls.Add(Me.PixelsLabel)
        Me.ResizeCoverArtGroupBoxEX.ForeColor = System.Drawing.Color.Black
        Me.ResizeCoverArtGroupBoxEX.Location = New System.Drawing.Point(12, 73)
        Me.ResizeCoverArtGroupBoxEX.Name = "ResizeCoverArtGroupBoxEX"
        Me.ResizeCoverArtGroupBoxEX.Size = New System.Drawing.Size(534, 51)
        Me.ResizeCoverArtGroupBoxEX.TabIndex = 32
        Me.ResizeCoverArtGroupBoxEX.TabStop = False
        Me.ResizeCoverArtGroupBoxEX.Text = "Resize Cover Artwork Options"
        Me.ResizeCoverArtGroupBoxEX.UseVisualStylesForeColor = False
        '
        'ResizeArtworkCheckBox
        '
        Me.ResizeArtworkCheckBox.AutoSize = True
        Me.ResizeArtworkCheckBox.Location = New System.Drawing.Point(14, 19)
        Me.ResizeArtworkCheckBox.Name = "ResizeArtworkCheckBox"
        Me.ResizeArtworkCheckBox.Size = New System.Drawing.Size(162, 17)
        Me.ResizeArtworkCheckBox.TabIndex = 0
        Me.ResizeArtworkCheckBox.Text = "Resize Artwork Automatically"
        Me.ResizeArtworkCheckBox.UseVisualStyleBackColor = False
        '
        'PixelsNumericUpDown
        '
        Me.PixelsNumericUpDown.DataBindings.Add(New System.Windows.Forms.Binding("Value", My.MySettings.Default, "CoverArtMaxSize", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.PixelsNumericUpDown.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.PixelsNumericUpDown.Location = New System.Drawing.Point(375, 16)
        Me.PixelsNumericUpDown.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.PixelsNumericUpDown.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.PixelsNumericUpDown.Name = "PixelsNumericUpDown"
        Me.PixelsNumericUpDown.Size = New System.Drawing.Size(49, 20)
        Me.PixelsNumericUpDown.TabIndex = 27
        Me.PixelsNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.PixelsNumericUpDown.Value = New Decimal(New Integer() {300, 0, 0, 0})
        '
        'MaxHeightorWidthLabel
        '
        Me.MaxHeightorWidthLabel.AutoSize = True
        Me.MaxHeightorWidthLabel.Location = New System.Drawing.Point(206, 19)
        Me.MaxHeightorWidthLabel.Name = "MaxHeightorWidthLabel"
        Me.MaxHeightorWidthLabel.Size = New System.Drawing.Size(165, 13)
        Me.MaxHeightorWidthLabel.TabIndex = 15
        Me.MaxHeightorWidthLabel.Text = "Maximum Size (Height Or Width): "
        Me.MaxHeightorWidthLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PixelsLabel
        '
        Me.PixelsLabel.Location = New System.Drawing.Point(428, 16)
        Me.PixelsLabel.Name = "PixelsLabel"
        Me.PixelsLabel.Size = New System.Drawing.Size(41, 20)
        Me.PixelsLabel.TabIndex = 28
        Me.PixelsLabel.Text = "Pixels"
        Me.PixelsLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ChapterMoveGroupBoxEX
        '
        Me.ChapterMoveGroupBoxEX.Controls.Add(Me.AdjustForOverShootCheckBox)
        Me.ChapterMoveGroupBoxEX.Controls.Add(Me.OvershootLabel)
        Me.ChapterMoveGroupBoxEX.Controls.Add(Me.OvershootNumericUpDown)
        Me.ChapterMoveGroupBoxEX.Controls.Add(Me.MillisecondsLabel)
        Me.ChapterMoveGroupBoxEX.ForeColor = System.Drawing.Color.Black
        Me.ChapterMoveGroupBoxEX.Location = New System.Drawing.Point(12, 148)
        Me.ChapterMoveGroupBoxEX.Name = "ChapterMoveGroupBoxEX"
        Me.ChapterMoveGroupBoxEX.Size = New System.Drawing.Size(534, 50)
        Me.ChapterMoveGroupBoxEX.TabIndex = 32
        Me.ChapterMoveGroupBoxEX.TabStop = False
        Me.ChapterMoveGroupBoxEX.Text = "Chapter Move Options"
        Me.ChapterMoveGroupBoxEX.UseVisualStylesForeColor = False
        '
        'AdjustForOverShootCheckBox
        '
        Me.AdjustForOverShootCheckBox.AutoSize = True
        Me.AdjustForOverShootCheckBox.Location = New System.Drawing.Point(15, 24)
        Me.AdjustForOverShootCheckBox.Name = "AdjustForOverShootCheckBox"
        Me.AdjustForOverShootCheckBox.Size = New System.Drawing.Size(125, 17)
        Me.AdjustForOverShootCheckBox.TabIndex = 0
        Me.AdjustForOverShootCheckBox.Text = "Adjust For Overshoot"
        Me.AdjustForOverShootCheckBox.UseVisualStyleBackColor = False
        '
        'OvershootLabel
        '
        Me.OvershootLabel.AutoSize = True
        Me.OvershootLabel.Location = New System.Drawing.Point(157, 25)
        Me.OvershootLabel.Name = "OvershootLabel"
        Me.OvershootLabel.Size = New System.Drawing.Size(114, 13)
        Me.OvershootLabel.TabIndex = 15
        Me.OvershootLabel.Text = "Overshoot Adjustment:"
        '
        'OvershootNumericUpDown
        '
        Me.OvershootNumericUpDown.DataBindings.Add(New System.Windows.Forms.Binding("Value", My.MySettings.Default, "OvershootAdjustment", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.OvershootNumericUpDown.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.OvershootNumericUpDown.Location = New System.Drawing.Point(273, 21)
        Me.OvershootNumericUpDown.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.OvershootNumericUpDown.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.OvershootNumericUpDown.Name = "OvershootNumericUpDown"
        Me.OvershootNumericUpDown.Size = New System.Drawing.Size(49, 20)
        Me.OvershootNumericUpDown.TabIndex = 27
        Me.OvershootNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.OvershootNumericUpDown.Value = My.MySettings.Default.OvershootAdjustment
        '
        'MillisecondsLabel
        '
        Me.MillisecondsLabel.Location = New System.Drawing.Point(324, 21)
        Me.MillisecondsLabel.Name = "MillisecondsLabel"
        Me.MillisecondsLabel.Size = New System.Drawing.Size(66, 20)
        Me.MillisecondsLabel.TabIndex = 28
        Me.MillisecondsLabel.Text = "Milliseconds"
        Me.MillisecondsLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'AddToiTunesGroupBoxEX
        '
        Me.AddToiTunesGroupBoxEX.Controls.Add(Me.DoNotAddRadioButton)
        Me.AddToiTunesGroupBoxEX.Controls.Add(Me.AskBeforeAddingRadioButton)
        Me.AddToiTunesGroupBoxEX.Controls.Add(Me.AddAutomaticallyRadioButton)
        Me.AddToiTunesGroupBoxEX.ForeColor = System.Drawing.Color.Black
        Me.AddToiTunesGroupBoxEX.Location = New System.Drawing.Point(379, 293)
        Me.AddToiTunesGroupBoxEX.Name = "AddToiTunesGroupBoxEX"
        Me.AddToiTunesGroupBoxEX.Size = New System.Drawing.Size(171, 96)
        Me.AddToiTunesGroupBoxEX.TabIndex = 32
        Me.AddToiTunesGroupBoxEX.TabStop = False
        Me.AddToiTunesGroupBoxEX.Text = "Add Audiobook To iTunes?"
        Me.AddToiTunesGroupBoxEX.UseVisualStylesForeColor = False
        '
        'DoNotAddRadioButton
        '
        Me.DoNotAddRadioButton.AutoSize = True
        Me.DoNotAddRadioButton.Location = New System.Drawing.Point(14, 66)
        Me.DoNotAddRadioButton.Name = "DoNotAddRadioButton"
        Me.DoNotAddRadioButton.Size = New System.Drawing.Size(81, 17)
        Me.DoNotAddRadioButton.TabIndex = 2
        Me.DoNotAddRadioButton.Text = "Do Not Add"
        Me.DoNotAddRadioButton.UseVisualStyleBackColor = True
        '
        'AskBeforeAddingRadioButton
        '
        Me.AskBeforeAddingRadioButton.AutoSize = True
        Me.AskBeforeAddingRadioButton.Checked = True
        Me.AskBeforeAddingRadioButton.Location = New System.Drawing.Point(14, 43)
        Me.AskBeforeAddingRadioButton.Name = "AskBeforeAddingRadioButton"
        Me.AskBeforeAddingRadioButton.Size = New System.Drawing.Size(113, 17)
        Me.AskBeforeAddingRadioButton.TabIndex = 1
        Me.AskBeforeAddingRadioButton.TabStop = True
        Me.AskBeforeAddingRadioButton.Text = "Ask Before Adding"
        Me.AskBeforeAddingRadioButton.UseVisualStyleBackColor = True
        '
        'AddAutomaticallyRadioButton
        '
        Me.AddAutomaticallyRadioButton.AutoSize = True
        Me.AddAutomaticallyRadioButton.Location = New System.Drawing.Point(14, 20)
        Me.AddAutomaticallyRadioButton.Name = "AddAutomaticallyRadioButton"
        Me.AddAutomaticallyRadioButton.Size = New System.Drawing.Size(109, 17)
        Me.AddAutomaticallyRadioButton.TabIndex = 0
        Me.AddAutomaticallyRadioButton.Text = "Add Automatically"
        Me.AddAutomaticallyRadioButton.UseVisualStyleBackColor = True
        '
        'DefaultIntervalsPrefixComboBox
        '
        Me.DefaultIntervalsPrefixComboBox.FormattingEnabled = True
        Me.DefaultIntervalsPrefixComboBox.Items.AddRange(New Object() {"Chapter", "Disc", "File", "Interval", "Marker", "Part", "Segment", "Track", "<Filename #>", "<Metadata Title #>"})
        Me.DefaultIntervalsPrefixComboBox.Location = New System.Drawing.Point(135, 41)
        Me.DefaultIntervalsPrefixComboBox.Name = "DefaultIntervalsPrefixComboBox"
        Me.DefaultIntervalsPrefixComboBox.Size = New System.Drawing.Size(121, 21)
        Me.DefaultIntervalsPrefixComboBox.TabIndex = 31
        '
        'DefaultInputFilePrefixComboBox
        '
        Me.DefaultInputFilePrefixComboBox.FormattingEnabled = True
        Me.DefaultInputFilePrefixComboBox.Items.AddRange(New Object() {"Chapter", "Disc", "File", "Interval", "Marker", "Part", "Segment", "Track", "<Filename>", "<Filename #>", "<Metadata Title>", "<Metadata Title #>"})
        Me.DefaultInputFilePrefixComboBox.Location = New System.Drawing.Point(8, 41)
        Me.DefaultInputFilePrefixComboBox.Name = "DefaultInputFilePrefixComboBox"
        Me.DefaultInputFilePrefixComboBox.Size = New System.Drawing.Size(121, 21)
        Me.DefaultInputFilePrefixComboBox.TabIndex = 30
        '
        'CheckForUpdatesCheckBox
        '
        Me.CheckForUpdatesCheckBox.AutoSize = True
        Me.CheckForUpdatesCheckBox.Location = New System.Drawing.Point(14, 19)
        Me.CheckForUpdatesCheckBox.Name = "CheckForUpdatesCheckBox"
        Me.CheckForUpdatesCheckBox.Size = New System.Drawing.Size(168, 17)
        Me.CheckForUpdatesCheckBox.TabIndex = 29
        Me.CheckForUpdatesCheckBox.Text = "Check For Updates At Startup"
        Me.CheckForUpdatesCheckBox.UseVisualStyleBackColor = True
        '
        'ShowSplashScreenCheckBox
        '
        Me.ShowSplashScreenCheckBox.AutoSize = True
        Me.ShowSplashScreenCheckBox.Location = New System.Drawing.Point(14, 42)
        Me.ShowSplashScreenCheckBox.Name = "ShowSplashScreenCheckBox"
        Me.ShowSplashScreenCheckBox.Size = New System.Drawing.Size(175, 17)
        Me.ShowSplashScreenCheckBox.TabIndex = 29
        Me.ShowSplashScreenCheckBox.Text = "Show Splash Screen At Startup"
        Me.ShowSplashScreenCheckBox.UseVisualStyleBackColor = True
        '
        'SizeWarningCheckBox
        '
        Me.SizeWarningCheckBox.AutoSize = True
        Me.SizeWarningCheckBox.Location = New System.Drawing.Point(14, 88)
        Me.SizeWarningCheckBox.Name = "SizeWarningCheckBox"
        Me.SizeWarningCheckBox.Size = New System.Drawing.Size(193, 17)
        Me.SizeWarningCheckBox.TabIndex = 29
        Me.SizeWarningCheckBox.Text = "Show Audiobook Duration Warning"
        Me.SizeWarningCheckBox.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(156, 19)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(24, 20)
        Me.Label8.TabIndex = 28
        Me.Label8.Text = "Min"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 23)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(85, 13)
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "Chapter Interval:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(135, 21)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(114, 13)
        Me.Label9.TabIndex = 19
        Me.Label9.Text = "Interval Chapter Prefix:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 21)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(122, 13)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "Input File Chapter Prefix:"
        '
        'AutoExtractAnnoCheckBox
        '
        Me.AutoExtractAnnoCheckBox.AutoSize = True
        Me.AutoExtractAnnoCheckBox.Location = New System.Drawing.Point(26, 22)
        Me.AutoExtractAnnoCheckBox.Name = "AutoExtractAnnoCheckBox"
        Me.AutoExtractAnnoCheckBox.Size = New System.Drawing.Size(266, 17)
        Me.AutoExtractAnnoCheckBox.TabIndex = 12
        Me.AutoExtractAnnoCheckBox.Text = "Automatically Extract Metadata From First Input File"
        Me.AutoExtractAnnoCheckBox.UseVisualStyleBackColor = True
        '
        'FolderBrowserDialog1
        '
        Me.FolderBrowserDialog1.RootFolder = System.Environment.SpecialFolder.MyComputer
        '
        'TabControlEX1
        '
        Me.TabControlEX1.Appearance = Dotnetrix.Controls.TabAppearanceEX.Flat
        Me.TabControlEX1.BackColor = System.Drawing.Color.Transparent
        Me.TabControlEX1.Controls.Add(Me.ProgramOptionsTabPageEX)
        Me.TabControlEX1.Controls.Add(Me.MetadataOptionsTabPageEX)
        Me.TabControlEX1.Controls.Add(Me.ConversionOptionsTabPageEX)
        Me.TabControlEX1.Controls.Add(Me.ChapterOptionsTabPageEX)
        Me.TabControlEX1.Location = New System.Drawing.Point(12, 12)
        Me.TabControlEX1.Name = "TabControlEX1"
        Me.TabControlEX1.SelectedIndex = 3
        Me.TabControlEX1.SelectedTabColor = System.Drawing.SystemColors.Control
        Me.TabControlEX1.SelectedTabFontStyle = System.Drawing.FontStyle.Bold
        Me.TabControlEX1.Size = New System.Drawing.Size(570, 482)
        Me.TabControlEX1.TabIndex = 12
        Me.TabControlEX1.UseVisualStyles = False
        '
        'ProgramOptionsTabPageEX
        '
        Me.ProgramOptionsTabPageEX.BackColor = System.Drawing.SystemColors.Control
        Me.ProgramOptionsTabPageEX.Controls.Add(Me.GroupBoxEX7)
        Me.ProgramOptionsTabPageEX.Controls.Add(Me.GroupBoxEX8)
        Me.ProgramOptionsTabPageEX.Controls.Add(Me.DefaultSortGroupBoxEX)
        Me.ProgramOptionsTabPageEX.Controls.Add(Me.FixTimescaleGroupBoxEX)
        Me.ProgramOptionsTabPageEX.Controls.Add(Me.InputGroupBoxEX)
        Me.ProgramOptionsTabPageEX.Controls.Add(Me.AddToiTunesGroupBoxEX)
        Me.ProgramOptionsTabPageEX.Controls.Add(Me.OutputGroupBoxEX)
        Me.ProgramOptionsTabPageEX.Location = New System.Drawing.Point(4, 25)
        Me.ProgramOptionsTabPageEX.Name = "ProgramOptionsTabPageEX"
        Me.ProgramOptionsTabPageEX.Size = New System.Drawing.Size(562, 453)
        Me.ProgramOptionsTabPageEX.TabIndex = 0
        Me.ProgramOptionsTabPageEX.Text = "Program Options"
        '
        'GroupBoxEX7
        '
        Me.GroupBoxEX7.Controls.Add(Me.ClearMRUButton)
        Me.GroupBoxEX7.Controls.Add(Me.MRUListNumericUpDown)
        Me.GroupBoxEX7.Controls.Add(Me.RecentProjectsLabel)
        Me.GroupBoxEX7.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxEX7.Location = New System.Drawing.Point(287, 171)
        Me.GroupBoxEX7.Name = "GroupBoxEX7"
        Me.GroupBoxEX7.Size = New System.Drawing.Size(263, 116)
        Me.GroupBoxEX7.TabIndex = 33
        Me.GroupBoxEX7.TabStop = False
        Me.GroupBoxEX7.Text = "Recent Project List"
        Me.GroupBoxEX7.UseVisualStylesForeColor = False
        '
        'ClearMRUButton
        '
        Me.ClearMRUButton.Location = New System.Drawing.Point(15, 54)
        Me.ClearMRUButton.Name = "ClearMRUButton"
        Me.ClearMRUButton.Size = New System.Drawing.Size(182, 23)
        Me.ClearMRUButton.TabIndex = 10
        Me.ClearMRUButton.Text = "Clear Recently Used List"
        Me.ClearMRUButton.UseVisualStyleBackColor = True
        '
        'MRUListNumericUpDown
        '
        Me.MRUListNumericUpDown.Location = New System.Drawing.Point(158, 20)
        Me.MRUListNumericUpDown.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.MRUListNumericUpDown.Name = "MRUListNumericUpDown"
        Me.MRUListNumericUpDown.Size = New System.Drawing.Size(39, 20)
        Me.MRUListNumericUpDown.TabIndex = 35
        Me.MRUListNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MRUListNumericUpDown.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'RecentProjectsLabel
        '
        Me.RecentProjectsLabel.AutoSize = True
        Me.RecentProjectsLabel.Location = New System.Drawing.Point(12, 22)
        Me.RecentProjectsLabel.Name = "RecentProjectsLabel"
        Me.RecentProjectsLabel.Size = New System.Drawing.Size(140, 13)
        Me.RecentProjectsLabel.TabIndex = 34
        Me.RecentProjectsLabel.Text = "Projects in recently used list:"
        '
        'GroupBoxEX8
        '
        Me.GroupBoxEX8.Controls.Add(Me.CheckForUpdatesCheckBox)
        Me.GroupBoxEX8.Controls.Add(Me.ShowSplashScreenCheckBox)
        Me.GroupBoxEX8.Controls.Add(Me.SizeWarningCheckBox)
        Me.GroupBoxEX8.Controls.Add(Me.AutoBuildOnStartupCheckBox)
        Me.GroupBoxEX8.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxEX8.Location = New System.Drawing.Point(12, 171)
        Me.GroupBoxEX8.Name = "GroupBoxEX8"
        Me.GroupBoxEX8.Size = New System.Drawing.Size(263, 116)
        Me.GroupBoxEX8.TabIndex = 33
        Me.GroupBoxEX8.TabStop = False
        Me.GroupBoxEX8.Text = "Startup and Warnings"
        Me.GroupBoxEX8.UseVisualStylesForeColor = False
        '
        'AutoBuildOnStartupCheckBox
        '
        Me.AutoBuildOnStartupCheckBox.AutoSize = True
        Me.AutoBuildOnStartupCheckBox.Location = New System.Drawing.Point(14, 65)
        Me.AutoBuildOnStartupCheckBox.Name = "AutoBuildOnStartupCheckBox"
        Me.AutoBuildOnStartupCheckBox.Size = New System.Drawing.Size(162, 17)
        Me.AutoBuildOnStartupCheckBox.TabIndex = 29
        Me.AutoBuildOnStartupCheckBox.Text = "Turn Autobuild On At Startup"
        Me.AutoBuildOnStartupCheckBox.UseVisualStyleBackColor = True
        '
        'DefaultSortGroupBoxEX
        '
        Me.DefaultSortGroupBoxEX.Controls.Add(Me.DoNotSortRadioButton)
        Me.DefaultSortGroupBoxEX.Controls.Add(Me.SortDescendingRadioButton)
        Me.DefaultSortGroupBoxEX.Controls.Add(Me.SortAscendingRadioButton)
        Me.DefaultSortGroupBoxEX.ForeColor = System.Drawing.Color.Black
        Me.DefaultSortGroupBoxEX.Location = New System.Drawing.Point(12, 293)
        Me.DefaultSortGroupBoxEX.Name = "DefaultSortGroupBoxEX"
        Me.DefaultSortGroupBoxEX.Size = New System.Drawing.Size(171, 96)
        Me.DefaultSortGroupBoxEX.TabIndex = 33
        Me.DefaultSortGroupBoxEX.TabStop = False
        Me.DefaultSortGroupBoxEX.Text = "Default Sort Files On Add"
        Me.DefaultSortGroupBoxEX.UseVisualStylesForeColor = False
        '
        'DoNotSortRadioButton
        '
        Me.DoNotSortRadioButton.AutoSize = True
        Me.DoNotSortRadioButton.Location = New System.Drawing.Point(14, 66)
        Me.DoNotSortRadioButton.Name = "DoNotSortRadioButton"
        Me.DoNotSortRadioButton.Size = New System.Drawing.Size(81, 17)
        Me.DoNotSortRadioButton.TabIndex = 2
        Me.DoNotSortRadioButton.Text = "Do Not Sort"
        Me.DoNotSortRadioButton.UseVisualStyleBackColor = True
        '
        'SortDescendingRadioButton
        '
        Me.SortDescendingRadioButton.AutoSize = True
        Me.SortDescendingRadioButton.Location = New System.Drawing.Point(14, 43)
        Me.SortDescendingRadioButton.Name = "SortDescendingRadioButton"
        Me.SortDescendingRadioButton.Size = New System.Drawing.Size(82, 17)
        Me.SortDescendingRadioButton.TabIndex = 1
        Me.SortDescendingRadioButton.Text = "Descending"
        Me.SortDescendingRadioButton.UseVisualStyleBackColor = True
        '
        'SortAscendingRadioButton
        '
        Me.SortAscendingRadioButton.AutoSize = True
        Me.SortAscendingRadioButton.Checked = True
        Me.SortAscendingRadioButton.Location = New System.Drawing.Point(14, 20)
        Me.SortAscendingRadioButton.Name = "SortAscendingRadioButton"
        Me.SortAscendingRadioButton.Size = New System.Drawing.Size(75, 17)
        Me.SortAscendingRadioButton.TabIndex = 0
        Me.SortAscendingRadioButton.TabStop = True
        Me.SortAscendingRadioButton.Text = "Ascending"
        Me.SortAscendingRadioButton.UseVisualStyleBackColor = True
        '
        'FixTimescaleGroupBoxEX
        '
        Me.FixTimescaleGroupBoxEX.Controls.Add(Me.DoNotFixRadioButton)
        Me.FixTimescaleGroupBoxEX.Controls.Add(Me.AskBeforeFixingRadioButton)
        Me.FixTimescaleGroupBoxEX.Controls.Add(Me.FixAutomaticallyRadioButton)
        Me.FixTimescaleGroupBoxEX.ForeColor = System.Drawing.Color.Black
        Me.FixTimescaleGroupBoxEX.Location = New System.Drawing.Point(195, 293)
        Me.FixTimescaleGroupBoxEX.Name = "FixTimescaleGroupBoxEX"
        Me.FixTimescaleGroupBoxEX.Size = New System.Drawing.Size(172, 96)
        Me.FixTimescaleGroupBoxEX.TabIndex = 33
        Me.FixTimescaleGroupBoxEX.TabStop = False
        Me.FixTimescaleGroupBoxEX.Text = "Fix Timescale Issues?"
        Me.FixTimescaleGroupBoxEX.UseVisualStylesForeColor = False
        '
        'DoNotFixRadioButton
        '
        Me.DoNotFixRadioButton.AutoSize = True
        Me.DoNotFixRadioButton.Location = New System.Drawing.Point(14, 66)
        Me.DoNotFixRadioButton.Name = "DoNotFixRadioButton"
        Me.DoNotFixRadioButton.Size = New System.Drawing.Size(75, 17)
        Me.DoNotFixRadioButton.TabIndex = 2
        Me.DoNotFixRadioButton.Text = "Do Not Fix"
        Me.DoNotFixRadioButton.UseVisualStyleBackColor = True
        '
        'AskBeforeFixingRadioButton
        '
        Me.AskBeforeFixingRadioButton.AutoSize = True
        Me.AskBeforeFixingRadioButton.Checked = True
        Me.AskBeforeFixingRadioButton.Location = New System.Drawing.Point(14, 43)
        Me.AskBeforeFixingRadioButton.Name = "AskBeforeFixingRadioButton"
        Me.AskBeforeFixingRadioButton.Size = New System.Drawing.Size(107, 17)
        Me.AskBeforeFixingRadioButton.TabIndex = 1
        Me.AskBeforeFixingRadioButton.TabStop = True
        Me.AskBeforeFixingRadioButton.Text = "Ask Before Fixing"
        Me.AskBeforeFixingRadioButton.UseVisualStyleBackColor = True
        '
        'FixAutomaticallyRadioButton
        '
        Me.FixAutomaticallyRadioButton.AutoSize = True
        Me.FixAutomaticallyRadioButton.Location = New System.Drawing.Point(14, 20)
        Me.FixAutomaticallyRadioButton.Name = "FixAutomaticallyRadioButton"
        Me.FixAutomaticallyRadioButton.Size = New System.Drawing.Size(103, 17)
        Me.FixAutomaticallyRadioButton.TabIndex = 0
        Me.FixAutomaticallyRadioButton.Text = "Fix Automatically"
        Me.FixAutomaticallyRadioButton.UseVisualStyleBackColor = True
        '
        'ConversionOptionsTabPageEX
        '
        Me.ConversionOptionsTabPageEX.BackColor = System.Drawing.SystemColors.Control
        Me.ConversionOptionsTabPageEX.Controls.Add(Me.GroupBoxEX9)
        Me.ConversionOptionsTabPageEX.Controls.Add(Me.AACEncoderSettingsGroupBoxEX)
        Me.ConversionOptionsTabPageEX.Controls.Add(Me.AdvancedOptionsGroupBoxEX)
        Me.ConversionOptionsTabPageEX.Controls.Add(Me.NotesGroupBoxEX)
        Me.ConversionOptionsTabPageEX.Controls.Add(Me.CurrentSettingsGroupBoxEX)
        Me.ConversionOptionsTabPageEX.Location = New System.Drawing.Point(4, 25)
        Me.ConversionOptionsTabPageEX.Name = "ConversionOptionsTabPageEX"
        Me.ConversionOptionsTabPageEX.Size = New System.Drawing.Size(562, 453)
        Me.ConversionOptionsTabPageEX.TabIndex = 3
        Me.ConversionOptionsTabPageEX.Text = "Conversion Options"
        '
        'GroupBoxEX9
        '
        Me.GroupBoxEX9.Controls.Add(Me.BrowseConvertDirButton)
        Me.GroupBoxEX9.Controls.Add(Me.Label13)
        Me.GroupBoxEX9.Controls.Add(Me.UseSourceDirCheckBox)
        Me.GroupBoxEX9.Controls.Add(Me.ConvertDirTextBox)
        Me.GroupBoxEX9.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxEX9.Location = New System.Drawing.Point(12, 11)
        Me.GroupBoxEX9.Name = "GroupBoxEX9"
        Me.GroupBoxEX9.Size = New System.Drawing.Size(538, 74)
        Me.GroupBoxEX9.TabIndex = 16
        Me.GroupBoxEX9.TabStop = False
        Me.GroupBoxEX9.Text = "Default Conversion Output File Directory "
        Me.GroupBoxEX9.UseVisualStylesForeColor = False
        '
        'BrowseConvertDirButton
        '
        Me.BrowseConvertDirButton.Location = New System.Drawing.Point(462, 42)
        Me.BrowseConvertDirButton.Name = "BrowseConvertDirButton"
        Me.BrowseConvertDirButton.Size = New System.Drawing.Size(67, 20)
        Me.BrowseConvertDirButton.TabIndex = 5
        Me.BrowseConvertDirButton.Text = "Browse..."
        Me.BrowseConvertDirButton.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(11, 45)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(79, 13)
        Me.Label13.TabIndex = 3
        Me.Label13.Text = "User Specified:"
        '
        'UseSourceDirCheckBox
        '
        Me.UseSourceDirCheckBox.AutoSize = True
        Me.UseSourceDirCheckBox.Location = New System.Drawing.Point(15, 19)
        Me.UseSourceDirCheckBox.Name = "UseSourceDirCheckBox"
        Me.UseSourceDirCheckBox.Size = New System.Drawing.Size(304, 17)
        Me.UseSourceDirCheckBox.TabIndex = 2
        Me.UseSourceDirCheckBox.Text = "Place Converted Files In The Same Directory As Input Files"
        Me.UseSourceDirCheckBox.UseVisualStyleBackColor = True
        '
        'ConvertDirTextBox
        '
        Me.ConvertDirTextBox.BackColor = System.Drawing.SystemColors.Control
        Me.ConvertDirTextBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.ConvertDirTextBox.Location = New System.Drawing.Point(93, 42)
        Me.ConvertDirTextBox.Name = "ConvertDirTextBox"
        Me.ConvertDirTextBox.ReadOnly = True
        Me.ConvertDirTextBox.Size = New System.Drawing.Size(362, 20)
        Me.ConvertDirTextBox.TabIndex = 4
        Me.ConvertDirTextBox.TabStop = False
        '
        'AACEncoderSettingsGroupBoxEX
        '
        Me.AACEncoderSettingsGroupBoxEX.Controls.Add(Me.SettingsErrorLabel)
        Me.AACEncoderSettingsGroupBoxEX.Controls.Add(Me.Label10)
        Me.AACEncoderSettingsGroupBoxEX.Controls.Add(Me.UseHECheckBox)
        Me.AACEncoderSettingsGroupBoxEX.Controls.Add(Me.ChannelsComboBox)
        Me.AACEncoderSettingsGroupBoxEX.Controls.Add(Me.Label5)
        Me.AACEncoderSettingsGroupBoxEX.Controls.Add(Me.OptimizeCheckBox)
        Me.AACEncoderSettingsGroupBoxEX.Controls.Add(Me.Label6)
        Me.AACEncoderSettingsGroupBoxEX.Controls.Add(Me.SampleRateComboBox)
        Me.AACEncoderSettingsGroupBoxEX.Controls.Add(Me.UseVBRCheckBox)
        Me.AACEncoderSettingsGroupBoxEX.Controls.Add(Me.Label11)
        Me.AACEncoderSettingsGroupBoxEX.Controls.Add(Me.BitRateComboBox)
        Me.AACEncoderSettingsGroupBoxEX.Controls.Add(Me.Label12)
        Me.AACEncoderSettingsGroupBoxEX.Controls.Add(Me.EncoderSettingTypeComboBox)
        Me.AACEncoderSettingsGroupBoxEX.Location = New System.Drawing.Point(12, 193)
        Me.AACEncoderSettingsGroupBoxEX.Name = "AACEncoderSettingsGroupBoxEX"
        Me.AACEncoderSettingsGroupBoxEX.Size = New System.Drawing.Size(310, 248)
        Me.AACEncoderSettingsGroupBoxEX.TabIndex = 15
        Me.AACEncoderSettingsGroupBoxEX.TabStop = False
        Me.AACEncoderSettingsGroupBoxEX.Text = "Default AAC Encoder Settings"
        Me.AACEncoderSettingsGroupBoxEX.UseVisualStylesForeColor = False
        '
        'SettingsErrorLabel
        '
        Me.SettingsErrorLabel.ForeColor = System.Drawing.Color.Red
        Me.SettingsErrorLabel.Location = New System.Drawing.Point(9, 231)
        Me.SettingsErrorLabel.Name = "SettingsErrorLabel"
        Me.SettingsErrorLabel.Size = New System.Drawing.Size(292, 13)
        Me.SettingsErrorLabel.TabIndex = 9
        Me.SettingsErrorLabel.Text = "Selected Encoder Setting Is Not Supported By iTunes"
        Me.SettingsErrorLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.SettingsErrorLabel.Visible = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(48, 24)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(43, 13)
        Me.Label10.TabIndex = 6
        Me.Label10.Text = "Setting:"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'UseHECheckBox
        '
        Me.UseHECheckBox.AutoSize = True
        Me.UseHECheckBox.Location = New System.Drawing.Point(97, 208)
        Me.UseHECheckBox.Name = "UseHECheckBox"
        Me.UseHECheckBox.Size = New System.Drawing.Size(119, 17)
        Me.UseHECheckBox.TabIndex = 8
        Me.UseHECheckBox.Text = "Use High Efficiency"
        Me.UseHECheckBox.UseVisualStyleBackColor = True
        '
        'ChannelsComboBox
        '
        Me.ChannelsComboBox.AllowDrop = True
        Me.ChannelsComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ChannelsComboBox.FormattingEnabled = True
        Me.ChannelsComboBox.Items.AddRange(New Object() {"Auto", "Mono", "Stereo"})
        Me.ChannelsComboBox.Location = New System.Drawing.Point(97, 135)
        Me.ChannelsComboBox.Name = "ChannelsComboBox"
        Me.ChannelsComboBox.Size = New System.Drawing.Size(121, 21)
        Me.ChannelsComboBox.TabIndex = 5
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(37, 139)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(54, 13)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Channels:"
        '
        'OptimizeCheckBox
        '
        Me.OptimizeCheckBox.AutoSize = True
        Me.OptimizeCheckBox.Location = New System.Drawing.Point(97, 185)
        Me.OptimizeCheckBox.Name = "OptimizeCheckBox"
        Me.OptimizeCheckBox.Size = New System.Drawing.Size(111, 17)
        Me.OptimizeCheckBox.TabIndex = 7
        Me.OptimizeCheckBox.Text = "Optimize for Voice"
        Me.OptimizeCheckBox.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(20, 112)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(71, 13)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "Sample Rate:"
        '
        'SampleRateComboBox
        '
        Me.SampleRateComboBox.AllowDrop = True
        Me.SampleRateComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SampleRateComboBox.FormattingEnabled = True
        Me.SampleRateComboBox.Items.AddRange(New Object() {"Auto", "8.000 kHz", "11.025 kHz", "12.000 kHz", "16.000 kHz", "22.050 kHz", "24.000 kHz", "32.000 kHz", "44.100 kHz", "48.000 kHz"})
        Me.SampleRateComboBox.Location = New System.Drawing.Point(97, 108)
        Me.SampleRateComboBox.Name = "SampleRateComboBox"
        Me.SampleRateComboBox.Size = New System.Drawing.Size(121, 21)
        Me.SampleRateComboBox.TabIndex = 4
        '
        'UseVBRCheckBox
        '
        Me.UseVBRCheckBox.AutoSize = True
        Me.UseVBRCheckBox.Location = New System.Drawing.Point(97, 162)
        Me.UseVBRCheckBox.Name = "UseVBRCheckBox"
        Me.UseVBRCheckBox.Size = New System.Drawing.Size(206, 17)
        Me.UseVBRCheckBox.TabIndex = 6
        Me.UseVBRCheckBox.Text = "Use Variable Bit Rate Encoding (VBR)"
        Me.UseVBRCheckBox.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(9, 60)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(134, 13)
        Me.Label11.TabIndex = 6
        Me.Label11.Text = "Custom Setting Parameters"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BitRateComboBox
        '
        Me.BitRateComboBox.AllowDrop = True
        Me.BitRateComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.BitRateComboBox.FormattingEnabled = True
        Me.BitRateComboBox.Items.AddRange(New Object() {"16 kbps", "20 kbps", "24 kbps", "32 kbps", "40 kbps", "48 kbps", "56 kbps", "64 kbps", "80 kbps", "96 kbps", "128 kbps", "160 kbps", "192 kbps", "224 kbps", "256 kbps", "288 kbps", "320 kbps"})
        Me.BitRateComboBox.Location = New System.Drawing.Point(97, 81)
        Me.BitRateComboBox.Name = "BitRateComboBox"
        Me.BitRateComboBox.Size = New System.Drawing.Size(121, 21)
        Me.BitRateComboBox.TabIndex = 3
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(9, 85)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(82, 13)
        Me.Label12.TabIndex = 6
        Me.Label12.Text = "Stereo Bit Rate:"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'EncoderSettingTypeComboBox
        '
        Me.EncoderSettingTypeComboBox.AllowDrop = True
        Me.EncoderSettingTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.EncoderSettingTypeComboBox.FormattingEnabled = True
        Me.EncoderSettingTypeComboBox.Items.AddRange(New Object() {"High Quality (128 kbps)", "iTunes Plus (256 kbps)", "Spoken Podcast (64 kbps)", "Custom..."})
        Me.EncoderSettingTypeComboBox.Location = New System.Drawing.Point(97, 21)
        Me.EncoderSettingTypeComboBox.Name = "EncoderSettingTypeComboBox"
        Me.EncoderSettingTypeComboBox.Size = New System.Drawing.Size(150, 21)
        Me.EncoderSettingTypeComboBox.TabIndex = 2
        '
        'AdvancedOptionsGroupBoxEX
        '
        Me.AdvancedOptionsGroupBoxEX.Controls.Add(Me.KeepiTunesOpenAfterConvCheckBox)
        Me.AdvancedOptionsGroupBoxEX.Controls.Add(Me.UseiTunesEncoderSettingsCheckBox)
        Me.AdvancedOptionsGroupBoxEX.Controls.Add(Me.ForceConversionCheckBox)
        Me.AdvancedOptionsGroupBoxEX.Location = New System.Drawing.Point(334, 91)
        Me.AdvancedOptionsGroupBoxEX.Name = "AdvancedOptionsGroupBoxEX"
        Me.AdvancedOptionsGroupBoxEX.Size = New System.Drawing.Size(216, 96)
        Me.AdvancedOptionsGroupBoxEX.TabIndex = 14
        Me.AdvancedOptionsGroupBoxEX.TabStop = False
        Me.AdvancedOptionsGroupBoxEX.Text = "Advanced Conversion Options"
        Me.AdvancedOptionsGroupBoxEX.UseVisualStylesForeColor = False
        '
        'KeepiTunesOpenAfterConvCheckBox
        '
        Me.KeepiTunesOpenAfterConvCheckBox.AutoSize = True
        Me.KeepiTunesOpenAfterConvCheckBox.Location = New System.Drawing.Point(15, 66)
        Me.KeepiTunesOpenAfterConvCheckBox.Name = "KeepiTunesOpenAfterConvCheckBox"
        Me.KeepiTunesOpenAfterConvCheckBox.Size = New System.Drawing.Size(196, 17)
        Me.KeepiTunesOpenAfterConvCheckBox.TabIndex = 1
        Me.KeepiTunesOpenAfterConvCheckBox.Text = "Keep iTunes Open After Conversion"
        Me.KeepiTunesOpenAfterConvCheckBox.UseVisualStyleBackColor = True
        '
        'UseiTunesEncoderSettingsCheckBox
        '
        Me.UseiTunesEncoderSettingsCheckBox.AutoSize = True
        Me.UseiTunesEncoderSettingsCheckBox.Location = New System.Drawing.Point(43, 43)
        Me.UseiTunesEncoderSettingsCheckBox.Name = "UseiTunesEncoderSettingsCheckBox"
        Me.UseiTunesEncoderSettingsCheckBox.Size = New System.Drawing.Size(164, 17)
        Me.UseiTunesEncoderSettingsCheckBox.TabIndex = 0
        Me.UseiTunesEncoderSettingsCheckBox.Text = "Use iTunes Encoder Settings"
        Me.UseiTunesEncoderSettingsCheckBox.UseVisualStyleBackColor = True
        '
        'ForceConversionCheckBox
        '
        Me.ForceConversionCheckBox.AutoSize = True
        Me.ForceConversionCheckBox.Location = New System.Drawing.Point(15, 19)
        Me.ForceConversionCheckBox.Name = "ForceConversionCheckBox"
        Me.ForceConversionCheckBox.Size = New System.Drawing.Size(192, 17)
        Me.ForceConversionCheckBox.TabIndex = 0
        Me.ForceConversionCheckBox.Text = "Force Conversion For All Input Files"
        Me.ForceConversionCheckBox.UseVisualStyleBackColor = True
        '
        'NotesGroupBoxEX
        '
        Me.NotesGroupBoxEX.Controls.Add(Me.HENotesLabel)
        Me.NotesGroupBoxEX.Controls.Add(Me.NotesLabel)
        Me.NotesGroupBoxEX.Location = New System.Drawing.Point(334, 193)
        Me.NotesGroupBoxEX.Name = "NotesGroupBoxEX"
        Me.NotesGroupBoxEX.Size = New System.Drawing.Size(216, 248)
        Me.NotesGroupBoxEX.TabIndex = 14
        Me.NotesGroupBoxEX.TabStop = False
        Me.NotesGroupBoxEX.Text = "Notes"
        Me.NotesGroupBoxEX.UseVisualStylesForeColor = False
        '
        'HENotesLabel
        '
        Me.HENotesLabel.Location = New System.Drawing.Point(6, 107)
        Me.HENotesLabel.Name = "HENotesLabel"
        Me.HENotesLabel.Size = New System.Drawing.Size(204, 132)
        Me.HENotesLabel.TabIndex = 2
        Me.HENotesLabel.Text = resources.GetString("HENotesLabel.Text")
        '
        'NotesLabel
        '
        Me.NotesLabel.Location = New System.Drawing.Point(6, 16)
        Me.NotesLabel.Name = "NotesLabel"
        Me.NotesLabel.Size = New System.Drawing.Size(204, 85)
        Me.NotesLabel.TabIndex = 2
        Me.NotesLabel.Text = "Automatic conversion of input files is only supported on iTunes 7.3 or later." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "If an unsuppor" & _
            "ted combination of iTunes encoder settings is selected, a warning is provided."
        '
        'CurrentSettingsGroupBoxEX
        '
        Me.CurrentSettingsGroupBoxEX.Controls.Add(Me.iTunesVersionLabel)
        Me.CurrentSettingsGroupBoxEX.Controls.Add(Me.SettingsLabel)
        Me.CurrentSettingsGroupBoxEX.Location = New System.Drawing.Point(12, 91)
        Me.CurrentSettingsGroupBoxEX.Name = "CurrentSettingsGroupBoxEX"
        Me.CurrentSettingsGroupBoxEX.Size = New System.Drawing.Size(310, 96)
        Me.CurrentSettingsGroupBoxEX.TabIndex = 13
        Me.CurrentSettingsGroupBoxEX.TabStop = False
        Me.CurrentSettingsGroupBoxEX.Text = "Current iTunes Encoder Settings"
        Me.CurrentSettingsGroupBoxEX.UseVisualStylesForeColor = False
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
        'SettingsLabel
        '
        Me.SettingsLabel.Location = New System.Drawing.Point(6, 20)
        Me.SettingsLabel.Name = "SettingsLabel"
        Me.SettingsLabel.Size = New System.Drawing.Size(297, 44)
        Me.SettingsLabel.TabIndex = 2
        Me.SettingsLabel.Text = "Line1" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Line2" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Line3"
        '
        'ChapterOptionsTabPageEX
        '
        Me.ChapterOptionsTabPageEX.BackColor = System.Drawing.SystemColors.Control
        Me.ChapterOptionsTabPageEX.Controls.Add(Me.GroupBoxEX10)
        Me.ChapterOptionsTabPageEX.Controls.Add(Me.GroupBoxEX11)
        Me.ChapterOptionsTabPageEX.Controls.Add(Me.GroupBoxEX6)
        Me.ChapterOptionsTabPageEX.Controls.Add(Me.GroupBoxEX3)
        Me.ChapterOptionsTabPageEX.Controls.Add(Me.GroupBoxEX1)
        Me.ChapterOptionsTabPageEX.Controls.Add(Me.ChapterMoveGroupBoxEX)
        Me.ChapterOptionsTabPageEX.Location = New System.Drawing.Point(4, 25)
        Me.ChapterOptionsTabPageEX.Name = "ChapterOptionsTabPageEX"
        Me.ChapterOptionsTabPageEX.Size = New System.Drawing.Size(562, 453)
        Me.ChapterOptionsTabPageEX.TabIndex = 1
        Me.ChapterOptionsTabPageEX.Text = "Chapter Options"
        '
        'GroupBoxEX10
        '
        Me.GroupBoxEX10.Controls.Add(Me.LeadingZerosCheckBox)
        Me.GroupBoxEX10.Controls.Add(Me.OutlineRadioButton)
        Me.GroupBoxEX10.Controls.Add(Me.CombinedRadioButton)
        Me.GroupBoxEX10.Controls.Add(Me.IndependentRadioButton)
        Me.GroupBoxEX10.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxEX10.Location = New System.Drawing.Point(282, 11)
        Me.GroupBoxEX10.Name = "GroupBoxEX10"
        Me.GroupBoxEX10.Size = New System.Drawing.Size(264, 75)
        Me.GroupBoxEX10.TabIndex = 37
        Me.GroupBoxEX10.TabStop = False
        Me.GroupBoxEX10.Text = "Default Chapter Naming Style Options"
        Me.GroupBoxEX10.UseVisualStylesForeColor = False
        '
        'LeadingZerosCheckBox
        '
        Me.LeadingZerosCheckBox.AutoSize = True
        Me.LeadingZerosCheckBox.BackColor = System.Drawing.Color.Transparent
        Me.LeadingZerosCheckBox.Location = New System.Drawing.Point(14, 45)
        Me.LeadingZerosCheckBox.Name = "LeadingZerosCheckBox"
        Me.LeadingZerosCheckBox.Size = New System.Drawing.Size(94, 17)
        Me.LeadingZerosCheckBox.TabIndex = 39
        Me.LeadingZerosCheckBox.Text = "Leading Zeros"
        Me.LeadingZerosCheckBox.UseVisualStyleBackColor = False
        '
        'OutlineRadioButton
        '
        Me.OutlineRadioButton.AutoSize = True
        Me.OutlineRadioButton.Location = New System.Drawing.Point(190, 19)
        Me.OutlineRadioButton.Name = "OutlineRadioButton"
        Me.OutlineRadioButton.Size = New System.Drawing.Size(58, 17)
        Me.OutlineRadioButton.TabIndex = 38
        Me.OutlineRadioButton.Text = "Outline"
        Me.OutlineRadioButton.UseVisualStyleBackColor = True
        '
        'CombinedRadioButton
        '
        Me.CombinedRadioButton.AutoSize = True
        Me.CombinedRadioButton.Location = New System.Drawing.Point(109, 19)
        Me.CombinedRadioButton.Name = "CombinedRadioButton"
        Me.CombinedRadioButton.Size = New System.Drawing.Size(72, 17)
        Me.CombinedRadioButton.TabIndex = 37
        Me.CombinedRadioButton.Text = "Combined"
        Me.CombinedRadioButton.UseVisualStyleBackColor = True
        '
        'IndependentRadioButton
        '
        Me.IndependentRadioButton.AutoSize = True
        Me.IndependentRadioButton.Checked = True
        Me.IndependentRadioButton.Location = New System.Drawing.Point(15, 19)
        Me.IndependentRadioButton.Name = "IndependentRadioButton"
        Me.IndependentRadioButton.Size = New System.Drawing.Size(85, 17)
        Me.IndependentRadioButton.TabIndex = 36
        Me.IndependentRadioButton.TabStop = True
        Me.IndependentRadioButton.Text = "Independent"
        Me.IndependentRadioButton.UseVisualStyleBackColor = True
        '
        'GroupBoxEX11
        '
        Me.GroupBoxEX11.Controls.Add(Me.ODChapSpecialHandlingCheckBox)
        Me.GroupBoxEX11.Controls.Add(Me.ExtractFromFilesCheckBox)
        Me.GroupBoxEX11.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxEX11.Location = New System.Drawing.Point(282, 92)
        Me.GroupBoxEX11.Name = "GroupBoxEX11"
        Me.GroupBoxEX11.Size = New System.Drawing.Size(264, 50)
        Me.GroupBoxEX11.TabIndex = 37
        Me.GroupBoxEX11.TabStop = False
        Me.GroupBoxEX11.Text = "Default Chapter Extraction Options"
        Me.GroupBoxEX11.UseVisualStylesForeColor = False
        '
        'ODChapSpecialHandlingCheckBox
        '
        Me.ODChapSpecialHandlingCheckBox.AutoSize = True
        Me.ODChapSpecialHandlingCheckBox.Checked = True
        Me.ODChapSpecialHandlingCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ODChapSpecialHandlingCheckBox.Location = New System.Drawing.Point(129, 19)
        Me.ODChapSpecialHandlingCheckBox.Name = "ODChapSpecialHandlingCheckBox"
        Me.ODChapSpecialHandlingCheckBox.Size = New System.Drawing.Size(125, 17)
        Me.ODChapSpecialHandlingCheckBox.TabIndex = 34
        Me.ODChapSpecialHandlingCheckBox.Text = "OD Special Handling"
        Me.ODChapSpecialHandlingCheckBox.UseVisualStyleBackColor = True
        '
        'ExtractFromFilesCheckBox
        '
        Me.ExtractFromFilesCheckBox.AutoSize = True
        Me.ExtractFromFilesCheckBox.Checked = True
        Me.ExtractFromFilesCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ExtractFromFilesCheckBox.Location = New System.Drawing.Point(14, 19)
        Me.ExtractFromFilesCheckBox.Name = "ExtractFromFilesCheckBox"
        Me.ExtractFromFilesCheckBox.Size = New System.Drawing.Size(109, 17)
        Me.ExtractFromFilesCheckBox.TabIndex = 34
        Me.ExtractFromFilesCheckBox.Text = "Extract From Files"
        Me.ExtractFromFilesCheckBox.UseVisualStyleBackColor = True
        '
        'GroupBoxEX6
        '
        Me.GroupBoxEX6.Controls.Add(Me.Label7)
        Me.GroupBoxEX6.Controls.Add(Me.Label8)
        Me.GroupBoxEX6.Controls.Add(Me.ChapterIntervalNumericUpDown)
        Me.GroupBoxEX6.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxEX6.Location = New System.Drawing.Point(12, 92)
        Me.GroupBoxEX6.Name = "GroupBoxEX6"
        Me.GroupBoxEX6.Size = New System.Drawing.Size(264, 50)
        Me.GroupBoxEX6.TabIndex = 37
        Me.GroupBoxEX6.TabStop = False
        Me.GroupBoxEX6.Text = "Default Chapter Interval Options"
        Me.GroupBoxEX6.UseVisualStylesForeColor = False
        '
        'ChapterIntervalNumericUpDown
        '
        Me.ChapterIntervalNumericUpDown.DataBindings.Add(New System.Windows.Forms.Binding("Value", My.MySettings.Default, "DefaultChapterInterval", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.ChapterIntervalNumericUpDown.DecimalPlaces = 2
        Me.ChapterIntervalNumericUpDown.Location = New System.Drawing.Point(100, 19)
        Me.ChapterIntervalNumericUpDown.Maximum = New Decimal(New Integer() {9999, 0, 0, 131072})
        Me.ChapterIntervalNumericUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.ChapterIntervalNumericUpDown.Name = "ChapterIntervalNumericUpDown"
        Me.ChapterIntervalNumericUpDown.Size = New System.Drawing.Size(55, 20)
        Me.ChapterIntervalNumericUpDown.TabIndex = 27
        Me.ChapterIntervalNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ChapterIntervalNumericUpDown.Value = My.MySettings.Default.DefaultChapterInterval
        '
        'GroupBoxEX3
        '
        Me.GroupBoxEX3.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxEX3.Controls.Add(Me.DefaultIntervalsPrefixComboBox)
        Me.GroupBoxEX3.Controls.Add(Me.DefaultInputFilePrefixComboBox)
        Me.GroupBoxEX3.Controls.Add(Me.Label3)
        Me.GroupBoxEX3.Controls.Add(Me.Label9)
        Me.GroupBoxEX3.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxEX3.Location = New System.Drawing.Point(12, 11)
        Me.GroupBoxEX3.Name = "GroupBoxEX3"
        Me.GroupBoxEX3.Size = New System.Drawing.Size(264, 75)
        Me.GroupBoxEX3.TabIndex = 36
        Me.GroupBoxEX3.TabStop = False
        Me.GroupBoxEX3.Text = "Default Chapter Prefix Options"
        Me.GroupBoxEX3.UseVisualStylesForeColor = False
        '
        'MetadataOptionsTabPageEX
        '
        Me.MetadataOptionsTabPageEX.BackColor = System.Drawing.SystemColors.Control
        Me.MetadataOptionsTabPageEX.Controls.Add(Me.GroupBoxEX12)
        Me.MetadataOptionsTabPageEX.Controls.Add(Me.ResizeCoverArtGroupBoxEX)
        Me.MetadataOptionsTabPageEX.Controls.Add(Me.ShowNoArtworkErrorCheckBox)
        Me.MetadataOptionsTabPageEX.Controls.Add(Me.AutoExtractAnnoCheckBox)
        Me.MetadataOptionsTabPageEX.Location = New System.Drawing.Point(4, 25)
        Me.MetadataOptionsTabPageEX.Name = "MetadataOptionsTabPageEX"
        Me.MetadataOptionsTabPageEX.Size = New System.Drawing.Size(562, 453)
        Me.MetadataOptionsTabPageEX.TabIndex = 2
        Me.MetadataOptionsTabPageEX.Text = "Metadata Options"
        '
        'GroupBoxEX12
        '
        Me.GroupBoxEX12.Controls.Add(Me.AudibleCheckBox)
        Me.GroupBoxEX12.Controls.Add(Me.OverDriveCheckBox)
        Me.GroupBoxEX12.Controls.Add(Me.MaxResultsRecordsNumericUpDown)
        Me.GroupBoxEX12.Controls.Add(Me.Label14)
        Me.GroupBoxEX12.Controls.Add(Me.Label15)
        Me.GroupBoxEX12.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxEX12.Location = New System.Drawing.Point(12, 130)
        Me.GroupBoxEX12.Name = "GroupBoxEX12"
        Me.GroupBoxEX12.Size = New System.Drawing.Size(534, 70)
        Me.GroupBoxEX12.TabIndex = 32
        Me.GroupBoxEX12.TabStop = False
        Me.GroupBoxEX12.Text = "Download Metadata Options"
        Me.GroupBoxEX12.UseVisualStylesForeColor = False
        Me.GroupBoxEX12.Visible = False
        '
        'AudibleCheckBox
        '
        Me.AudibleCheckBox.AutoSize = True
        Me.AudibleCheckBox.Location = New System.Drawing.Point(14, 42)
        Me.AudibleCheckBox.Name = "AudibleCheckBox"
        Me.AudibleCheckBox.Size = New System.Drawing.Size(156, 17)
        Me.AudibleCheckBox.TabIndex = 0
        Me.AudibleCheckBox.Text = "Use Audible Search Engine"
        Me.AudibleCheckBox.UseVisualStyleBackColor = False
        '
        'OverDriveCheckBox
        '
        Me.OverDriveCheckBox.AutoSize = True
        Me.OverDriveCheckBox.Location = New System.Drawing.Point(14, 19)
        Me.OverDriveCheckBox.Name = "OverDriveCheckBox"
        Me.OverDriveCheckBox.Size = New System.Drawing.Size(169, 17)
        Me.OverDriveCheckBox.TabIndex = 0
        Me.OverDriveCheckBox.Text = "Use OverDrive Search Engine"
        Me.OverDriveCheckBox.UseVisualStyleBackColor = False
        '
        'MaxResultsRecordsNumericUpDown
        '
        Me.MaxResultsRecordsNumericUpDown.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.MaxResultsRecordsNumericUpDown.Location = New System.Drawing.Point(375, 16)
        Me.MaxResultsRecordsNumericUpDown.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.MaxResultsRecordsNumericUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.MaxResultsRecordsNumericUpDown.Name = "MaxResultsRecordsNumericUpDown"
        Me.MaxResultsRecordsNumericUpDown.Size = New System.Drawing.Size(49, 20)
        Me.MaxResultsRecordsNumericUpDown.TabIndex = 27
        Me.MaxResultsRecordsNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MaxResultsRecordsNumericUpDown.UseWaitCursor = True
        Me.MaxResultsRecordsNumericUpDown.Value = New Decimal(New Integer() {10, 0, 0, 0})
        Me.MaxResultsRecordsNumericUpDown.Visible = False
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(225, 19)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(146, 13)
        Me.Label14.TabIndex = 15
        Me.Label14.Text = "Maximum Results To Return: "
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label14.Visible = False
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(428, 16)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(53, 20)
        Me.Label15.TabIndex = 28
        Me.Label15.Text = "Records"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label15.Visible = False
        '
        'ShowNoArtworkErrorCheckBox
        '
        Me.ShowNoArtworkErrorCheckBox.AutoSize = True
        Me.ShowNoArtworkErrorCheckBox.Location = New System.Drawing.Point(26, 45)
        Me.ShowNoArtworkErrorCheckBox.Name = "ShowNoArtworkErrorCheckBox"
        Me.ShowNoArtworkErrorCheckBox.Size = New System.Drawing.Size(297, 17)
        Me.ShowNoArtworkErrorCheckBox.TabIndex = 12
        Me.ShowNoArtworkErrorCheckBox.Text = "Show No Artwork Found Error When Extracting Metadata"
        Me.ShowNoArtworkErrorCheckBox.UseVisualStyleBackColor = True
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = "Chapter and Verse.chm"
        '
        'OptionsDialog
        '
        Me.AcceptButton = Me.Save_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(174, Byte), Integer), CType(CType(176, Byte), Integer), CType(CType(179, Byte), Integer))
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(594, 552)
        Me.Controls.Add(Me.TabControlEX1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpProvider1.SetHelpKeyword(Me, "203")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TopicId)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "OptionsDialog"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Chapter and Verse Options"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.InputGroupBoxEX.ResumeLayout(False)
        Me.InputGroupBoxEX.PerformLayout()
        Me.OutputGroupBoxEX.ResumeLayout(False)
        Me.OutputGroupBoxEX.PerformLayout()
        Me.GroupBoxEX1.ResumeLayout(False)
        Me.GroupBoxEX1.PerformLayout()
        Me.GroupBoxEX5.ResumeLayout(False)
        Me.GroupBoxEX5.PerformLayout()
        Me.GroupBoxEX4.ResumeLayout(False)
        Me.GroupBoxEX4.PerformLayout()
        Me.GroupBoxEX2.ResumeLayout(False)
        Me.GroupBoxEX2.PerformLayout()
        CType(Me.ChapterImageBackColorPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResizeCoverArtGroupBoxEX.ResumeLayout(False)
        Me.ResizeCoverArtGroupBoxEX.PerformLayout()
        CType(Me.PixelsNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ChapterMoveGroupBoxEX.ResumeLayout(False)
        Me.ChapterMoveGroupBoxEX.PerformLayout()
        CType(Me.OvershootNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.AddToiTunesGroupBoxEX.ResumeLayout(False)
        Me.AddToiTunesGroupBoxEX.PerformLayout()
        Me.TabControlEX1.ResumeLayout(False)
        Me.ProgramOptionsTabPageEX.ResumeLayout(False)
        Me.GroupBoxEX7.ResumeLayout(False)
        Me.GroupBoxEX7.PerformLayout()
        CType(Me.MRUListNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxEX8.ResumeLayout(False)
        Me.GroupBoxEX8.PerformLayout()
        Me.DefaultSortGroupBoxEX.ResumeLayout(False)
        Me.DefaultSortGroupBoxEX.PerformLayout()
        Me.FixTimescaleGroupBoxEX.ResumeLayout(False)
        Me.FixTimescaleGroupBoxEX.PerformLayout()
        Me.ConversionOptionsTabPageEX.ResumeLayout(False)
        Me.GroupBoxEX9.ResumeLayout(False)
        Me.GroupBoxEX9.PerformLayout()
        Me.AACEncoderSettingsGroupBoxEX.ResumeLayout(False)
        Me.AACEncoderSettingsGroupBoxEX.PerformLayout()
        Me.AdvancedOptionsGroupBoxEX.ResumeLayout(False)
        Me.AdvancedOptionsGroupBoxEX.PerformLayout()
        Me.NotesGroupBoxEX.ResumeLayout(False)
        Me.CurrentSettingsGroupBoxEX.ResumeLayout(False)
        Me.CurrentSettingsGroupBoxEX.PerformLayout()
        Me.ChapterOptionsTabPageEX.ResumeLayout(False)
        Me.GroupBoxEX10.ResumeLayout(False)
        Me.GroupBoxEX10.PerformLayout()
        Me.GroupBoxEX11.ResumeLayout(False)
        Me.GroupBoxEX11.PerformLayout()
        Me.GroupBoxEX6.ResumeLayout(False)
        Me.GroupBoxEX6.PerformLayout()
        CType(Me.ChapterIntervalNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxEX3.ResumeLayout(False)
        Me.GroupBoxEX3.PerformLayout()
        Me.MetadataOptionsTabPageEX.ResumeLayout(False)
        Me.MetadataOptionsTabPageEX.PerformLayout()
        Me.GroupBoxEX12.ResumeLayout(False)
        Me.GroupBoxEX12.PerformLayout()
        CType(Me.MaxResultsRecordsNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
