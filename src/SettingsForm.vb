''' <summary>
''' Shows the encoder settings read from iTEncoder in two forms: a text summary in SettingsLabel
''' built from strings, and control selections built from integer indices that line up with the
''' designer's fixed item lists.
''' </summary>
Public Class SettingsForm

    Public Sub New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Each constructor run and each Update click creates its own iTEncoder; the form keeps no
        ' encoder object between them.
        Dim iTunesEncoder As New iTEncoder
        ' Read by position: (0) preset name, (1) channels mode, (2) mono bit rate, (3) stereo bit
        ' rate, (4) sample rate or "Auto", then "Yes" flags for voice (5), VBR (6) and High
        ' Efficiency (7).
        Dim eSettingString() As String
        ' Read by position: (0) equals 1 when the remaining values are usable, (1) preset index,
        ' (2) bit rate index, (3) sample rate index, (4) channels index, (5) to (7) nonzero flags
        ' for VBR, voice and High Efficiency.
        Dim eSettingNumbers() As Integer

        ' Initialize the form with the current iTunes settings

        ' Get the encoder settings
        eSettingString = iTunesEncoder.GetEncoderSettingsStrings()

        ' Show the current preset
        SettingsLabel.Text = "Current Encoder Setting:  " + eSettingString(0)

        ' Check to see if the settings are set to "Custom"
        If (eSettingString(0) = "Custom...") Then
            ' Yup, the current setting is custom - show the custom settings

            ' Line feed
            SettingsLabel.Text = SettingsLabel.Text & vbNewLine

            ' With channels on Auto both rates are shown; a channels value other than Auto, Mono
            ' or Stereo adds no bit rate text at all.
            If eSettingString(1) = "Auto" Then
                ' Rates arrive in bits per second: "128000" divided by 1000 and formatted "0"
                ' gives "128 kbps(Stereo)/".
                SettingsLabel.Text = SettingsLabel.Text & Format(CDbl(eSettingString(3)) / 1000, "0") & " kbps(Stereo)/"
                SettingsLabel.Text = SettingsLabel.Text & Format(CDbl(eSettingString(2)) / 1000, "0") & " kbps(Mono), "
            ElseIf eSettingString(1) = "Mono" Then
                SettingsLabel.Text = SettingsLabel.Text & Format(CDbl(eSettingString(2)) / 1000, "0") & " kbps(Mono), "
            ElseIf eSettingString(1) = "Stereo" Then
                SettingsLabel.Text = SettingsLabel.Text & Format(CDbl(eSettingString(3)) / 1000, "0") & " kbps(Stereo), "
            End If

            If eSettingString(4) = "Auto" Then
                SettingsLabel.Text = SettingsLabel.Text & "Auto Sample Rate"
            Else
                ' A sample rate of "44100" becomes 44.1 and formats as "44.100 kHz", the same
                ' style as the SampleRateComboBox items.
                SettingsLabel.Text = SettingsLabel.Text & Format(CDbl(eSettingString(4)) / 1000, "0.000") & " kHz"
            End If

            ' Line feed
            SettingsLabel.Text = SettingsLabel.Text & vbNewLine

            ' Optimize for Voice
            If eSettingString(5) = "Yes" Then
                SettingsLabel.Text = SettingsLabel.Text & "Optimize for Voice"
            End If

            ' Use VBR
            If eSettingString(6) = "Yes" Then
                ' A comma goes in only when an earlier option was already written, so VBR alone
                ' reads "VBR" and voice plus VBR reads "Optimize for Voice, VBR".
                If eSettingString(5) = "Yes" Then
                    SettingsLabel.Text = SettingsLabel.Text & ", "
                End If
                SettingsLabel.Text = SettingsLabel.Text & "VBR"
            End If

            ' Use HE
            If eSettingString(7) = "Yes" Then
                ' High Efficiency is preceded by a comma if either voice or VBR was written before
                ' it.
                If (eSettingString(5) = "Yes" Or eSettingString(6) = "Yes") Then
                    SettingsLabel.Text = SettingsLabel.Text & ", "
                End If
                SettingsLabel.Text = SettingsLabel.Text & "High Efficency"
            End If
        End If

        ' Show the iTunes version
        iTunesVersionLabel.Text = "iTunes Version:  " + iTunesEncoder.GetiTunesVersion

        ' Initialize the current encoder settings information for the controls
        eSettingNumbers = iTunesEncoder.GetEncoderSettingsForControls
        ' Any other flag value skips the stored indices and falls back to fixed defaults below.
        If eSettingNumbers(0) = 1 Then
            ' Setting SelectedIndex raises SelectedIndexChanged, so the handler below has already
            ' set the enabled state by the time the block that follows runs; index 3 is
            ' "Custom...".
            EncoderSettingTypeComboBox.SelectedIndex = eSettingNumbers(1)

            ' Set certain control on or off according to if the encoder setting type is "Custom"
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

            ' Display the current bit rate
            BitRateComboBox.SelectedIndex = eSettingNumbers(2)

            ' Display the current sample rate
            SampleRateComboBox.SelectedIndex = eSettingNumbers(3)

            ' Display the current channels
            ChannelsComboBox.SelectedIndex = eSettingNumbers(4)

            ' Display the current VBR setting
            If eSettingNumbers(5) Then
                ' The array holds integers, so any nonzero value counts as True here.
                UseVBRCheckBox.Checked = True
            Else
                UseVBRCheckBox.Checked = False
            End If

            ' Display the current optimize for voice setting
            If eSettingNumbers(6) Then
                OptimizeCheckBox.Checked = True
            Else
                OptimizeCheckBox.Checked = False
            End If

            ' Display the current HE setting
            If eSettingNumbers(7) Then
                UseHECheckBox.Checked = True
            Else
                UseHECheckBox.Checked = False
            End If
        Else
            ' Defaults: preset index 1 ("iTunes Plus"), bit rate index 3 ("32 kbps"), Auto sample
            ' rate and channels, all options off, and the custom controls disabled.
            EncoderSettingTypeComboBox.SelectedIndex = 1
            BitRateComboBox.SelectedIndex = 3
            SampleRateComboBox.SelectedIndex = 0
            ChannelsComboBox.SelectedIndex = 0
            UseVBRCheckBox.Checked = False
            OptimizeCheckBox.Checked = False
            UseHECheckBox.Checked = False
            BitRateComboBox.Enabled = False
            SampleRateComboBox.Enabled = False
            ChannelsComboBox.Enabled = False
            UseVBRCheckBox.Enabled = False
            OptimizeCheckBox.Enabled = False
            UseHECheckBox.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Collects the control values, validates them only for the custom preset, then either shows a
    ''' message and leaves the form open or pushes the values to iTunes and closes the form.
    ''' </summary>
    Private Sub UpdateSettingsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpdateSettingsButton.Click
        ' Change the my iTunes AAC encoder settings to the selected user choices - only if 
        ' a valid combination of settings is found

        Dim EncodeSettingIndex, BitRateIndex, CBitRate, SampleRateIndex, CSampleRate, ChannelsIndex, CChannels As Integer
        Dim UseVBR, OptVoice, UseHE As Boolean
        ' A fresh encoder object is used for both validation and the update in this click.
        Dim MyITunes As New iTEncoder
        Dim OKValue As Boolean = False
        Dim Message As String

        ' Get the encoder setting type index
        EncodeSettingIndex = EncoderSettingTypeComboBox.SelectedIndex

        ' Get the bit rate index
        BitRateIndex = BitRateComboBox.SelectedIndex

        ' Get the actual bit rate
        CBitRate = BitRateComboBox.SelectedIndex

        ' Get the sample rate index
        SampleRateIndex = SampleRateComboBox.SelectedIndex

        ' Get the actual sample rate
        CSampleRate = SampleRateComboBox.SelectedIndex

        ' Get the number of channels
        ChannelsIndex = ChannelsComboBox.SelectedIndex

        ' Get the actual number of channels
        CChannels = ChannelsComboBox.SelectedIndex

        ' Get the VBR value
        UseVBR = UseVBRCheckBox.Checked

        ' Get the Optimize for Voice value
        OptVoice = OptimizeCheckBox.Checked

        ' Get the HE value
        UseHE = UseHECheckBox.Checked

        ' VB identifiers ignore case, so OkValue and OKValue name the same variable.
        OkValue = False

        ' Change the cursor to hourglass
        Me.Cursor = Cursors.WaitCursor

        ' Check if the encoder setting is "Custom" and determine the OkValue variable accordingly
        If EncodeSettingIndex = 3 Then
            ' ValidateSettings receives the bit rate and sample rate combo box indices plus the
            ' voice and High Efficiency flags; channels and VBR are not part of the check.
            If MyITunes.ValidateSettings(CBitRate, CSampleRate, OptVoice, UseHE) = True Then
                OkValue = True
            Else
                OkValue = False
            End If
        Else
            ' Presets are accepted without any call to ValidateSettings.
            OkValue = True
        End If

        ' Check for a valid combination of encoder settings
        If Not OKValue Then
            Message = ""
            Message = "Invalid combination of encoder settings." + vbNewLine + vbNewLine
            Message = Message + "Please modify your settings and retry."
            Dim dlgresult = MsgBox(Message, MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "Invalid Settings")
        Else

            ' Set topmost to true
            TopMost = True

            ' Update StatusLabel for the Online Status Strip
            StatusLabel1.Text = "Please wait - updating iTunes AAC encoder parameters"
            StatusLabel1.ForeColor = Color.Red
            ' Lets the status label repaint before UpdateParameters runs on the UI thread.
            Application.DoEvents()

            ' Change the iTunes AAC encoder settings
            MyITunes.UpdateParameters(EncodeSettingIndex, BitRateIndex, CBitRate, CSampleRate, CChannels, UseVBR, OptVoice, UseHE)

            ' Set topmost to false
            Topmost = False

            ' Set the Ok result and close this form
            Me.DialogResult = Windows.Forms.DialogResult.OK

            ' Update StatusLabel for the Online Status Strip
            StatusLabel1.Text = "Parameters Updated"
            ' Pumps messages once more so "Parameters Updated" can be drawn before the form goes
            ' away.
            Application.DoEvents()

            ' Close this form
            Me.Close()
            ' After Dispose the form's controls are released, so callers should read only
            ' DialogResult, not control values, after this point.
            Me.Dispose()
        End If
        ' Change the cursor to default
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' No encoder call is made here, so the iTunes settings stay as they were; when shown with
    ''' ShowDialog, closing this way reports DialogResult.Cancel.
    ''' </summary>
    Private Sub MyCancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyCancelButton.Click
        ' Don't make any changes - just exit
        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Runs both for user changes and for SelectedIndex assignments in the constructor, keeping the
    ''' six custom controls editable only while "Custom..." (index 3) is chosen.
    ''' </summary>
    Private Sub EncoderSettingTypeComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EncoderSettingTypeComboBox.SelectedIndexChanged
        ' Set certain control on or off according to if the encoder setting type is "Custom"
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
End Class
