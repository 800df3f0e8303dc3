Partial Public Class MetadataHelper
    Inherits Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MetadataHelper))
        Me.SearchTitleTextBox = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SearchAuthorTextBox = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SearchButton = New System.Windows.Forms.Button()
        Me.DownloadCancelButton = New System.Windows.Forms.Button()
        Me.MetadataBackgroundWorker = New System.ComponentModel.BackgroundWorker()
        Me.GenreComboBox = New System.Windows.Forms.ComboBox()
        Me.CommentsLabel = New System.Windows.Forms.Label()
        Me.GenreLabel = New System.Windows.Forms.Label()
        Me.CopyrightLabel = New System.Windows.Forms.Label()
        Me.ComposerLabel = New System.Windows.Forms.Label()
        Me.GroupingLabel = New System.Windows.Forms.Label()
        Me.AlbumLabel = New System.Windows.Forms.Label()
        Me.AlbumArtistLabel = New System.Windows.Forms.Label()
        Me.YearLabel = New System.Windows.Forms.Label()
        Me.ArtistLabel = New System.Windows.Forms.Label()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.AlbumArtistTextBox = New System.Windows.Forms.TextBox()
        Me.YearTextBox = New System.Windows.Forms.TextBox()
        Me.ArtistTextBox = New System.Windows.Forms.TextBox()
        Me.NameTextBox = New System.Windows.Forms.TextBox()
        Me.CopyrightTextBox = New System.Windows.Forms.TextBox()
        Me.ComposerTextBox = New System.Windows.Forms.TextBox()
        Me.GroupingTextBox = New System.Windows.Forms.TextBox()
        Me.AlbumTextBox = New System.Windows.Forms.TextBox()
        Me.CommentsTextBox = New System.Windows.Forms.TextBox()
        Me.CurrentMetadataGroupBoxEX = New Dotnetrix.Controls.GroupBoxEX()
        Me.ShowFullTextButton = New System.Windows.Forms.Button()
        Me.GroupBoxEX2 = New Dotnetrix.Controls.GroupBoxEX()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.DiscNResultTextBox = New System.Windows.Forms.TextBox()
        Me.DiscMResultTextBox = New System.Windows.Forms.TextBox()
        Me.TrackNResultTextBox = New System.Windows.Forms.TextBox()
        Me.TrackMResultTextBox = New System.Windows.Forms.TextBox()
        Me.GroupBoxEX1 = New Dotnetrix.Controls.GroupBoxEX()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.DiscMTextBox = New System.Windows.Forms.TextBox()
        Me.DiscNTextBox = New System.Windows.Forms.TextBox()
        Me.TrackMTextBox = New System.Windows.Forms.TextBox()
        Me.TrackNTextBox = New System.Windows.Forms.TextBox()
        Me.SearchResultsLabel = New System.Windows.Forms.Label()
        Me.TrackDiscCheckBox = New System.Windows.Forms.CheckBox()
        Me.CommentsCheckBox = New System.Windows.Forms.CheckBox()
        Me.ArtworkCheckBox = New System.Windows.Forms.CheckBox()
        Me.GenreCheckBox = New System.Windows.Forms.CheckBox()
        Me.YearCheckBox = New System.Windows.Forms.CheckBox()
        Me.CopyrightCheckBox = New System.Windows.Forms.CheckBox()
        Me.GroupingCheckBox = New System.Windows.Forms.CheckBox()
        Me.ComposerCheckBox = New System.Windows.Forms.CheckBox()
        Me.AlbumArtistCheckBox = New System.Windows.Forms.CheckBox()
        Me.ArtistCheckBox = New System.Windows.Forms.CheckBox()
        Me.AlbumCheckBox = New System.Windows.Forms.CheckBox()
        Me.TitleCheckBox = New System.Windows.Forms.CheckBox()
        Me.AllCheckBox = New System.Windows.Forms.CheckBox()
        Me.PreviousButton = New System.Windows.Forms.Button()
        Me.ArtResultLabel = New System.Windows.Forms.Label()
        Me.ArtLabel = New System.Windows.Forms.Label()
        Me.NextButton = New System.Windows.Forms.Button()
        Me.MetadataSearchResultsLabel = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.CurrentAudiobookMetadataLabel = New System.Windows.Forms.Label()
        Me.TitleResultTextBox = New System.Windows.Forms.TextBox()
        Me.CommentsResultTextBox = New System.Windows.Forms.TextBox()
        Me.ArtworkResultPictureBox = New System.Windows.Forms.PictureBox()
        Me.AlbumResultTextBox = New System.Windows.Forms.TextBox()
        Me.YearResultTextBox = New System.Windows.Forms.TextBox()
        Me.ArtistResultTextBox = New System.Windows.Forms.TextBox()
        Me.UpdateButton = New System.Windows.Forms.Button()
        Me.CopyrightResultTextBox = New System.Windows.Forms.TextBox()
        Me.AlbumArtistResultTextBox = New System.Windows.Forms.TextBox()
        Me.GroupingResultTextBox = New System.Windows.Forms.TextBox()
        Me.ComposerResultTextBox = New System.Windows.Forms.TextBox()
        Me.GenreResultTextBox = New System.Windows.Forms.TextBox()
        Me.ArtworkPictureBox = New System.Windows.Forms.PictureBox()
        Me.TrackDiscLabel = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.ArtworkLabel = New System.Windows.Forms.Label()
        Me.SearchCriteriaGroupBoxEX = New Dotnetrix.Controls.GroupBoxEX()
        Me.CancelSearchButton = New System.Windows.Forms.Button()
        Me.OptionsButton = New System.Windows.Forms.Button()
        Me.SaveButton = New System.Windows.Forms.Button()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.SearchProgressCircle = New ProgressCircle()
        Me.LineControl12 = New LineControl()
        Me.LineControl10 = New LineControl()
        Me.LineControl11 = New LineControl()
        Me.LineControl9 = New LineControl()
        Me.LineControl8 = New LineControl()
        Me.LineControl7 = New LineControl()
        Me.LineControl6 = New LineControl()
        Me.LineControl5 = New LineControl()
        Me.LineControl4 = New LineControl()
        Me.LineControl3 = New LineControl()
        Me.LineControl2 = New LineControl()
        Me.LineControl1 = New LineControl()
        Me.CurrentMetadataGroupBoxEX.SuspendLayout()
        Me.GroupBoxEX2.SuspendLayout()
        Me.GroupBoxEX1.SuspendLayout()
        CType(Me.ArtworkResultPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ArtworkPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SearchCriteriaGroupBoxEX.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SearchTitleTextBox
        '
        Me.SearchTitleTextBox.Location = New System.Drawing.Point(89, 19)
        Me.SearchTitleTextBox.Name = "SearchTitleTextBox"
        Me.SearchTitleTextBox.Size = New System.Drawing.Size(235, 20)
        Me.SearchTitleTextBox.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(19, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Title"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SearchAuthorTextBox
        '
        Me.SearchAuthorTextBox.Location = New System.Drawing.Point(89, 50)
        Me.SearchAuthorTextBox.Name = "SearchAuthorTextBox"
        Me.SearchAuthorTextBox.Size = New System.Drawing.Size(235, 20)
        Me.SearchAuthorTextBox.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(19, 53)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Author"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SearchButton
        '
        Me.SearchButton.Image = CType(resources.GetObject("SearchButton.Image"), System.Drawing.Image)
        Me.SearchButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SearchButton.Location = New System.Drawing.Point(330, 17)
        Me.SearchButton.Name = "SearchButton"
        Me.SearchButton.Size = New System.Drawing.Size(90, 25)
        Me.SearchButton.TabIndex = 3
        Me.SearchButton.Text = "  Search"
        Me.SearchButton.UseVisualStyleBackColor = True
        '
        'DownloadCancelButton
        '
        Me.DownloadCancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.DownloadCancelButton.Location = New System.Drawing.Point(675, 596)
        Me.DownloadCancelButton.Name = "DownloadCancelButton"
        Me.DownloadCancelButton.Size = New System.Drawing.Size(90, 25)
        Me.DownloadCancelButton.TabIndex = 100
        Me.DownloadCancelButton.Text = "Cancel"
        Me.DownloadCancelButton.UseVisualStyleBackColor = True
        '
        'GenreComboBox
        '
        Me.GenreComboBox.FormattingEnabled = True
        Me.GenreComboBox.Items.AddRange(New Object() {"Audiobook", "Arts & Entertainment", "Bios & Memoirs", "Business", "Classics", "Comedy", "Drama & Poetry", "Fiction", "Health & Fitness", "History", "Kids & Young Adults", "Language Instruction", "Live Events", "Mysteries & Thrillers", "Newspapers & Magazines", "Nonfiction", "Radio & TV", "Religion & Spirituality", "Romance", "Science & Technology", "Science Fiction & Fantasy", "Self Development", "Sports", "Travel & Adventure"})
        Me.GenreComboBox.Location = New System.Drawing.Point(168, 261)
        Me.GenreComboBox.Name = "GenreComboBox"
        Me.GenreComboBox.Size = New System.Drawing.Size(156, 21)
        Me.GenreComboBox.TabIndex = 13
        '
        'CommentsLabel
        '
        Me.CommentsLabel.AutoSize = True
        Me.CommentsLabel.Location = New System.Drawing.Point(348, 343)
        Me.CommentsLabel.Name = "CommentsLabel"
        Me.CommentsLabel.Size = New System.Drawing.Size(56, 13)
        Me.CommentsLabel.TabIndex = 32
        Me.CommentsLabel.Text = "Comments"
        Me.CommentsLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GenreLabel
        '
        Me.GenreLabel.AutoSize = True
        Me.GenreLabel.Location = New System.Drawing.Point(358, 265)
        Me.GenreLabel.Name = "GenreLabel"
        Me.GenreLabel.Size = New System.Drawing.Size(36, 13)
        Me.GenreLabel.TabIndex = 31
        Me.GenreLabel.Text = "Genre"
        Me.GenreLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CopyrightLabel
        '
        Me.CopyrightLabel.AutoSize = True
        Me.CopyrightLabel.Location = New System.Drawing.Point(350, 213)
        Me.CopyrightLabel.Name = "CopyrightLabel"
        Me.CopyrightLabel.Size = New System.Drawing.Size(51, 13)
        Me.CopyrightLabel.TabIndex = 36
        Me.CopyrightLabel.Text = "Copyright"
        Me.CopyrightLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ComposerLabel
        '
        Me.ComposerLabel.AutoSize = True
        Me.ComposerLabel.Location = New System.Drawing.Point(349, 161)
        Me.ComposerLabel.Name = "ComposerLabel"
        Me.ComposerLabel.Size = New System.Drawing.Size(54, 13)
        Me.ComposerLabel.TabIndex = 35
        Me.ComposerLabel.Text = "Composer"
        Me.ComposerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroupingLabel
        '
        Me.GroupingLabel.AutoSize = True
        Me.GroupingLabel.Location = New System.Drawing.Point(351, 187)
        Me.GroupingLabel.Name = "GroupingLabel"
        Me.GroupingLabel.Size = New System.Drawing.Size(50, 13)
        Me.GroupingLabel.TabIndex = 34
        Me.GroupingLabel.Text = "Grouping"
        Me.GroupingLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'AlbumLabel
        '
        Me.AlbumLabel.AutoSize = True
        Me.AlbumLabel.Location = New System.Drawing.Point(358, 83)
        Me.AlbumLabel.Name = "AlbumLabel"
        Me.AlbumLabel.Size = New System.Drawing.Size(36, 13)
        Me.AlbumLabel.TabIndex = 30
        Me.AlbumLabel.Text = "Album"
        Me.AlbumLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'AlbumArtistLabel
        '
        Me.AlbumArtistLabel.AutoSize = True
        Me.AlbumArtistLabel.Location = New System.Drawing.Point(345, 135)
        Me.AlbumArtistLabel.Name = "AlbumArtistLabel"
        Me.AlbumArtistLabel.Size = New System.Drawing.Size(62, 13)
        Me.AlbumArtistLabel.TabIndex = 25
        Me.AlbumArtistLabel.Text = "Album Artist"
        Me.AlbumArtistLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'YearLabel
        '
        Me.YearLabel.AutoSize = True
        Me.YearLabel.Location = New System.Drawing.Point(361, 239)
        Me.YearLabel.Name = "YearLabel"
        Me.YearLabel.Size = New System.Drawing.Size(29, 13)
        Me.YearLabel.TabIndex = 28
        Me.YearLabel.Text = "Year"
        Me.YearLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ArtistLabel
        '
        Me.ArtistLabel.AutoSize = True
        Me.ArtistLabel.Location = New System.Drawing.Point(361, 109)
        Me.ArtistLabel.Name = "ArtistLabel"
        Me.ArtistLabel.Size = New System.Drawing.Size(30, 13)
        Me.ArtistLabel.TabIndex = 33
        Me.ArtistLabel.Text = "Artist"
        Me.ArtistLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TitleLabel
        '
        Me.TitleLabel.AutoSize = True
        Me.TitleLabel.Location = New System.Drawing.Point(362, 57)
        Me.TitleLabel.Name = "TitleLabel"
        Me.TitleLabel.Size = New System.Drawing.Size(27, 13)
        Me.TitleLabel.TabIndex = 27
        Me.TitleLabel.Text = "Title"
        Me.TitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'AlbumArtistTextBox
        '
        Me.AlbumArtistTextBox.Location = New System.Drawing.Point(168, 131)
        Me.AlbumArtistTextBox.MaxLength = 255
        Me.AlbumArtistTextBox.Name = "AlbumArtistTextBox"
        Me.AlbumArtistTextBox.Size = New System.Drawing.Size(156, 20)
        Me.AlbumArtistTextBox.TabIndex = 8
        '
        'YearTextBox
        '
        Me.YearTextBox.Location = New System.Drawing.Point(168, 235)
        Me.YearTextBox.MaxLength = 4
        Me.YearTextBox.Name = "YearTextBox"
        Me.YearTextBox.Size = New System.Drawing.Size(156, 20)
        Me.YearTextBox.TabIndex = 12
        '
        'ArtistTextBox
        '
        Me.ArtistTextBox.Location = New System.Drawing.Point(6, 105)
        Me.ArtistTextBox.MaxLength = 255
        Me.ArtistTextBox.Name = "ArtistTextBox"
        Me.ArtistTextBox.Size = New System.Drawing.Size(318, 20)
        Me.ArtistTextBox.TabIndex = 7
        '
        'NameTextBox
        '
        Me.NameTextBox.Location = New System.Drawing.Point(6, 53)
        Me.NameTextBox.MaxLength = 255
        Me.NameTextBox.Name = "NameTextBox"
        Me.NameTextBox.Size = New System.Drawing.Size(318, 20)
        Me.NameTextBox.TabIndex = 5
        '
        'CopyrightTextBox
        '
        Me.CopyrightTextBox.Location = New System.Drawing.Point(168, 209)
        Me.CopyrightTextBox.MaxLength = 255
        Me.CopyrightTextBox.Name = "CopyrightTextBox"
        Me.CopyrightTextBox.Size = New System.Drawing.Size(156, 20)
        Me.CopyrightTextBox.TabIndex = 11
        '
        'ComposerTextBox
        '
        Me.ComposerTextBox.Location = New System.Drawing.Point(168, 157)
        Me.ComposerTextBox.MaxLength = 255
        Me.ComposerTextBox.Name = "ComposerTextBox"
        Me.ComposerTextBox.Size = New System.Drawing.Size(156, 20)
        Me.ComposerTextBox.TabIndex = 9
        '
        'GroupingTextBox
        '
        Me.GroupingTextBox.Location = New System.Drawing.Point(168, 183)
        Me.GroupingTextBox.MaxLength = 255
        Me.GroupingTextBox.Name = "GroupingTextBox"
        Me.GroupingTextBox.Size = New System.Drawing.Size(156, 20)
        Me.GroupingTextBox.TabIndex = 10
        Me.GroupingTextBox.Text = " "
        '
        'AlbumTextBox
        '
        Me.AlbumTextBox.Location = New System.Drawing.Point(6, 79)
        Me.AlbumTextBox.MaxLength = 255
        Me.AlbumTextBox.Name = "AlbumTextBox"
        Me.AlbumTextBox.Size = New System.Drawing.Size(318, 20)
        Me.AlbumTextBox.TabIndex = 6
        '
        'CommentsTextBox
        '
        Me.CommentsTextBox.Location = New System.Drawing.Point(6, 313)
        Me.CommentsTextBox.MaxLength = 255
        Me.CommentsTextBox.Multiline = True
        Me.CommentsTextBox.Name = "CommentsTextBox"
        Me.CommentsTextBox.Size = New System.Drawing.Size(318, 71)
        Me.CommentsTextBox.TabIndex = 14
        Me.CommentsTextBox.Tag = " "
        '
        'CurrentMetadataGroupBoxEX
        '
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.ShowFullTextButton)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.GroupBoxEX2)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.GroupBoxEX1)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.SearchResultsLabel)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.TrackDiscCheckBox)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.CommentsCheckBox)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.ArtworkCheckBox)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.GenreCheckBox)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.YearCheckBox)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.CopyrightCheckBox)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.GroupingCheckBox)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.ComposerCheckBox)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.AlbumArtistCheckBox)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.ArtistCheckBox)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.AlbumCheckBox)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.TitleCheckBox)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.AllCheckBox)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.PreviousButton)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.ArtResultLabel)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.ArtLabel)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.NextButton)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.MetadataSearchResultsLabel)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.Label15)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.CurrentAudiobookMetadataLabel)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.TitleResultTextBox)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.CommentsResultTextBox)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.ArtworkResultPictureBox)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.AlbumResultTextBox)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.YearResultTextBox)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.ArtistResultTextBox)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.UpdateButton)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.CopyrightResultTextBox)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.AlbumArtistResultTextBox)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.GroupingResultTextBox)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.ComposerResultTextBox)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.GenreResultTextBox)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.NameTextBox)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.ArtworkPictureBox)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.GenreComboBox)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.CommentsTextBox)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.AlbumTextBox)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.TrackDiscLabel)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.CommentsLabel)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.GroupingTextBox)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.GenreLabel)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.ComposerTextBox)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.CopyrightLabel)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.CopyrightTextBox)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.ComposerLabel)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.ArtistTextBox)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.GroupingLabel)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.YearTextBox)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.AlbumLabel)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.Label10)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.AlbumArtistLabel)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.AlbumArtistTextBox)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.TitleLabel)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.ArtworkLabel)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.YearLabel)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.ArtistLabel)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.LineControl12)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.LineControl10)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.LineControl11)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.LineControl9)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.LineControl8)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.LineControl7)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.LineControl6)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.LineControl5)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.LineControl4)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.LineControl3)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.LineControl2)
        Me.CurrentMetadataGroupBoxEX.Controls.Add(Me.LineControl1)
        Me.CurrentMetadataGroupBoxEX.Location = New System.Drawing.Point(10, 12)
        Me.CurrentMetadataGroupBoxEX.Name = "CurrentMetadataGroupBoxEX"
        Me.CurrentMetadataGroupBoxEX.Size = New System.Drawing.Size(772, 530)
        Me.CurrentMetadataGroupBoxEX.TabIndex = 1
        Me.CurrentMetadataGroupBoxEX.TabStop = False
        Me.CurrentMetadataGroupBoxEX.Text = "Update Metadata  From Search Results"
        Me.CurrentMetadataGroupBoxEX.UseVisualStylesForeColor = False
        '
        'ShowFullTextButton
        '
        Me.ShowFullTextButton.Location = New System.Drawing.Point(665, 407)
        Me.ShowFullTextButton.Name = "ShowFullTextButton"
        Me.ShowFullTextButton.Size = New System.Drawing.Size(90, 25)
        Me.ShowFullTextButton.TabIndex = 33
        Me.ShowFullTextButton.Text = "Show Full Text"
        Me.ShowFullTextButton.UseVisualStyleBackColor = True
        '
        'GroupBoxEX2
        '
        Me.GroupBoxEX2.Controls.Add(Me.Label21)
        Me.GroupBoxEX2.Controls.Add(Me.Label22)
        Me.GroupBoxEX2.Controls.Add(Me.Label24)
        Me.GroupBoxEX2.Controls.Add(Me.Label25)
        Me.GroupBoxEX2.Controls.Add(Me.DiscNResultTextBox)
        Me.GroupBoxEX2.Controls.Add(Me.DiscMResultTextBox)
        Me.GroupBoxEX2.Controls.Add(Me.TrackNResultTextBox)
        Me.GroupBoxEX2.Controls.Add(Me.TrackMResultTextBox)
        Me.GroupBoxEX2.Location = New System.Drawing.Point(448, 384)
        Me.GroupBoxEX2.Name = "GroupBoxEX2"
        Me.GroupBoxEX2.Size = New System.Drawing.Size(185, 62)
        Me.GroupBoxEX2.TabIndex = 70
        Me.GroupBoxEX2.TabStop = False
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(133, 35)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(16, 13)
        Me.Label21.TabIndex = 64
        Me.Label21.Text = "of"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(34, 35)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(16, 13)
        Me.Label22.TabIndex = 65
        Me.Label22.Text = "of"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label24
        '
        Me.Label24.Location = New System.Drawing.Point(105, 16)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(72, 13)
        Me.Label24.TabIndex = 62
        Me.Label24.Text = "Disc Number"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(6, 16)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(75, 13)
        Me.Label25.TabIndex = 63
        Me.Label25.Text = "Track Number"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DiscNResultTextBox
        '
        Me.DiscNResultTextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.DiscNResultTextBox.Location = New System.Drawing.Point(151, 32)
        Me.DiscNResultTextBox.MaxLength = 3
        Me.DiscNResultTextBox.Name = "DiscNResultTextBox"
        Me.DiscNResultTextBox.ReadOnly = True
        Me.DiscNResultTextBox.Size = New System.Drawing.Size(26, 20)
        Me.DiscNResultTextBox.TabIndex = 69
        Me.DiscNResultTextBox.TabStop = False
        '
        'DiscMResultTextBox
        '
        Me.DiscMResultTextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.DiscMResultTextBox.Location = New System.Drawing.Point(105, 32)
        Me.DiscMResultTextBox.MaxLength = 3
        Me.DiscMResultTextBox.Name = "DiscMResultTextBox"
        Me.DiscMResultTextBox.ReadOnly = True
        Me.DiscMResultTextBox.Size = New System.Drawing.Size(26, 20)
        Me.DiscMResultTextBox.TabIndex = 68
        Me.DiscMResultTextBox.TabStop = False
        '
        'TrackNResultTextBox
        '
        Me.TrackNResultTextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.TrackNResultTextBox.Location = New System.Drawing.Point(52, 32)
        Me.TrackNResultTextBox.MaxLength = 3
        Me.TrackNResultTextBox.Name = "TrackNResultTextBox"
        Me.TrackNResultTextBox.ReadOnly = True
        Me.TrackNResultTextBox.Size = New System.Drawing.Size(26, 20)
        Me.TrackNResultTextBox.TabIndex = 67
        Me.TrackNResultTextBox.TabStop = False
        '
        'TrackMResultTextBox
        '
        Me.TrackMResultTextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.TrackMResultTextBox.Location = New System.Drawing.Point(6, 32)
        Me.TrackMResultTextBox.MaxLength = 3
        Me.TrackMResultTextBox.Name = "TrackMResultTextBox"
        Me.TrackMResultTextBox.ReadOnly = True
        Me.TrackMResultTextBox.Size = New System.Drawing.Size(26, 20)
        Me.TrackMResultTextBox.TabIndex = 66
        Me.TrackMResultTextBox.TabStop = False
        '
        'GroupBoxEX1
        '
        Me.GroupBoxEX1.Controls.Add(Me.Label17)
        Me.GroupBoxEX1.Controls.Add(Me.Label16)
        Me.GroupBoxEX1.Controls.Add(Me.Label19)
        Me.GroupBoxEX1.Controls.Add(Me.Label18)
        Me.GroupBoxEX1.Controls.Add(Me.DiscMTextBox)
        Me.GroupBoxEX1.Controls.Add(Me.DiscNTextBox)
        Me.GroupBoxEX1.Controls.Add(Me.TrackMTextBox)
        Me.GroupBoxEX1.Controls.Add(Me.TrackNTextBox)
        Me.GroupBoxEX1.Location = New System.Drawing.Point(139, 384)
        Me.GroupBoxEX1.Name = "GroupBoxEX1"
        Me.GroupBoxEX1.Size = New System.Drawing.Size(185, 62)
        Me.GroupBoxEX1.TabIndex = 15
        Me.GroupBoxEX1.TabStop = False
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(133, 35)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(16, 13)
        Me.Label17.TabIndex = 64
        Me.Label17.Text = "of"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(34, 35)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(16, 13)
        Me.Label16.TabIndex = 65
        Me.Label16.Text = "of"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(105, 16)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(72, 13)
        Me.Label19.TabIndex = 62
        Me.Label19.Text = "Disc Number"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(6, 16)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(75, 13)
        Me.Label18.TabIndex = 63
        Me.Label18.Text = "Track Number"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DiscMTextBox
        '
        Me.DiscMTextBox.Location = New System.Drawing.Point(151, 32)
        Me.DiscMTextBox.MaxLength = 3
        Me.DiscMTextBox.Name = "DiscMTextBox"
        Me.DiscMTextBox.Size = New System.Drawing.Size(26, 20)
        Me.DiscMTextBox.TabIndex = 4
        '
        'DiscNTextBox
        '
        Me.DiscNTextBox.Location = New System.Drawing.Point(105, 32)
        Me.DiscNTextBox.MaxLength = 3
        Me.DiscNTextBox.Name = "DiscNTextBox"
        Me.DiscNTextBox.Size = New System.Drawing.Size(26, 20)
        Me.DiscNTextBox.TabIndex = 3
        '
        'TrackMTextBox
        '
        Me.TrackMTextBox.Location = New System.Drawing.Point(52, 32)
        Me.TrackMTextBox.MaxLength = 3
        Me.TrackMTextBox.Name = "TrackMTextBox"
        Me.TrackMTextBox.Size = New System.Drawing.Size(26, 20)
        Me.TrackMTextBox.TabIndex = 2
        '
        'TrackNTextBox
        '
        Me.TrackNTextBox.Location = New System.Drawing.Point(6, 32)
        Me.TrackNTextBox.MaxLength = 3
        Me.TrackNTextBox.Name = "TrackNTextBox"
        Me.TrackNTextBox.Size = New System.Drawing.Size(26, 20)
        Me.TrackNTextBox.TabIndex = 1
        '
        'SearchResultsLabel
        '
        Me.SearchResultsLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SearchResultsLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SearchResultsLabel.Location = New System.Drawing.Point(448, 495)
        Me.SearchResultsLabel.Name = "SearchResultsLabel"
        Me.SearchResultsLabel.Size = New System.Drawing.Size(318, 25)
        Me.SearchResultsLabel.TabIndex = 28
        Me.SearchResultsLabel.Text = "Search Not Started"
        Me.SearchResultsLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TrackDiscCheckBox
        '
        Me.TrackDiscCheckBox.AutoSize = True
        Me.TrackDiscCheckBox.Location = New System.Drawing.Point(427, 419)
        Me.TrackDiscCheckBox.Name = "TrackDiscCheckBox"
        Me.TrackDiscCheckBox.Size = New System.Drawing.Size(15, 14)
        Me.TrackDiscCheckBox.TabIndex = 31
        Me.TrackDiscCheckBox.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.TrackDiscCheckBox.UseVisualStyleBackColor = True
        '
        'CommentsCheckBox
        '
        Me.CommentsCheckBox.AutoSize = True
        Me.CommentsCheckBox.Location = New System.Drawing.Point(427, 343)
        Me.CommentsCheckBox.Name = "CommentsCheckBox"
        Me.CommentsCheckBox.Size = New System.Drawing.Size(15, 14)
        Me.CommentsCheckBox.TabIndex = 30
        Me.CommentsCheckBox.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CommentsCheckBox.UseVisualStyleBackColor = True
        '
        'ArtworkCheckBox
        '
        Me.ArtworkCheckBox.AutoSize = True
        Me.ArtworkCheckBox.Location = New System.Drawing.Point(427, 291)
        Me.ArtworkCheckBox.Name = "ArtworkCheckBox"
        Me.ArtworkCheckBox.Size = New System.Drawing.Size(15, 14)
        Me.ArtworkCheckBox.TabIndex = 29
        Me.ArtworkCheckBox.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ArtworkCheckBox.UseVisualStyleBackColor = True
        '
        'GenreCheckBox
        '
        Me.GenreCheckBox.AutoSize = True
        Me.GenreCheckBox.Location = New System.Drawing.Point(427, 265)
        Me.GenreCheckBox.Name = "GenreCheckBox"
        Me.GenreCheckBox.Size = New System.Drawing.Size(15, 14)
        Me.GenreCheckBox.TabIndex = 28
        Me.GenreCheckBox.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.GenreCheckBox.UseVisualStyleBackColor = True
        '
        'YearCheckBox
        '
        Me.YearCheckBox.AutoSize = True
        Me.YearCheckBox.Location = New System.Drawing.Point(427, 239)
        Me.YearCheckBox.Name = "YearCheckBox"
        Me.YearCheckBox.Size = New System.Drawing.Size(15, 14)
        Me.YearCheckBox.TabIndex = 27
        Me.YearCheckBox.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.YearCheckBox.UseVisualStyleBackColor = True
        '
        'CopyrightCheckBox
        '
        Me.CopyrightCheckBox.AutoSize = True
        Me.CopyrightCheckBox.Location = New System.Drawing.Point(427, 213)
        Me.CopyrightCheckBox.Name = "CopyrightCheckBox"
        Me.CopyrightCheckBox.Size = New System.Drawing.Size(15, 14)
        Me.CopyrightCheckBox.TabIndex = 26
        Me.CopyrightCheckBox.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CopyrightCheckBox.UseVisualStyleBackColor = True
        '
        'GroupingCheckBox
        '
        Me.GroupingCheckBox.AutoSize = True
        Me.GroupingCheckBox.Location = New System.Drawing.Point(427, 187)
        Me.GroupingCheckBox.Name = "GroupingCheckBox"
        Me.GroupingCheckBox.Size = New System.Drawing.Size(15, 14)
        Me.GroupingCheckBox.TabIndex = 25
        Me.GroupingCheckBox.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.GroupingCheckBox.UseVisualStyleBackColor = True
        '
        'ComposerCheckBox
        '
        Me.ComposerCheckBox.AutoSize = True
        Me.ComposerCheckBox.Location = New System.Drawing.Point(427, 161)
        Me.ComposerCheckBox.Name = "ComposerCheckBox"
        Me.ComposerCheckBox.Size = New System.Drawing.Size(15, 14)
        Me.ComposerCheckBox.TabIndex = 24
        Me.ComposerCheckBox.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ComposerCheckBox.UseVisualStyleBackColor = True
        '
        'AlbumArtistCheckBox
        '
        Me.AlbumArtistCheckBox.AutoSize = True
        Me.AlbumArtistCheckBox.Location = New System.Drawing.Point(427, 135)
        Me.AlbumArtistCheckBox.Name = "AlbumArtistCheckBox"
        Me.AlbumArtistCheckBox.Size = New System.Drawing.Size(15, 14)
        Me.AlbumArtistCheckBox.TabIndex = 23
        Me.AlbumArtistCheckBox.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.AlbumArtistCheckBox.UseVisualStyleBackColor = True
        '
        'ArtistCheckBox
        '
        Me.ArtistCheckBox.AutoSize = True
        Me.ArtistCheckBox.Location = New System.Drawing.Point(427, 109)
        Me.ArtistCheckBox.Name = "ArtistCheckBox"
        Me.ArtistCheckBox.Size = New System.Drawing.Size(15, 14)
        Me.ArtistCheckBox.TabIndex = 22
        Me.ArtistCheckBox.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ArtistCheckBox.UseVisualStyleBackColor = True
        '
        'AlbumCheckBox
        '
        Me.AlbumCheckBox.AutoSize = True
        Me.AlbumCheckBox.Location = New System.Drawing.Point(427, 83)
        Me.AlbumCheckBox.Name = "AlbumCheckBox"
        Me.AlbumCheckBox.Size = New System.Drawing.Size(15, 14)
        Me.AlbumCheckBox.TabIndex = 21
        Me.AlbumCheckBox.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.AlbumCheckBox.UseVisualStyleBackColor = True
        '
        'TitleCheckBox
        '
        Me.TitleCheckBox.AutoSize = True
        Me.TitleCheckBox.BackColor = System.Drawing.SystemColors.Control
        Me.TitleCheckBox.Location = New System.Drawing.Point(427, 57)
        Me.TitleCheckBox.Name = "TitleCheckBox"
        Me.TitleCheckBox.Size = New System.Drawing.Size(15, 14)
        Me.TitleCheckBox.TabIndex = 20
        Me.TitleCheckBox.UseVisualStyleBackColor = False
        '
        'AllCheckBox
        '
        Me.AllCheckBox.AutoSize = True
        Me.AllCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AllCheckBox.Location = New System.Drawing.Point(427, 30)
        Me.AllCheckBox.Name = "AllCheckBox"
        Me.AllCheckBox.Size = New System.Drawing.Size(15, 14)
        Me.AllCheckBox.TabIndex = 19
        Me.AllCheckBox.ThreeState = True
        Me.AllCheckBox.UseVisualStyleBackColor = True
        '
        'PreviousButton
        '
        Me.PreviousButton.Image = CType(resources.GetObject("PreviousButton.Image"), System.Drawing.Image)
        Me.PreviousButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.PreviousButton.Location = New System.Drawing.Point(514, 467)
        Me.PreviousButton.Name = "PreviousButton"
        Me.PreviousButton.Size = New System.Drawing.Size(90, 25)
        Me.PreviousButton.TabIndex = 34
        Me.PreviousButton.Text = "     Previous"
        Me.PreviousButton.UseVisualStyleBackColor = True
        '
        'ArtResultLabel
        '
        Me.ArtResultLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.ArtResultLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ArtResultLabel.Location = New System.Drawing.Point(610, 287)
        Me.ArtResultLabel.Name = "ArtResultLabel"
        Me.ArtResultLabel.Size = New System.Drawing.Size(156, 20)
        Me.ArtResultLabel.TabIndex = 60
        Me.ArtResultLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ArtLabel
        '
        Me.ArtLabel.BackColor = System.Drawing.SystemColors.Window
        Me.ArtLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ArtLabel.Location = New System.Drawing.Point(6, 287)
        Me.ArtLabel.Name = "ArtLabel"
        Me.ArtLabel.Size = New System.Drawing.Size(156, 20)
        Me.ArtLabel.TabIndex = 60
        Me.ArtLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'NextButton
        '
        Me.NextButton.Image = CType(resources.GetObject("NextButton.Image"), System.Drawing.Image)
        Me.NextButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.NextButton.Location = New System.Drawing.Point(610, 467)
        Me.NextButton.Name = "NextButton"
        Me.NextButton.Size = New System.Drawing.Size(90, 25)
        Me.NextButton.TabIndex = 35
        Me.NextButton.Text = "Next"
        Me.NextButton.UseVisualStyleBackColor = True
        '
        'MetadataSearchResultsLabel
        '
        Me.MetadataSearchResultsLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MetadataSearchResultsLabel.Location = New System.Drawing.Point(448, 29)
        Me.MetadataSearchResultsLabel.Name = "MetadataSearchResultsLabel"
        Me.MetadataSearchResultsLabel.Size = New System.Drawing.Size(318, 13)
        Me.MetadataSearchResultsLabel.TabIndex = 53
        Me.MetadataSearchResultsLabel.Text = "Metadata Search Results"
        Me.MetadataSearchResultsLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(341, 16)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(79, 26)
        Me.Label15.TabIndex = 53
        Me.Label15.Text = "Select or" & vbCrLf & "De-select All"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CurrentAudiobookMetadataLabel
        '
        Me.CurrentAudiobookMetadataLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CurrentAudiobookMetadataLabel.Location = New System.Drawing.Point(6, 29)
        Me.CurrentAudiobookMetadataLabel.Name = "CurrentAudiobookMetadataLabel"
        Me.CurrentAudiobookMetadataLabel.Size = New System.Drawing.Size(306, 13)
        Me.CurrentAudiobookMetadataLabel.TabIndex = 53
        Me.CurrentAudiobookMetadataLabel.Text = "Current Audiobook Metadata"
        Me.CurrentAudiobookMetadataLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TitleResultTextBox
        '
        Me.TitleResultTextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.TitleResultTextBox.Location = New System.Drawing.Point(448, 53)
        Me.TitleResultTextBox.MaxLength = 255
        Me.TitleResultTextBox.Name = "TitleResultTextBox"
        Me.TitleResultTextBox.ReadOnly = True
        Me.TitleResultTextBox.Size = New System.Drawing.Size(318, 20)
        Me.TitleResultTextBox.TabIndex = 39
        Me.TitleResultTextBox.TabStop = False
        '
        'CommentsResultTextBox
        '
        Me.CommentsResultTextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.CommentsResultTextBox.Location = New System.Drawing.Point(448, 313)
        Me.CommentsResultTextBox.MaxLength = 255
        Me.CommentsResultTextBox.Multiline = True
        Me.CommentsResultTextBox.Name = "CommentsResultTextBox"
        Me.CommentsResultTextBox.ReadOnly = True
        Me.CommentsResultTextBox.Size = New System.Drawing.Size(318, 71)
        Me.CommentsResultTextBox.TabIndex = 39
        Me.CommentsResultTextBox.TabStop = False
        '
        'ArtworkResultPictureBox
        '
        Me.ArtworkResultPictureBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.ArtworkResultPictureBox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ArtworkResultPictureBox.Location = New System.Drawing.Point(610, 131)
        Me.ArtworkResultPictureBox.Name = "ArtworkResultPictureBox"
        Me.ArtworkResultPictureBox.Size = New System.Drawing.Size(156, 156)
        Me.ArtworkResultPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.ArtworkResultPictureBox.TabIndex = 37
        Me.ArtworkResultPictureBox.TabStop = False
        '
        'AlbumResultTextBox
        '
        Me.AlbumResultTextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.AlbumResultTextBox.Location = New System.Drawing.Point(448, 79)
        Me.AlbumResultTextBox.MaxLength = 255
        Me.AlbumResultTextBox.Name = "AlbumResultTextBox"
        Me.AlbumResultTextBox.ReadOnly = True
        Me.AlbumResultTextBox.Size = New System.Drawing.Size(318, 20)
        Me.AlbumResultTextBox.TabIndex = 39
        Me.AlbumResultTextBox.TabStop = False
        '
        'YearResultTextBox
        '
        Me.YearResultTextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.YearResultTextBox.Location = New System.Drawing.Point(448, 235)
        Me.YearResultTextBox.MaxLength = 255
        Me.YearResultTextBox.Name = "YearResultTextBox"
        Me.YearResultTextBox.ReadOnly = True
        Me.YearResultTextBox.Size = New System.Drawing.Size(156, 20)
        Me.YearResultTextBox.TabIndex = 39
        Me.YearResultTextBox.TabStop = False
        '
        'ArtistResultTextBox
        '
        Me.ArtistResultTextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.ArtistResultTextBox.Location = New System.Drawing.Point(448, 105)
        Me.ArtistResultTextBox.MaxLength = 255
        Me.ArtistResultTextBox.Name = "ArtistResultTextBox"
        Me.ArtistResultTextBox.ReadOnly = True
        Me.ArtistResultTextBox.Size = New System.Drawing.Size(318, 20)
        Me.ArtistResultTextBox.TabIndex = 39
        Me.ArtistResultTextBox.TabStop = False
        '
        'UpdateButton
        '
        Me.UpdateButton.Location = New System.Drawing.Point(336, 467)
        Me.UpdateButton.Name = "UpdateButton"
        Me.UpdateButton.Size = New System.Drawing.Size(100, 25)
        Me.UpdateButton.TabIndex = 32
        Me.UpdateButton.Text = "Update Selected"
        Me.UpdateButton.UseVisualStyleBackColor = True
        '
        'CopyrightResultTextBox
        '
        Me.CopyrightResultTextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.CopyrightResultTextBox.Location = New System.Drawing.Point(448, 209)
        Me.CopyrightResultTextBox.MaxLength = 255
        Me.CopyrightResultTextBox.Name = "CopyrightResultTextBox"
        Me.CopyrightResultTextBox.ReadOnly = True
        Me.CopyrightResultTextBox.Size = New System.Drawing.Size(156, 20)
        Me.CopyrightResultTextBox.TabIndex = 39
        Me.CopyrightResultTextBox.TabStop = False
        '
        'AlbumArtistResultTextBox
        '
        Me.AlbumArtistResultTextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.AlbumArtistResultTextBox.Location = New System.Drawing.Point(448, 131)
        Me.AlbumArtistResultTextBox.MaxLength = 255
        Me.AlbumArtistResultTextBox.Name = "AlbumArtistResultTextBox"
        Me.AlbumArtistResultTextBox.ReadOnly = True
        Me.AlbumArtistResultTextBox.Size = New System.Drawing.Size(156, 20)
        Me.AlbumArtistResultTextBox.TabIndex = 39
        Me.AlbumArtistResultTextBox.TabStop = False
        '
        'GroupingResultTextBox
        '
        Me.GroupingResultTextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.GroupingResultTextBox.Location = New System.Drawing.Point(448, 183)
        Me.GroupingResultTextBox.MaxLength = 255
        Me.GroupingResultTextBox.Name = "GroupingResultTextBox"
        Me.GroupingResultTextBox.ReadOnly = True
        Me.GroupingResultTextBox.Size = New System.Drawing.Size(156, 20)
        Me.GroupingResultTextBox.TabIndex = 39
        Me.GroupingResultTextBox.TabStop = False
        '
        'ComposerResultTextBox
        '
        Me.ComposerResultTextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.ComposerResultTextBox.Location = New System.Drawing.Point(448, 157)
        Me.ComposerResultTextBox.MaxLength = 255
        Me.ComposerResultTextBox.Name = "ComposerResultTextBox"
        Me.ComposerResultTextBox.ReadOnly = True
        Me.ComposerResultTextBox.Size = New System.Drawing.Size(156, 20)
        Me.ComposerResultTextBox.TabIndex = 39
        Me.ComposerResultTextBox.TabStop = False
        '
        'GenreResultTextBox
        '
        Me.GenreResultTextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.GenreResultTextBox.Location = New System.Drawing.Point(448, 261)
        Me.GenreResultTextBox.MaxLength = 255
        Me.GenreResultTextBox.Name = "GenreResultTextBox"
        Me.GenreResultTextBox.ReadOnly = True
        Me.GenreResultTextBox.Size = New System.Drawing.Size(156, 20)
        Me.GenreResultTextBox.TabIndex = 39
        Me.GenreResultTextBox.TabStop = False
        '
        'ArtworkPictureBox
        '
        Me.ArtworkPictureBox.BackColor = System.Drawing.SystemColors.Window
        Me.ArtworkPictureBox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ArtworkPictureBox.Location = New System.Drawing.Point(6, 131)
        Me.ArtworkPictureBox.Name = "ArtworkPictureBox"
        Me.ArtworkPictureBox.Size = New System.Drawing.Size(156, 156)
        Me.ArtworkPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.ArtworkPictureBox.TabIndex = 37
        Me.ArtworkPictureBox.TabStop = False
        '
        'TrackDiscLabel
        '
        Me.TrackDiscLabel.AutoSize = True
        Me.TrackDiscLabel.Location = New System.Drawing.Point(348, 419)
        Me.TrackDiscLabel.Name = "TrackDiscLabel"
        Me.TrackDiscLabel.Size = New System.Drawing.Size(61, 13)
        Me.TrackDiscLabel.TabIndex = 32
        Me.TrackDiscLabel.Text = "Track/Disc"
        Me.TrackDiscLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(345, 161)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(62, 13)
        Me.Label10.TabIndex = 25
        Me.Label10.Text = "Album Artist"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ArtworkLabel
        '
        Me.ArtworkLabel.AutoSize = True
        Me.ArtworkLabel.Location = New System.Drawing.Point(354, 291)
        Me.ArtworkLabel.Name = "ArtworkLabel"
        Me.ArtworkLabel.Size = New System.Drawing.Size(43, 13)
        Me.ArtworkLabel.TabIndex = 28
        Me.ArtworkLabel.Text = "Artwork"
        Me.ArtworkLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SearchCriteriaGroupBoxEX
        '
        Me.SearchCriteriaGroupBoxEX.Controls.Add(Me.CancelSearchButton)
        Me.SearchCriteriaGroupBoxEX.Controls.Add(Me.SearchProgressCircle)
        Me.SearchCriteriaGroupBoxEX.Controls.Add(Me.Label2)
        Me.SearchCriteriaGroupBoxEX.Controls.Add(Me.SearchAuthorTextBox)
        Me.SearchCriteriaGroupBoxEX.Controls.Add(Me.Label1)
        Me.SearchCriteriaGroupBoxEX.Controls.Add(Me.SearchTitleTextBox)
        Me.SearchCriteriaGroupBoxEX.Controls.Add(Me.SearchButton)
        Me.SearchCriteriaGroupBoxEX.Location = New System.Drawing.Point(10, 548)
        Me.SearchCriteriaGroupBoxEX.Name = "SearchCriteriaGroupBoxEX"
        Me.SearchCriteriaGroupBoxEX.Size = New System.Drawing.Size(426, 87)
        Me.SearchCriteriaGroupBoxEX.TabIndex = 0
        Me.SearchCriteriaGroupBoxEX.TabStop = False
        Me.SearchCriteriaGroupBoxEX.Text = "Search Criteria"
        '
        'CancelSearchButton
        '
        Me.CancelSearchButton.Location = New System.Drawing.Point(330, 48)
        Me.CancelSearchButton.Name = "CancelSearchButton"
        Me.CancelSearchButton.Size = New System.Drawing.Size(90, 25)
        Me.CancelSearchButton.TabIndex = 59
        Me.CancelSearchButton.Text = "Cancel"
        Me.CancelSearchButton.UseVisualStyleBackColor = True
        '
        'OptionsButton
        '
        Me.OptionsButton.Image = CType(resources.GetObject("OptionsButton.Image"), System.Drawing.Image)
        Me.OptionsButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.OptionsButton.Location = New System.Drawing.Point(464, 596)
        Me.OptionsButton.Name = "OptionsButton"
        Me.OptionsButton.Size = New System.Drawing.Size(90, 25)
        Me.OptionsButton.TabIndex = 4
        Me.OptionsButton.Text = "   Options"
        Me.OptionsButton.UseVisualStyleBackColor = True
        '
        'SaveButton
        '
        Me.SaveButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.SaveButton.Location = New System.Drawing.Point(579, 596)
        Me.SaveButton.Name = "SaveButton"
        Me.SaveButton.Size = New System.Drawing.Size(90, 25)
        Me.SaveButton.TabIndex = 36
        Me.SaveButton.Text = "Save"
        Me.SaveButton.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.BackColor = System.Drawing.Color.FromArgb(CType(CType(174, Byte), Integer), CType(CType(176, Byte), Integer), CType(CType(179, Byte), Integer))
        Me.StatusStrip1.BackgroundImage = CType(resources.GetObject("StatusStrip1.BackgroundImage"), System.Drawing.Image)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 646)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(792, 22)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 57
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.BackColor = System.Drawing.Color.Transparent
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(39, 17)
        Me.ToolStripStatusLabel1.Text = "Ready"
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = "C:\CVSProjects\CandV\Chapter and Verse Solution\Chapter and Verse\Chapter and Verse.chm"
        '
        'SearchProgressCircle
        '
        Me.SearchProgressCircle.Active = False
        Me.SearchProgressCircle.Color = System.Drawing.Color.DarkGreen
        Me.SearchProgressCircle.InnerCircleRadius = 5
        Me.SearchProgressCircle.Location = New System.Drawing.Point(14, 19)
        Me.SearchProgressCircle.Name = "SearchProgressCircle"
        Me.SearchProgressCircle.NumberSpoke = 12
        Me.SearchProgressCircle.OuterCircleRadius = 11
        Me.SearchProgressCircle.RotationSpeed = 100
        Me.SearchProgressCircle.Size = New System.Drawing.Size(25, 25)
        Me.SearchProgressCircle.SpokeThickness = 2
        Me.SearchProgressCircle.StylePreset = ProgressCircle.StylePresets.MacOSX
        Me.SearchProgressCircle.TabIndex = 58
        Me.SearchProgressCircle.Visible = False
        '
        'LineControl12
        '
        Me.LineControl12.AntiAlias = True
        Me.LineControl12.BackColor = System.Drawing.Color.Transparent
        Me.LineControl12.ForeColor = System.Drawing.SystemColors.ButtonShadow
        Me.LineControl12.LineEndCap = LineControl.StraightLineCaps.None
        Me.LineControl12.LineStartCap = LineControl.StraightLineCaps.Arrow
        Me.LineControl12.LineStyle = LineControl.StraightLineStyles.Dash
        Me.LineControl12.LineType = LineControl.StraightLineTypes.Horizontal
        Me.LineControl12.Location = New System.Drawing.Point(323, 415)
        Me.LineControl12.Name = "LineControl12"
        Me.LineControl12.Size = New System.Drawing.Size(129, 20)
        Me.LineControl12.TabIndex = 61
        Me.LineControl12.TabStop = False
        Me.LineControl12.Text = "LineControl1"
        Me.LineControl12.Thickness = 1.3!
        '
        'LineControl10
        '
        Me.LineControl10.AntiAlias = True
        Me.LineControl10.BackColor = System.Drawing.Color.Transparent
        Me.LineControl10.ForeColor = System.Drawing.SystemColors.ButtonShadow
        Me.LineControl10.LineEndCap = LineControl.StraightLineCaps.None
        Me.LineControl10.LineStartCap = LineControl.StraightLineCaps.Arrow
        Me.LineControl10.LineStyle = LineControl.StraightLineStyles.Dash
        Me.LineControl10.LineType = LineControl.StraightLineTypes.Horizontal
        Me.LineControl10.Location = New System.Drawing.Point(163, 287)
        Me.LineControl10.Name = "LineControl10"
        Me.LineControl10.Size = New System.Drawing.Size(448, 20)
        Me.LineControl10.TabIndex = 61
        Me.LineControl10.TabStop = False
        Me.LineControl10.Text = "LineControl1"
        Me.LineControl10.Thickness = 1.3!
        '
        'LineControl11
        '
        Me.LineControl11.AntiAlias = True
        Me.LineControl11.BackColor = System.Drawing.Color.Transparent
        Me.LineControl11.ForeColor = System.Drawing.SystemColors.ButtonShadow
        Me.LineControl11.LineEndCap = LineControl.StraightLineCaps.None
        Me.LineControl11.LineStartCap = LineControl.StraightLineCaps.Arrow
        Me.LineControl11.LineStyle = LineControl.StraightLineStyles.Dash
        Me.LineControl11.LineType = LineControl.StraightLineTypes.Horizontal
        Me.LineControl11.Location = New System.Drawing.Point(323, 339)
        Me.LineControl11.Name = "LineControl11"
        Me.LineControl11.Size = New System.Drawing.Size(129, 20)
        Me.LineControl11.TabIndex = 61
        Me.LineControl11.TabStop = False
        Me.LineControl11.Text = "LineControl1"
        Me.LineControl11.Thickness = 1.3!
        '
        'LineControl9
        '
        Me.LineControl9.AntiAlias = True
        Me.LineControl9.BackColor = System.Drawing.Color.Transparent
        Me.LineControl9.ForeColor = System.Drawing.SystemColors.ButtonShadow
        Me.LineControl9.LineEndCap = LineControl.StraightLineCaps.None
        Me.LineControl9.LineStartCap = LineControl.StraightLineCaps.Arrow
        Me.LineControl9.LineStyle = LineControl.StraightLineStyles.Dash
        Me.LineControl9.LineType = LineControl.StraightLineTypes.Horizontal
        Me.LineControl9.Location = New System.Drawing.Point(323, 261)
        Me.LineControl9.Name = "LineControl9"
        Me.LineControl9.Size = New System.Drawing.Size(129, 20)
        Me.LineControl9.TabIndex = 61
        Me.LineControl9.TabStop = False
        Me.LineControl9.Text = "LineControl1"
        Me.LineControl9.Thickness = 1.3!
        '
        'LineControl8
        '
        Me.LineControl8.AntiAlias = True
        Me.LineControl8.BackColor = System.Drawing.Color.Transparent
        Me.LineControl8.ForeColor = System.Drawing.SystemColors.ButtonShadow
        Me.LineControl8.LineEndCap = LineControl.StraightLineCaps.None
        Me.LineControl8.LineStartCap = LineControl.StraightLineCaps.Arrow
        Me.LineControl8.LineStyle = LineControl.StraightLineStyles.Dash
        Me.LineControl8.LineType = LineControl.StraightLineTypes.Horizontal
        Me.LineControl8.Location = New System.Drawing.Point(323, 235)
        Me.LineControl8.Name = "LineControl8"
        Me.LineControl8.Size = New System.Drawing.Size(129, 20)
        Me.LineControl8.TabIndex = 61
        Me.LineControl8.TabStop = False
        Me.LineControl8.Text = "LineControl1"
        Me.LineControl8.Thickness = 1.3!
        '
        'LineControl7
        '
        Me.LineControl7.AntiAlias = True
        Me.LineControl7.BackColor = System.Drawing.Color.Transparent
        Me.LineControl7.ForeColor = System.Drawing.SystemColors.ButtonShadow
        Me.LineControl7.LineEndCap = LineControl.StraightLineCaps.None
        Me.LineControl7.LineStartCap = LineControl.StraightLineCaps.Arrow
        Me.LineControl7.LineStyle = LineControl.StraightLineStyles.Dash
        Me.LineControl7.LineType = LineControl.StraightLineTypes.Horizontal
        Me.LineControl7.Location = New System.Drawing.Point(323, 209)
        Me.LineControl7.Name = "LineControl7"
        Me.LineControl7.Size = New System.Drawing.Size(129, 20)
        Me.LineControl7.TabIndex = 61
        Me.LineControl7.TabStop = False
        Me.LineControl7.Text = "LineControl1"
        Me.LineControl7.Thickness = 1.3!
        '
        'LineControl6
        '
        Me.LineControl6.AntiAlias = True
        Me.LineControl6.BackColor = System.Drawing.Color.Transparent
        Me.LineControl6.ForeColor = System.Drawing.SystemColors.ButtonShadow
        Me.LineControl6.LineEndCap = LineControl.StraightLineCaps.None
        Me.LineControl6.LineStartCap = LineControl.StraightLineCaps.Arrow
        Me.LineControl6.LineStyle = LineControl.StraightLineStyles.Dash
        Me.LineControl6.LineType = LineControl.StraightLineTypes.Horizontal
        Me.LineControl6.Location = New System.Drawing.Point(323, 183)
        Me.LineControl6.Name = "LineControl6"
        Me.LineControl6.Size = New System.Drawing.Size(129, 20)
        Me.LineControl6.TabIndex = 61
        Me.LineControl6.TabStop = False
        Me.LineControl6.Text = "LineControl1"
        Me.LineControl6.Thickness = 1.3!
        '
        'LineControl5
        '
        Me.LineControl5.AntiAlias = True
        Me.LineControl5.BackColor = System.Drawing.Color.Transparent
        Me.LineControl5.ForeColor = System.Drawing.SystemColors.ButtonShadow
        Me.LineControl5.LineEndCap = LineControl.StraightLineCaps.None
        Me.LineControl5.LineStartCap = LineControl.StraightLineCaps.Arrow
        Me.LineControl5.LineStyle = LineControl.StraightLineStyles.Dash
        Me.LineControl5.LineType = LineControl.StraightLineTypes.Horizontal
        Me.LineControl5.Location = New System.Drawing.Point(323, 157)
        Me.LineControl5.Name = "LineControl5"
        Me.LineControl5.Size = New System.Drawing.Size(129, 20)
        Me.LineControl5.TabIndex = 61
        Me.LineControl5.TabStop = False
        Me.LineControl5.Text = "LineControl1"
        Me.LineControl5.Thickness = 1.3!
        '
        'LineControl4
        '
        Me.LineControl4.AntiAlias = True
        Me.LineControl4.BackColor = System.Drawing.Color.Transparent
        Me.LineControl4.ForeColor = System.Drawing.SystemColors.ButtonShadow
        Me.LineControl4.LineEndCap = LineControl.StraightLineCaps.None
        Me.LineControl4.LineStartCap = LineControl.StraightLineCaps.Arrow
        Me.LineControl4.LineStyle = LineControl.StraightLineStyles.Dash
        Me.LineControl4.LineType = LineControl.StraightLineTypes.Horizontal
        Me.LineControl4.Location = New System.Drawing.Point(323, 131)
        Me.LineControl4.Name = "LineControl4"
        Me.LineControl4.Size = New System.Drawing.Size(129, 20)
        Me.LineControl4.TabIndex = 61
        Me.LineControl4.TabStop = False
        Me.LineControl4.Text = "LineControl1"
        Me.LineControl4.Thickness = 1.3!
        '
        'LineControl3
        '
        Me.LineControl3.AntiAlias = True
        Me.LineControl3.BackColor = System.Drawing.Color.Transparent
        Me.LineControl3.ForeColor = System.Drawing.SystemColors.ButtonShadow
        Me.LineControl3.LineEndCap = LineControl.StraightLineCaps.None
        Me.LineControl3.LineStartCap = LineControl.StraightLineCaps.Arrow
        Me.LineControl3.LineStyle = LineControl.StraightLineStyles.Dash
        Me.LineControl3.LineType = LineControl.StraightLineTypes.Horizontal
        Me.LineControl3.Location = New System.Drawing.Point(323, 105)
        Me.LineControl3.Name = "LineControl3"
        Me.LineControl3.Size = New System.Drawing.Size(129, 20)
        Me.LineControl3.TabIndex = 61
        Me.LineControl3.TabStop = False
        Me.LineControl3.Text = "LineControl1"
        Me.LineControl3.Thickness = 1.3!
        '
        'LineControl2
        '
        Me.LineControl2.AntiAlias = True
        Me.LineControl2.BackColor = System.Drawing.Color.Transparent
        Me.LineControl2.ForeColor = System.Drawing.SystemColors.ButtonShadow
        Me.LineControl2.LineEndCap = LineControl.StraightLineCaps.None
        Me.LineControl2.LineStartCap = LineControl.StraightLineCaps.Arrow
        Me.LineControl2.LineStyle = LineControl.StraightLineStyles.Dash
        Me.LineControl2.LineType = LineControl.StraightLineTypes.Horizontal
        Me.LineControl2.Location = New System.Drawing.Point(323, 79)
        Me.LineControl2.Name = "LineControl2"
        Me.LineControl2.Size = New System.Drawing.Size(129, 20)
        Me.LineControl2.TabIndex = 61
        Me.LineControl2.TabStop = False
        Me.LineControl2.Text = "LineControl1"
        Me.LineControl2.Thickness = 1.3!
        '
        'LineControl1
        '
        Me.LineControl1.AntiAlias = True
        Me.LineControl1.BackColor = System.Drawing.Color.Transparent
        Me.LineControl1.ForeColor = System.Drawing.SystemColors.ButtonShadow
        Me.LineControl1.LineEndCap = LineControl.StraightLineCaps.None
        Me.LineControl1.LineStartCap = LineControl.StraightLineCaps.Arrow
        Me.LineControl1.LineStyle = LineControl.StraightLineStyles.Dash
        Me.LineControl1.LineType = LineControl.StraightLineTypes.Horizontal
        Me.LineControl1.Location = New System.Drawing.Point(323, 53)
        Me.LineControl1.Name = "LineControl1"
        Me.LineControl1.Size = New System.Drawing.Size(129, 20)
        Me.LineControl1.TabIndex = 61
        Me.LineControl1.TabStop = False
        Me.LineControl1.Text = "LineControl1"
        Me.LineControl1.Thickness = 1.25!
        '
        'MetadataHelper
        '
        Me.AcceptButton = Me.SearchButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(210, Byte), Integer), CType(CType(211, Byte), Integer), CType(CType(212, Byte), Integer))
        Me.CancelButton = Me.DownloadCancelButton
        Me.ClientSize = New System.Drawing.Size(792, 668)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.OptionsButton)
        Me.Controls.Add(Me.SaveButton)
        Me.Controls.Add(Me.SearchCriteriaGroupBoxEX)
        Me.Controls.Add(Me.CurrentMetadataGroupBoxEX)
        Me.Controls.Add(Me.DownloadCancelButton)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpButton = True
        Me.HelpProvider1.SetHelpKeyword(Me, "224")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TopicId)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MetadataHelper"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.ShowInTaskbar = False
        Me.Text = "Download Metadata"
        Me.CurrentMetadataGroupBoxEX.ResumeLayout(False)
        Me.CurrentMetadataGroupBoxEX.PerformLayout()
        Me.GroupBoxEX2.ResumeLayout(False)
        Me.GroupBoxEX2.PerformLayout()
        Me.GroupBoxEX1.ResumeLayout(False)
        Me.GroupBoxEX1.PerformLayout()
        CType(Me.ArtworkResultPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ArtworkPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SearchCriteriaGroupBoxEX.ResumeLayout(False)
        Me.SearchCriteriaGroupBoxEX.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
