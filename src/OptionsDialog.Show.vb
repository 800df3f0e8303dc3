Partial Public Class OptionsDialog
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

    Public Sub New()
        ' The flag is cleared before InitializeComponent, so it is already off while the designer
        ' creates and sets up the controls. It goes back on only at the end of
        ' SetControlsToMySettings, once every control holds its stored value.
        Me.ValidateSettings = False
        InitializeComponent()
        'Initialize stuff based on current settings
        Me.SettingsErrorLabel.Visible = False
        ' Settings are loaded once, here in the constructor. None of the ShowDialog methods below
        ' call this again.
        Me.SetControlsToMySettings()
    End Sub

    ''' <summary>
    ''' Copies My.Settings into the controls, and repairs the multi-choice settings it does not
    ''' recognise by writing a default back into My.Settings. Those writes change only the in-memory
    ''' settings; nothing here calls Save. String matches use the = operator. With the default
    ''' binary comparison this is case-sensitive, so a stored "outline" is not taken as "Outline".
    ''' It falls to the default branch instead.
    ''' </summary>
    Private Sub SetControlsToMySettings()
        Me.ValidateSettings = False
        'Program Options 
        Me.TabControlEX1.SelectedIndex = 0 'set to program options tab
        Me.UseLastInputDirCheckBox.Checked = My.Settings.TrackLastUsedInputDirectory
        ' The text box and Browse button are disabled while the last-used directory is being
        ' tracked. The stored directory is still loaded into the box, so it is kept if the user
        ' unticks the option.
        Me.InputDirTextBox.Enabled = Not Me.UseLastInputDirCheckBox.Checked
        Me.InputBrowseButton.Enabled = Not Me.UseLastInputDirCheckBox.Checked
        Me.InputDirTextBox.Text = My.Settings.InitialInputDirectory
        Me.UseLastOutputDirCheckBox.Checked = My.Settings.TrackLastUsedOutputDirectory
        Me.OutputDirTextBox.Enabled = Not Me.UseLastOutputDirCheckBox.Checked
        Me.OutputBrowseButton.Enabled = Not Me.UseLastOutputDirCheckBox.Checked
        Me.OutputDirTextBox.Text = My.Settings.InitialOutputDirectory
        Me.AutoBuildOnStartupCheckBox.Checked = My.Settings.AutobuildOnStartup
        Me.ShowSplashScreenCheckBox.Checked = My.Settings.ShowSplashScreen
        Me.CheckForUpdatesCheckBox.Checked = My.Settings.CheckForUpdates
        Me.AutoExtractAnnoCheckBox.Checked = My.Settings.AutoReadAnnotations
        Me.ShowNoArtworkErrorCheckBox.Checked = My.Settings.ShowNoArtworkError
        ' The sense is inverted here: a ticked box means the warning is shown, while the stored
        ' setting records that it is not.
        Me.SizeWarningCheckBox.Checked = Not My.Settings.DoNotShowSizeWarning
        ' Each NumericUpDown.Value assignment in this method needs the stored number to lie within
        ' that control's Minimum and Maximum. NumericUpDown rejects any value outside that range,
        ' and no clamping is done here.
        Me.MRUListNumericUpDown.Value = My.Settings.NumRecentFiles
        Me.DefaultInputFilePrefixComboBox.Text = My.Settings.FileChapterNamePrefix
        Me.DefaultIntervalsPrefixComboBox.Text = My.Settings.IntervalChapterNamePrefix
        Me.ChapterIntervalNumericUpDown.Value = My.Settings.DefaultChapterInterval
        ' Leading zeros can be set only for the Combined and Independent styles. For Outline the
        ' box is disabled, but its checked state is still loaded below.
        If My.Settings.ChapterNamingStyle = "Combined" Then
            Me.IndependentRadioButton.Checked = False
            Me.CombinedRadioButton.Checked = True
            Me.OutlineRadioButton.Checked = False
            Me.LeadingZerosCheckBox.Enabled = True
        ElseIf My.Settings.ChapterNamingStyle = "Outline" Then
            Me.IndependentRadioButton.Checked = False
            Me.CombinedRadioButton.Checked = False
            Me.OutlineRadioButton.Checked = True
            Me.LeadingZerosCheckBox.Enabled = False
        Else
            Me.IndependentRadioButton.Checked = True
            Me.CombinedRadioButton.Checked = False
            Me.OutlineRadioButton.Checked = False
            Me.LeadingZerosCheckBox.Enabled = True
            ' Any unrecognised style ends up as Independent. For example, "Tree" selects the
            ' Independent button and rewrites the setting to "Independent". The guard skips the
            ' write when the value is already "Independent".
            If (My.Settings.ChapterNamingStyle <> "Independent") Then My.Settings.ChapterNamingStyle = "Independent"
        End If
        Me.LeadingZerosCheckBox.Checked = My.Settings.UseLeadingZeros
        Me.ExtractFromFilesCheckBox.Checked = My.Settings.ExtractChaptersFromFiles
        Me.ODChapSpecialHandlingCheckBox.Checked = My.Settings.OverDriveChapterHandling
        ' AddToiTunes holds one of three strings: "True", "Ask" or "False". Anything else,
        ' including an empty string or "Yes", selects Do Not Add and is rewritten to "False".
        If My.Settings.AddToiTunes = "True" Then
            Me.AddAutomaticallyRadioButton.Checked = True
            Me.AskBeforeAddingRadioButton.Checked = False
            Me.DoNotAddRadioButton.Checked = False
        ElseIf My.Settings.AddToiTunes = "Ask" Then
            Me.AddAutomaticallyRadioButton.Checked = False
            Me.AskBeforeAddingRadioButton.Checked = True
            Me.DoNotAddRadioButton.Checked = False
        Else
            Me.AddAutomaticallyRadioButton.Checked = False
            Me.AskBeforeAddingRadioButton.Checked = False
            Me.DoNotAddRadioButton.Checked = True
            If (My.Settings.AddToiTunes <> "False") Then My.Settings.AddToiTunes = "False"
        End If
        ' A new iTEncoder is created here only to read iTunesDetected. When iTunes is not
        ' detected, the whole group is disabled, but its radio buttons still show the stored
        ' choice.
        Dim currentEncoder As New iTEncoder()
        If currentEncoder.iTunesDetected Then Me.AddToiTunesGroupBoxEX.Enabled = True Else Me.AddToiTunesGroupBoxEX.Enabled = False
        'Auto Fix Timescales
        If My.Settings.FixTimescales = "True" Then
            Me.FixAutomaticallyRadioButton.Checked = True
            Me.AskBeforeFixingRadioButton.Checked = False
            Me.DoNotFixRadioButton.Checked = False
        ElseIf My.Settings.FixTimescales = "Ask" Then
            Me.FixAutomaticallyRadioButton.Checked = False
            Me.AskBeforeFixingRadioButton.Checked = True
            Me.DoNotFixRadioButton.Checked = False
        Else 'default
            ' FixTimescales follows the same three-string rule as AddToiTunes. Unknown values
            ' become "False".
            Me.FixAutomaticallyRadioButton.Checked = False
            Me.AskBeforeFixingRadioButton.Checked = False
            Me.DoNotFixRadioButton.Checked = True
            If (My.Settings.FixTimescales <> "False") Then My.Settings.FixTimescales = "False"
        End If
        'Cover Art Settings
        Me.ResizeArtworkCheckBox.Checked = My.Settings.AutoResizeCoverArt
        ' The size label and spinner are enabled only when resizing is on. The stored pixel size
        ' is loaded either way.
        Me.MaxHeightorWidthLabel.Enabled = Me.ResizeArtworkCheckBox.Checked
        Me.PixelsNumericUpDown.Enabled = Me.ResizeArtworkCheckBox.Checked
        Me.PixelsNumericUpDown.Value = My.Settings.CoverArtMaxSize
        'Online Info Settings
        Me.OverDriveCheckBox.Checked = My.Settings.UseOverdrive
        Me.AudibleCheckBox.Checked = My.Settings.UseAudible
        'Chapters Settings
        Me.AdjustForOverShootCheckBox.Checked = My.Settings.AdjustForOvershoot
        ' The same pattern applies here: the overshoot amount is loaded even while its controls
        ' are disabled.
        Me.OvershootLabel.Enabled = Me.AdjustForOverShootCheckBox.Checked
        Me.OvershootNumericUpDown.Enabled = Me.AdjustForOverShootCheckBox.Checked
        Me.OvershootNumericUpDown.Value = My.Settings.OvershootAdjustment
        'Extracted Chapter Images Settings
        Me.ChapterImageBackColorPictureBox.BackColor = My.Settings.ChapterImageBackColor
        ' SaveExtractedImages uses the "True", "Ask" and "False" strings as well, and falls back
        ' to "False".
        If My.Settings.SaveExtractedImages = "True" Then
            Me.SaveWithInputRadioButton.Checked = True
            Me.AskBeforeSaveRadioButton.Checked = False
            Me.DoNotSaveRadioButton.Checked = False
        ElseIf My.Settings.SaveExtractedImages = "Ask" Then
            Me.SaveWithInputRadioButton.Checked = False
            Me.AskBeforeSaveRadioButton.Checked = True
            Me.DoNotSaveRadioButton.Checked = False
        Else 'default
            Me.SaveWithInputRadioButton.Checked = False
            Me.AskBeforeSaveRadioButton.Checked = False
            Me.DoNotSaveRadioButton.Checked = True
            If (My.Settings.SaveExtractedImages <> "False") Then My.Settings.SaveExtractedImages = "False"
        End If
        'chapter image bestfit size default: 300 x 300
        If My.Settings.ChapterImageSize = 160 Then
            Me.IT160RadioButton.Checked = True
            Me.IT300RadioButton.Checked = False
            Me.IT600RadioButton.Checked = False
        ElseIf My.Settings.ChapterImageSize = 300 Then
            Me.IT160RadioButton.Checked = False
            Me.IT300RadioButton.Checked = True
            Me.IT600RadioButton.Checked = False
        ElseIf My.Settings.ChapterImageSize = 600 Then
            Me.IT160RadioButton.Checked = False
            Me.IT300RadioButton.Checked = False
            Me.IT600RadioButton.Checked = True
        Else 'default
            ' Only 160, 300 and 600 are accepted. A stored 200, for example, is replaced by 300,
            ' and the 300 button is selected. No guard is needed here, because this branch runs
            ' only when the value already differs from 300.
            My.Settings.ChapterImageSize = 300 'default
            Me.IT160RadioButton.Checked = False
            Me.IT300RadioButton.Checked = True
            Me.IT600RadioButton.Checked = False
        End If
        'ch preview btn size default: 300 x 300
        If My.Settings.ChapterDisplaySize = 160 Then
            Me.QT160RadioButton.Checked = True
            Me.QT300RadioButton.Checked = False
            Me.QT600RadioButton.Checked = False
        ElseIf My.Settings.ChapterDisplaySize = 300 Then
            Me.QT160RadioButton.Checked = False
            Me.QT300RadioButton.Checked = True
            Me.QT600RadioButton.Checked = False
        ElseIf My.Settings.ChapterDisplaySize = 600 Then
            Me.QT160RadioButton.Checked = False
            Me.QT300RadioButton.Checked = False
            Me.QT600RadioButton.Checked = True
        Else 'default
            ' The preview size is checked separately from ChapterImageSize. A pair such as 600 and
            ' 160 is kept as it is, and only a value outside the three sizes is reset to 300.
            My.Settings.ChapterDisplaySize = 300
            Me.QT160RadioButton.Checked = False
            Me.QT300RadioButton.Checked = True
            Me.QT600RadioButton.Checked = False
        End If
        'Run Job Settings
        If My.Settings.DefaultSort = SortOrder.Ascending Then
            ' DefaultSort is compared against the Windows Forms SortOrder values. Any value other
            ' than Ascending or Descending selects Do Not Sort and is stored as SortOrder.None.
            Me.SortAscendingRadioButton.Checked = True
            Me.SortDescendingRadioButton.Checked = False
            Me.DoNotSortRadioButton.Checked = False
        ElseIf My.Settings.DefaultSort = SortOrder.Descending Then
            Me.SortAscendingRadioButton.Checked = False
            Me.SortDescendingRadioButton.Checked = True
            Me.DoNotSortRadioButton.Checked = False
        Else
            Me.SortAscendingRadioButton.Checked = False
            Me.SortDescendingRadioButton.Checked = False
            Me.DoNotSortRadioButton.Checked = True
            If (My.Settings.DefaultSort <> SortOrder.None) Then My.Settings.DefaultSort = SortOrder.None
        End If
        ' The conversion controls are loaded while the flag is still off. They must come before
        ' the next line, or validation would already be active while those controls change.
        Me.SetConversionControlsToMySettings()
        Me.ValidateSettings = True
    End Sub

    ''' <summary>
    ''' ShowDialog blocks until the dialog closes, so ForceConversionCheckBox stays disabled exactly
    ''' as long as the dialog is open. It is re-enabled afterwards, so a later call to another Show
    ''' method finds it usable. The dialog's owner is the main form.
    ''' </summary>
    Public Sub ShowDialogWithEncoderTab()
        Me.CenterMe()
        Me.ForceConversionCheckBox.Enabled = False
        Me.TabControlEX1.SelectTab("ConversionOptionsTabPageEX")
        Me.ShowDialog(My.Forms.MainForm)
        Me.ForceConversionCheckBox.Enabled = True
    End Sub

    ''' <summary>
    ''' The advanced options and the AAC encoder settings are both disabled while the dialog is
    ''' open, which leaves the other conversion options editable. Both are restored after the modal
    ''' call returns.
    ''' </summary>
    Public Sub ShowDialogWithLockedEncoderTab()
        Me.CenterMe()
        Me.AdvancedOptionsGroupBoxEX.Enabled = False
        Me.AACEncoderSettingsGroupBoxEX.Enabled = False
        Me.TabControlEX1.SelectTab("ConversionOptionsTabPageEX")
        Me.ShowDialog(My.Forms.MainForm)
        Me.AdvancedOptionsGroupBoxEX.Enabled = True
        Me.AACEncoderSettingsGroupBoxEX.Enabled = True
    End Sub

    Public Sub ShowDialogCentered()
        Me.CenterMe()
        ' This call starts on the general tab and makes sure the advanced options are enabled. It
        ' leaves ForceConversionCheckBox and the AAC group untouched, because the other two
        ' methods restore those themselves once their dialog closes.
        Me.AdvancedOptionsGroupBoxEX.Enabled = True
        Me.TabControlEX1.SelectTab("ProgramOptionsTabPageEX")
        Me.ShowDialog(My.Forms.MainForm)
    End Sub

End Class
