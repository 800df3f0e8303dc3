Imports System.IO
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Image
Imports System.Drawing.Drawing2D

Partial Public Class OptionsDialog
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checks the AAC encoder choices with iTEncoder.ValidateSettings before anything is stored.
    ''' Only when the check passes are the controls written to My.Settings and the dialog closed
    ''' with OK; otherwise the dialog stays open on the conversion tab and shows a message.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Save_Button.Click
        Dim MyEncoder As iTEncoder
        Dim OptionsOK As Boolean = False
        MyEncoder = New iTEncoder
        ' Index 3 is the only preset selection that enables the individual bitrate, sample rate,
        ' channel, VBR, optimize and HE controls, so only then can an invalid combination block
        ' the save.
        If EncoderSettingTypeComboBox.SelectedIndex = 3 Then
            OptionsOK = MyEncoder.ValidateSettings(BitRateComboBox.SelectedIndex, SampleRateComboBox.SelectedIndex, OptimizeCheckBox.Checked, UseHECheckBox.Checked)
        Else
            ' Any other preset is accepted. The individual values are still checked so that an
            ' invalid leftover combination is not saved along with it.
            OptionsOK = True
            Dim iTunesOK As Boolean = False
            iTunesOK = MyEncoder.ValidateSettings(BitRateComboBox.SelectedIndex, SampleRateComboBox.SelectedIndex, OptimizeCheckBox.Checked, UseHECheckBox.Checked)
            If Not iTunesOK Then
                ' A rejected combination is replaced without notice by bitrate index 3, sample
                ' rate index 0 and both options off, before the save below stores them.
                BitRateComboBox.SelectedIndex = 3
                SampleRateComboBox.SelectedIndex = 0
                OptimizeCheckBox.Checked = False
                UseHECheckBox.Checked = False
            End If
        End If
        If OptionsOK Then
            SaveMyControlsToMySettings()
            ' Pushes the new recent-files count into the main form's list and redraws it, so the
            ' change shows at once.
            MainForm.theMRUList.MruListLength = My.Settings.NumRecentFiles
            MainForm.theMRUList.DisplayMruList()
            ' Setting DialogResult lets the code that showed the dialog tell a save apart from a
            ' cancel.
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Else
            ' Brings the tab holding the encoder controls forward, so the user sees the fields
            ' that were rejected and reset.
            TabControlEX1.SelectTab("ConversionOptionsTabPageEX")
            Dim OptionsMsg As String
            OptionsMsg = ""
            Dim theResult As MsgBoxResult
            Dim iTunesOK As Boolean = False
            ' Uses the same four inputs as the earlier check. The result decides between reloading
            ' the conversion controls from My.Settings and forcing the same fallback combination
            ' used in the preset branch.
            iTunesOK = MyEncoder.ValidateSettings(BitRateComboBox.SelectedIndex, SampleRateComboBox.SelectedIndex, OptimizeCheckBox.Checked, UseHECheckBox.Checked)
            If iTunesOK Then
                SetConversionControlsToMySettings()
            Else
                BitRateComboBox.SelectedIndex = 3
                SampleRateComboBox.SelectedIndex = 0
                OptimizeCheckBox.Checked = False
                UseHECheckBox.Checked = False
            End If
            ' The message is built line by line with vbCrLf and shown as information only; its
            ' result is not inspected.
            OptionsMsg = "Invalid combination of AAC encoder settings." & vbCrLf
            OptionsMsg &= "The settings you specified are not supported by iTunes." & vbCrLf
            OptionsMsg &= "The settings will be reset to valid settings." & vbCrLf & vbCrLf
            OptionsMsg &= "Please modify your settings and retry."
            theResult = MessageBoxEx.MyMsgBox(OptionsMsg, MsgBoxStyle.Information, "Invalid Settings")
        End If
    End Sub

    ''' <summary>
    ''' Copies every control on the dialog into My.Settings, turning radio groups into stored
    ''' strings or numbers. It ends with SaveConversionControlsToMySettings, so conversion options
    ''' are written in the same pass.
    ''' </summary>
    Private Sub SaveMyControlsToMySettings()
        My.Settings.TrackLastUsedInputDirectory = UseLastInputDirCheckBox.Checked
        My.Settings.InitialInputDirectory = InputDirTextBox.Text
        My.Settings.TrackLastUsedOutputDirectory = UseLastOutputDirCheckBox.Checked
        My.Settings.InitialOutputDirectory = OutputDirTextBox.Text
        My.Settings.AutoReadAnnotations = AutoExtractAnnoCheckBox.Checked
        My.Settings.ShowNoArtworkError = ShowNoArtworkErrorCheckBox.Checked
        My.Settings.ShowSplashScreen = ShowSplashScreenCheckBox.Checked
        My.Settings.AutobuildOnStartup = AutoBuildOnStartupCheckBox.Checked
        My.Settings.CheckForUpdates = CheckForUpdatesCheckBox.Checked
        My.Settings.IntervalChapterNamePrefix = DefaultIntervalsPrefixComboBox.Text
        My.Settings.DefaultChapterInterval = ChapterIntervalNumericUpDown.Value
        ' These are three separate Ifs, so if none of the naming radio buttons is checked,
        ' ChapterNamingStyle keeps its previous value.
        If IndependentRadioButton.Checked Then
            My.Settings.ChapterNamingStyle = "Independent"
        End If
        If CombinedRadioButton.Checked Then
            My.Settings.ChapterNamingStyle = "Combined"
        End If
        If OutlineRadioButton.Checked Then
            My.Settings.ChapterNamingStyle = "Outline"
        End If
        My.Settings.UseLeadingZeros = LeadingZerosCheckBox.Checked
        My.Settings.ExtractChaptersFromFiles = ExtractFromFilesCheckBox.Checked
        My.Settings.OverDriveChapterHandling = ODChapSpecialHandlingCheckBox.Checked
        My.Settings.NumRecentFiles = MRUListNumericUpDown.Value
        ' Three-way choices are stored as the strings "True", "Ask" or "False". The Else makes the
        ' last radio the fallback, so any state other than the first two stores "False".
        If AddAutomaticallyRadioButton.Checked Then
            My.Settings.AddToiTunes = "True"
        ElseIf AskBeforeAddingRadioButton.Checked Then
            My.Settings.AddToiTunes = "Ask"
        Else
            My.Settings.AddToiTunes = "False"
        End If
        If FixAutomaticallyRadioButton.Checked Then
            My.Settings.FixTimescales = "True"
        ElseIf AskBeforeFixingRadioButton.Checked Then
            My.Settings.FixTimescales = "Ask"
        Else
            My.Settings.FixTimescales = "False"
        End If
        If SaveWithInputRadioButton.Checked Then
            My.Settings.SaveExtractedImages = "True"
        ElseIf AskBeforeSaveRadioButton.Checked Then
            My.Settings.SaveExtractedImages = "Ask"
        Else
            My.Settings.SaveExtractedImages = "False"
        End If
        ' The stored size comes straight from the radio chosen; anything other than 160 or 300
        ' stores 600.
        If IT160RadioButton.Checked Then
            My.Settings.ChapterImageSize = 160
        ElseIf IT300RadioButton.Checked Then
            My.Settings.ChapterImageSize = 300
        Else
            My.Settings.ChapterImageSize = 600
        End If
        If QT160RadioButton.Checked Then
            My.Settings.ChapterDisplaySize = 160
        ElseIf QT300RadioButton.Checked Then
            My.Settings.ChapterDisplaySize = 300
        Else
            My.Settings.ChapterDisplaySize = 600
        End If
        My.Settings.AutoResizeCoverArt = ResizeArtworkCheckBox.Checked
        My.Settings.CoverArtMaxSize = PixelsNumericUpDown.Value
        My.Settings.UseOverdrive = OverDriveCheckBox.Checked
        My.Settings.UseAudible = AudibleCheckBox.Checked
        My.Settings.AdjustForOvershoot = AdjustForOverShootCheckBox.Checked
        My.Settings.OvershootAdjustment = OvershootNumericUpDown.Value
        ' A checked box means the warning is shown, while the stored flag means it is hidden, so
        ' the value is inverted: checked stores False.
        If SizeWarningCheckBox.Checked Then
            My.Settings.DoNotShowSizeWarning = False
        Else
            My.Settings.DoNotShowSizeWarning = True
        End If
        My.Settings.FileChapterNamePrefix = DefaultInputFilePrefixComboBox.Text
        ' The old color is compared before it is overwritten, so the main form redraws its chapter
        ' images only when the color really changed, and only after the new color is stored.
        If My.Settings.ChapterImageBackColor <> ChapterImageBackColorPictureBox.BackColor Then
            My.Settings.ChapterImageBackColor = ChapterImageBackColorPictureBox.BackColor
            MainForm.RefreshChapterImages()
        Else
            My.Settings.ChapterImageBackColor = ChapterImageBackColorPictureBox.BackColor
        End If
        ' Stored as a SortOrder value; when neither radio is checked, SortOrder.None is stored.
        If SortAscendingRadioButton.Checked Then
            My.Settings.DefaultSort = SortOrder.Ascending
        ElseIf SortDescendingRadioButton.Checked Then
            My.Settings.DefaultSort = SortOrder.Descending
        Else
            My.Settings.DefaultSort = SortOrder.None
        End If
        SaveConversionControlsToMySettings()
    End Sub

    ''' <summary>
    ''' Nothing from the controls is written to My.Settings on this path; DialogResult is set to
    ''' Cancel before Close.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
        SetControlsToMySettings()
    End Sub

    ''' <summary>
    ''' Opens the folder browser at the path already typed. Only an OK result replaces the text;
    ''' cancelling the browser leaves it as it was.
    ''' </summary>
    Private Sub InputBrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InputBrowseButton.Click
        Dim FolderResult As System.Windows.Forms.DialogResult
        FolderBrowserDialog1.SelectedPath = InputDirTextBox.Text
        FolderBrowserDialog1.ShowNewFolderButton = True
        FolderBrowserDialog1.Description = "Select Initial Directory For Input Files"
        FolderResult = FolderBrowserDialog1.ShowDialog(MainForm)
        If FolderResult = Windows.Forms.DialogResult.OK Then
            ' User selected a folder
            InputDirTextBox.Text = FolderBrowserDialog1.SelectedPath
        End If
    End Sub

    ''' <summary>
    ''' Same flow as the input browser, but for the output folder text box.
    ''' </summary>
    Private Sub OutputBrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OutputBrowseButton.Click
        Dim FolderResult As System.Windows.Forms.DialogResult
        FolderBrowserDialog1.SelectedPath = OutputDirTextBox.Text
        FolderBrowserDialog1.ShowNewFolderButton = True
        FolderBrowserDialog1.Description = "Select Initial Directory For Output Files"
        FolderResult = FolderBrowserDialog1.ShowDialog(MainForm)
        If FolderResult = Windows.Forms.DialogResult.OK Then
            ' User selected a folder
            OutputDirTextBox.Text = FolderBrowserDialog1.SelectedPath
        End If
    End Sub

    ''' <summary>
    ''' While the last-used input folder is tracked, the fixed input folder and its browse button
    ''' are disabled; clearing the checkbox enables them again.
    ''' </summary>
    Private Sub UseLastInputDirCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UseLastInputDirCheckBox.CheckedChanged
        InputDirTextBox.Enabled = Not UseLastInputDirCheckBox.Checked
        InputBrowseButton.Enabled = Not UseLastInputDirCheckBox.Checked
    End Sub

    ''' <summary>
    ''' Same pairing for the output folder controls.
    ''' </summary>
    Private Sub UseLastOutputDirCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UseLastOutputDirCheckBox.CheckedChanged
        OutputDirTextBox.Enabled = Not UseLastOutputDirCheckBox.Checked
        OutputBrowseButton.Enabled = Not UseLastOutputDirCheckBox.Checked
    End Sub

    ''' <summary>
    ''' The pixel limit and its label can be edited only while automatic cover art resizing is on.
    ''' </summary>
    Private Sub ResizeArtworkCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ResizeArtworkCheckBox.CheckedChanged
        MaxHeightorWidthLabel.Enabled = ResizeArtworkCheckBox.Checked
        PixelsNumericUpDown.Enabled = ResizeArtworkCheckBox.Checked
    End Sub

    ''' <summary>
    ''' The overshoot amount and its label can be edited only while the adjustment checkbox is
    ''' checked.
    ''' </summary>
    Private Sub AdjustForOverShootCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AdjustForOverShootCheckBox.CheckedChanged
        OvershootLabel.Enabled = AdjustForOverShootCheckBox.Checked
        OvershootNumericUpDown.Enabled = AdjustForOverShootCheckBox.Checked
    End Sub

    ''' <summary>
    ''' The color dialog opens on the stored color, not on the picture box's pending color. A chosen
    ''' color only updates the picture box, and reaches My.Settings when Save runs.
    ''' </summary>
    Private Sub ChangeColorButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeColorButton.Click
        Dim ColorResult As System.Windows.Forms.DialogResult
        ColorDialog1.Color = My.Settings.ChapterImageBackColor
        ColorResult = ColorDialog1.ShowDialog(MainForm)
        If ColorResult = Windows.Forms.DialogResult.OK Then
            ChapterImageBackColorPictureBox.BackColor = ColorDialog1.Color
        End If
    End Sub

    ''' <summary>
    ''' Fills the conversion tab from iTunes and My.Settings. It builds a text summary of iTunes'
    ''' current encoder, enables controls by iTunes version, then loads the stored indices and
    ''' flags. The save path calls it again to reload the controls.
    ''' </summary>
    Public Sub SetConversionControlsToMySettings()
        Dim MyEncoder As New iTEncoder
        ' First get the current encoder setting strings
        Try
            ' The indices read below hold: 0 the preset name, 1 the channel mode, 2 and 3 the mono
            ' and stereo bitrates in bits per second, 4 the sample rate in Hz or "Auto", and 5 to
            ' 7 Yes/No flags for voice, VBR and HE. Any exception in this Try is swallowed; the
            ' label keeps the text built so far and the rest of the method still runs.
            Dim CurrentEncoderSettings() As String = MyEncoder.GetEncoderSettingsStrings

            ' Display the expanded name of the current encoder setting in the settings label
            SettingsLabel.Text = "Current Encoder Setting:  " & CurrentEncoderSettings(0)

            ' If the current encoder setting is custom and not one of the standard presets
            ' then also display the properties of custom encoder setting
            If CurrentEncoderSettings(0) = "Custom..." Then
                SettingsLabel.Text &= vbCrLf
                ' First display the bitrate property
                If CurrentEncoderSettings(1) = "Auto" Then
                    ' The strings are converted to numbers for the division, so "128000" / 1000
                    ' formats as "128" kbps. A non-numeric entry throws and ends up in the empty
                    ' Catch.
                    SettingsLabel.Text &= Format(CurrentEncoderSettings(3) / 1000, "0") & " kbps (Stereo)/"
                    SettingsLabel.Text &= Format(CurrentEncoderSettings(2) / 1000, "0") & " kbps (Mono), "
                ElseIf CurrentEncoderSettings(1) = "Mono" Then
                    SettingsLabel.Text &= Format(CurrentEncoderSettings(2) / 1000, "0") & " kbps (Mono), "
                ElseIf CurrentEncoderSettings(1) = "Stereo" Then
                    SettingsLabel.Text &= Format(CurrentEncoderSettings(3) / 1000, "0") & " kbps (Stereo), "
                End If
                ' Then the sample rate propery
                If CurrentEncoderSettings(4) = "Auto" Then
                    SettingsLabel.Text &= "Auto Sample Rate"
                Else
                    ' The sample rate keeps three decimals, so "44100" shows as "44.100 kHz".
                    SettingsLabel.Text &= Format(CurrentEncoderSettings(4) / 1000, "0.000") & " kHz"
                End If
                SettingsLabel.Text &= vbCrLf
                ' Finally go through all the other properties: Optimized for Voice, VBR, and High Efficiency
                If CurrentEncoderSettings(5) = "Yes" Then SettingsLabel.Text &= "Optimize for Voice"
                ' A comma is added only when an earlier flag already wrote text. For example,
                ' "Yes" at indices 5 and 7 only gives "Optimize for Voice, High Efficiency".
                If CurrentEncoderSettings(6) = "Yes" Then
                    If CurrentEncoderSettings(5) = "Yes" Then SettingsLabel.Text &= ", "
                    SettingsLabel.Text &= "VBR"
                End If
                If CurrentEncoderSettings(7) = "Yes" Then
                    If CurrentEncoderSettings(5) = "Yes" Or CurrentEncoderSettings(6) = "Yes" Then SettingsLabel.Text &= ", "
                    SettingsLabel.Text &= "High Efficiency"
                End If
            End If
        Catch
        End Try

        ' Get conversion output directory settings
        UseSourceDirCheckBox.Checked = My.Settings.UseSourceDirectory
        ' Mirrors UseSourceDirCheckBox_CheckedChanged, so the enabled state is right even when the
        ' assignment above left the checked value unchanged and raised no event.
        ConvertDirTextBox.Enabled = Not UseSourceDirCheckBox.Checked
        BrowseConvertDirButton.Enabled = Not UseSourceDirCheckBox.Checked
        ConvertDirTextBox.Text = My.Settings.ConversionOutputDirectory

        ' Get the current iTunes version
        iTunesVersionLabel.Text = "iTunes Version:  " & MyEncoder.GetiTunesVersion()
        ' Make encoder setting choices only available if iTunes version is 7.3 or later
        If MyEncoder.GetiTunesMMVersion >= 7.3 Then
            AACEncoderSettingsGroupBoxEX.Enabled = True
        Else
            AACEncoderSettingsGroupBoxEX.Enabled = False
        End If

        ' Encoder Settings
        EncoderSettingTypeComboBox.SelectedIndex = My.Settings.AACPreset
        ' Repeats the enabling done in EncoderSettingTypeComboBox_SelectedIndexChanged, because
        ' assigning an index equal to the current one raises no SelectedIndexChanged event.
        If EncoderSettingTypeComboBox.SelectedIndex = 3 Then
            BitRateComboBox.Enabled = True
            SampleRateComboBox.Enabled = True
            ChannelsComboBox.Enabled = True
            UseVBRCheckBox.Enabled = True
            OptimizeCheckBox.Enabled = True
            UseHECheckBox.Enabled = True
        Else
            BitRateComboBox.Enabled = False
            SampleRateComboBox.Enabled = False
            ChannelsComboBox.Enabled = False
            UseVBRCheckBox.Enabled = False
            OptimizeCheckBox.Enabled = False
            UseHECheckBox.Enabled = False
        End If
        ' These assignments can raise the bitrate, sample rate and channel change handlers. Those
        ' handlers only validate when the form-level ValidateSettings flag is True.
        BitRateComboBox.SelectedIndex = My.Settings.StereoBitRateIndex
        SampleRateComboBox.SelectedIndex = My.Settings.SampleRateIndex
        ChannelsComboBox.SelectedIndex = My.Settings.ChannelsIndex
        UseVBRCheckBox.Checked = My.Settings.UseVBR
        OptimizeCheckBox.Checked = My.Settings.OptimizeForVoice

        ' iTunes 9.0 supports High Efficiency AAC encoding
        If MyEncoder.GetiTunesMajorVersion >= 9 Then
            HENotesLabel.Visible = True
            UseHECheckBox.Visible = True
            ' From version 9 on, the stored HE choice is shown. Below 9 the box is hidden and
            ' unchecked, so the next Save stores UseHE as False.
            UseHECheckBox.Checked = My.Settings.UseHE
        Else
            HENotesLabel.Visible = False
            UseHECheckBox.Visible = False
            UseHECheckBox.Checked = False
        End If

        ' iTunes encoder options
        If My.Settings.ForceConversion Then
            ' UseiTunesEncoderSettings can be edited only while forced conversion is on, matching
            ' ForceConversionCheckBox_CheckedChanged.
            ForceConversionCheckBox.Checked = True
            UseiTunesEncoderSettingsCheckBox.Enabled = True
            UseiTunesEncoderSettingsCheckBox.Checked = My.Settings.UseiTunesEncoderSettings
        Else
            ForceConversionCheckBox.Checked = False
            UseiTunesEncoderSettingsCheckBox.Enabled = False
        End If
        ' Runs in both branches, after the ForceConversion assignment and any CheckedChanged it
        ' raised, so the box ends up holding the stored value whether or not it is enabled.
        UseiTunesEncoderSettingsCheckBox.Checked = My.Settings.UseiTunesEncoderSettings
        KeepiTunesOpenAfterConvCheckBox.Checked = My.Settings.KeepiTunesOpenAfterConversion
    End Sub

    ''' <summary>
    ''' Writes the conversion tab's controls to My.Settings. Combo boxes are stored as selected
    ''' indices, not text, so the stored values stay tied to the order of items in each list; a
    ''' combo with no selection stores -1.
    ''' </summary>
    Public Sub SaveConversionControlsToMySettings()
        ' Save output directory settings
        My.Settings.UseSourceDirectory = UseSourceDirCheckBox.Checked
        My.Settings.ConversionOutputDirectory = ConvertDirTextBox.Text

        ' Save conversion encoding settings
        My.Settings.AACPreset = EncoderSettingTypeComboBox.SelectedIndex
        My.Settings.StereoBitRateIndex = BitRateComboBox.SelectedIndex
        My.Settings.SampleRateIndex = SampleRateComboBox.SelectedIndex
        My.Settings.ChannelsIndex = ChannelsComboBox.SelectedIndex
        My.Settings.UseVBR = UseVBRCheckBox.Checked
        My.Settings.OptimizeForVoice = OptimizeCheckBox.Checked
        My.Settings.UseHE = UseHECheckBox.Checked

        ' Save iTunes encoder options
        My.Settings.ForceConversion = ForceConversionCheckBox.Checked
        My.Settings.UseiTunesEncoderSettings = UseiTunesEncoderSettingsCheckBox.Checked

        ' Save the choice to keep iTunes open after coversion (or the choice to quit and reopen iTunes on progress dialog)
        My.Settings.KeepiTunesOpenAfterConversion = KeepiTunesOpenAfterConvCheckBox.Checked
    End Sub
    ''' <summary>
    ''' Enables the individual encoder controls only for preset index 3. Every other preset greys
    ''' them out but keeps their values, which are still saved.
    ''' </summary>
    Private Sub EncoderSettingTypeComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EncoderSettingTypeComboBox.SelectedIndexChanged
        If EncoderSettingTypeComboBox.SelectedIndex = 3 Then
            BitRateComboBox.Enabled = True
            SampleRateComboBox.Enabled = True
            ChannelsComboBox.Enabled = True
            UseVBRCheckBox.Enabled = True
            OptimizeCheckBox.Enabled = True
            UseHECheckBox.Enabled = True
        Else
            BitRateComboBox.Enabled = False
            SampleRateComboBox.Enabled = False
            ChannelsComboBox.Enabled = False
            UseVBRCheckBox.Enabled = False
            OptimizeCheckBox.Enabled = False
            UseHECheckBox.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Records the bitrate index held when the combo box gains focus, in the form-level
    ''' CurrentBitrateIndex.
    ''' </summary>
    Private Sub BitRateComboBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles BitRateComboBox.Enter
        CurrentBitrateIndex = BitRateComboBox.SelectedIndex
    End Sub

    ''' <summary>
    ''' Checks the settings live while they are edited. When the ValidateSettings flag is set and
    ''' the preset index is 3, an invalid combination shows SettingsErrorLabel and beeps, and a
    ''' valid one hides the label. Nothing is changed or blocked here; blocking happens in
    ''' OK_Button_Click.
    ''' </summary>
    Private Sub BitRateComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BitRateComboBox.SelectedIndexChanged
        If ValidateSettings Then
            Dim SettingsOK As Boolean = False
            If EncoderSettingTypeComboBox.SelectedIndex = 3 Then
                Dim MyEncoder As New iTEncoder
                SettingsOK = MyEncoder.ValidateSettings(BitRateComboBox.SelectedIndex, SampleRateComboBox.SelectedIndex, OptimizeCheckBox.Checked, UseHECheckBox.Checked)
                If Not SettingsOK Then
                    SettingsErrorLabel.Visible = True
                    Beep()
                Else
                    SettingsErrorLabel.Visible = False
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Records the channel index held when the combo box gains focus, in CurrentChannelsIndex.
    ''' </summary>
    Private Sub ChannelsComboBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChannelsComboBox.Enter
        CurrentChannelsIndex = ChannelsComboBox.SelectedIndex
    End Sub

    ''' <summary>
    ''' The same live check, run when the channel choice changes; the channel index itself is not
    ''' among the values passed to ValidateSettings.
    ''' </summary>
    Private Sub ChannelsComboBox_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChannelsComboBox.SelectedValueChanged
        If ValidateSettings Then
            Dim SettingsOK As Boolean = False
            If EncoderSettingTypeComboBox.SelectedIndex = 3 Then
                Dim MyEncoder As New iTEncoder
                SettingsOK = MyEncoder.ValidateSettings(BitRateComboBox.SelectedIndex, SampleRateComboBox.SelectedIndex, OptimizeCheckBox.Checked, UseHECheckBox.Checked)
                If Not SettingsOK Then
                    SettingsErrorLabel.Visible = True
                    Beep()
                Else
                    SettingsErrorLabel.Visible = False
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Records the sample rate index held on focus, in CurrentSampleRateIndex.
    ''' </summary>
    Private Sub SampleRateComboBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles SampleRateComboBox.Enter
        CurrentSampleRateIndex = SampleRateComboBox.SelectedIndex
    End Sub

    ''' <summary>
    ''' The same live check as for the bitrate, run when the sample rate choice changes.
    ''' </summary>
    Private Sub SampleRateComboBox_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SampleRateComboBox.SelectedValueChanged
        If ValidateSettings Then
            Dim SettingsOK As Boolean = False
            If EncoderSettingTypeComboBox.SelectedIndex = 3 Then
                Dim MyEncoder As New iTEncoder
                SettingsOK = MyEncoder.ValidateSettings(BitRateComboBox.SelectedIndex, SampleRateComboBox.SelectedIndex, OptimizeCheckBox.Checked, UseHECheckBox.Checked)
                If Not SettingsOK Then
                    SettingsErrorLabel.Visible = True
                    Beep()
                Else
                    SettingsErrorLabel.Visible = False
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Records the HE checkbox state held on focus, in CurrentUseHEChecked.
    ''' </summary>
    Private Sub UseHECheckBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles UseHECheckBox.Enter
        CurrentUseHEChecked = UseHECheckBox.Checked
    End Sub

    ''' <summary>
    ''' The same live check, run when HE is toggled. It also runs when
    ''' SetConversionControlsToMySettings assigns the box, if the ValidateSettings flag is True.
    ''' </summary>
    Private Sub UseHECheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UseHECheckBox.CheckedChanged
        If ValidateSettings Then
            Dim SettingsOK As Boolean = False
            If EncoderSettingTypeComboBox.SelectedIndex = 3 Then
                Dim MyEncoder As New iTEncoder
                SettingsOK = MyEncoder.ValidateSettings(BitRateComboBox.SelectedIndex, SampleRateComboBox.SelectedIndex, OptimizeCheckBox.Checked, UseHECheckBox.Checked)
                If Not SettingsOK Then
                    SettingsErrorLabel.Visible = True
                    Beep()
                Else
                    SettingsErrorLabel.Visible = False
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Places the dialog over the centre of MainForm, then pulls it back inside the working area of
    ''' the screen it lands on.
    ''' </summary>
    Public Sub CenterMe()
        ' Ensure that MainForm is not minimized before trying to center this form to MainForm,
        ' since this form will also appear minimized (don't know if this is a bug in .NET 2.0 or not)
        If MainForm.WindowState = FormWindowState.Minimized Then MainForm.WindowState = FormWindowState.Normal

        ' First center this form in the main form
        Dim FormMainPoint As Point = MainForm.Location
        Dim FormMainWidth As Integer
        Dim FormMainHeight As Integer
        Dim x As Integer = FormMainPoint.X
        Dim y As Integer = FormMainPoint.Y
        FormMainWidth = MainForm.Width
        FormMainHeight = MainForm.Height
        ' Dividing with / gives Doubles, which are rounded when stored in the Integer. For
        ' example, with MainForm at (100, 50) and 800 by 600, and a 400 by 300 dialog: splashx =
        ' 100 + 400 - 200 = 300 and splashy = 50 + 300 - 150 = 200.
        Dim splashx As Integer = x + (FormMainWidth / 2) - (Me.Width / 2)
        Dim splashy As Integer = y + (FormMainHeight / 2) - (Me.Height / 2)
        Me.Location = New Point(splashx, splashy)

        ' Then make sure that the form is completely on the screen (also covers the case when
        ' the parent window is not showing on the screen)
        Me.TopLevel = True
        Dim ThisScreen As Screen = Screen.FromControl(Me)
        ' The working-area right and bottom edges serve as the right and bottom limits. For example,
        ' with a right edge of 1920, Left 1700 and Width 400: 2100 >= 1920, so Left becomes 1520.
        If Me.Left + Me.Width >= ThisScreen.WorkingArea.Right Then 'should the form go off the right side of the screen
            Me.Left = ThisScreen.WorkingArea.Right - Me.Width ' lets slide the form back on the screen
        End If
        If Me.Top + Me.Height >= ThisScreen.WorkingArea.Bottom Then 'should the form go off the bottom of the screen
            Me.Top = ThisScreen.WorkingArea.Bottom - Me.Height ' lets slide the form back on the screen
        End If
        ' The left and top clamps run last, so a dialog larger than the working area keeps its
        ' top-left corner visible.
        If Me.Left < ThisScreen.WorkingArea.Left Then Me.Left = ThisScreen.WorkingArea.Left
        If Me.Top < ThisScreen.WorkingArea.Top Then Me.Top = ThisScreen.WorkingArea.Top
    End Sub

    ''' <summary>
    ''' Clears the main form's recent-files list at once; cancelling the dialog afterwards does not
    ''' bring it back.
    ''' </summary>
    Private Sub ClearMRUButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearMRUButton.Click
        MainForm.theMRUList.ClearList()
    End Sub

    ''' <summary>
    ''' Same folder browser flow as the other browse buttons, but the conversion folder text always
    ''' ends with a directory separator.
    ''' </summary>
    Private Sub BrowseConvertDirButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseConvertDirButton.Click
        Dim FolderResult As System.Windows.Forms.DialogResult
        FolderBrowserDialog1.SelectedPath = ConvertDirTextBox.Text
        FolderBrowserDialog1.ShowNewFolderButton = True
        FolderBrowserDialog1.Description = "Select Output Directory For Converted Files"
        FolderResult = FolderBrowserDialog1.ShowDialog(MainForm)
        If FolderResult = Windows.Forms.DialogResult.OK Then
            ' User selected a folder
            If FolderBrowserDialog1.SelectedPath.Substring(FolderBrowserDialog1.SelectedPath.Length - 1, 1) <> System.IO.Path.DirectorySeparatorChar Then
                ConvertDirTextBox.Text = FolderBrowserDialog1.SelectedPath & System.IO.Path.DirectorySeparatorChar
            Else
                ConvertDirTextBox.Text = FolderBrowserDialog1.SelectedPath
            End If
        End If
    End Sub

    ''' <summary>
    ''' The conversion folder and its browse button are editable only when output does not go to the
    ''' source folder.
    ''' </summary>
    Private Sub UseSourceDirCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseSourceDirCheckBox.CheckedChanged
        ConvertDirTextBox.Enabled = Not UseSourceDirCheckBox.Checked
        BrowseConvertDirButton.Enabled = Not UseSourceDirCheckBox.Checked
    End Sub

    ''' <summary>
    ''' CheckedChanged fires both for the button losing the check and for the one gaining it, so
    ''' each handler acts only when its own button is checked. Outline disables leading zeros; the
    ''' other two styles enable it again.
    ''' </summary>
    Private Sub OutlineRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OutlineRadioButton.CheckedChanged
        If OutlineRadioButton.Checked Then
            LeadingZerosCheckBox.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Combined naming allows leading zeros again after Outline disabled them.
    ''' </summary>
    Private Sub CombinedRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CombinedRadioButton.CheckedChanged
        If CombinedRadioButton.Checked Then
            LeadingZerosCheckBox.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Independent naming also allows leading zeros again.
    ''' </summary>
    Private Sub IndependentRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IndependentRadioButton.CheckedChanged
        If IndependentRadioButton.Checked Then
            LeadingZerosCheckBox.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Unchecking forced conversion also clears UseiTunesEncoderSettings, so a later Save stores
    ''' False for it.
    ''' </summary>
    Private Sub ForceConversionCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ForceConversionCheckBox.CheckedChanged
        If ForceConversionCheckBox.Checked Then
            UseiTunesEncoderSettingsCheckBox.Enabled = True
        Else
            UseiTunesEncoderSettingsCheckBox.Enabled = False
            UseiTunesEncoderSettingsCheckBox.Checked = False
        End If
    End Sub
End Class
