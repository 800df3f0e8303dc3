Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.ArtLabel = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.CommentsTextBox = New System.Windows.Forms.TextBox()
        Me.AlbumTextBox = New System.Windows.Forms.TextBox()
        Me.NameTextBox = New System.Windows.Forms.TextBox()
        Me.ArtistTextBox = New System.Windows.Forms.TextBox()
        Me.InputFilesGridView = New System.Windows.Forms.DataGridView()
        Me.FileNum = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FileName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Length = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AudioLength = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabControlEX1 = New Dotnetrix.Controls.TabControlEX()
        Me.InputFilesTabPageEX = New Dotnetrix.Controls.TabPageEX()
        Me.SortGroupBoxEX = New Dotnetrix.Controls.GroupBoxEX()
        Me.DoNotSortRadioButton = New System.Windows.Forms.RadioButton()
        Me.DescendingRadioButton = New System.Windows.Forms.RadioButton()
        Me.AscendingRadioButton = New System.Windows.Forms.RadioButton()
        Me.DownButton = New System.Windows.Forms.Button()
        Me.ClearButton = New System.Windows.Forms.Button()
        Me.AddButton = New System.Windows.Forms.Button()
        Me.DeleteButton = New System.Windows.Forms.Button()
        Me.UpButton = New System.Windows.Forms.Button()
        Me.ChaptersTabPageEX = New Dotnetrix.Controls.TabPageEX()
        Me.ExtractionGroupBoxEX = New Dotnetrix.Controls.GroupBoxEX()
        Me.ExtractFromFilesCheckBox = New System.Windows.Forms.CheckBox()
        Me.NumberingGroupBoxEX = New Dotnetrix.Controls.GroupBoxEX()
        Me.LeadingZerosCheckBox = New System.Windows.Forms.CheckBox()
        Me.OutlineRadioButton = New System.Windows.Forms.RadioButton()
        Me.CombinedRadioButton = New System.Windows.Forms.RadioButton()
        Me.IndependentRadioButton = New System.Windows.Forms.RadioButton()
        Me.NamingGroupBoxEX = New Dotnetrix.Controls.GroupBoxEX()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.IntervalsPrefixComboBox = New System.Windows.Forms.ComboBox()
        Me.InputFilePrefixComboBox = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.IntervalNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.AddChapAtIntervalsButton = New System.Windows.Forms.Button()
        Me.ClearAllChapterImagesButton = New System.Windows.Forms.Button()
        Me.AddChapterImageButton = New System.Windows.Forms.Button()
        Me.ClearChapButton = New System.Windows.Forms.Button()
        Me.RemoveChapterImageButton = New System.Windows.Forms.Button()
        Me.AddChapButton = New System.Windows.Forms.Button()
        Me.DeleteChapButton = New System.Windows.Forms.Button()
        Me.ChaptersGridView = New ChapterAndVerse.myDataGridView()
        Me.Number = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StartTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ChapterName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ChapterType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Sequence = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SetValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SpecialPrefix = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ChapterImage = New System.Windows.Forms.DataGridViewImageColumn()
        Me.ImageFileName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MetadataTabPageEX = New Dotnetrix.Controls.TabPageEX()
        Me.GenreComboBox = New System.Windows.Forms.ComboBox()
        Me.ArtworkPictureBox = New System.Windows.Forms.PictureBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.DownLoadMetadataButton = New System.Windows.Forms.Button()
        Me.ClearAllMetadataButton = New System.Windows.Forms.Button()
        Me.ClearArtworkButton = New System.Windows.Forms.Button()
        Me.SelectArtworkButton = New System.Windows.Forms.Button()
        Me.AlbumArtistTextBox = New System.Windows.Forms.TextBox()
        Me.DiscMTextBox = New System.Windows.Forms.TextBox()
        Me.DiscNTextBox = New System.Windows.Forms.TextBox()
        Me.TrackMTextBox = New System.Windows.Forms.TextBox()
        Me.TrackNTextBox = New System.Windows.Forms.TextBox()
        Me.YearTextBox = New System.Windows.Forms.TextBox()
        Me.CopyrightTextBox = New System.Windows.Forms.TextBox()
        Me.ComposerTextBox = New System.Windows.Forms.TextBox()
        Me.GroupingTextBox = New System.Windows.Forms.TextBox()
        Me.MyTimer = New System.Windows.Forms.Timer(Me.components)
        Me.chmHelpProvider = New System.Windows.Forms.HelpProvider()
        Me.AxQTControl2 = New AxQTOControlLib.AxQTControl()
        Me.PlayerChapterListComboBox = New System.Windows.Forms.ComboBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.StatusBarLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.ProgressBarStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SummaryToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.PlayerPictureBox = New System.Windows.Forms.PictureBox()
        Me.ToggleButton = New System.Windows.Forms.Button()
        Me.ToggleImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.MoveChapterToNowButton = New System.Windows.Forms.Button()
        Me.AddNowButton = New System.Windows.Forms.Button()
        Me.SaveAudiobookButton = New System.Windows.Forms.Button()
        Me.PlayerTrackBar = New ChapterAndVerse.XComponent.SliderBar.AppleStyleTrackBar()
        Me.RevPlayerControlsButton = New ChapterAndVerse.PlayerControlsButton()
        Me.RevImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.PlayerChapterListButton = New ChapterAndVerse.PlayerControlsButton()
        Me.PlayerChapterCBImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.FFPlayerControlsButton = New ChapterAndVerse.PlayerControlsButton()
        Me.FFImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.NextChapButton = New ChapterAndVerse.PlayerControlsButton()
        Me.NextChapImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.PlayerPlayPauseControlsButton = New ChapterAndVerse.PlayerControlsButton()
        Me.PlayImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.PrevChapButton = New ChapterAndVerse.PlayerControlsButton()
        Me.PrevChapImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.MyOptimizeTimer = New System.Windows.Forms.Timer(Me.components)
        Me.AxQTControl1 = New AxQTOControlLib.AxQTControl()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.InputFilesContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.GetFilePropToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportMetadataFromFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ZeroTimeLabel = New System.Windows.Forms.Label()
        Me.TotalTimeLabel = New System.Windows.Forms.Label()
        Me.TimeLabel = New System.Windows.Forms.Label()
        Me.PlayerTitleLabel = New System.Windows.Forms.Label()
        Me.PauseImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.AutobuildTimer = New System.Windows.Forms.Timer(Me.components)
        Me.AxWindowsMediaPlayer1 = New AxWMPLib.AxWindowsMediaPlayer()
        Me.ChaptersContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SetChapterPropertiesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MyDropTimer = New System.Windows.Forms.Timer(Me.components)
        Me.TestEncoderSettingsButton = New System.Windows.Forms.Button()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.NewProjectToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.OpenProjectToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.SaveProjectToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.SaveProjectAsToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ViewProjectInfoToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.ImportChaptersToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ExportChaptersToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator()
        Me.ImportMetadataFromXMLToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.DownloadMetadataToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ExportMetadataToXMLToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator16 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExportArtworkToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator()
        Me.ViewLogToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.OptionsToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.ContentsToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewProjectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenProjectFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveProjectFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveProjectAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewProjectInfoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.AddFilesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearAllFilesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MoveFileUpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MoveFileDownToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.GetFileInfoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MetaDataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BeforeMRUToolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.MRUToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddChapterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteChapterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearAllChaptersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddAtIntervalsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.AddChapterNowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MoveChapterToNowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ImportChaptersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.AddImageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveImageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearAllImagesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GotoNextChapterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GotoPreviousChapterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PlayPauseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GoFwdXSecToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GoBackXSecToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OutputToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportMetadataFromXMLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportMetaDataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DownloadMetadataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportMetadataToXMLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearMetaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.ArtworkToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportArtworkToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportArtworkToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearArtworkToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewLogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.IndexToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SearchToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WhatsThisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.CheckForUpdatesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.AboutQuicktimeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PlayerLogoPictureBox = New System.Windows.Forms.PictureBox()
        CType(Me.InputFilesGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControlEX1.SuspendLayout()
        Me.InputFilesTabPageEX.SuspendLayout()
        Me.SortGroupBoxEX.SuspendLayout()
        Me.ChaptersTabPageEX.SuspendLayout()
        Me.ExtractionGroupBoxEX.SuspendLayout()
        Me.NumberingGroupBoxEX.SuspendLayout()
        Me.NamingGroupBoxEX.SuspendLayout()
        CType(Me.IntervalNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ChaptersGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MetadataTabPageEX.SuspendLayout()
        CType(Me.ArtworkPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AxQTControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.PlayerPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AxQTControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.InputFilesContextMenuStrip.SuspendLayout()
        CType(Me.AxWindowsMediaPlayer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ChaptersContextMenuStrip.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.PlayerLogoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        Me.OpenFileDialog1.Multiselect = True
        '
        'ArtLabel
        '
        Me.ArtLabel.BackColor = System.Drawing.SystemColors.Control
        Me.ArtLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.chmHelpProvider.SetHelpKeyword(Me.ArtLabel, "141")
        Me.chmHelpProvider.SetHelpNavigator(Me.ArtLabel, System.Windows.Forms.HelpNavigator.TopicId)
        Me.ArtLabel.Location = New System.Drawing.Point(557, 207)
        Me.ArtLabel.Name = "ArtLabel"
        Me.chmHelpProvider.SetShowHelp(Me.ArtLabel, True)
        Me.ArtLabel.Size = New System.Drawing.Size(172, 14)
        Me.ArtLabel.TabIndex = 8
        Me.ArtLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label9
        '
        Me.chmHelpProvider.SetHelpKeyword(Me.Label9, "122")
        Me.chmHelpProvider.SetHelpNavigator(Me.Label9, System.Windows.Forms.HelpNavigator.TopicId)
        Me.Label9.Location = New System.Drawing.Point(35, 284)
        Me.Label9.Name = "Label9"
        Me.chmHelpProvider.SetShowHelp(Me.Label9, True)
        Me.Label9.Size = New System.Drawing.Size(64, 13)
        Me.Label9.TabIndex = 1
        Me.Label9.Text = "Comments"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.chmHelpProvider.SetHelpKeyword(Me.Label8, "122")
        Me.chmHelpProvider.SetHelpNavigator(Me.Label8, System.Windows.Forms.HelpNavigator.TopicId)
        Me.Label8.Location = New System.Drawing.Point(35, 151)
        Me.Label8.Name = "Label8"
        Me.chmHelpProvider.SetShowHelp(Me.Label8, True)
        Me.Label8.Size = New System.Drawing.Size(64, 13)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "Album"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.chmHelpProvider.SetHelpKeyword(Me.Label7, "122")
        Me.chmHelpProvider.SetHelpNavigator(Me.Label7, System.Windows.Forms.HelpNavigator.TopicId)
        Me.Label7.Location = New System.Drawing.Point(35, 63)
        Me.Label7.Name = "Label7"
        Me.chmHelpProvider.SetShowHelp(Me.Label7, True)
        Me.Label7.Size = New System.Drawing.Size(64, 13)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "Artist"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.chmHelpProvider.SetHelpKeyword(Me.Label6, "122")
        Me.chmHelpProvider.SetHelpNavigator(Me.Label6, System.Windows.Forms.HelpNavigator.TopicId)
        Me.Label6.Location = New System.Drawing.Point(35, 19)
        Me.Label6.Name = "Label6"
        Me.chmHelpProvider.SetShowHelp(Me.Label6, True)
        Me.Label6.Size = New System.Drawing.Size(64, 13)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Title"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CommentsTextBox
        '
        Me.chmHelpProvider.SetHelpKeyword(Me.CommentsTextBox, "122")
        Me.chmHelpProvider.SetHelpNavigator(Me.CommentsTextBox, System.Windows.Forms.HelpNavigator.TopicId)
        Me.CommentsTextBox.Location = New System.Drawing.Point(35, 300)
        Me.CommentsTextBox.MaxLength = 255
        Me.CommentsTextBox.Multiline = True
        Me.CommentsTextBox.Name = "CommentsTextBox"
        Me.chmHelpProvider.SetShowHelp(Me.CommentsTextBox, True)
        Me.CommentsTextBox.Size = New System.Drawing.Size(486, 58)
        Me.CommentsTextBox.TabIndex = 22
        '
        'AlbumTextBox
        '
        Me.chmHelpProvider.SetHelpKeyword(Me.AlbumTextBox, "122")
        Me.chmHelpProvider.SetHelpNavigator(Me.AlbumTextBox, System.Windows.Forms.HelpNavigator.TopicId)
        Me.AlbumTextBox.Location = New System.Drawing.Point(35, 167)
        Me.AlbumTextBox.MaxLength = 255
        Me.AlbumTextBox.Name = "AlbumTextBox"
        Me.chmHelpProvider.SetShowHelp(Me.AlbumTextBox, True)
        Me.AlbumTextBox.Size = New System.Drawing.Size(390, 20)
        Me.AlbumTextBox.TabIndex = 15
        '
        'NameTextBox
        '
        Me.chmHelpProvider.SetHelpKeyword(Me.NameTextBox, "122")
        Me.chmHelpProvider.SetHelpNavigator(Me.NameTextBox, System.Windows.Forms.HelpNavigator.TopicId)
        Me.NameTextBox.Location = New System.Drawing.Point(35, 35)
        Me.NameTextBox.MaxLength = 255
        Me.NameTextBox.Name = "NameTextBox"
        Me.chmHelpProvider.SetShowHelp(Me.NameTextBox, True)
        Me.NameTextBox.Size = New System.Drawing.Size(486, 20)
        Me.NameTextBox.TabIndex = 9
        '
        'ArtistTextBox
        '
        Me.chmHelpProvider.SetHelpKeyword(Me.ArtistTextBox, "122")
        Me.chmHelpProvider.SetHelpNavigator(Me.ArtistTextBox, System.Windows.Forms.HelpNavigator.TopicId)
        Me.ArtistTextBox.Location = New System.Drawing.Point(35, 79)
        Me.ArtistTextBox.MaxLength = 255
        Me.ArtistTextBox.Name = "ArtistTextBox"
        Me.chmHelpProvider.SetShowHelp(Me.ArtistTextBox, True)
        Me.ArtistTextBox.Size = New System.Drawing.Size(390, 20)
        Me.ArtistTextBox.TabIndex = 10
        '
        'InputFilesGridView
        '
        Me.InputFilesGridView.AllowDrop = True
        Me.InputFilesGridView.AllowUserToAddRows = False
        Me.InputFilesGridView.AllowUserToDeleteRows = False
        Me.InputFilesGridView.AllowUserToResizeRows = False
        Me.InputFilesGridView.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(231, Byte), Integer))
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.InputFilesGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.InputFilesGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.InputFilesGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.FileNum, Me.FileName, Me.Length, Me.AudioLength})
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.InputFilesGridView.DefaultCellStyle = DataGridViewCellStyle4
        Me.chmHelpProvider.SetHelpKeyword(Me.InputFilesGridView, "153")
        Me.chmHelpProvider.SetHelpNavigator(Me.InputFilesGridView, System.Windows.Forms.HelpNavigator.TopicId)
        Me.InputFilesGridView.Location = New System.Drawing.Point(6, 7)
        Me.InputFilesGridView.Name = "InputFilesGridView"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.InputFilesGridView.RowHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.InputFilesGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.InputFilesGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.chmHelpProvider.SetShowHelp(Me.InputFilesGridView, True)
        Me.InputFilesGridView.Size = New System.Drawing.Size(626, 419)
        Me.InputFilesGridView.StandardTab = True
        Me.InputFilesGridView.TabIndex = 10
        Me.InputFilesGridView.TabStop = False
        '
        'FileNum
        '
        Me.FileNum.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.DarkRed
        Me.FileNum.DefaultCellStyle = DataGridViewCellStyle2
        Me.FileNum.Frozen = True
        Me.FileNum.HeaderText = "No."
        Me.FileNum.Name = "FileNum"
        Me.FileNum.ReadOnly = True
        Me.FileNum.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.FileNum.Width = 33
        '
        'FileName
        '
        Me.FileName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.DarkRed
        Me.FileName.DefaultCellStyle = DataGridViewCellStyle3
        Me.FileName.HeaderText = "File Name"
        Me.FileName.Name = "FileName"
        Me.FileName.ReadOnly = True
        Me.FileName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.FileName.Width = 550
        '
        'Length
        '
        Me.Length.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Length.HeaderText = "Length"
        Me.Length.Name = "Length"
        Me.Length.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.Length.Visible = False
        '
        'AudioLength
        '
        Me.AudioLength.HeaderText = "AudioLength"
        Me.AudioLength.Name = "AudioLength"
        Me.AudioLength.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.AudioLength.Visible = False
        '
        'TabControlEX1
        '
        Me.TabControlEX1.Appearance = CType(4, Dotnetrix.Controls.TabAppearanceEX)
        Me.TabControlEX1.BackColor = System.Drawing.Color.Transparent
        Me.TabControlEX1.Controls.Add(Me.InputFilesTabPageEX)
        Me.TabControlEX1.Controls.Add(Me.ChaptersTabPageEX)
        Me.TabControlEX1.Controls.Add(Me.MetadataTabPageEX)
        Me.chmHelpProvider.SetHelpKeyword(Me.TabControlEX1, "152")
        Me.chmHelpProvider.SetHelpNavigator(Me.TabControlEX1, System.Windows.Forms.HelpNavigator.TopicId)
        Me.TabControlEX1.Location = New System.Drawing.Point(11, 118)
        Me.TabControlEX1.Multiline = True
        Me.TabControlEX1.Name = "TabControlEX1"
        Me.TabControlEX1.SelectedIndex = 2
        Me.TabControlEX1.SelectedTabFontStyle = System.Drawing.FontStyle.Bold
        Me.chmHelpProvider.SetShowHelp(Me.TabControlEX1, True)
        Me.TabControlEX1.Size = New System.Drawing.Size(772, 466)
        Me.TabControlEX1.TabIndex = 21
        Me.TabControlEX1.TabStop = False
        Me.TabControlEX1.UseVisualStyles = False
        '
        'InputFilesTabPageEX
        '
        Me.InputFilesTabPageEX.BackColor = System.Drawing.SystemColors.Control
        Me.InputFilesTabPageEX.Controls.Add(Me.SortGroupBoxEX)
        Me.InputFilesTabPageEX.Controls.Add(Me.InputFilesGridView)
        Me.InputFilesTabPageEX.Controls.Add(Me.DownButton)
        Me.InputFilesTabPageEX.Controls.Add(Me.ClearButton)
        Me.InputFilesTabPageEX.Controls.Add(Me.AddButton)
        Me.InputFilesTabPageEX.Controls.Add(Me.DeleteButton)
        Me.InputFilesTabPageEX.Controls.Add(Me.UpButton)
        Me.InputFilesTabPageEX.Location = New System.Drawing.Point(4, 25)
        Me.InputFilesTabPageEX.Name = "InputFilesTabPageEX"
        Me.InputFilesTabPageEX.Size = New System.Drawing.Size(764, 437)
        Me.InputFilesTabPageEX.TabIndex = 2
        Me.InputFilesTabPageEX.Text = "Input Files           "
        '
        'SortGroupBoxEX
        '
        Me.SortGroupBoxEX.Controls.Add(Me.DoNotSortRadioButton)
        Me.SortGroupBoxEX.Controls.Add(Me.DescendingRadioButton)
        Me.SortGroupBoxEX.Controls.Add(Me.AscendingRadioButton)
        Me.SortGroupBoxEX.ForeColor = System.Drawing.Color.Black
        Me.chmHelpProvider.SetHelpKeyword(Me.SortGroupBoxEX, "212")
        Me.chmHelpProvider.SetHelpNavigator(Me.SortGroupBoxEX, System.Windows.Forms.HelpNavigator.TopicId)
        Me.SortGroupBoxEX.Location = New System.Drawing.Point(638, 336)
        Me.SortGroupBoxEX.Name = "SortGroupBoxEX"
        Me.chmHelpProvider.SetShowHelp(Me.SortGroupBoxEX, True)
        Me.SortGroupBoxEX.Size = New System.Drawing.Size(122, 90)
        Me.SortGroupBoxEX.TabIndex = 33
        Me.SortGroupBoxEX.TabStop = False
        Me.SortGroupBoxEX.Text = "Sort Files On Add"
        Me.SortGroupBoxEX.UseVisualStylesForeColor = False
        '
        'DoNotSortRadioButton
        '
        Me.DoNotSortRadioButton.AutoSize = True
        Me.chmHelpProvider.SetHelpKeyword(Me.DoNotSortRadioButton, "212")
        Me.chmHelpProvider.SetHelpNavigator(Me.DoNotSortRadioButton, System.Windows.Forms.HelpNavigator.TopicId)
        Me.DoNotSortRadioButton.Location = New System.Drawing.Point(15, 65)
        Me.DoNotSortRadioButton.Name = "DoNotSortRadioButton"
        Me.chmHelpProvider.SetShowHelp(Me.DoNotSortRadioButton, True)
        Me.DoNotSortRadioButton.Size = New System.Drawing.Size(81, 17)
        Me.DoNotSortRadioButton.TabIndex = 34
        Me.DoNotSortRadioButton.Text = "Do Not Sort"
        Me.DoNotSortRadioButton.UseVisualStyleBackColor = True
        '
        'DescendingRadioButton
        '
        Me.DescendingRadioButton.AutoSize = True
        Me.chmHelpProvider.SetHelpKeyword(Me.DescendingRadioButton, "212")
        Me.chmHelpProvider.SetHelpNavigator(Me.DescendingRadioButton, System.Windows.Forms.HelpNavigator.TopicId)
        Me.DescendingRadioButton.Location = New System.Drawing.Point(15, 42)
        Me.DescendingRadioButton.Name = "DescendingRadioButton"
        Me.chmHelpProvider.SetShowHelp(Me.DescendingRadioButton, True)
        Me.DescendingRadioButton.Size = New System.Drawing.Size(82, 17)
        Me.DescendingRadioButton.TabIndex = 33
        Me.DescendingRadioButton.Text = "Descending"
        Me.DescendingRadioButton.UseVisualStyleBackColor = True
        '
        'AscendingRadioButton
        '
        Me.AscendingRadioButton.AutoSize = True
        Me.AscendingRadioButton.Checked = True
        Me.chmHelpProvider.SetHelpKeyword(Me.AscendingRadioButton, "212")
        Me.chmHelpProvider.SetHelpNavigator(Me.AscendingRadioButton, System.Windows.Forms.HelpNavigator.TopicId)
        Me.chmHelpProvider.SetHelpString(Me.AscendingRadioButton, "")
        Me.AscendingRadioButton.Location = New System.Drawing.Point(15, 19)
        Me.AscendingRadioButton.Name = "AscendingRadioButton"
        Me.chmHelpProvider.SetShowHelp(Me.AscendingRadioButton, True)
        Me.AscendingRadioButton.Size = New System.Drawing.Size(75, 17)
        Me.AscendingRadioButton.TabIndex = 32
        Me.AscendingRadioButton.TabStop = True
        Me.AscendingRadioButton.Text = "Ascending"
        Me.AscendingRadioButton.UseVisualStyleBackColor = True
        '
        'DownButton
        '
        Me.DownButton.BackColor = System.Drawing.SystemColors.Control
        Me.chmHelpProvider.SetHelpKeyword(Me.DownButton, "123")
        Me.chmHelpProvider.SetHelpNavigator(Me.DownButton, System.Windows.Forms.HelpNavigator.TopicId)
        Me.DownButton.Image = CType(resources.GetObject("DownButton.Image"), System.Drawing.Image)
        Me.DownButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.DownButton.Location = New System.Drawing.Point(638, 154)
        Me.DownButton.Name = "DownButton"
        Me.chmHelpProvider.SetShowHelp(Me.DownButton, True)
        Me.DownButton.Size = New System.Drawing.Size(122, 32)
        Me.DownButton.TabIndex = 7
        Me.DownButton.Text = "         Move File Down"
        Me.DownButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.DownButton, "Moves Selected File Down The List")
        Me.DownButton.UseVisualStyleBackColor = True
        '
        'ClearButton
        '
        Me.ClearButton.BackColor = System.Drawing.SystemColors.Control
        Me.chmHelpProvider.SetHelpKeyword(Me.ClearButton, "112")
        Me.chmHelpProvider.SetHelpNavigator(Me.ClearButton, System.Windows.Forms.HelpNavigator.TopicId)
        Me.ClearButton.Image = CType(resources.GetObject("ClearButton.Image"), System.Drawing.Image)
        Me.ClearButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ClearButton.Location = New System.Drawing.Point(638, 80)
        Me.ClearButton.Name = "ClearButton"
        Me.chmHelpProvider.SetShowHelp(Me.ClearButton, True)
        Me.ClearButton.Size = New System.Drawing.Size(122, 32)
        Me.ClearButton.TabIndex = 5
        Me.ClearButton.Text = "     Clear All Files"
        Me.ToolTip1.SetToolTip(Me.ClearButton, "Clears All Files From The List")
        Me.ClearButton.UseVisualStyleBackColor = True
        '
        'AddButton
        '
        Me.AddButton.BackColor = System.Drawing.SystemColors.Control
        Me.chmHelpProvider.SetHelpKeyword(Me.AddButton, "107")
        Me.chmHelpProvider.SetHelpNavigator(Me.AddButton, System.Windows.Forms.HelpNavigator.TopicId)
        Me.chmHelpProvider.SetHelpString(Me.AddButton, "")
        Me.AddButton.Image = CType(resources.GetObject("AddButton.Image"), System.Drawing.Image)
        Me.AddButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.AddButton.Location = New System.Drawing.Point(638, 6)
        Me.AddButton.Name = "AddButton"
        Me.chmHelpProvider.SetShowHelp(Me.AddButton, True)
        Me.AddButton.Size = New System.Drawing.Size(122, 32)
        Me.AddButton.TabIndex = 3
        Me.AddButton.Text = "   Add Files"
        Me.ToolTip1.SetToolTip(Me.AddButton, "Adds Audio Files To The List")
        Me.AddButton.UseVisualStyleBackColor = True
        '
        'DeleteButton
        '
        Me.DeleteButton.BackColor = System.Drawing.SystemColors.Control
        Me.chmHelpProvider.SetHelpKeyword(Me.DeleteButton, "136")
        Me.chmHelpProvider.SetHelpNavigator(Me.DeleteButton, System.Windows.Forms.HelpNavigator.TopicId)
        Me.DeleteButton.Image = CType(resources.GetObject("DeleteButton.Image"), System.Drawing.Image)
        Me.DeleteButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.DeleteButton.Location = New System.Drawing.Point(638, 43)
        Me.DeleteButton.Name = "DeleteButton"
        Me.chmHelpProvider.SetShowHelp(Me.DeleteButton, True)
        Me.DeleteButton.Size = New System.Drawing.Size(122, 32)
        Me.DeleteButton.TabIndex = 4
        Me.DeleteButton.Text = "    Remove File"
        Me.ToolTip1.SetToolTip(Me.DeleteButton, "Removes Selected File From The List")
        Me.DeleteButton.UseVisualStyleBackColor = True
        '
        'UpButton
        '
        Me.UpButton.BackColor = System.Drawing.SystemColors.Control
        Me.chmHelpProvider.SetHelpKeyword(Me.UpButton, "125")
        Me.chmHelpProvider.SetHelpNavigator(Me.UpButton, System.Windows.Forms.HelpNavigator.TopicId)
        Me.UpButton.Image = CType(resources.GetObject("UpButton.Image"), System.Drawing.Image)
        Me.UpButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.UpButton.Location = New System.Drawing.Point(638, 117)
        Me.UpButton.Name = "UpButton"
        Me.chmHelpProvider.SetShowHelp(Me.UpButton, True)
        Me.UpButton.Size = New System.Drawing.Size(122, 32)
        Me.UpButton.TabIndex = 6
        Me.UpButton.Text = "         Move File Up"
        Me.UpButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.UpButton, "Moves Selected File Up The List ")
        Me.UpButton.UseVisualStyleBackColor = True
        '
        'ChaptersTabPageEX
        '
        Me.ChaptersTabPageEX.BackColor = System.Drawing.SystemColors.Control
        Me.ChaptersTabPageEX.Controls.Add(Me.ExtractionGroupBoxEX)
        Me.ChaptersTabPageEX.Controls.Add(Me.NumberingGroupBoxEX)
        Me.ChaptersTabPageEX.Controls.Add(Me.NamingGroupBoxEX)
        Me.ChaptersTabPageEX.Controls.Add(Me.Label5)
        Me.ChaptersTabPageEX.Controls.Add(Me.Label4)
        Me.ChaptersTabPageEX.Controls.Add(Me.IntervalNumericUpDown)
        Me.ChaptersTabPageEX.Controls.Add(Me.AddChapAtIntervalsButton)
        Me.ChaptersTabPageEX.Controls.Add(Me.ClearAllChapterImagesButton)
        Me.ChaptersTabPageEX.Controls.Add(Me.AddChapterImageButton)
        Me.ChaptersTabPageEX.Controls.Add(Me.ClearChapButton)
        Me.ChaptersTabPageEX.Controls.Add(Me.RemoveChapterImageButton)
        Me.ChaptersTabPageEX.Controls.Add(Me.AddChapButton)
        Me.ChaptersTabPageEX.Controls.Add(Me.DeleteChapButton)
        Me.ChaptersTabPageEX.Controls.Add(Me.ChaptersGridView)
        Me.chmHelpProvider.SetHelpKeyword(Me.ChaptersTabPageEX, "")
        Me.ChaptersTabPageEX.Location = New System.Drawing.Point(4, 25)
        Me.ChaptersTabPageEX.Name = "ChaptersTabPageEX"
        Me.chmHelpProvider.SetShowHelp(Me.ChaptersTabPageEX, False)
        Me.ChaptersTabPageEX.Size = New System.Drawing.Size(764, 437)
        Me.ChaptersTabPageEX.TabIndex = 1
        Me.ChaptersTabPageEX.Text = "Chapters            "
        '
        'ExtractionGroupBoxEX
        '
        Me.ExtractionGroupBoxEX.Controls.Add(Me.ExtractFromFilesCheckBox)
        Me.ExtractionGroupBoxEX.Location = New System.Drawing.Point(638, 336)
        Me.ExtractionGroupBoxEX.Name = "ExtractionGroupBoxEX"
        Me.ExtractionGroupBoxEX.Size = New System.Drawing.Size(121, 45)
        Me.ExtractionGroupBoxEX.TabIndex = 34
        Me.ExtractionGroupBoxEX.TabStop = False
        Me.ExtractionGroupBoxEX.Text = "Chapter Extraction"
        '
        'ExtractFromFilesCheckBox
        '
        Me.ExtractFromFilesCheckBox.AutoSize = True
        Me.ExtractFromFilesCheckBox.Checked = True
        Me.ExtractFromFilesCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ExtractFromFilesCheckBox.Location = New System.Drawing.Point(6, 19)
        Me.ExtractFromFilesCheckBox.Name = "ExtractFromFilesCheckBox"
        Me.ExtractFromFilesCheckBox.Size = New System.Drawing.Size(109, 17)
        Me.ExtractFromFilesCheckBox.TabIndex = 30
        Me.ExtractFromFilesCheckBox.Text = "Extract From Files"
        Me.ToolTip1.SetToolTip(Me.ExtractFromFilesCheckBox, "Extract Chapter Data From Files When Present")
        Me.ExtractFromFilesCheckBox.UseVisualStyleBackColor = True
        '
        'NumberingGroupBoxEX
        '
        Me.NumberingGroupBoxEX.Controls.Add(Me.LeadingZerosCheckBox)
        Me.NumberingGroupBoxEX.Controls.Add(Me.OutlineRadioButton)
        Me.NumberingGroupBoxEX.Controls.Add(Me.CombinedRadioButton)
        Me.NumberingGroupBoxEX.Controls.Add(Me.IndependentRadioButton)
        Me.NumberingGroupBoxEX.ForeColor = System.Drawing.Color.Black
        Me.chmHelpProvider.SetHelpKeyword(Me.NumberingGroupBoxEX, "109")
        Me.chmHelpProvider.SetHelpNavigator(Me.NumberingGroupBoxEX, System.Windows.Forms.HelpNavigator.TopicId)
        Me.NumberingGroupBoxEX.Location = New System.Drawing.Point(385, 387)
        Me.NumberingGroupBoxEX.Name = "NumberingGroupBoxEX"
        Me.chmHelpProvider.SetShowHelp(Me.NumberingGroupBoxEX, True)
        Me.NumberingGroupBoxEX.Size = New System.Drawing.Size(374, 45)
        Me.NumberingGroupBoxEX.TabIndex = 32
        Me.NumberingGroupBoxEX.TabStop = False
        Me.NumberingGroupBoxEX.Text = "Chapter Numbering - Style"
        Me.NumberingGroupBoxEX.UseVisualStylesForeColor = False
        '
        'LeadingZerosCheckBox
        '
        Me.LeadingZerosCheckBox.AutoSize = True
        Me.LeadingZerosCheckBox.BackColor = System.Drawing.Color.Transparent
        Me.chmHelpProvider.SetHelpKeyword(Me.LeadingZerosCheckBox, "109")
        Me.chmHelpProvider.SetHelpNavigator(Me.LeadingZerosCheckBox, System.Windows.Forms.HelpNavigator.TopicId)
        Me.LeadingZerosCheckBox.Location = New System.Drawing.Point(261, 19)
        Me.LeadingZerosCheckBox.Name = "LeadingZerosCheckBox"
        Me.chmHelpProvider.SetShowHelp(Me.LeadingZerosCheckBox, True)
        Me.LeadingZerosCheckBox.Size = New System.Drawing.Size(94, 17)
        Me.LeadingZerosCheckBox.TabIndex = 36
        Me.LeadingZerosCheckBox.Text = "Leading Zeros"
        Me.LeadingZerosCheckBox.UseVisualStyleBackColor = False
        '
        'OutlineRadioButton
        '
        Me.OutlineRadioButton.AutoSize = True
        Me.chmHelpProvider.SetHelpKeyword(Me.OutlineRadioButton, "109")
        Me.chmHelpProvider.SetHelpNavigator(Me.OutlineRadioButton, System.Windows.Forms.HelpNavigator.TopicId)
        Me.OutlineRadioButton.Location = New System.Drawing.Point(190, 19)
        Me.OutlineRadioButton.Name = "OutlineRadioButton"
        Me.chmHelpProvider.SetShowHelp(Me.OutlineRadioButton, True)
        Me.OutlineRadioButton.Size = New System.Drawing.Size(58, 17)
        Me.OutlineRadioButton.TabIndex = 35
        Me.OutlineRadioButton.Text = "Outline"
        Me.OutlineRadioButton.UseVisualStyleBackColor = True
        '
        'CombinedRadioButton
        '
        Me.CombinedRadioButton.AutoSize = True
        Me.chmHelpProvider.SetHelpKeyword(Me.CombinedRadioButton, "109")
        Me.chmHelpProvider.SetHelpNavigator(Me.CombinedRadioButton, System.Windows.Forms.HelpNavigator.TopicId)
        Me.CombinedRadioButton.Location = New System.Drawing.Point(109, 19)
        Me.CombinedRadioButton.Name = "CombinedRadioButton"
        Me.chmHelpProvider.SetShowHelp(Me.CombinedRadioButton, True)
        Me.CombinedRadioButton.Size = New System.Drawing.Size(72, 17)
        Me.CombinedRadioButton.TabIndex = 34
        Me.CombinedRadioButton.Text = "Combined"
        Me.CombinedRadioButton.UseVisualStyleBackColor = True
        '
        'IndependentRadioButton
        '
        Me.IndependentRadioButton.AutoSize = True
        Me.IndependentRadioButton.Checked = True
        Me.chmHelpProvider.SetHelpKeyword(Me.IndependentRadioButton, "109")
        Me.chmHelpProvider.SetHelpNavigator(Me.IndependentRadioButton, System.Windows.Forms.HelpNavigator.TopicId)
        Me.chmHelpProvider.SetHelpString(Me.IndependentRadioButton, "")
        Me.IndependentRadioButton.Location = New System.Drawing.Point(15, 19)
        Me.IndependentRadioButton.Name = "IndependentRadioButton"
        Me.chmHelpProvider.SetShowHelp(Me.IndependentRadioButton, True)
        Me.IndependentRadioButton.Size = New System.Drawing.Size(85, 17)
        Me.IndependentRadioButton.TabIndex = 33
        Me.IndependentRadioButton.TabStop = True
        Me.IndependentRadioButton.Text = "Independent"
        Me.IndependentRadioButton.UseVisualStyleBackColor = True
        '
        'NamingGroupBoxEX
        '
        Me.NamingGroupBoxEX.Controls.Add(Me.Label11)
        Me.NamingGroupBoxEX.Controls.Add(Me.Label10)
        Me.NamingGroupBoxEX.Controls.Add(Me.IntervalsPrefixComboBox)
        Me.NamingGroupBoxEX.Controls.Add(Me.InputFilePrefixComboBox)
        Me.NamingGroupBoxEX.ForeColor = System.Drawing.Color.Black
        Me.chmHelpProvider.SetHelpKeyword(Me.NamingGroupBoxEX, "109")
        Me.chmHelpProvider.SetHelpNavigator(Me.NamingGroupBoxEX, System.Windows.Forms.HelpNavigator.TopicId)
        Me.NamingGroupBoxEX.Location = New System.Drawing.Point(6, 387)
        Me.NamingGroupBoxEX.Name = "NamingGroupBoxEX"
        Me.chmHelpProvider.SetShowHelp(Me.NamingGroupBoxEX, True)
        Me.NamingGroupBoxEX.Size = New System.Drawing.Size(374, 45)
        Me.NamingGroupBoxEX.TabIndex = 30
        Me.NamingGroupBoxEX.TabStop = False
        Me.NamingGroupBoxEX.Text = "Chapter Naming - Prefixes"
        Me.NamingGroupBoxEX.UseVisualStylesForeColor = False
        '
        'Label11
        '
        Me.chmHelpProvider.SetHelpKeyword(Me.Label11, "109")
        Me.chmHelpProvider.SetHelpNavigator(Me.Label11, System.Windows.Forms.HelpNavigator.TopicId)
        Me.Label11.Location = New System.Drawing.Point(187, 19)
        Me.Label11.Name = "Label11"
        Me.chmHelpProvider.SetShowHelp(Me.Label11, True)
        Me.Label11.Size = New System.Drawing.Size(55, 17)
        Me.Label11.TabIndex = 31
        Me.Label11.Text = "Intervals"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label10
        '
        Me.chmHelpProvider.SetHelpKeyword(Me.Label10, "109")
        Me.chmHelpProvider.SetHelpNavigator(Me.Label10, System.Windows.Forms.HelpNavigator.TopicId)
        Me.Label10.Location = New System.Drawing.Point(5, 19)
        Me.Label10.Name = "Label10"
        Me.chmHelpProvider.SetShowHelp(Me.Label10, True)
        Me.Label10.Size = New System.Drawing.Size(55, 17)
        Me.Label10.TabIndex = 30
        Me.Label10.Text = "Input Files"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'IntervalsPrefixComboBox
        '
        Me.IntervalsPrefixComboBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.IntervalsPrefixComboBox.FormattingEnabled = True
        Me.chmHelpProvider.SetHelpKeyword(Me.IntervalsPrefixComboBox, "109")
        Me.chmHelpProvider.SetHelpNavigator(Me.IntervalsPrefixComboBox, System.Windows.Forms.HelpNavigator.TopicId)
        Me.IntervalsPrefixComboBox.Items.AddRange(New Object() {"Chapter", "Disc", "File", "Interval", "Marker", "Part", "Segment", "Track", "<Filename #>", "<Metadata Title #>"})
        Me.IntervalsPrefixComboBox.Location = New System.Drawing.Point(243, 17)
        Me.IntervalsPrefixComboBox.Name = "IntervalsPrefixComboBox"
        Me.chmHelpProvider.SetShowHelp(Me.IntervalsPrefixComboBox, True)
        Me.IntervalsPrefixComboBox.Size = New System.Drawing.Size(121, 21)
        Me.IntervalsPrefixComboBox.TabIndex = 32
        '
        'InputFilePrefixComboBox
        '
        Me.InputFilePrefixComboBox.BackColor = System.Drawing.SystemColors.Window
        Me.InputFilePrefixComboBox.FormattingEnabled = True
        Me.chmHelpProvider.SetHelpKeyword(Me.InputFilePrefixComboBox, "109")
        Me.chmHelpProvider.SetHelpNavigator(Me.InputFilePrefixComboBox, System.Windows.Forms.HelpNavigator.TopicId)
        Me.InputFilePrefixComboBox.Items.AddRange(New Object() {"Chapter", "Disc", "File", "Interval", "Marker", "Part", "Segment", "Track", "<Filename>", "<Filename #>", "<Metadata Title>", "<Metadata Title #>"})
        Me.InputFilePrefixComboBox.Location = New System.Drawing.Point(61, 17)
        Me.InputFilePrefixComboBox.Name = "InputFilePrefixComboBox"
        Me.chmHelpProvider.SetShowHelp(Me.InputFilePrefixComboBox, True)
        Me.InputFilePrefixComboBox.Size = New System.Drawing.Size(121, 21)
        Me.InputFilePrefixComboBox.TabIndex = 31
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(639, 165)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(34, 20)
        Me.Label5.TabIndex = 26
        Me.Label5.Text = "Every"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(732, 165)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(24, 20)
        Me.Label4.TabIndex = 25
        Me.Label4.Text = "Min"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'IntervalNumericUpDown
        '
        Me.IntervalNumericUpDown.DecimalPlaces = 2
        Me.chmHelpProvider.SetHelpKeyword(Me.IntervalNumericUpDown, "105")
        Me.chmHelpProvider.SetHelpNavigator(Me.IntervalNumericUpDown, System.Windows.Forms.HelpNavigator.TopicId)
        Me.IntervalNumericUpDown.Location = New System.Drawing.Point(676, 165)
        Me.IntervalNumericUpDown.Maximum = New Decimal(New Integer() {9999, 0, 0, 131072})
        Me.IntervalNumericUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.IntervalNumericUpDown.Name = "IntervalNumericUpDown"
        Me.chmHelpProvider.SetShowHelp(Me.IntervalNumericUpDown, True)
        Me.IntervalNumericUpDown.Size = New System.Drawing.Size(55, 20)
        Me.IntervalNumericUpDown.TabIndex = 26
        Me.IntervalNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.IntervalNumericUpDown.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'AddChapAtIntervalsButton
        '
        Me.AddChapAtIntervalsButton.BackColor = System.Drawing.SystemColors.Control
        Me.chmHelpProvider.SetHelpKeyword(Me.AddChapAtIntervalsButton, "105")
        Me.chmHelpProvider.SetHelpNavigator(Me.AddChapAtIntervalsButton, System.Windows.Forms.HelpNavigator.TopicId)
        Me.AddChapAtIntervalsButton.Image = CType(resources.GetObject("AddChapAtIntervalsButton.Image"), System.Drawing.Image)
        Me.AddChapAtIntervalsButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.AddChapAtIntervalsButton.Location = New System.Drawing.Point(638, 128)
        Me.AddChapAtIntervalsButton.Name = "AddChapAtIntervalsButton"
        Me.chmHelpProvider.SetShowHelp(Me.AddChapAtIntervalsButton, True)
        Me.AddChapAtIntervalsButton.Size = New System.Drawing.Size(122, 34)
        Me.AddChapAtIntervalsButton.TabIndex = 25
        Me.AddChapAtIntervalsButton.Text = "     Add Chapters" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "     At Intervals"
        Me.ToolTip1.SetToolTip(Me.AddChapAtIntervalsButton, "Add Chapters At Regular Intervals")
        Me.AddChapAtIntervalsButton.UseVisualStyleBackColor = True
        '
        'ClearAllChapterImagesButton
        '
        Me.ClearAllChapterImagesButton.BackColor = System.Drawing.SystemColors.Control
        Me.ClearAllChapterImagesButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chmHelpProvider.SetHelpKeyword(Me.ClearAllChapterImagesButton, "222")
        Me.chmHelpProvider.SetHelpNavigator(Me.ClearAllChapterImagesButton, System.Windows.Forms.HelpNavigator.TopicId)
        Me.ClearAllChapterImagesButton.Image = CType(resources.GetObject("ClearAllChapterImagesButton.Image"), System.Drawing.Image)
        Me.ClearAllChapterImagesButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ClearAllChapterImagesButton.Location = New System.Drawing.Point(638, 276)
        Me.ClearAllChapterImagesButton.Name = "ClearAllChapterImagesButton"
        Me.chmHelpProvider.SetShowHelp(Me.ClearAllChapterImagesButton, True)
        Me.ClearAllChapterImagesButton.Size = New System.Drawing.Size(122, 32)
        Me.ClearAllChapterImagesButton.TabIndex = 29
        Me.ClearAllChapterImagesButton.Text = "        Clear All Images"
        Me.ToolTip1.SetToolTip(Me.ClearAllChapterImagesButton, "Clear All Chapter Images")
        Me.ClearAllChapterImagesButton.UseVisualStyleBackColor = True
        '
        'AddChapterImageButton
        '
        Me.AddChapterImageButton.BackColor = System.Drawing.SystemColors.Control
        Me.chmHelpProvider.SetHelpKeyword(Me.AddChapterImageButton, "159")
        Me.chmHelpProvider.SetHelpNavigator(Me.AddChapterImageButton, System.Windows.Forms.HelpNavigator.TopicId)
        Me.AddChapterImageButton.Image = CType(resources.GetObject("AddChapterImageButton.Image"), System.Drawing.Image)
        Me.AddChapterImageButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.AddChapterImageButton.Location = New System.Drawing.Point(638, 202)
        Me.AddChapterImageButton.Name = "AddChapterImageButton"
        Me.chmHelpProvider.SetShowHelp(Me.AddChapterImageButton, True)
        Me.AddChapterImageButton.Size = New System.Drawing.Size(122, 32)
        Me.AddChapterImageButton.TabIndex = 27
        Me.AddChapterImageButton.Text = "       Add Image"
        Me.ToolTip1.SetToolTip(Me.AddChapterImageButton, "Add A Chapter Image To The Selected Chapter")
        Me.AddChapterImageButton.UseVisualStyleBackColor = True
        '
        'ClearChapButton
        '
        Me.ClearChapButton.BackColor = System.Drawing.SystemColors.Control
        Me.ClearChapButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chmHelpProvider.SetHelpKeyword(Me.ClearChapButton, "110")
        Me.chmHelpProvider.SetHelpNavigator(Me.ClearChapButton, System.Windows.Forms.HelpNavigator.TopicId)
        Me.ClearChapButton.Image = CType(resources.GetObject("ClearChapButton.Image"), System.Drawing.Image)
        Me.ClearChapButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ClearChapButton.Location = New System.Drawing.Point(638, 80)
        Me.ClearChapButton.Name = "ClearChapButton"
        Me.chmHelpProvider.SetShowHelp(Me.ClearChapButton, True)
        Me.ClearChapButton.Size = New System.Drawing.Size(122, 32)
        Me.ClearChapButton.TabIndex = 24
        Me.ClearChapButton.Text = "       Clear All Chapters"
        Me.ClearChapButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.ClearChapButton, "Clears All Chapters From The List")
        Me.ClearChapButton.UseVisualStyleBackColor = True
        '
        'RemoveChapterImageButton
        '
        Me.RemoveChapterImageButton.BackColor = System.Drawing.SystemColors.Control
        Me.chmHelpProvider.SetHelpKeyword(Me.RemoveChapterImageButton, "219")
        Me.chmHelpProvider.SetHelpNavigator(Me.RemoveChapterImageButton, System.Windows.Forms.HelpNavigator.TopicId)
        Me.RemoveChapterImageButton.Image = CType(resources.GetObject("RemoveChapterImageButton.Image"), System.Drawing.Image)
        Me.RemoveChapterImageButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.RemoveChapterImageButton.Location = New System.Drawing.Point(638, 239)
        Me.RemoveChapterImageButton.Name = "RemoveChapterImageButton"
        Me.chmHelpProvider.SetShowHelp(Me.RemoveChapterImageButton, True)
        Me.RemoveChapterImageButton.Size = New System.Drawing.Size(122, 32)
        Me.RemoveChapterImageButton.TabIndex = 28
        Me.RemoveChapterImageButton.Text = "        Remove Image"
        Me.ToolTip1.SetToolTip(Me.RemoveChapterImageButton, "Remove The Image From The Selected Chapter ")
        Me.RemoveChapterImageButton.UseVisualStyleBackColor = True
        '
        'AddChapButton
        '
        Me.AddChapButton.BackColor = System.Drawing.SystemColors.Control
        Me.chmHelpProvider.SetHelpKeyword(Me.AddChapButton, "101")
        Me.chmHelpProvider.SetHelpNavigator(Me.AddChapButton, System.Windows.Forms.HelpNavigator.TopicId)
        Me.AddChapButton.Image = CType(resources.GetObject("AddChapButton.Image"), System.Drawing.Image)
        Me.AddChapButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.AddChapButton.Location = New System.Drawing.Point(638, 6)
        Me.AddChapButton.Name = "AddChapButton"
        Me.chmHelpProvider.SetShowHelp(Me.AddChapButton, True)
        Me.AddChapButton.Size = New System.Drawing.Size(122, 32)
        Me.AddChapButton.TabIndex = 22
        Me.AddChapButton.Text = "     Add Chapter"
        Me.ToolTip1.SetToolTip(Me.AddChapButton, "Add A Chapter Manually")
        Me.AddChapButton.UseVisualStyleBackColor = True
        '
        'DeleteChapButton
        '
        Me.DeleteChapButton.BackColor = System.Drawing.SystemColors.Control
        Me.chmHelpProvider.SetHelpKeyword(Me.DeleteChapButton, "134")
        Me.chmHelpProvider.SetHelpNavigator(Me.DeleteChapButton, System.Windows.Forms.HelpNavigator.TopicId)
        Me.DeleteChapButton.Image = CType(resources.GetObject("DeleteChapButton.Image"), System.Drawing.Image)
        Me.DeleteChapButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.DeleteChapButton.Location = New System.Drawing.Point(638, 43)
        Me.DeleteChapButton.Name = "DeleteChapButton"
        Me.chmHelpProvider.SetShowHelp(Me.DeleteChapButton, True)
        Me.DeleteChapButton.Size = New System.Drawing.Size(122, 32)
        Me.DeleteChapButton.TabIndex = 23
        Me.DeleteChapButton.Text = "        Remove Chapter"
        Me.DeleteChapButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.DeleteChapButton, "Removes Selected Chapter From The List")
        Me.DeleteChapButton.UseVisualStyleBackColor = True
        '
        'ChaptersGridView
        '
        Me.ChaptersGridView.AllowDrop = True
        Me.ChaptersGridView.AllowUserToAddRows = False
        Me.ChaptersGridView.AllowUserToDeleteRows = False
        Me.ChaptersGridView.AllowUserToResizeRows = False
        Me.ChaptersGridView.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(231, Byte), Integer))
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle14.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle14.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle14.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle14.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle14.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ChaptersGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle14
        Me.ChaptersGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ChaptersGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Number, Me.StartTime, Me.ChapterName, Me.ChapterType, Me.Sequence, Me.SetValue, Me.SpecialPrefix, Me.ChapterImage, Me.ImageFileName})
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle15.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle15.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle15.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle15.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle15.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ChaptersGridView.DefaultCellStyle = DataGridViewCellStyle15
        Me.chmHelpProvider.SetHelpKeyword(Me.ChaptersGridView, "154")
        Me.chmHelpProvider.SetHelpNavigator(Me.ChaptersGridView, System.Windows.Forms.HelpNavigator.TopicId)
        Me.ChaptersGridView.Location = New System.Drawing.Point(6, 7)
        Me.ChaptersGridView.Name = "ChaptersGridView"
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle10.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle10.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle10.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ChaptersGridView.RowHeadersDefaultCellStyle = DataGridViewCellStyle10
        Me.ChaptersGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.chmHelpProvider.SetShowHelp(Me.ChaptersGridView, True)
        Me.ChaptersGridView.Size = New System.Drawing.Size(626, 374)
        Me.ChaptersGridView.StandardTab = True
        Me.ChaptersGridView.TabIndex = 10
        Me.ChaptersGridView.TabStop = False
        '
        'Number
        '
        Me.Number.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle11.BackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(253, Byte), Integer))
        DataGridViewCellStyle11.NullValue = Nothing
        Me.Number.DefaultCellStyle = DataGridViewCellStyle11
        Me.Number.Frozen = True
        Me.Number.HeaderText = "No."
        Me.Number.Name = "Number"
        Me.Number.ReadOnly = True
        Me.Number.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.Number.Width = 33
        '
        'StartTime
        '
        Me.StartTime.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle6.Format = "00:00:00.000"
        DataGridViewCellStyle6.NullValue = Nothing
        Me.StartTime.DefaultCellStyle = DataGridViewCellStyle6
        Me.StartTime.HeaderText = "Start Time"
        Me.StartTime.Name = "StartTime"
        Me.StartTime.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.StartTime.ToolTipText = "Format = HH:MM:SS.FFF (FFF is in 1000ths of a second -- Range of FFF is 0 to 999)"
        Me.StartTime.Width = 85
        '
        'ChapterName
        '
        Me.ChapterName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.ChapterName.HeaderText = "Chapter Name"
        Me.ChapterName.Name = "ChapterName"
        Me.ChapterName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.ChapterName.Width = 415
        '
        'ChapterType
        '
        Me.ChapterType.HeaderText = "ChapterType"
        Me.ChapterType.Name = "ChapterType"
        Me.ChapterType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.ChapterType.Visible = False
        '
        'Sequence
        '
        Me.Sequence.HeaderText = "Sequence"
        Me.Sequence.Name = "Sequence"
        Me.Sequence.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.Sequence.Visible = False
        '
        'SetValue
        '
        Me.SetValue.HeaderText = "SetValue"
        Me.SetValue.Name = "SetValue"
        Me.SetValue.Visible = False
        '
        'SpecialPrefix
        '
        Me.SpecialPrefix.HeaderText = "SpecialPrefix"
        Me.SpecialPrefix.Name = "SpecialPrefix"
        Me.SpecialPrefix.Visible = False
        '
        'ChapterImage
        '
        Me.ChapterImage.HeaderText = "Image"
        Me.ChapterImage.MinimumWidth = 50
        Me.ChapterImage.Name = "ChapterImage"
        Me.ChapterImage.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ChapterImage.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.ChapterImage.Width = 50
        '
        'ImageFileName
        '
        Me.ImageFileName.HeaderText = "ImageFileName"
        Me.ImageFileName.Name = "ImageFileName"
        Me.ImageFileName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.ImageFileName.Visible = False
        '
        'MetadataTabPageEX
        '
        Me.MetadataTabPageEX.BackColor = System.Drawing.SystemColors.Control
        Me.MetadataTabPageEX.Controls.Add(Me.GenreComboBox)
        Me.MetadataTabPageEX.Controls.Add(Me.ArtworkPictureBox)
        Me.MetadataTabPageEX.Controls.Add(Me.Label9)
        Me.MetadataTabPageEX.Controls.Add(Me.Label23)
        Me.MetadataTabPageEX.Controls.Add(Me.Label20)
        Me.MetadataTabPageEX.Controls.Add(Me.Label2)
        Me.MetadataTabPageEX.Controls.Add(Me.Label13)
        Me.MetadataTabPageEX.Controls.Add(Me.Label8)
        Me.MetadataTabPageEX.Controls.Add(Me.Label12)
        Me.MetadataTabPageEX.Controls.Add(Me.Label17)
        Me.MetadataTabPageEX.Controls.Add(Me.Label16)
        Me.MetadataTabPageEX.Controls.Add(Me.Label19)
        Me.MetadataTabPageEX.Controls.Add(Me.Label18)
        Me.MetadataTabPageEX.Controls.Add(Me.Label14)
        Me.MetadataTabPageEX.Controls.Add(Me.Label7)
        Me.MetadataTabPageEX.Controls.Add(Me.DownLoadMetadataButton)
        Me.MetadataTabPageEX.Controls.Add(Me.ClearAllMetadataButton)
        Me.MetadataTabPageEX.Controls.Add(Me.ClearArtworkButton)
        Me.MetadataTabPageEX.Controls.Add(Me.SelectArtworkButton)
        Me.MetadataTabPageEX.Controls.Add(Me.Label6)
        Me.MetadataTabPageEX.Controls.Add(Me.AlbumArtistTextBox)
        Me.MetadataTabPageEX.Controls.Add(Me.DiscMTextBox)
        Me.MetadataTabPageEX.Controls.Add(Me.DiscNTextBox)
        Me.MetadataTabPageEX.Controls.Add(Me.TrackMTextBox)
        Me.MetadataTabPageEX.Controls.Add(Me.TrackNTextBox)
        Me.MetadataTabPageEX.Controls.Add(Me.YearTextBox)
        Me.MetadataTabPageEX.Controls.Add(Me.ArtistTextBox)
        Me.MetadataTabPageEX.Controls.Add(Me.NameTextBox)
        Me.MetadataTabPageEX.Controls.Add(Me.ArtLabel)
        Me.MetadataTabPageEX.Controls.Add(Me.CopyrightTextBox)
        Me.MetadataTabPageEX.Controls.Add(Me.ComposerTextBox)
        Me.MetadataTabPageEX.Controls.Add(Me.GroupingTextBox)
        Me.MetadataTabPageEX.Controls.Add(Me.AlbumTextBox)
        Me.MetadataTabPageEX.Controls.Add(Me.CommentsTextBox)
        Me.MetadataTabPageEX.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chmHelpProvider.SetHelpKeyword(Me.MetadataTabPageEX, "")
        Me.MetadataTabPageEX.Location = New System.Drawing.Point(4, 25)
        Me.MetadataTabPageEX.Name = "MetadataTabPageEX"
        Me.chmHelpProvider.SetShowHelp(Me.MetadataTabPageEX, True)
        Me.MetadataTabPageEX.Size = New System.Drawing.Size(764, 437)
        Me.MetadataTabPageEX.TabIndex = 0
        Me.MetadataTabPageEX.Text = "Metadata            "
        '
        'GenreComboBox
        '
        Me.GenreComboBox.FormattingEnabled = True
        Me.chmHelpProvider.SetHelpKeyword(Me.GenreComboBox, "122")
        Me.chmHelpProvider.SetHelpNavigator(Me.GenreComboBox, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GenreComboBox.Items.AddRange(New Object() {"Audiobook", "Arts & Entertainment", "Bios & Memoirs", "Business", "Classics", "Comedy", "Drama & Poetry", "Fiction", "Health & Fitness", "History", "Kids & Young Adults", "Language Instruction", "Live Events", "Mysteries & Thrillers", "Newspapers & Magazines", "Nonfiction", "Radio & TV", "Religion & Spirituality", "Romance", "Science & Technology", "Science Fiction & Fantasy", "Self Development", "Sports", "Travel & Adventure"})
        Me.GenreComboBox.Location = New System.Drawing.Point(35, 255)
        Me.GenreComboBox.Name = "GenreComboBox"
        Me.chmHelpProvider.SetShowHelp(Me.GenreComboBox, True)
        Me.GenreComboBox.Size = New System.Drawing.Size(230, 21)
        Me.GenreComboBox.TabIndex = 20
        '
        'ArtworkPictureBox
        '
        Me.ArtworkPictureBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(231, Byte), Integer))
        Me.ArtworkPictureBox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.chmHelpProvider.SetHelpKeyword(Me.ArtworkPictureBox, "141")
        Me.chmHelpProvider.SetHelpNavigator(Me.ArtworkPictureBox, System.Windows.Forms.HelpNavigator.TopicId)
        Me.ArtworkPictureBox.Location = New System.Drawing.Point(557, 35)
        Me.ArtworkPictureBox.Name = "ArtworkPictureBox"
        Me.chmHelpProvider.SetShowHelp(Me.ArtworkPictureBox, True)
        Me.ArtworkPictureBox.Size = New System.Drawing.Size(172, 172)
        Me.ArtworkPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.ArtworkPictureBox.TabIndex = 7
        Me.ArtworkPictureBox.TabStop = False
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(35, 239)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(64, 13)
        Me.Label23.TabIndex = 1
        Me.Label23.Text = "Genre"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(291, 239)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(64, 13)
        Me.Label20.TabIndex = 1
        Me.Label20.Text = "Copyright"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.chmHelpProvider.SetHelpKeyword(Me.Label2, "122")
        Me.chmHelpProvider.SetHelpNavigator(Me.Label2, System.Windows.Forms.HelpNavigator.TopicId)
        Me.Label2.Location = New System.Drawing.Point(35, 195)
        Me.Label2.Name = "Label2"
        Me.chmHelpProvider.SetShowHelp(Me.Label2, True)
        Me.Label2.Size = New System.Drawing.Size(64, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Composer"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(291, 195)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(64, 13)
        Me.Label13.TabIndex = 1
        Me.Label13.Text = "Grouping"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(35, 107)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(64, 13)
        Me.Label12.TabIndex = 1
        Me.Label12.Text = "Album Artist"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(477, 170)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(16, 13)
        Me.Label17.TabIndex = 1
        Me.Label17.Text = "of"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(477, 126)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(16, 13)
        Me.Label16.TabIndex = 1
        Me.Label16.Text = "of"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(449, 151)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(72, 13)
        Me.Label19.TabIndex = 1
        Me.Label19.Text = "Disc Number"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(449, 107)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(75, 13)
        Me.Label18.TabIndex = 1
        Me.Label18.Text = "Track Number"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(449, 63)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(64, 13)
        Me.Label14.TabIndex = 1
        Me.Label14.Text = "Year"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DownLoadMetadataButton
        '
        Me.DownLoadMetadataButton.BackColor = System.Drawing.SystemColors.Control
        Me.chmHelpProvider.SetHelpKeyword(Me.DownLoadMetadataButton, "223")
        Me.chmHelpProvider.SetHelpNavigator(Me.DownLoadMetadataButton, System.Windows.Forms.HelpNavigator.TopicId)
        Me.DownLoadMetadataButton.Image = CType(resources.GetObject("DownLoadMetadataButton.Image"), System.Drawing.Image)
        Me.DownLoadMetadataButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.DownLoadMetadataButton.Location = New System.Drawing.Point(35, 380)
        Me.DownLoadMetadataButton.Name = "DownLoadMetadataButton"
        Me.chmHelpProvider.SetShowHelp(Me.DownLoadMetadataButton, True)
        Me.DownLoadMetadataButton.Size = New System.Drawing.Size(152, 32)
        Me.DownLoadMetadataButton.TabIndex = 23
        Me.DownLoadMetadataButton.Text = "           Download Metadata"
        Me.DownLoadMetadataButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.DownLoadMetadataButton, "Download Metadata from Internet Sources ")
        Me.DownLoadMetadataButton.UseVisualStyleBackColor = True
        '
        'ClearAllMetadataButton
        '
        Me.ClearAllMetadataButton.BackColor = System.Drawing.SystemColors.Control
        Me.chmHelpProvider.SetHelpKeyword(Me.ClearAllMetadataButton, "166")
        Me.chmHelpProvider.SetHelpNavigator(Me.ClearAllMetadataButton, System.Windows.Forms.HelpNavigator.TopicId)
        Me.ClearAllMetadataButton.Image = CType(resources.GetObject("ClearAllMetadataButton.Image"), System.Drawing.Image)
        Me.ClearAllMetadataButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ClearAllMetadataButton.Location = New System.Drawing.Point(217, 380)
        Me.ClearAllMetadataButton.Name = "ClearAllMetadataButton"
        Me.chmHelpProvider.SetShowHelp(Me.ClearAllMetadataButton, True)
        Me.ClearAllMetadataButton.Size = New System.Drawing.Size(152, 32)
        Me.ClearAllMetadataButton.TabIndex = 24
        Me.ClearAllMetadataButton.Text = "             Clear All Metadata"
        Me.ClearAllMetadataButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.ClearAllMetadataButton, "Clear All Metadata Including Artwork")
        Me.ClearAllMetadataButton.UseVisualStyleBackColor = True
        '
        'ClearArtworkButton
        '
        Me.ClearArtworkButton.BackColor = System.Drawing.SystemColors.Control
        Me.chmHelpProvider.SetHelpKeyword(Me.ClearArtworkButton, "165")
        Me.chmHelpProvider.SetHelpNavigator(Me.ClearArtworkButton, System.Windows.Forms.HelpNavigator.TopicId)
        Me.ClearArtworkButton.Image = CType(resources.GetObject("ClearArtworkButton.Image"), System.Drawing.Image)
        Me.ClearArtworkButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ClearArtworkButton.Location = New System.Drawing.Point(567, 267)
        Me.ClearArtworkButton.Name = "ClearArtworkButton"
        Me.chmHelpProvider.SetShowHelp(Me.ClearArtworkButton, True)
        Me.ClearArtworkButton.Size = New System.Drawing.Size(152, 32)
        Me.ClearArtworkButton.TabIndex = 26
        Me.ClearArtworkButton.Text = "                Clear Artwork"
        Me.ClearArtworkButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.ClearArtworkButton, "Clear The Cover Artwork Image")
        Me.ClearArtworkButton.UseVisualStyleBackColor = True
        '
        'SelectArtworkButton
        '
        Me.SelectArtworkButton.BackColor = System.Drawing.SystemColors.Control
        Me.chmHelpProvider.SetHelpKeyword(Me.SelectArtworkButton, "141")
        Me.chmHelpProvider.SetHelpNavigator(Me.SelectArtworkButton, System.Windows.Forms.HelpNavigator.TopicId)
        Me.SelectArtworkButton.Image = CType(resources.GetObject("SelectArtworkButton.Image"), System.Drawing.Image)
        Me.SelectArtworkButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SelectArtworkButton.Location = New System.Drawing.Point(567, 229)
        Me.SelectArtworkButton.Name = "SelectArtworkButton"
        Me.chmHelpProvider.SetShowHelp(Me.SelectArtworkButton, True)
        Me.SelectArtworkButton.Size = New System.Drawing.Size(152, 32)
        Me.SelectArtworkButton.TabIndex = 25
        Me.SelectArtworkButton.Text = "               Select Artwork"
        Me.SelectArtworkButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.SelectArtworkButton, "Select The Image File To Be Used As Cover Artwork")
        Me.SelectArtworkButton.UseVisualStyleBackColor = True
        '
        'AlbumArtistTextBox
        '
        Me.chmHelpProvider.SetHelpKeyword(Me.AlbumArtistTextBox, "122")
        Me.chmHelpProvider.SetHelpNavigator(Me.AlbumArtistTextBox, System.Windows.Forms.HelpNavigator.TopicId)
        Me.AlbumArtistTextBox.Location = New System.Drawing.Point(35, 123)
        Me.AlbumArtistTextBox.MaxLength = 255
        Me.AlbumArtistTextBox.Name = "AlbumArtistTextBox"
        Me.chmHelpProvider.SetShowHelp(Me.AlbumArtistTextBox, True)
        Me.AlbumArtistTextBox.Size = New System.Drawing.Size(390, 20)
        Me.AlbumArtistTextBox.TabIndex = 12
        '
        'DiscMTextBox
        '
        Me.chmHelpProvider.SetHelpKeyword(Me.DiscMTextBox, "122")
        Me.chmHelpProvider.SetHelpNavigator(Me.DiscMTextBox, System.Windows.Forms.HelpNavigator.TopicId)
        Me.DiscMTextBox.Location = New System.Drawing.Point(495, 167)
        Me.DiscMTextBox.MaxLength = 3
        Me.DiscMTextBox.Name = "DiscMTextBox"
        Me.chmHelpProvider.SetShowHelp(Me.DiscMTextBox, True)
        Me.DiscMTextBox.Size = New System.Drawing.Size(26, 20)
        Me.DiscMTextBox.TabIndex = 17
        '
        'DiscNTextBox
        '
        Me.chmHelpProvider.SetHelpKeyword(Me.DiscNTextBox, "122")
        Me.chmHelpProvider.SetHelpNavigator(Me.DiscNTextBox, System.Windows.Forms.HelpNavigator.TopicId)
        Me.DiscNTextBox.Location = New System.Drawing.Point(449, 167)
        Me.DiscNTextBox.MaxLength = 3
        Me.DiscNTextBox.Name = "DiscNTextBox"
        Me.chmHelpProvider.SetShowHelp(Me.DiscNTextBox, True)
        Me.DiscNTextBox.Size = New System.Drawing.Size(26, 20)
        Me.DiscNTextBox.TabIndex = 16
        '
        'TrackMTextBox
        '
        Me.chmHelpProvider.SetHelpKeyword(Me.TrackMTextBox, "122")
        Me.chmHelpProvider.SetHelpNavigator(Me.TrackMTextBox, System.Windows.Forms.HelpNavigator.TopicId)
        Me.TrackMTextBox.Location = New System.Drawing.Point(495, 123)
        Me.TrackMTextBox.MaxLength = 3
        Me.TrackMTextBox.Name = "TrackMTextBox"
        Me.chmHelpProvider.SetShowHelp(Me.TrackMTextBox, True)
        Me.TrackMTextBox.Size = New System.Drawing.Size(26, 20)
        Me.TrackMTextBox.TabIndex = 14
        '
        'TrackNTextBox
        '
        Me.chmHelpProvider.SetHelpKeyword(Me.TrackNTextBox, "122")
        Me.chmHelpProvider.SetHelpNavigator(Me.TrackNTextBox, System.Windows.Forms.HelpNavigator.TopicId)
        Me.TrackNTextBox.Location = New System.Drawing.Point(449, 123)
        Me.TrackNTextBox.MaxLength = 3
        Me.TrackNTextBox.Name = "TrackNTextBox"
        Me.chmHelpProvider.SetShowHelp(Me.TrackNTextBox, True)
        Me.TrackNTextBox.Size = New System.Drawing.Size(26, 20)
        Me.TrackNTextBox.TabIndex = 13
        '
        'YearTextBox
        '
        Me.chmHelpProvider.SetHelpKeyword(Me.YearTextBox, "122")
        Me.chmHelpProvider.SetHelpNavigator(Me.YearTextBox, System.Windows.Forms.HelpNavigator.TopicId)
        Me.YearTextBox.Location = New System.Drawing.Point(449, 79)
        Me.YearTextBox.MaxLength = 4
        Me.YearTextBox.Name = "YearTextBox"
        Me.chmHelpProvider.SetShowHelp(Me.YearTextBox, True)
        Me.YearTextBox.Size = New System.Drawing.Size(72, 20)
        Me.YearTextBox.TabIndex = 11
        '
        'CopyrightTextBox
        '
        Me.chmHelpProvider.SetHelpKeyword(Me.CopyrightTextBox, "122")
        Me.chmHelpProvider.SetHelpNavigator(Me.CopyrightTextBox, System.Windows.Forms.HelpNavigator.TopicId)
        Me.CopyrightTextBox.Location = New System.Drawing.Point(291, 256)
        Me.CopyrightTextBox.MaxLength = 255
        Me.CopyrightTextBox.Name = "CopyrightTextBox"
        Me.chmHelpProvider.SetShowHelp(Me.CopyrightTextBox, True)
        Me.CopyrightTextBox.Size = New System.Drawing.Size(230, 20)
        Me.CopyrightTextBox.TabIndex = 21
        '
        'ComposerTextBox
        '
        Me.chmHelpProvider.SetHelpKeyword(Me.ComposerTextBox, "122")
        Me.chmHelpProvider.SetHelpNavigator(Me.ComposerTextBox, System.Windows.Forms.HelpNavigator.TopicId)
        Me.ComposerTextBox.Location = New System.Drawing.Point(35, 211)
        Me.ComposerTextBox.MaxLength = 255
        Me.ComposerTextBox.Name = "ComposerTextBox"
        Me.chmHelpProvider.SetShowHelp(Me.ComposerTextBox, True)
        Me.ComposerTextBox.Size = New System.Drawing.Size(230, 20)
        Me.ComposerTextBox.TabIndex = 18
        '
        'GroupingTextBox
        '
        Me.chmHelpProvider.SetHelpKeyword(Me.GroupingTextBox, "122")
        Me.chmHelpProvider.SetHelpNavigator(Me.GroupingTextBox, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupingTextBox.Location = New System.Drawing.Point(291, 211)
        Me.GroupingTextBox.MaxLength = 255
        Me.GroupingTextBox.Name = "GroupingTextBox"
        Me.chmHelpProvider.SetShowHelp(Me.GroupingTextBox, True)
        Me.GroupingTextBox.Size = New System.Drawing.Size(230, 20)
        Me.GroupingTextBox.TabIndex = 19
        '
        'chmHelpProvider
        '
        Me.chmHelpProvider.HelpNamespace = "Chapter and Verse.chm"
        '
        'AxQTControl2
        '
        Me.AxQTControl2.Enabled = True
        Me.chmHelpProvider.SetHelpKeyword(Me.AxQTControl2, "147")
        Me.chmHelpProvider.SetHelpNavigator(Me.AxQTControl2, System.Windows.Forms.HelpNavigator.TopicId)
        Me.AxQTControl2.Location = New System.Drawing.Point(56, 71)
        Me.AxQTControl2.Name = "AxQTControl2"
        Me.AxQTControl2.OcxState = CType(resources.GetObject("AxQTControl2.OcxState"), System.Windows.Forms.AxHost.State)
        Me.chmHelpProvider.SetShowHelp(Me.AxQTControl2, True)
        Me.AxQTControl2.Size = New System.Drawing.Size(647, 18)
        Me.AxQTControl2.TabIndex = 25
        Me.AxQTControl2.TabStop = False
        Me.AxQTControl2.Visible = False
        '
        'PlayerChapterListComboBox
        '
        Me.PlayerChapterListComboBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.PlayerChapterListComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PlayerChapterListComboBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PlayerChapterListComboBox.ForeColor = System.Drawing.Color.FromArgb(CType(CType(78, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(69, Byte), Integer))
        Me.chmHelpProvider.SetHelpKeyword(Me.PlayerChapterListComboBox, "147")
        Me.chmHelpProvider.SetHelpNavigator(Me.PlayerChapterListComboBox, System.Windows.Forms.HelpNavigator.TopicId)
        Me.PlayerChapterListComboBox.IntegralHeight = False
        Me.PlayerChapterListComboBox.Location = New System.Drawing.Point(610, 69)
        Me.PlayerChapterListComboBox.MaxDropDownItems = 40
        Me.PlayerChapterListComboBox.Name = "PlayerChapterListComboBox"
        Me.chmHelpProvider.SetShowHelp(Me.PlayerChapterListComboBox, True)
        Me.PlayerChapterListComboBox.Size = New System.Drawing.Size(172, 20)
        Me.PlayerChapterListComboBox.TabIndex = 46
        Me.PlayerChapterListComboBox.TabStop = False
        '
        'StatusStrip1
        '
        Me.StatusStrip1.AutoSize = False
        Me.StatusStrip1.BackgroundImage = CType(resources.GetObject("StatusStrip1.BackgroundImage"), System.Drawing.Image)
        Me.chmHelpProvider.SetHelpKeyword(Me.StatusStrip1, "152")
        Me.chmHelpProvider.SetHelpNavigator(Me.StatusStrip1, System.Windows.Forms.HelpNavigator.TopicId)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusBarLabel, Me.ProgressBar, Me.ProgressBarStatusLabel, Me.SummaryToolStripStatusLabel})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 646)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.chmHelpProvider.SetShowHelp(Me.StatusStrip1, True)
        Me.StatusStrip1.Size = New System.Drawing.Size(WM_THEMECHANGED, 22)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 6
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'StatusBarLabel
        '
        Me.StatusBarLabel.BackColor = System.Drawing.Color.Transparent
        Me.StatusBarLabel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.StatusBarLabel.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.StatusBarLabel.Name = "StatusBarLabel"
        Me.StatusBarLabel.Size = New System.Drawing.Size(39, 17)
        Me.StatusBarLabel.Text = "Ready"
        Me.StatusBarLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ProgressBar
        '
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(300, 16)
        Me.ProgressBar.Visible = False
        '
        'ProgressBarStatusLabel
        '
        Me.ProgressBarStatusLabel.BackColor = System.Drawing.Color.Transparent
        Me.ProgressBarStatusLabel.Name = "ProgressBarStatusLabel"
        Me.ProgressBarStatusLabel.Size = New System.Drawing.Size(131, 17)
        Me.ProgressBarStatusLabel.Text = "Progress Bar Info Status"
        Me.ProgressBarStatusLabel.Visible = False
        '
        'SummaryToolStripStatusLabel
        '
        Me.SummaryToolStripStatusLabel.BackColor = System.Drawing.Color.Transparent
        Me.SummaryToolStripStatusLabel.Name = "SummaryToolStripStatusLabel"
        Me.SummaryToolStripStatusLabel.Size = New System.Drawing.Size(740, 17)
        Me.SummaryToolStripStatusLabel.Spring = True
        Me.SummaryToolStripStatusLabel.Text = "Files: 0    Chapters: 0"
        Me.SummaryToolStripStatusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PlayerPictureBox
        '
        Me.PlayerPictureBox.BackColor = System.Drawing.Color.Transparent
        Me.chmHelpProvider.SetHelpKeyword(Me.PlayerPictureBox, "147")
        Me.chmHelpProvider.SetHelpNavigator(Me.PlayerPictureBox, System.Windows.Forms.HelpNavigator.TopicId)
        Me.PlayerPictureBox.Image = CType(resources.GetObject("PlayerPictureBox.Image"), System.Drawing.Image)
        Me.PlayerPictureBox.Location = New System.Drawing.Point(-1, 49)
        Me.PlayerPictureBox.Name = "PlayerPictureBox"
        Me.chmHelpProvider.SetShowHelp(Me.PlayerPictureBox, True)
        Me.PlayerPictureBox.Size = New System.Drawing.Size(795, 58)
        Me.PlayerPictureBox.TabIndex = 48
        Me.PlayerPictureBox.TabStop = False
        '
        'ToggleButton
        '
        Me.ToggleButton.BackColor = System.Drawing.SystemColors.Control
        Me.chmHelpProvider.SetHelpKeyword(Me.ToggleButton, "151")
        Me.chmHelpProvider.SetHelpNavigator(Me.ToggleButton, System.Windows.Forms.HelpNavigator.TopicId)
        Me.ToggleButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToggleButton.ImageIndex = 1
        Me.ToggleButton.ImageList = Me.ToggleImageList
        Me.ToggleButton.Location = New System.Drawing.Point(56, 600)
        Me.ToggleButton.Name = "ToggleButton"
        Me.chmHelpProvider.SetShowHelp(Me.ToggleButton, True)
        Me.ToggleButton.Size = New System.Drawing.Size(152, 32)
        Me.ToggleButton.TabIndex = 41
        Me.ToggleButton.Text = "   AutoBuild On"
        Me.ToolTip1.SetToolTip(Me.ToggleButton, "Toggles The Automatic Build Of The Virtual Audiobook On/Off")
        Me.ToggleButton.UseVisualStyleBackColor = True
        '
        'ToggleImageList
        '
        Me.ToggleImageList.ImageStream = CType(resources.GetObject("ToggleImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ToggleImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.ToggleImageList.Images.SetKeyName(0, "sync disabled.png")
        Me.ToggleImageList.Images.SetKeyName(1, "sync.png")
        '
        'MoveChapterToNowButton
        '
        Me.MoveChapterToNowButton.BackColor = System.Drawing.SystemColors.Control
        Me.chmHelpProvider.SetHelpKeyword(Me.MoveChapterToNowButton, "216")
        Me.chmHelpProvider.SetHelpNavigator(Me.MoveChapterToNowButton, System.Windows.Forms.HelpNavigator.TopicId)
        Me.MoveChapterToNowButton.Image = CType(resources.GetObject("MoveChapterToNowButton.Image"), System.Drawing.Image)
        Me.MoveChapterToNowButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.MoveChapterToNowButton.Location = New System.Drawing.Point(408, 600)
        Me.MoveChapterToNowButton.Name = "MoveChapterToNowButton"
        Me.chmHelpProvider.SetShowHelp(Me.MoveChapterToNowButton, True)
        Me.MoveChapterToNowButton.Size = New System.Drawing.Size(152, 32)
        Me.MoveChapterToNowButton.TabIndex = 43
        Me.MoveChapterToNowButton.Text = "        Move Chapter To Now"
        Me.ToolTip1.SetToolTip(Me.MoveChapterToNowButton, "Move The Closest Chapter To The Current Player Position")
        Me.MoveChapterToNowButton.UseVisualStyleBackColor = True
        '
        'AddNowButton
        '
        Me.AddNowButton.BackColor = System.Drawing.SystemColors.Control
        Me.chmHelpProvider.SetHelpKeyword(Me.AddNowButton, "103")
        Me.chmHelpProvider.SetHelpNavigator(Me.AddNowButton, System.Windows.Forms.HelpNavigator.TopicId)
        Me.AddNowButton.Image = CType(resources.GetObject("AddNowButton.Image"), System.Drawing.Image)
        Me.AddNowButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.AddNowButton.Location = New System.Drawing.Point(232, 600)
        Me.AddNowButton.Name = "AddNowButton"
        Me.chmHelpProvider.SetShowHelp(Me.AddNowButton, True)
        Me.AddNowButton.Size = New System.Drawing.Size(152, 32)
        Me.AddNowButton.TabIndex = 42
        Me.AddNowButton.Text = "   Add Chapter Now"
        Me.ToolTip1.SetToolTip(Me.AddNowButton, "Add A Chapter Based On The Current  Location of The Player")
        Me.AddNowButton.UseVisualStyleBackColor = True
        '
        'SaveAudiobookButton
        '
        Me.SaveAudiobookButton.BackColor = System.Drawing.SystemColors.Control
        Me.chmHelpProvider.SetHelpKeyword(Me.SaveAudiobookButton, "139")
        Me.chmHelpProvider.SetHelpNavigator(Me.SaveAudiobookButton, System.Windows.Forms.HelpNavigator.TopicId)
        Me.SaveAudiobookButton.Image = CType(resources.GetObject("SaveAudiobookButton.Image"), System.Drawing.Image)
        Me.SaveAudiobookButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SaveAudiobookButton.Location = New System.Drawing.Point(584, 600)
        Me.SaveAudiobookButton.Name = "SaveAudiobookButton"
        Me.chmHelpProvider.SetShowHelp(Me.SaveAudiobookButton, True)
        Me.SaveAudiobookButton.Size = New System.Drawing.Size(152, 32)
        Me.SaveAudiobookButton.TabIndex = 44
        Me.SaveAudiobookButton.Text = "     Build Audiobook"
        Me.ToolTip1.SetToolTip(Me.SaveAudiobookButton, "Build The Audiobook With Specified Chapters")
        Me.SaveAudiobookButton.UseVisualStyleBackColor = True
        '
        'PlayerTrackBar
        '
        Me.PlayerTrackBar.BackColor = System.Drawing.Color.Transparent
        Me.PlayerTrackBar.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.PlayerTrackBar.BorderColor = System.Drawing.SystemColors.ActiveBorder
        Me.PlayerTrackBar.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PlayerTrackBar.ForeColor = System.Drawing.Color.FromArgb(CType(CType(123, Byte), Integer), CType(CType(125, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.chmHelpProvider.SetHelpKeyword(Me.PlayerTrackBar, "147")
        Me.chmHelpProvider.SetHelpNavigator(Me.PlayerTrackBar, System.Windows.Forms.HelpNavigator.TopicId)
        Me.PlayerTrackBar.IndentHeight = 3
        Me.PlayerTrackBar.IndentWidth = 1
        Me.PlayerTrackBar.Location = New System.Drawing.Point(205, 75)
        Me.PlayerTrackBar.Margin = New System.Windows.Forms.Padding(0)
        Me.PlayerTrackBar.Maximum = 1000
        Me.PlayerTrackBar.Minimum = 0
        Me.PlayerTrackBar.Name = "PlayerTrackBar"
        Me.PlayerTrackBar.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.PlayerTrackBar.ShowFocus = False
        Me.chmHelpProvider.SetShowHelp(Me.PlayerTrackBar, True)
        Me.PlayerTrackBar.Size = New System.Drawing.Size(380, 14)
        Me.PlayerTrackBar.TabIndex = 47
        Me.PlayerTrackBar.TabStop = False
        Me.PlayerTrackBar.TextTickStyle = System.Windows.Forms.TickStyle.None
        Me.PlayerTrackBar.TickColor = System.Drawing.Color.FromArgb(CType(CType(148, Byte), Integer), CType(CType(146, Byte), Integer), CType(CType(148, Byte), Integer))
        Me.PlayerTrackBar.TickHeight = 4
        Me.PlayerTrackBar.TickStyle = System.Windows.Forms.TickStyle.None
        Me.PlayerTrackBar.TrackerColor = System.Drawing.Color.White
        Me.PlayerTrackBar.TrackerSize = New System.Drawing.Size(8, 8)
        Me.PlayerTrackBar.TrackLineColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(112, Byte), Integer))
        Me.PlayerTrackBar.TrackLineHeight = 6
        Me.PlayerTrackBar.TrackLineValueColor = System.Drawing.Color.FromArgb(CType(CType(86, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(73, Byte), Integer))
        Me.PlayerTrackBar.Value = 0
        '
        'RevPlayerControlsButton
        '
        Me.RevPlayerControlsButton.BackColor = System.Drawing.Color.Transparent
        Me.RevPlayerControlsButton.FlatAppearance.BorderSize = 0
        Me.RevPlayerControlsButton.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.RevPlayerControlsButton.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.RevPlayerControlsButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chmHelpProvider.SetHelpKeyword(Me.RevPlayerControlsButton, "147")
        Me.chmHelpProvider.SetHelpNavigator(Me.RevPlayerControlsButton, System.Windows.Forms.HelpNavigator.TopicId)
        Me.RevPlayerControlsButton.ImageIndex = 0
        Me.RevPlayerControlsButton.ImageList = Me.RevImageList
        Me.RevPlayerControlsButton.Location = New System.Drawing.Point(44, 62)
        Me.RevPlayerControlsButton.Margin = New System.Windows.Forms.Padding(0)
        Me.RevPlayerControlsButton.Name = "RevPlayerControlsButton"
        Me.RevPlayerControlsButton.ShortText = Nothing
        Me.chmHelpProvider.SetShowHelp(Me.RevPlayerControlsButton, True)
        Me.RevPlayerControlsButton.Size = New System.Drawing.Size(33, 34)
        Me.RevPlayerControlsButton.TabIndex = 51
        Me.RevPlayerControlsButton.TabStop = False
        Me.RevPlayerControlsButton.UseVisualStyleBackColor = False
        '
        'RevImageList
        '
        Me.RevImageList.ImageStream = CType(resources.GetObject("RevImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.RevImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.RevImageList.Images.SetKeyName(0, "rewind.png")
        Me.RevImageList.Images.SetKeyName(1, "rewind_press.png")
        '
        'PlayerChapterListButton
        '
        Me.PlayerChapterListButton.AutoEllipsis = True
        Me.PlayerChapterListButton.BackColor = System.Drawing.Color.Transparent
        Me.PlayerChapterListButton.FlatAppearance.BorderSize = 0
        Me.PlayerChapterListButton.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.PlayerChapterListButton.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.PlayerChapterListButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.PlayerChapterListButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chmHelpProvider.SetHelpKeyword(Me.PlayerChapterListButton, "147")
        Me.chmHelpProvider.SetHelpNavigator(Me.PlayerChapterListButton, System.Windows.Forms.HelpNavigator.TopicId)
        Me.PlayerChapterListButton.ImageIndex = 0
        Me.PlayerChapterListButton.ImageList = Me.PlayerChapterCBImageList
        Me.PlayerChapterListButton.Location = New System.Drawing.Point(610, 69)
        Me.PlayerChapterListButton.Name = "PlayerChapterListButton"
        Me.PlayerChapterListButton.Padding = New System.Windows.Forms.Padding(0, 0, 1, 1)
        Me.PlayerChapterListButton.ShortText = "Chapter 1"
        Me.chmHelpProvider.SetShowHelp(Me.PlayerChapterListButton, True)
        Me.PlayerChapterListButton.Size = New System.Drawing.Size(172, 20)
        Me.PlayerChapterListButton.TabIndex = 53
        Me.PlayerChapterListButton.TabStop = False
        Me.PlayerChapterListButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.PlayerChapterListButton.UseVisualStyleBackColor = False
        '
        'PlayerChapterCBImageList
        '
        Me.PlayerChapterCBImageList.ImageStream = CType(resources.GetObject("PlayerChapterCBImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.PlayerChapterCBImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.PlayerChapterCBImageList.Images.SetKeyName(0, "combo_box.png")
        Me.PlayerChapterCBImageList.Images.SetKeyName(1, "combobox_press.png")
        '
        'FFPlayerControlsButton
        '
        Me.FFPlayerControlsButton.BackColor = System.Drawing.Color.Transparent
        Me.FFPlayerControlsButton.FlatAppearance.BorderSize = 0
        Me.FFPlayerControlsButton.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.FFPlayerControlsButton.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.FFPlayerControlsButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chmHelpProvider.SetHelpKeyword(Me.FFPlayerControlsButton, "147")
        Me.chmHelpProvider.SetHelpNavigator(Me.FFPlayerControlsButton, System.Windows.Forms.HelpNavigator.TopicId)
        Me.FFPlayerControlsButton.ImageIndex = 0
        Me.FFPlayerControlsButton.ImageList = Me.FFImageList
        Me.FFPlayerControlsButton.Location = New System.Drawing.Point(116, 62)
        Me.FFPlayerControlsButton.Margin = New System.Windows.Forms.Padding(0)
        Me.FFPlayerControlsButton.Name = "FFPlayerControlsButton"
        Me.FFPlayerControlsButton.ShortText = Nothing
        Me.chmHelpProvider.SetShowHelp(Me.FFPlayerControlsButton, True)
        Me.FFPlayerControlsButton.Size = New System.Drawing.Size(33, 34)
        Me.FFPlayerControlsButton.TabIndex = 52
        Me.FFPlayerControlsButton.TabStop = False
        Me.FFPlayerControlsButton.UseVisualStyleBackColor = False
        '
        'FFImageList
        '
        Me.FFImageList.ImageStream = CType(resources.GetObject("FFImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.FFImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.FFImageList.Images.SetKeyName(0, "fastforward.png")
        Me.FFImageList.Images.SetKeyName(1, "fastforward_press.png")
        '
        'NextChapButton
        '
        Me.NextChapButton.BackColor = System.Drawing.Color.Transparent
        Me.NextChapButton.FlatAppearance.BorderSize = 0
        Me.NextChapButton.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.NextChapButton.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.NextChapButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chmHelpProvider.SetHelpKeyword(Me.NextChapButton, "147")
        Me.chmHelpProvider.SetHelpNavigator(Me.NextChapButton, System.Windows.Forms.HelpNavigator.TopicId)
        Me.chmHelpProvider.SetHelpString(Me.NextChapButton, "")
        Me.NextChapButton.ImageIndex = 0
        Me.NextChapButton.ImageList = Me.NextChapImageList
        Me.NextChapButton.Location = New System.Drawing.Point(149, 62)
        Me.NextChapButton.Margin = New System.Windows.Forms.Padding(0)
        Me.NextChapButton.Name = "NextChapButton"
        Me.NextChapButton.ShortText = Nothing
        Me.chmHelpProvider.SetShowHelp(Me.NextChapButton, True)
        Me.NextChapButton.Size = New System.Drawing.Size(33, 34)
        Me.NextChapButton.TabIndex = 38
        Me.NextChapButton.TabStop = False
        Me.NextChapButton.UseVisualStyleBackColor = False
        '
        'NextChapImageList
        '
        Me.NextChapImageList.ImageStream = CType(resources.GetObject("NextChapImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.NextChapImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.NextChapImageList.Images.SetKeyName(0, "nextchap.png")
        Me.NextChapImageList.Images.SetKeyName(1, "nextchap_press.png")
        '
        'PlayerPlayPauseControlsButton
        '
        Me.PlayerPlayPauseControlsButton.BackColor = System.Drawing.Color.Transparent
        Me.PlayerPlayPauseControlsButton.FlatAppearance.BorderSize = 0
        Me.PlayerPlayPauseControlsButton.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.PlayerPlayPauseControlsButton.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.PlayerPlayPauseControlsButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chmHelpProvider.SetHelpKeyword(Me.PlayerPlayPauseControlsButton, "147")
        Me.chmHelpProvider.SetHelpNavigator(Me.PlayerPlayPauseControlsButton, System.Windows.Forms.HelpNavigator.TopicId)
        Me.PlayerPlayPauseControlsButton.ImageIndex = 0
        Me.PlayerPlayPauseControlsButton.ImageList = Me.PlayImageList
        Me.PlayerPlayPauseControlsButton.Location = New System.Drawing.Point(77, 59)
        Me.PlayerPlayPauseControlsButton.Margin = New System.Windows.Forms.Padding(0)
        Me.PlayerPlayPauseControlsButton.Name = "PlayerPlayPauseControlsButton"
        Me.PlayerPlayPauseControlsButton.ShortText = Nothing
        Me.chmHelpProvider.SetShowHelp(Me.PlayerPlayPauseControlsButton, True)
        Me.PlayerPlayPauseControlsButton.Size = New System.Drawing.Size(39, 40)
        Me.PlayerPlayPauseControlsButton.TabIndex = 50
        Me.PlayerPlayPauseControlsButton.TabStop = False
        Me.PlayerPlayPauseControlsButton.UseVisualStyleBackColor = False
        '
        'PlayImageList
        '
        Me.PlayImageList.ImageStream = CType(resources.GetObject("PlayImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.PlayImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.PlayImageList.Images.SetKeyName(0, "play.png")
        Me.PlayImageList.Images.SetKeyName(1, "play_press.png")
        '
        'PrevChapButton
        '
        Me.PrevChapButton.BackColor = System.Drawing.Color.Transparent
        Me.PrevChapButton.FlatAppearance.BorderSize = 0
        Me.PrevChapButton.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.PrevChapButton.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.PrevChapButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chmHelpProvider.SetHelpKeyword(Me.PrevChapButton, "147")
        Me.chmHelpProvider.SetHelpNavigator(Me.PrevChapButton, System.Windows.Forms.HelpNavigator.TopicId)
        Me.chmHelpProvider.SetHelpString(Me.PrevChapButton, "")
        Me.PrevChapButton.ImageIndex = 0
        Me.PrevChapButton.ImageList = Me.PrevChapImageList
        Me.PrevChapButton.Location = New System.Drawing.Point(11, 62)
        Me.PrevChapButton.Margin = New System.Windows.Forms.Padding(0)
        Me.PrevChapButton.Name = "PrevChapButton"
        Me.PrevChapButton.ShortText = Nothing
        Me.chmHelpProvider.SetShowHelp(Me.PrevChapButton, True)
        Me.PrevChapButton.Size = New System.Drawing.Size(33, 34)
        Me.PrevChapButton.TabIndex = 37
        Me.PrevChapButton.TabStop = False
        Me.PrevChapButton.UseVisualStyleBackColor = False
        '
        'PrevChapImageList
        '
        Me.PrevChapImageList.ImageStream = CType(resources.GetObject("PrevChapImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.PrevChapImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.PrevChapImageList.Images.SetKeyName(0, "prevchap.png")
        Me.PrevChapImageList.Images.SetKeyName(1, "prevchap_press.png")
        '
        'AxQTControl1
        '
        Me.AxQTControl1.Enabled = True
        Me.AxQTControl1.Location = New System.Drawing.Point(44, 68)
        Me.AxQTControl1.Name = "AxQTControl1"
        Me.AxQTControl1.OcxState = CType(resources.GetObject("AxQTControl1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxQTControl1.Size = New System.Drawing.Size(647, 18)
        Me.AxQTControl1.TabIndex = 18
        Me.AxQTControl1.TabStop = False
        Me.AxQTControl1.Visible = False
        '
        'InputFilesContextMenuStrip
        '
        Me.InputFilesContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GetFilePropToolStripMenuItem, Me.ImportMetadataFromFileToolStripMenuItem})
        Me.InputFilesContextMenuStrip.Name = "ContextMenuStrip1"
        Me.InputFilesContextMenuStrip.Size = New System.Drawing.Size(177, 48)
        '
        'GetFilePropToolStripMenuItem
        '
        Me.GetFilePropToolStripMenuItem.Name = "GetFilePropToolStripMenuItem"
        Me.GetFilePropToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.GetFilePropToolStripMenuItem.Text = "View File Properties"
        '
        'ImportMetadataFromFileToolStripMenuItem
        '
        Me.ImportMetadataFromFileToolStripMenuItem.Name = "ImportMetadataFromFileToolStripMenuItem"
        Me.ImportMetadataFromFileToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.ImportMetadataFromFileToolStripMenuItem.Text = "Import Metadata"
        '
        'ZeroTimeLabel
        '
        Me.ZeroTimeLabel.AutoSize = True
        Me.ZeroTimeLabel.BackColor = System.Drawing.Color.Transparent
        Me.ZeroTimeLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ZeroTimeLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(78, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(69, Byte), Integer))
        Me.ZeroTimeLabel.Location = New System.Drawing.Point(204, 86)
        Me.ZeroTimeLabel.Name = "ZeroTimeLabel"
        Me.ZeroTimeLabel.Size = New System.Drawing.Size(41, 12)
        Me.ZeroTimeLabel.TabIndex = 49
        Me.ZeroTimeLabel.Text = "00:00:00"
        '
        'TotalTimeLabel
        '
        Me.TotalTimeLabel.AutoSize = True
        Me.TotalTimeLabel.BackColor = System.Drawing.Color.Transparent
        Me.TotalTimeLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TotalTimeLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(78, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(69, Byte), Integer))
        Me.TotalTimeLabel.Location = New System.Drawing.Point(545, 86)
        Me.TotalTimeLabel.Name = "TotalTimeLabel"
        Me.TotalTimeLabel.Size = New System.Drawing.Size(41, 12)
        Me.TotalTimeLabel.TabIndex = 49
        Me.TotalTimeLabel.Text = "00:00:00"
        Me.TotalTimeLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TimeLabel
        '
        Me.TimeLabel.AutoSize = True
        Me.TimeLabel.BackColor = System.Drawing.Color.Transparent
        Me.TimeLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TimeLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(78, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(69, Byte), Integer))
        Me.TimeLabel.Location = New System.Drawing.Point(376, 86)
        Me.TimeLabel.Name = "TimeLabel"
        Me.TimeLabel.Size = New System.Drawing.Size(41, 12)
        Me.TimeLabel.TabIndex = 49
        Me.TimeLabel.Text = "00:00:00"
        Me.TimeLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'PlayerTitleLabel
        '
        Me.PlayerTitleLabel.BackColor = System.Drawing.Color.Transparent
        Me.PlayerTitleLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PlayerTitleLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(78, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(69, Byte), Integer))
        Me.PlayerTitleLabel.Location = New System.Drawing.Point(205, 62)
        Me.PlayerTitleLabel.Name = "PlayerTitleLabel"
        Me.PlayerTitleLabel.Size = New System.Drawing.Size(380, 13)
        Me.PlayerTitleLabel.TabIndex = 49
        Me.PlayerTitleLabel.Text = "Audiobook Title"
        Me.PlayerTitleLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'PauseImageList
        '
        Me.PauseImageList.ImageStream = CType(resources.GetObject("PauseImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.PauseImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.PauseImageList.Images.SetKeyName(0, "pause.png")
        Me.PauseImageList.Images.SetKeyName(1, "pause_press.png")
        '
        'AxWindowsMediaPlayer1
        '
        Me.AxWindowsMediaPlayer1.Enabled = True
        Me.AxWindowsMediaPlayer1.Location = New System.Drawing.Point(15, 685)
        Me.AxWindowsMediaPlayer1.Name = "AxWindowsMediaPlayer1"
        Me.AxWindowsMediaPlayer1.OcxState = CType(resources.GetObject("AxWindowsMediaPlayer1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxWindowsMediaPlayer1.Size = New System.Drawing.Size(571, 43)
        Me.AxWindowsMediaPlayer1.TabIndex = 54
        Me.AxWindowsMediaPlayer1.Visible = False
        '
        'ChaptersContextMenuStrip
        '
        Me.ChaptersContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SetChapterPropertiesToolStripMenuItem})
        Me.ChaptersContextMenuStrip.Name = "ChaptersContextMenuStrip"
        Me.ChaptersContextMenuStrip.Size = New System.Drawing.Size(201, 26)
        '
        'SetChapterPropertiesToolStripMenuItem
        '
        Me.SetChapterPropertiesToolStripMenuItem.Name = "SetChapterPropertiesToolStripMenuItem"
        Me.SetChapterPropertiesToolStripMenuItem.Size = New System.Drawing.Size(200, 22)
        Me.SetChapterPropertiesToolStripMenuItem.Text = "Set Chapter Properties..."
        '
        'TestEncoderSettingsButton
        '
        Me.TestEncoderSettingsButton.Location = New System.Drawing.Point(742, 600)
        Me.TestEncoderSettingsButton.Name = "TestEncoderSettingsButton"
        Me.TestEncoderSettingsButton.Size = New System.Drawing.Size(41, 32)
        Me.TestEncoderSettingsButton.TabIndex = 55
        Me.TestEncoderSettingsButton.Text = "Test"
        Me.TestEncoderSettingsButton.UseVisualStyleBackColor = True
        Me.TestEncoderSettingsButton.Visible = False
        '
        'ToolStrip1
        '
        Me.ToolStrip1.AutoSize = False
        Me.ToolStrip1.BackgroundImage = CType(resources.GetObject("ToolStrip1.BackgroundImage"), System.Drawing.Image)
        Me.ToolStrip1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewProjectToolStripButton, Me.OpenProjectToolStripButton, Me.SaveProjectToolStripButton, Me.SaveProjectAsToolStripButton, Me.ViewProjectInfoToolStripButton, Me.ToolStripSeparator12, Me.ImportChaptersToolStripButton, Me.ExportChaptersToolStripButton, Me.ToolStripSeparator15, Me.ImportMetadataFromXMLToolStripButton, Me.DownloadMetadataToolStripButton, Me.ExportMetadataToXMLToolStripButton, Me.ToolStripSeparator16, Me.ExportArtworkToolStripButton, Me.ToolStripSeparator14, Me.ViewLogToolStripButton, Me.OptionsToolStripButton, Me.ToolStripSeparator13, Me.ContentsToolStripButton})
        Me.ToolStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ToolStrip1.Location = New System.Drawing.Point(-2, 24)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Padding = New System.Windows.Forms.Padding(12, 0, 0, 0)
        Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ToolStrip1.Size = New System.Drawing.Size(800, 27)
        Me.ToolStrip1.TabIndex = 2
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'NewProjectToolStripButton
        '
        Me.NewProjectToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.NewProjectToolStripButton.Image = CType(resources.GetObject("NewProjectToolStripButton.Image"), System.Drawing.Image)
        Me.NewProjectToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NewProjectToolStripButton.Name = "NewProjectToolStripButton"
        Me.NewProjectToolStripButton.Padding = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.NewProjectToolStripButton.Size = New System.Drawing.Size(24, 24)
        Me.NewProjectToolStripButton.Text = "New Project"
        Me.NewProjectToolStripButton.ToolTipText = "Start A New Project"
        '
        'OpenProjectToolStripButton
        '
        Me.OpenProjectToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OpenProjectToolStripButton.Image = CType(resources.GetObject("OpenProjectToolStripButton.Image"), System.Drawing.Image)
        Me.OpenProjectToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.OpenProjectToolStripButton.Name = "OpenProjectToolStripButton"
        Me.OpenProjectToolStripButton.Padding = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.OpenProjectToolStripButton.Size = New System.Drawing.Size(24, 24)
        Me.OpenProjectToolStripButton.Text = "Open Project"
        Me.OpenProjectToolStripButton.ToolTipText = "Open An Existing Project"
        '
        'SaveProjectToolStripButton
        '
        Me.SaveProjectToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SaveProjectToolStripButton.Image = CType(resources.GetObject("SaveProjectToolStripButton.Image"), System.Drawing.Image)
        Me.SaveProjectToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SaveProjectToolStripButton.Name = "SaveProjectToolStripButton"
        Me.SaveProjectToolStripButton.Padding = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.SaveProjectToolStripButton.Size = New System.Drawing.Size(24, 24)
        Me.SaveProjectToolStripButton.Text = "Save Project"
        Me.SaveProjectToolStripButton.ToolTipText = "Save The Current Project"
        '
        'SaveProjectAsToolStripButton
        '
        Me.SaveProjectAsToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SaveProjectAsToolStripButton.Image = CType(resources.GetObject("SaveProjectAsToolStripButton.Image"), System.Drawing.Image)
        Me.SaveProjectAsToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SaveProjectAsToolStripButton.Name = "SaveProjectAsToolStripButton"
        Me.SaveProjectAsToolStripButton.Padding = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.SaveProjectAsToolStripButton.Size = New System.Drawing.Size(24, 24)
        Me.SaveProjectAsToolStripButton.Text = "Save Project As"
        Me.SaveProjectAsToolStripButton.ToolTipText = "Save The Current Project With A New Name "
        '
        'ViewProjectInfoToolStripButton
        '
        Me.ViewProjectInfoToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ViewProjectInfoToolStripButton.Image = CType(resources.GetObject("ViewProjectInfoToolStripButton.Image"), System.Drawing.Image)
        Me.ViewProjectInfoToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ViewProjectInfoToolStripButton.Name = "ViewProjectInfoToolStripButton"
        Me.ViewProjectInfoToolStripButton.Padding = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.ViewProjectInfoToolStripButton.Size = New System.Drawing.Size(24, 24)
        Me.ViewProjectInfoToolStripButton.Text = "View Project Information"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(6, 27)
        '
        'ImportChaptersToolStripButton
        '
        Me.ImportChaptersToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ImportChaptersToolStripButton.Image = CType(resources.GetObject("ImportChaptersToolStripButton.Image"), System.Drawing.Image)
        Me.ImportChaptersToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ImportChaptersToolStripButton.Name = "ImportChaptersToolStripButton"
        Me.ImportChaptersToolStripButton.Padding = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.ImportChaptersToolStripButton.Size = New System.Drawing.Size(24, 24)
        Me.ImportChaptersToolStripButton.Text = "Import Chapters"
        Me.ImportChaptersToolStripButton.ToolTipText = "Import Chapters From A File"
        '
        'ExportChaptersToolStripButton
        '
        Me.ExportChaptersToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ExportChaptersToolStripButton.Image = CType(resources.GetObject("ExportChaptersToolStripButton.Image"), System.Drawing.Image)
        Me.ExportChaptersToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ExportChaptersToolStripButton.Name = "ExportChaptersToolStripButton"
        Me.ExportChaptersToolStripButton.Padding = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.ExportChaptersToolStripButton.Size = New System.Drawing.Size(24, 24)
        Me.ExportChaptersToolStripButton.Text = "Export Chapters"
        Me.ExportChaptersToolStripButton.ToolTipText = "Export Chapters To A File"
        '
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        Me.ToolStripSeparator15.Size = New System.Drawing.Size(6, 27)
        '
        'ImportMetadataFromXMLToolStripButton
        '
        Me.ImportMetadataFromXMLToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ImportMetadataFromXMLToolStripButton.Image = CType(resources.GetObject("ImportMetadataFromXMLToolStripButton.Image"), System.Drawing.Image)
        Me.ImportMetadataFromXMLToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ImportMetadataFromXMLToolStripButton.Name = "ImportMetadataFromXMLToolStripButton"
        Me.ImportMetadataFromXMLToolStripButton.Padding = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.ImportMetadataFromXMLToolStripButton.Size = New System.Drawing.Size(24, 24)
        Me.ImportMetadataFromXMLToolStripButton.Text = "Import Metadata"
        Me.ImportMetadataFromXMLToolStripButton.ToolTipText = "Import Metadata From XML File"
        '
        'DownloadMetadataToolStripButton
        '
        Me.DownloadMetadataToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DownloadMetadataToolStripButton.Image = CType(resources.GetObject("DownloadMetadataToolStripButton.Image"), System.Drawing.Image)
        Me.DownloadMetadataToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.DownloadMetadataToolStripButton.Name = "DownloadMetadataToolStripButton"
        Me.DownloadMetadataToolStripButton.Size = New System.Drawing.Size(23, 24)
        Me.DownloadMetadataToolStripButton.Text = "Download Metadata"
        '
        'ExportMetadataToXMLToolStripButton
        '
        Me.ExportMetadataToXMLToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ExportMetadataToXMLToolStripButton.Image = CType(resources.GetObject("ExportMetadataToXMLToolStripButton.Image"), System.Drawing.Image)
        Me.ExportMetadataToXMLToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ExportMetadataToXMLToolStripButton.Name = "ExportMetadataToXMLToolStripButton"
        Me.ExportMetadataToXMLToolStripButton.Padding = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.ExportMetadataToXMLToolStripButton.Size = New System.Drawing.Size(24, 24)
        Me.ExportMetadataToXMLToolStripButton.Text = "Export Metadata"
        Me.ExportMetadataToXMLToolStripButton.ToolTipText = "Export Metadata To XML File"
        '
        'ToolStripSeparator16
        '
        Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
        Me.ToolStripSeparator16.Size = New System.Drawing.Size(6, 27)
        '
        'ExportArtworkToolStripButton
        '
        Me.ExportArtworkToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ExportArtworkToolStripButton.Image = CType(resources.GetObject("ExportArtworkToolStripButton.Image"), System.Drawing.Image)
        Me.ExportArtworkToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ExportArtworkToolStripButton.Name = "ExportArtworkToolStripButton"
        Me.ExportArtworkToolStripButton.Padding = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.ExportArtworkToolStripButton.Size = New System.Drawing.Size(24, 24)
        Me.ExportArtworkToolStripButton.Text = "Export Artwork"
        Me.ExportArtworkToolStripButton.ToolTipText = "Export Artwork To A File"
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        Me.ToolStripSeparator14.Size = New System.Drawing.Size(6, 27)
        '
        'ViewLogToolStripButton
        '
        Me.ViewLogToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ViewLogToolStripButton.Image = CType(resources.GetObject("ViewLogToolStripButton.Image"), System.Drawing.Image)
        Me.ViewLogToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ViewLogToolStripButton.Name = "ViewLogToolStripButton"
        Me.ViewLogToolStripButton.Padding = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.ViewLogToolStripButton.Size = New System.Drawing.Size(24, 24)
        Me.ViewLogToolStripButton.Text = "View Log"
        Me.ViewLogToolStripButton.ToolTipText = "View The Build Log"
        '
        'OptionsToolStripButton
        '
        Me.OptionsToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OptionsToolStripButton.Image = CType(resources.GetObject("OptionsToolStripButton.Image"), System.Drawing.Image)
        Me.OptionsToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.OptionsToolStripButton.Name = "OptionsToolStripButton"
        Me.OptionsToolStripButton.Padding = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.OptionsToolStripButton.Size = New System.Drawing.Size(24, 24)
        Me.OptionsToolStripButton.Text = "Options"
        Me.OptionsToolStripButton.ToolTipText = "Set Options"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(6, 27)
        '
        'ContentsToolStripButton
        '
        Me.ContentsToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ContentsToolStripButton.Image = CType(resources.GetObject("ContentsToolStripButton.Image"), System.Drawing.Image)
        Me.ContentsToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ContentsToolStripButton.Name = "ContentsToolStripButton"
        Me.ContentsToolStripButton.Padding = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.ContentsToolStripButton.Size = New System.Drawing.Size(24, 24)
        Me.ContentsToolStripButton.Text = "Help Contents"
        Me.ContentsToolStripButton.ToolTipText = "View Help File Contents"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.Color.FromArgb(CType(CType(215, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(216, Byte), Integer))
        Me.MenuStrip1.BackgroundImage = CType(resources.GetObject("MenuStrip1.BackgroundImage"), System.Drawing.Image)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.EditToolStripMenuItem, Me.OutputToolStripMenuItem, Me.ToolsToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.MenuStrip1.Size = New System.Drawing.Size(WM_THEMECHANGED, 24)
        Me.MenuStrip1.TabIndex = 12
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewProjectToolStripMenuItem, Me.OpenProjectFileToolStripMenuItem, Me.SaveProjectFileToolStripMenuItem, Me.SaveProjectAsToolStripMenuItem, Me.ViewProjectInfoToolStripMenuItem, Me.ToolStripSeparator9, Me.AddFilesToolStripMenuItem, Me.DeleteFileToolStripMenuItem, Me.ClearAllFilesToolStripMenuItem, Me.MoveFileUpToolStripMenuItem, Me.MoveFileDownToolStripMenuItem, Me.ToolStripSeparator11, Me.GetFileInfoToolStripMenuItem, Me.MetaDataToolStripMenuItem, Me.toolStripSeparator, Me.SaveToolStripMenuItem, Me.BeforeMRUToolStripSeparator, Me.MRUToolStripMenuItem, Me.ToolStripSeparator1, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'NewProjectToolStripMenuItem
        '
        Me.NewProjectToolStripMenuItem.Image = CType(resources.GetObject("NewProjectToolStripMenuItem.Image"), System.Drawing.Image)
        Me.NewProjectToolStripMenuItem.Name = "NewProjectToolStripMenuItem"
        Me.NewProjectToolStripMenuItem.Size = New System.Drawing.Size(228, 22)
        Me.NewProjectToolStripMenuItem.Text = "&New Project"
        '
        'OpenProjectFileToolStripMenuItem
        '
        Me.OpenProjectFileToolStripMenuItem.Image = CType(resources.GetObject("OpenProjectFileToolStripMenuItem.Image"), System.Drawing.Image)
        Me.OpenProjectFileToolStripMenuItem.Name = "OpenProjectFileToolStripMenuItem"
        Me.OpenProjectFileToolStripMenuItem.Size = New System.Drawing.Size(228, 22)
        Me.OpenProjectFileToolStripMenuItem.Text = "&Open Project"
        '
        'SaveProjectFileToolStripMenuItem
        '
        Me.SaveProjectFileToolStripMenuItem.Image = CType(resources.GetObject("SaveProjectFileToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SaveProjectFileToolStripMenuItem.Name = "SaveProjectFileToolStripMenuItem"
        Me.SaveProjectFileToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.SaveProjectFileToolStripMenuItem.Size = New System.Drawing.Size(228, 22)
        Me.SaveProjectFileToolStripMenuItem.Text = "&Save Project"
        '
        'SaveProjectAsToolStripMenuItem
        '
        Me.SaveProjectAsToolStripMenuItem.Image = CType(resources.GetObject("SaveProjectAsToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SaveProjectAsToolStripMenuItem.Name = "SaveProjectAsToolStripMenuItem"
        Me.SaveProjectAsToolStripMenuItem.Size = New System.Drawing.Size(228, 22)
        Me.SaveProjectAsToolStripMenuItem.Text = "Save &Project As"
        '
        'ViewProjectInfoToolStripMenuItem
        '
        Me.ViewProjectInfoToolStripMenuItem.Image = CType(resources.GetObject("ViewProjectInfoToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ViewProjectInfoToolStripMenuItem.Name = "ViewProjectInfoToolStripMenuItem"
        Me.ViewProjectInfoToolStripMenuItem.Size = New System.Drawing.Size(228, 22)
        Me.ViewProjectInfoToolStripMenuItem.Text = "View Project Information"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(225, 6)
        '
        'AddFilesToolStripMenuItem
        '
        Me.AddFilesToolStripMenuItem.Image = CType(resources.GetObject("AddFilesToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AddFilesToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AddFilesToolStripMenuItem.Name = "AddFilesToolStripMenuItem"
        Me.AddFilesToolStripMenuItem.Size = New System.Drawing.Size(228, 22)
        Me.AddFilesToolStripMenuItem.Text = "&Add Files..."
        '
        'DeleteFileToolStripMenuItem
        '
        Me.DeleteFileToolStripMenuItem.Image = CType(resources.GetObject("DeleteFileToolStripMenuItem.Image"), System.Drawing.Image)
        Me.DeleteFileToolStripMenuItem.Name = "DeleteFileToolStripMenuItem"
        Me.DeleteFileToolStripMenuItem.Size = New System.Drawing.Size(228, 22)
        Me.DeleteFileToolStripMenuItem.Text = "&Remove File"
        '
        'ClearAllFilesToolStripMenuItem
        '
        Me.ClearAllFilesToolStripMenuItem.Image = CType(resources.GetObject("ClearAllFilesToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ClearAllFilesToolStripMenuItem.Name = "ClearAllFilesToolStripMenuItem"
        Me.ClearAllFilesToolStripMenuItem.Size = New System.Drawing.Size(228, 22)
        Me.ClearAllFilesToolStripMenuItem.Text = "&Clear All Files"
        '
        'MoveFileUpToolStripMenuItem
        '
        Me.MoveFileUpToolStripMenuItem.Image = CType(resources.GetObject("MoveFileUpToolStripMenuItem.Image"), System.Drawing.Image)
        Me.MoveFileUpToolStripMenuItem.Name = "MoveFileUpToolStripMenuItem"
        Me.MoveFileUpToolStripMenuItem.Size = New System.Drawing.Size(228, 22)
        Me.MoveFileUpToolStripMenuItem.Text = "Move File &Up"
        '
        'MoveFileDownToolStripMenuItem
        '
        Me.MoveFileDownToolStripMenuItem.Image = CType(resources.GetObject("MoveFileDownToolStripMenuItem.Image"), System.Drawing.Image)
        Me.MoveFileDownToolStripMenuItem.Name = "MoveFileDownToolStripMenuItem"
        Me.MoveFileDownToolStripMenuItem.Size = New System.Drawing.Size(228, 22)
        Me.MoveFileDownToolStripMenuItem.Text = "Move File &Down"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(225, 6)
        '
        'GetFileInfoToolStripMenuItem
        '
        Me.GetFileInfoToolStripMenuItem.Name = "GetFileInfoToolStripMenuItem"
        Me.GetFileInfoToolStripMenuItem.Size = New System.Drawing.Size(228, 22)
        Me.GetFileInfoToolStripMenuItem.Text = "&View File Properties From List"
        '
        'MetaDataToolStripMenuItem
        '
        Me.MetaDataToolStripMenuItem.Name = "MetaDataToolStripMenuItem"
        Me.MetaDataToolStripMenuItem.Size = New System.Drawing.Size(228, 22)
        Me.MetaDataToolStripMenuItem.Text = "&Import Metadata From List"
        '
        'toolStripSeparator
        '
        Me.toolStripSeparator.Name = "toolStripSeparator"
        Me.toolStripSeparator.Size = New System.Drawing.Size(225, 6)
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.Image = CType(resources.GetObject("SaveToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SaveToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        Me.SaveToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.B), System.Windows.Forms.Keys)
        Me.SaveToolStripMenuItem.Size = New System.Drawing.Size(228, 22)
        Me.SaveToolStripMenuItem.Text = "&Build Audiobook"
        '
        'BeforeMRUToolStripSeparator
        '
        Me.BeforeMRUToolStripSeparator.Name = "BeforeMRUToolStripSeparator"
        Me.BeforeMRUToolStripSeparator.Size = New System.Drawing.Size(225, 6)
        '
        'MRUToolStripMenuItem
        '
        Me.MRUToolStripMenuItem.Name = "MRUToolStripMenuItem"
        Me.MRUToolStripMenuItem.Size = New System.Drawing.Size(228, 22)
        Me.MRUToolStripMenuItem.Text = "Recent Projects"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(225, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(228, 22)
        Me.ExitToolStripMenuItem.Text = "E&xit"
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddChapterToolStripMenuItem, Me.DeleteChapterToolStripMenuItem, Me.ClearAllChaptersToolStripMenuItem, Me.AddAtIntervalsToolStripMenuItem, Me.ToolStripSeparator8, Me.AddChapterNowToolStripMenuItem, Me.MoveChapterToNowToolStripMenuItem, Me.ToolStripSeparator6, Me.ImportChaptersToolStripMenuItem, Me.ExportToolStripMenuItem, Me.ToolStripSeparator2, Me.AddImageToolStripMenuItem, Me.RemoveImageToolStripMenuItem, Me.ClearAllImagesToolStripMenuItem, Me.GotoNextChapterToolStripMenuItem, Me.GotoPreviousChapterToolStripMenuItem, Me.PlayPauseToolStripMenuItem, Me.GoFwdXSecToolStripMenuItem, Me.GoBackXSecToolStripMenuItem})
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(66, 20)
        Me.EditToolStripMenuItem.Text = "&Chapters"
        '
        'AddChapterToolStripMenuItem
        '
        Me.AddChapterToolStripMenuItem.Image = CType(resources.GetObject("AddChapterToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AddChapterToolStripMenuItem.Name = "AddChapterToolStripMenuItem"
        Me.AddChapterToolStripMenuItem.Size = New System.Drawing.Size(247, 22)
        Me.AddChapterToolStripMenuItem.Text = "&Add Chapter"
        '
        'DeleteChapterToolStripMenuItem
        '
        Me.DeleteChapterToolStripMenuItem.Image = CType(resources.GetObject("DeleteChapterToolStripMenuItem.Image"), System.Drawing.Image)
        Me.DeleteChapterToolStripMenuItem.Name = "DeleteChapterToolStripMenuItem"
        Me.DeleteChapterToolStripMenuItem.Size = New System.Drawing.Size(247, 22)
        Me.DeleteChapterToolStripMenuItem.Text = "&Remove Chapter"
        '
        'ClearAllChaptersToolStripMenuItem
        '
        Me.ClearAllChaptersToolStripMenuItem.Image = CType(resources.GetObject("ClearAllChaptersToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ClearAllChaptersToolStripMenuItem.Name = "ClearAllChaptersToolStripMenuItem"
        Me.ClearAllChaptersToolStripMenuItem.Size = New System.Drawing.Size(247, 22)
        Me.ClearAllChaptersToolStripMenuItem.Text = "&Clear All Chapters"
        '
        'AddAtIntervalsToolStripMenuItem
        '
        Me.AddAtIntervalsToolStripMenuItem.Image = CType(resources.GetObject("AddAtIntervalsToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AddAtIntervalsToolStripMenuItem.Name = "AddAtIntervalsToolStripMenuItem"
        Me.AddAtIntervalsToolStripMenuItem.Size = New System.Drawing.Size(247, 22)
        Me.AddAtIntervalsToolStripMenuItem.Text = "Add Chapters At &Intervals"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(244, 6)
        '
        'AddChapterNowToolStripMenuItem
        '
        Me.AddChapterNowToolStripMenuItem.Image = CType(resources.GetObject("AddChapterNowToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AddChapterNowToolStripMenuItem.Name = "AddChapterNowToolStripMenuItem"
        Me.AddChapterNowToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.AddChapterNowToolStripMenuItem.Size = New System.Drawing.Size(247, 22)
        Me.AddChapterNowToolStripMenuItem.Text = "Add Chapter &Now"
        '
        'MoveChapterToNowToolStripMenuItem
        '
        Me.MoveChapterToNowToolStripMenuItem.Image = CType(resources.GetObject("MoveChapterToNowToolStripMenuItem.Image"), System.Drawing.Image)
        Me.MoveChapterToNowToolStripMenuItem.Name = "MoveChapterToNowToolStripMenuItem"
        Me.MoveChapterToNowToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.M), System.Windows.Forms.Keys)
        Me.MoveChapterToNowToolStripMenuItem.Size = New System.Drawing.Size(247, 22)
        Me.MoveChapterToNowToolStripMenuItem.Text = "&Move Chapter To Now"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(244, 6)
        '
        'ImportChaptersToolStripMenuItem
        '
        Me.ImportChaptersToolStripMenuItem.Image = CType(resources.GetObject("ImportChaptersToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ImportChaptersToolStripMenuItem.Name = "ImportChaptersToolStripMenuItem"
        Me.ImportChaptersToolStripMenuItem.Size = New System.Drawing.Size(247, 22)
        Me.ImportChaptersToolStripMenuItem.Text = "Im&port Chapters ..."
        '
        'ExportToolStripMenuItem
        '
        Me.ExportToolStripMenuItem.Image = CType(resources.GetObject("ExportToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ExportToolStripMenuItem.Name = "ExportToolStripMenuItem"
        Me.ExportToolStripMenuItem.Size = New System.Drawing.Size(247, 22)
        Me.ExportToolStripMenuItem.Text = "E&xport Chapters ..."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(244, 6)
        '
        'AddImageToolStripMenuItem
        '
        Me.AddImageToolStripMenuItem.Image = CType(resources.GetObject("AddImageToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AddImageToolStripMenuItem.Name = "AddImageToolStripMenuItem"
        Me.AddImageToolStripMenuItem.Size = New System.Drawing.Size(247, 22)
        Me.AddImageToolStripMenuItem.Text = "A&dd Image"
        '
        'RemoveImageToolStripMenuItem
        '
        Me.RemoveImageToolStripMenuItem.Image = CType(resources.GetObject("RemoveImageToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RemoveImageToolStripMenuItem.Name = "RemoveImageToolStripMenuItem"
        Me.RemoveImageToolStripMenuItem.Size = New System.Drawing.Size(247, 22)
        Me.RemoveImageToolStripMenuItem.Text = "R&emove Image"
        '
        'ClearAllImagesToolStripMenuItem
        '
        Me.ClearAllImagesToolStripMenuItem.Image = CType(resources.GetObject("ClearAllImagesToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ClearAllImagesToolStripMenuItem.Name = "ClearAllImagesToolStripMenuItem"
        Me.ClearAllImagesToolStripMenuItem.Size = New System.Drawing.Size(247, 22)
        Me.ClearAllImagesToolStripMenuItem.Text = "C&lear All Images"
        '
        'GotoNextChapterToolStripMenuItem
        '
        Me.GotoNextChapterToolStripMenuItem.Name = "GotoNextChapterToolStripMenuItem"
        Me.GotoNextChapterToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Right), System.Windows.Forms.Keys)
        Me.GotoNextChapterToolStripMenuItem.Size = New System.Drawing.Size(247, 22)
        Me.GotoNextChapterToolStripMenuItem.Text = "Goto Next Chapter"
        Me.GotoNextChapterToolStripMenuItem.Visible = False
        '
        'GotoPreviousChapterToolStripMenuItem
        '
        Me.GotoPreviousChapterToolStripMenuItem.Name = "GotoPreviousChapterToolStripMenuItem"
        Me.GotoPreviousChapterToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Left), System.Windows.Forms.Keys)
        Me.GotoPreviousChapterToolStripMenuItem.Size = New System.Drawing.Size(247, 22)
        Me.GotoPreviousChapterToolStripMenuItem.Text = "Goto Previous Chapter"
        Me.GotoPreviousChapterToolStripMenuItem.Visible = False
        '
        'PlayPauseToolStripMenuItem
        '
        Me.PlayPauseToolStripMenuItem.Name = "PlayPauseToolStripMenuItem"
        Me.PlayPauseToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.PlayPauseToolStripMenuItem.Size = New System.Drawing.Size(247, 22)
        Me.PlayPauseToolStripMenuItem.Text = "Play-Pause"
        Me.PlayPauseToolStripMenuItem.Visible = False
        '
        'GoFwdXSecToolStripMenuItem
        '
        Me.GoFwdXSecToolStripMenuItem.Name = "GoFwdXSecToolStripMenuItem"
        Me.GoFwdXSecToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.Right), System.Windows.Forms.Keys)
        Me.GoFwdXSecToolStripMenuItem.Size = New System.Drawing.Size(247, 22)
        Me.GoFwdXSecToolStripMenuItem.Text = "Go Fwd X Sec"
        Me.GoFwdXSecToolStripMenuItem.Visible = False
        '
        'GoBackXSecToolStripMenuItem
        '
        Me.GoBackXSecToolStripMenuItem.Name = "GoBackXSecToolStripMenuItem"
        Me.GoBackXSecToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.Left), System.Windows.Forms.Keys)
        Me.GoBackXSecToolStripMenuItem.Size = New System.Drawing.Size(247, 22)
        Me.GoBackXSecToolStripMenuItem.Text = "Go Back X Sec"
        Me.GoBackXSecToolStripMenuItem.Visible = False
        '
        'OutputToolStripMenuItem
        '
        Me.OutputToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ImportMetadataFromXMLToolStripMenuItem, Me.ImportMetaDataToolStripMenuItem, Me.DownloadMetadataToolStripMenuItem, Me.ExportMetadataToXMLToolStripMenuItem, Me.ClearMetaToolStripMenuItem, Me.ToolStripSeparator7, Me.ArtworkToolStripMenuItem, Me.ImportArtworkToolStripMenuItem, Me.ExportArtworkToolStripMenuItem, Me.ClearArtworkToolStripMenuItem})
        Me.OutputToolStripMenuItem.Name = "OutputToolStripMenuItem"
        Me.OutputToolStripMenuItem.Size = New System.Drawing.Size(69, 20)
        Me.OutputToolStripMenuItem.Text = "&Metadata"
        '
        'ImportMetadataFromXMLToolStripMenuItem
        '
        Me.ImportMetadataFromXMLToolStripMenuItem.Image = CType(resources.GetObject("ImportMetadataFromXMLToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ImportMetadataFromXMLToolStripMenuItem.Name = "ImportMetadataFromXMLToolStripMenuItem"
        Me.ImportMetadataFromXMLToolStripMenuItem.Size = New System.Drawing.Size(263, 22)
        Me.ImportMetadataFromXMLToolStripMenuItem.Text = "Import Metadata From XML ..."
        '
        'ImportMetaDataToolStripMenuItem
        '
        Me.ImportMetaDataToolStripMenuItem.Name = "ImportMetaDataToolStripMenuItem"
        Me.ImportMetaDataToolStripMenuItem.Size = New System.Drawing.Size(263, 22)
        Me.ImportMetaDataToolStripMenuItem.Text = "Im&port Metadata From Media File ..."
        '
        'DownloadMetadataToolStripMenuItem
        '
        Me.DownloadMetadataToolStripMenuItem.Image = CType(resources.GetObject("DownloadMetadataToolStripMenuItem.Image"), System.Drawing.Image)
        Me.DownloadMetadataToolStripMenuItem.Name = "DownloadMetadataToolStripMenuItem"
        Me.DownloadMetadataToolStripMenuItem.Size = New System.Drawing.Size(263, 22)
        Me.DownloadMetadataToolStripMenuItem.Text = "Download Metadata..."
        '
        'ExportMetadataToXMLToolStripMenuItem
        '
        Me.ExportMetadataToXMLToolStripMenuItem.Image = CType(resources.GetObject("ExportMetadataToXMLToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ExportMetadataToXMLToolStripMenuItem.Name = "ExportMetadataToXMLToolStripMenuItem"
        Me.ExportMetadataToXMLToolStripMenuItem.Size = New System.Drawing.Size(263, 22)
        Me.ExportMetadataToXMLToolStripMenuItem.Text = "Export Metadata To XML ..."
        '
        'ClearMetaToolStripMenuItem
        '
        Me.ClearMetaToolStripMenuItem.Image = CType(resources.GetObject("ClearMetaToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ClearMetaToolStripMenuItem.Name = "ClearMetaToolStripMenuItem"
        Me.ClearMetaToolStripMenuItem.Size = New System.Drawing.Size(263, 22)
        Me.ClearMetaToolStripMenuItem.Text = "Clear All &Metadata"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(260, 6)
        '
        'ArtworkToolStripMenuItem
        '
        Me.ArtworkToolStripMenuItem.Image = CType(resources.GetObject("ArtworkToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ArtworkToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ArtworkToolStripMenuItem.Name = "ArtworkToolStripMenuItem"
        Me.ArtworkToolStripMenuItem.Size = New System.Drawing.Size(263, 22)
        Me.ArtworkToolStripMenuItem.Text = "&Select Artwork..."
        '
        'ImportArtworkToolStripMenuItem
        '
        Me.ImportArtworkToolStripMenuItem.Name = "ImportArtworkToolStripMenuItem"
        Me.ImportArtworkToolStripMenuItem.Size = New System.Drawing.Size(263, 22)
        Me.ImportArtworkToolStripMenuItem.Text = "Import &Artwork From Media File ..."
        '
        'ExportArtworkToolStripMenuItem
        '
        Me.ExportArtworkToolStripMenuItem.Image = CType(resources.GetObject("ExportArtworkToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ExportArtworkToolStripMenuItem.Name = "ExportArtworkToolStripMenuItem"
        Me.ExportArtworkToolStripMenuItem.Size = New System.Drawing.Size(263, 22)
        Me.ExportArtworkToolStripMenuItem.Text = "E&xport Artwork ..."
        '
        'ClearArtworkToolStripMenuItem
        '
        Me.ClearArtworkToolStripMenuItem.Image = CType(resources.GetObject("ClearArtworkToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ClearArtworkToolStripMenuItem.Name = "ClearArtworkToolStripMenuItem"
        Me.ClearArtworkToolStripMenuItem.Size = New System.Drawing.Size(263, 22)
        Me.ClearArtworkToolStripMenuItem.Text = "&Clear Artwork"
        '
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ViewLogToolStripMenuItem, Me.ToolStripSeparator3, Me.OptionsToolStripMenuItem})
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        Me.ToolsToolStripMenuItem.Size = New System.Drawing.Size(48, 20)
        Me.ToolsToolStripMenuItem.Text = "&Tools"
        '
        'ViewLogToolStripMenuItem
        '
        Me.ViewLogToolStripMenuItem.Image = CType(resources.GetObject("ViewLogToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ViewLogToolStripMenuItem.Name = "ViewLogToolStripMenuItem"
        Me.ViewLogToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.L), System.Windows.Forms.Keys)
        Me.ViewLogToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.ViewLogToolStripMenuItem.Text = "&View Log"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(159, 6)
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.Image = CType(resources.GetObject("OptionsToolStripMenuItem.Image"), System.Drawing.Image)
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.OptionsToolStripMenuItem.Text = "&Options"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContentsToolStripMenuItem, Me.IndexToolStripMenuItem, Me.SearchToolStripMenuItem, Me.WhatsThisToolStripMenuItem, Me.ToolStripSeparator10, Me.CheckForUpdatesToolStripMenuItem, Me.toolStripSeparator5, Me.AboutQuicktimeToolStripMenuItem, Me.AboutToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'ContentsToolStripMenuItem
        '
        Me.ContentsToolStripMenuItem.Image = CType(resources.GetObject("ContentsToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ContentsToolStripMenuItem.Name = "ContentsToolStripMenuItem"
        Me.ContentsToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.ContentsToolStripMenuItem.Text = "&Contents"
        '
        'IndexToolStripMenuItem
        '
        Me.IndexToolStripMenuItem.Name = "IndexToolStripMenuItem"
        Me.IndexToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.IndexToolStripMenuItem.Text = "&Index"
        '
        'SearchToolStripMenuItem
        '
        Me.SearchToolStripMenuItem.Name = "SearchToolStripMenuItem"
        Me.SearchToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.SearchToolStripMenuItem.Text = "&Search"
        '
        'WhatsThisToolStripMenuItem
        '
        Me.WhatsThisToolStripMenuItem.Name = "WhatsThisToolStripMenuItem"
        Me.WhatsThisToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.H), System.Windows.Forms.Keys)
        Me.WhatsThisToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.WhatsThisToolStripMenuItem.Text = "&What's this?"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(179, 6)
        '
        'CheckForUpdatesToolStripMenuItem
        '
        Me.CheckForUpdatesToolStripMenuItem.Name = "CheckForUpdatesToolStripMenuItem"
        Me.CheckForUpdatesToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.CheckForUpdatesToolStripMenuItem.Text = "Check For &Updates..."
        '
        'toolStripSeparator5
        '
        Me.toolStripSeparator5.Name = "toolStripSeparator5"
        Me.toolStripSeparator5.Size = New System.Drawing.Size(179, 6)
        '
        'AboutQuicktimeToolStripMenuItem
        '
        Me.AboutQuicktimeToolStripMenuItem.Name = "AboutQuicktimeToolStripMenuItem"
        Me.AboutQuicktimeToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.AboutQuicktimeToolStripMenuItem.Text = "About &Quicktime ..."
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.AboutToolStripMenuItem.Text = "&About..."
        '
        'PlayerLogoPictureBox
        '
        Me.PlayerLogoPictureBox.BackColor = System.Drawing.Color.Transparent
        Me.PlayerLogoPictureBox.Image = CType(resources.GetObject("PlayerLogoPictureBox.Image"), System.Drawing.Image)
        Me.PlayerLogoPictureBox.Location = New System.Drawing.Point(381, 63)
        Me.PlayerLogoPictureBox.Name = "PlayerLogoPictureBox"
        Me.PlayerLogoPictureBox.Size = New System.Drawing.Size(32, 32)
        Me.PlayerLogoPictureBox.TabIndex = 11
        Me.PlayerLogoPictureBox.TabStop = False
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(174, Byte), Integer), CType(CType(176, Byte), Integer), CType(CType(179, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(WM_THEMECHANGED, 668)
        Me.Controls.Add(Me.TestEncoderSettingsButton)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.AxWindowsMediaPlayer1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.PlayerLogoPictureBox)
        Me.Controls.Add(Me.PlayerTrackBar)
        Me.Controls.Add(Me.TimeLabel)
        Me.Controls.Add(Me.PlayerTitleLabel)
        Me.Controls.Add(Me.RevPlayerControlsButton)
        Me.Controls.Add(Me.PlayerChapterListButton)
        Me.Controls.Add(Me.FFPlayerControlsButton)
        Me.Controls.Add(Me.ZeroTimeLabel)
        Me.Controls.Add(Me.TotalTimeLabel)
        Me.Controls.Add(Me.NextChapButton)
        Me.Controls.Add(Me.PlayerPlayPauseControlsButton)
        Me.Controls.Add(Me.PlayerChapterListComboBox)
        Me.Controls.Add(Me.TabControlEX1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.PrevChapButton)
        Me.Controls.Add(Me.PlayerPictureBox)
        Me.Controls.Add(Me.AxQTControl1)
        Me.Controls.Add(Me.ToggleButton)
        Me.Controls.Add(Me.AxQTControl2)
        Me.Controls.Add(Me.MoveChapterToNowButton)
        Me.Controls.Add(Me.AddNowButton)
        Me.Controls.Add(Me.SaveAudiobookButton)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.chmHelpProvider.SetHelpKeyword(Me, "")
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "MainForm"
        Me.chmHelpProvider.SetShowHelp(Me, False)
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Chapter and Verse"
        CType(Me.InputFilesGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControlEX1.ResumeLayout(False)
        Me.InputFilesTabPageEX.ResumeLayout(False)
        Me.SortGroupBoxEX.ResumeLayout(False)
        Me.SortGroupBoxEX.PerformLayout()
        Me.ChaptersTabPageEX.ResumeLayout(False)
        Me.ExtractionGroupBoxEX.ResumeLayout(False)
        Me.ExtractionGroupBoxEX.PerformLayout()
        Me.NumberingGroupBoxEX.ResumeLayout(False)
        Me.NumberingGroupBoxEX.PerformLayout()
        Me.NamingGroupBoxEX.ResumeLayout(False)
        CType(Me.IntervalNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ChaptersGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MetadataTabPageEX.ResumeLayout(False)
        Me.MetadataTabPageEX.PerformLayout()
        CType(Me.ArtworkPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AxQTControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.PlayerPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AxQTControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.InputFilesContextMenuStrip.ResumeLayout(False)
        CType(Me.AxWindowsMediaPlayer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ChaptersContextMenuStrip.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.PlayerLogoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
