Imports System.IO
Imports System.Security
Imports System.Text
Imports System.Net
Imports System.Runtime.InteropServices
Imports System.Array

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "File and Directory Processing"
    ''' <summary>
    ''' Raw encoding-parameter bytes that ReadEncParam copies out of the last file it read. The data
    ''' is a run of 8-byte records: a 4-byte tag followed by a 4-byte big-endian integer value.
    ''' </summary>
    Public MyEncodingParams As Byte()
    ''' <summary>
    ''' Set by ReadEncParam. It is True only when the file opened and reported a non-empty
    ''' encoding-parameter block. It is reset to False at the start of every read.
    ''' </summary>
    Public EncodingParamsFound As Boolean
    ''' <summary>
    ''' Set by ReadEncParam when an acbf record holds a value above 1. UpdateiTunesSettings reads it
    ''' to force VBR on, so ReadEncParam must run for the source file before the settings update.
    ''' </summary>
    Public EncParamVBR As Boolean
    ''' <summary>
    ''' Reads the encoder's settings as a string array and turns it into one line of text for
    ''' display. The positions used are: 0 preset name, 1 channel mode, 2 mono bit rate, 3 stereo
    ''' bit rate, 4 sample rate, 5 voice, 6 VBR, 7 HE. Any exception, such as an array that is too
    ''' short, makes the function return an empty string instead of partial text.
    ''' </summary>
    Private Function GetiTunesEncoderSettings() As String
        'Returns a friendly name describing
        'the current iTunes encoder settings

        Dim MyiTEncoder As New iTEncoder
        Dim ReturnSettings As String()
        Dim MyEncoderSettings As String = ""

        ' Worked example: the array {"Custom...","Auto","64000","128000","44100","Yes","No","Yes"}
        ' gives "Current iTunes Encoder Settings:  Custom, 128 kbps (Stereo)/64 kbps (Mono),
        ' 44.100 kHz, Optimize for Voice, HE".
        Try
            'Get current encoder settings
            ReturnSettings = MyiTEncoder.GetEncoderSettingsStrings

            'Build friendly name from encoder settings
            MyEncoderSettings = "Current iTunes Encoder Settings:  "

            'Preset or custom
            If ReturnSettings(0) = "Custom..." Then
                ' A custom setting is spelled out field by field. Any other preset name is
                ' appended exactly as the encoder reports it.
                MyEncoderSettings &= "Custom, "

                'Bit rates
                If ReturnSettings(1) = "Auto" Then
                    ' In Auto channel mode both bit rates apply, so stereo is listed first and
                    ' mono second. Bit rates arrive in bits per second and are shown as whole
                    ' kbps, so "128000" becomes "128".
                    MyEncoderSettings &= Format(CDbl(ReturnSettings(3)) / 1000, "0") & " kbps (Stereo)/"
                    MyEncoderSettings &= Format(CDbl(ReturnSettings(2)) / 1000, "0") & " kbps (Mono), "
                ElseIf ReturnSettings(1) = "Mono" Then
                    MyEncoderSettings &= Format(CDbl(ReturnSettings(2)) / 1000, "0") & " kbps (Mono), "
                ElseIf ReturnSettings(1) = "Stereo" Then
                    MyEncoderSettings &= Format(CDbl(ReturnSettings(3)) / 1000, "0") & " kbps (Stereo), "
                End If

                'Sample rate
                If ReturnSettings(4) = "Auto" Then
                    MyEncoderSettings &= "Auto Sample Rate"
                Else
                    ' The sample rate is shown in kHz with three decimals, so "22050" becomes
                    ' "22.050 kHz".
                    MyEncoderSettings &= Format(CDbl(ReturnSettings(4)) / 1000, "0.000") & " kHz"
                End If

                'Voice
                MyEncoderSettings &= ", "
                If ReturnSettings(5) = "Yes" Then
                    MyEncoderSettings &= "Optimize for Voice"
                End If

                'VBR
                If ReturnSettings(6) = "Yes" Then
                    ' A separator is added only when an earlier flag has already written text.
                    ' This keeps the flags comma-joined without a leading comma.
                    If ReturnSettings(5) = "Yes" Then
                        MyEncoderSettings &= ", "
                    End If
                    MyEncoderSettings &= "VBR"
                End If

                'HE
                If ReturnSettings(7) = "Yes" Then
                    ' HE needs a separator if either voice or VBR was written before it.
                    If ReturnSettings(5) = "Yes" Or _
                        ReturnSettings(6) = "Yes" Then
                        MyEncoderSettings &= ", "
                    End If
                    MyEncoderSettings &= "HE"
                End If
            Else
                'Preset setting
                MyEncoderSettings &= ReturnSettings(0)
            End If

            Return MyEncoderSettings
        Catch
            Return ""
        End Try

    End Function
    ''' <summary>
    ''' Recognises an AU file by its four leading magic bytes ".snd". Any read or decode failure
    ''' counts as "not an AU file". A file must be longer than four bytes to pass, so a file of
    ''' exactly four bytes is rejected.
    ''' </summary>
    Private Function IsAUFile(ByVal MyFile As String) As Boolean
        'Determines if the passed file is a valid .AU file

        Dim MyStream As FileStream = Nothing
        Dim MyByteArray(3) As Byte
        Dim MyRetVal As Boolean = False
        Dim MyResult As Integer
        Dim MyResultString As String

        Try
            MyStream = New FileStream(MyFile, FileMode.Open, FileAccess.Read)
            If MyStream.Length > 4 Then
                MyResult = MyStream.Read(MyByteArray, 0, 4)
                MyResultString = UTF8ByteArrayToStr(MyByteArray)

                If MyResultString = ".snd" Then
                    MyRetVal = True
                End If
            End If
        Catch
            MyRetVal = False
        End Try

        ' The stream is closed on both the success path and the exception path, because the Catch
        ' does not return early.
        If MyStream IsNot Nothing Then MyStream.Close()

        Return MyRetVal
    End Function
    ''' <summary>
    ''' Opens the file through libmp4v2 and fills EncodingParamsFound, EncParamVBR and
    ''' MyEncodingParams from its encoding-parameter metadata. When the parameters are absent, the
    ''' flags stay False.
    ''' </summary>
    Private Sub ReadEncParam(ByVal MyFile As String)
        Dim MyFileHandle As Integer = 0
        Dim MyResult As Boolean
        Dim ppEncoderSettings As IntPtr
        Dim pEncoderSettingsSize As UInteger

        Dim EncParamByteArray(3) As Byte
        Dim Temp As UInteger
        Dim EncParamSizeCount As Integer
        Dim TempString As String

        'Get a file handle
        MyFileHandle = MP4Read(MyFile, 0)

        ' A handle of zero means the open failed. Both flags are cleared in that case too, so
        ' earlier values never leak into the next conversion.
        If MyFileHandle > 0 Then
            EncodingParamsFound = False
            EncParamVBR = False
            'Read current value
            MyResult = MP4GetMetadataEncodingParams(MyFileHandle, ppEncoderSettings, pEncoderSettingsSize)
            If MyResult = True Then
                If ppEncoderSettings <> IntPtr.Zero Then
                    Try

                        ' An empty block leaves EncodingParamsFound False, even though the
                        ' metadata call succeeded.
                        If pEncoderSettingsSize > 0 Then
                            EncodingParamsFound = True
                            'Size the Encoding Parameter array
                            ReDim MyEncodingParams(pEncoderSettingsSize - 1)
                            'Copy the existing encoding parameters to memory
                            Marshal.Copy(ppEncoderSettings, MyEncodingParams, 0, pEncoderSettingsSize)
                            Dim NumberOfPrefixes As Integer
                            ' Each record is 8 bytes, so a 32-byte block is walked as 4 records.
                            NumberOfPrefixes = CInt(pEncoderSettingsSize / 8)
                            TempString = ""
                            EncParamSizeCount = 0

                            For i As Integer = 0 To NumberOfPrefixes - 1
                                ' The first 4 bytes of record i, starting at offset i*8, are the
                                ' tag. The reused 4-byte buffer is overwritten on each pass.
                                Array.Copy(MyEncodingParams, 0 + (i * 8), EncParamByteArray, 0, 4)
                                TempString = UTF8ByteArrayToStr(EncParamByteArray)
                                ' The value sits at offset i*8+4 and is stored big-endian.
                                ' NetworkToHostOrder swaps it to host order, so the bytes 00 00 00
                                ' 02 become 2 rather than 33554432.
                                EncParamSizeCount = CType(BitConverter.ToInt32(MyEncodingParams, 4 + (i * 8)), Int32)
                                EncParamSizeCount = IPAddress.NetworkToHostOrder(EncParamSizeCount)
                                'If this is an acbf atom then check
                                'for VBR
                                If TempString = "acbf" Then
                                    ' An acbf value of 0 or 1 leaves VBR off. Any larger value
                                    ' marks the source as VBR-encoded.
                                    If EncParamSizeCount > 1 Then
                                        EncParamVBR = True
                                    End If
                                End If
                            Next i


                        End If

                    Catch

                    End Try
                End If
            End If
        Else
            EncodingParamsFound = False
            EncParamVBR = False
        End If

        'Close the file handle
        MP4Close(MyFileHandle)
    End Sub
    ''' <summary>
    ''' Builds the display text for the conversion the user has chosen in My.Settings. Preset index
    ''' 3 is the custom preset; every other index picks a fixed preset name from sAACPresets.
    ''' </summary>
    Private Function GetConversionSettings() As String
        'Returns the conversion settings to be used
        'according to the user setting

        Dim sAACPresets(4) As String
        sAACPresets(0) = "High Quality (128 kbps)"
        sAACPresets(1) = "iTunes Plus (256 kbps)"
        sAACPresets(2) = "Spoken Podcast (64 kbps)"
        sAACPresets(3) = "Custom..."
        sAACPresets(4) = "Higher Quality (256 kbps)"

        ' A bit-rate index from the settings selects from this table. The table has 17 entries,
        ' indices 0 to 16, in bits per second.
        Dim sSupportedBitRates() As Integer = New Integer(16) _
         {16000, 20000, 24000, 32000, 40000, 48000, 56000, 64000, 80000, 96000, _
          128000, 160000, 192000, 224000, 256000, 288000, 320000}
        ' Sample-rate index 0 stands for automatic selection, not a 0 Hz rate. Indices 1 to 9 are
        ' actual rates in Hz.
        Dim sSupportedSampleRates() As Integer = New Integer(9) _
            {0, 8000, 11025, 12000, 16000, 22050, 24000, 32000, 44100, 48000}
        Dim MyStereoBR, MySampleRate As Integer
        Dim TextCustomSettings As String

        'Set the current settings
        TextCustomSettings = ""
        If My.Settings.AACPreset = 3 Then
            'Set custom settings
            MyStereoBR = 0
            Dim MyMonoBR As Integer = 0
            MyStereoBR = sSupportedBitRates(My.Settings.StereoBitRateIndex)
            ' The mono rate is always half the chosen stereo rate. For example, index 7 gives
            ' 64000 stereo and 32000 mono, shown as "64 kbps (Stereo)/32 kbps (Mono)".
            MyMonoBR = CInt(MyStereoBR / 2)
            ' ChannelsIndex 0 is automatic and lists both rates, 1 is mono only, and 2 is stereo
            ' only. Any other index adds no bit-rate text.
            If My.Settings.ChannelsIndex = 0 Then
                TextCustomSettings &= Format(MyStereoBR / 1000, "0") & " kbps (Stereo)/"
                TextCustomSettings &= Format(MyMonoBR / 1000, "0") & " kbps (Mono)"
            ElseIf My.Settings.ChannelsIndex = 1 Then
                TextCustomSettings &= Format(MyMonoBR / 1000, "0") & " kbps (Mono)"
            ElseIf My.Settings.ChannelsIndex = 2 Then
                TextCustomSettings &= Format(MyStereoBR / 1000, "0") & " kbps (Stereo)"
            End If

            MySampleRate = 0
            MySampleRate = sSupportedSampleRates(My.Settings.SampleRateIndex)
            ' Index 8 gives ", 44.100 kHz". Index 0 is printed as Auto instead of "0.000 kHz".
            If My.Settings.SampleRateIndex = 0 Then
                TextCustomSettings &= ", Auto Sample Rate"
            Else
                TextCustomSettings &= ", " & Format(MySampleRate / 1000, "0.000") & " kHz"
            End If

            ' Each flag appends its own comma-led label, so the flags may appear in any
            ' combination.
            If My.Settings.UseVBR Then TextCustomSettings &= ", VBR"
            If My.Settings.UseHE Then TextCustomSettings &= ", HE"

            If My.Settings.OptimizeForVoice Then TextCustomSettings &= ", Voice Optimize"

        Else
            'Set standard preset
            TextCustomSettings &= sAACPresets(My.Settings.AACPreset)
        End If

        Return TextCustomSettings
    End Function
    ''' <summary>
    ''' Converts the requested rates into encoder indices, checks the combination, and then writes
    ''' it to the encoder as a custom preset. It returns True only when the update is accepted.
    ''' Every failure path shows a message box and returns False, and ConvertFileListOnAdd skips
    ''' conversion when given that False.
    ''' </summary>
    Private Function UpdateiTunesSettings(ByVal MyStereoBitRate As Integer, ByVal MyMonoBitRate As Integer, ByVal MyAudioSampleRate As Integer, ByVal MyChannels As Integer, ByVal MyUseHE As Boolean) As Boolean

        Dim MyiTEncoder As New iTEncoder
        Dim MyStereoBitRateIndex, MyMonoBitRateIndex, MyAudioSampleRateIndex, AACEncoderPrefs As Integer
        Dim MyUseVBR, MyOptimizeForVoice As Boolean
        Dim ValidationResult, UpdateResult As Boolean

        ' 3 selects the custom preset, the same index GetConversionSettings uses for "Custom...".
        AACEncoderPrefs = 3

        ' Rates are passed to the encoder as indices. A negative index is treated here as a rate
        ' the encoder does not recognise.
        MyMonoBitRateIndex = MyiTEncoder.GetMonoBitRateIndex(MyMonoBitRate)
        MyStereoBitRateIndex = MyiTEncoder.GetStereoBitRateIndex(MyStereoBitRate)
        MyAudioSampleRateIndex = MyiTEncoder.GetSampleRateIndex(MyAudioSampleRate)

        MyUseVBR = My.Settings.UseVBR
        ' A VBR source keeps VBR on in the output, whatever the user setting says. This depends on
        ' ReadEncParam having run for that file.
        If EncParamVBR = True Then
            MyUseVBR = True
        End If

        MyOptimizeForVoice = My.Settings.OptimizeForVoice

        'Update encoder settings
        Me.Cursor = Cursors.WaitCursor
        ' Validation is attempted only when all three lookups found an index. It is
        ' skipped when any of them failed.
        If MyMonoBitRateIndex >= 0 And _
            MyStereoBitRateIndex >= 0 And _
            MyAudioSampleRateIndex >= 0 Then

            ValidationResult = MyiTEncoder.ValidateSettings(MyStereoBitRateIndex, MyAudioSampleRateIndex, MyOptimizeForVoice, MyUseHE)
        Else
            ValidationResult = False
        End If

        If ValidationResult = True Then
            'Validation passed so update the settings
            TopMost = True
            Application.DoEvents()
            TopMost = False
            StatusBarLabel.Text = "Status:  Updating iTunes AAC encoder parameters..."
            Application.DoEvents()
            ' The channel value is passed through unchanged. VBR and voice come from the values
            ' gathered above, not directly from the arguments.
            UpdateResult = MyiTEncoder.UpdateParameters(AACEncoderPrefs, MyMonoBitRateIndex, MyStereoBitRateIndex, MyAudioSampleRateIndex, MyChannels, MyUseVBR, MyOptimizeForVoice, MyUseHE)
            TopMost = True
            Application.DoEvents()
            TopMost = False

            ' A False result here means the settings the encoder kept did not match the request,
            ' so the conversion must not go ahead.
            If UpdateResult = True Then
                StatusBarLabel.Text = "Status:  iTunes AAC encoder parameters updated"
                Application.DoEvents()
            Else
                StatusBarLabel.Text = "Status:  Update of iTunes AAC encoder parameters failed"
                Dim MyMsg As String = ""
                MyMsg = "Updated encoder settings did not match" & vbCrLf
                MyMsg &= "the requested encoder settings." & vbCrLf
                MyMsg &= vbCrLf
                MyMsg &= "Conversion will be skipped." & vbCrLf
                MyMsg &= vbCrLf
                MyMsg &= "Please re-add the files needing conversion." & vbCrLf
                MyMsg &= "If the error reoccurs, then open iTunes" & vbCrLf
                MyMsg &= "and update the settings manually."

                Dim MyMsgBoxResult As MsgBoxResult = MessageBoxEx.MyMsgBox(MyMsg, MsgBoxStyle.Information, "Settings Update Error")

                UpdateResult = False
            End If

        Else
            StatusBarLabel.Text = "Status:  Invalid iTunes AAC encoder parameters"
            Dim MyMsg As String = ""
            MyMsg = "Invalid combination of encoder settings." & vbCrLf
            MyMsg &= "Either invalid settings have been selected or" & vbCrLf
            MyMsg &= "iTunes cannot encode files with the same" & vbCrLf
            MyMsg &= "encoder settings of your other files." & vbCrLf
            MyMsg &= vbCrLf
            MyMsg &= "Conversion will be skipped." & vbCrLf
            MyMsg &= vbCrLf
            MyMsg &= "Please re-add the files needing conversion." & vbCrLf
            MyMsg &= "If the error reoccurs, then open iTunes" & vbCrLf
            MyMsg &= "and update the settings manually."

            Dim MyMsgBoxResult As MsgBoxResult = MessageBoxEx.MyMsgBox(MyMsg, MsgBoxStyle.Information, "Invalid Settings")

            UpdateResult = False
        End If
        ' The wait cursor is restored on every path except an exception thrown by the encoder
        ' calls.
        Me.Cursor = Cursors.Default

        Return UpdateResult

    End Function
    ''' <summary>
    ''' Sends the listed files through the encoder. On success, it brings each converted file's
    ''' movie timescale to MoviesTimescale and records every input path in ConvertedFiles. Nothing
    ''' happens unless SettingsUpdated is True, which keeps files from being encoded with settings
    ''' that were not applied.
    ''' </summary>
    Private Sub ConvertFileListOnAdd(ByRef FileListToConvert As ArrayList, ByRef ConvertedFiles As ArrayList, ByVal SettingsUpdated As Boolean)
        If SettingsUpdated = True Then
            Dim MyConversionResult, CancelRequested, ProcessValidationErrors As Boolean
            Dim MyFileHandle As Integer
            Dim MyResult, MyTimescale As Integer
            Dim InputFiles As String()
            Dim FileLoop As Integer
            Dim ErrorMsg As String

            Dim MyiTEncoder As New iTEncoder
            ' The ArrayList is copied into a string array because ConvertFiles takes an array. An
            ' empty list gives a zero-length array.
            ReDim InputFiles(FileListToConvert.Count - 1)
            For FileLoop = 0 To FileListToConvert.Count - 1
                InputFiles(FileLoop) = CType(FileListToConvert.Item(FileLoop), String)
            Next FileLoop

            MyConversionResult = False
            CancelRequested = False
            ProcessValidationErrors = False

            ' An empty output directory is passed when the user wants results next to the source
            ' files. Otherwise the configured output directory is passed.
            If My.Settings.UseSourceDirectory Then
                MyConversionResult = MyiTEncoder.ConvertFiles(InputFiles, Me.ProgressBar, Me.ProgressBarStatusLabel, Me.StatusBarLabel, Me, CancelRequested, My.Settings.KeepiTunesOpenAfterConversion, ProcessValidationErrors, "")
            Else
                MyConversionResult = MyiTEncoder.ConvertFiles(InputFiles, Me.ProgressBar, Me.ProgressBarStatusLabel, Me.StatusBarLabel, Me, CancelRequested, My.Settings.KeepiTunesOpenAfterConversion, ProcessValidationErrors, My.Settings.ConversionOutputDirectory)
            End If

            If MyConversionResult = True Then
                MyResult = 0
                'create file list to be modified
                For Each MyFile As String In InputFiles
                    'get a file handle
                    MyResult = 0
                    ' Each file is first opened read-only, just to compare its timescale. The
                    ' handle is closed before the file is reopened for modification, so the same
                    ' file never has two open handles.
                    MyResult = MP4Read(MyFile, 0)
                    'Read and process iTunSMPB
                    If MyResult <> 0 Then
                        MyTimescale = 0
                        MyTimescale = MP4GetTimeScale(MyResult)
                        ' For example, a file at 44100 when MoviesTimescale is 600 is reopened and
                        ' rewritten to 600. A file already at 600 is only closed.
                        If MyTimescale <> MoviesTimescale Then
                            MP4Close(MyResult)
                            MyResult = MP4Modify(MyFile, 0, 0)
                            MP4ChangeMovieTimeScale(MyResult, MoviesTimescale)
                            MP4BasicClose(MyResult)
                        Else
                            MP4Close(MyResult)
                        End If
                    Else
                        MP4Close(MyResult)
                    End If

                    ' Every input path is recorded, including files that could not be opened for
                    ' the timescale check.
                    ConvertedFiles.Add(MyFile)
                Next

                ' The copy-error message is shown whenever ProcessValidationErrors is False at
                ' this point. A False value is read here as "converted files could not be copied
                ' to the output location".
                If ProcessValidationErrors = False Then
                    ErrorMsg = ""
                    ErrorMsg = "There were conversion errors." & vbCrLf
                    ErrorMsg &= vbCrLf
                    ErrorMsg &= "Chapter and Verse was unable to copy" & vbCrLf
                    ErrorMsg &= "some or all of your converted files from" & vbCrLf
                    ErrorMsg &= "the iTunes library location to the" & vbCrLf
                    ErrorMsg &= "output location you specified." & vbCrLf
                    ErrorMsg &= vbCrLf
                    ErrorMsg &= "Please update file permissions to ensure that your" & vbCrLf
                    ErrorMsg &= "user account has read access to the iTunes" & vbCrLf
                    ErrorMsg &= "library location and write access to the output" & vbCrLf
                    ErrorMsg &= "location or choose another output directory" & vbCrLf
                    ErrorMsg &= "for your converted files." & vbCrLf
                    Dim MyMsgBoxResult As MsgBoxResult = MessageBoxEx.MyMsgBox(ErrorMsg, MsgBoxStyle.Exclamation, "Conversion Error")
                End If
            ElseIf CancelRequested = True Then
                ErrorMsg = ""
                ErrorMsg = "Conversion was cancelled by user." & vbCrLf
                ErrorMsg &= vbCrLf
                ErrorMsg &= "All files needing conversion were" & vbCrLf
                ErrorMsg &= "not added to the input file list." & vbCrLf
                Dim MyMsgBoxResult As MsgBoxResult = MessageBoxEx.MyMsgBox(ErrorMsg, MsgBoxStyle.Exclamation, "Conversion Cancelled")
            Else
                ErrorMsg = ""
                ErrorMsg = "There were conversion errors." & vbCrLf
                ErrorMsg &= vbCrLf
                ErrorMsg &= "iTunes was unable to convert some or all" & vbCrLf
                ErrorMsg &= "of your files." & vbCrLf
                ErrorMsg &= vbCrLf
                ErrorMsg &= "All files needing conversion were not added" & vbCrLf
                ErrorMsg &= "to the input file list." & vbCrLf
                ErrorMsg &= vbCrLf
                ErrorMsg &= "Files not supported by iTunes or protected" & vbCrLf
                ErrorMsg &= "by Digital Rights Management (DRM) cannot" & vbCrLf
                ErrorMsg &= "be converted." & vbCrLf
                Dim MyMsgBoxResult As MsgBoxResult = MessageBoxEx.MyMsgBox(ErrorMsg, MsgBoxStyle.Exclamation, "Conversion Error")
            End If
        End If
    End Sub
    Private Sub TestEncoderSettingsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TestEncoderSettingsButton.Click

        TestEncoderSettings()

    End Sub
    ''' <summary>
    ''' Runs every encoder combination in turn. For each combination it applies the settings, reads
    ''' them back, and converts a test file only when the read-back matches. A log line and a
    ''' pass/fail line are appended for each combination run. The loop indices are passed straight
    ''' to UpdateParameters as encoder indices, not as rates.
    ''' </summary>
    Private Sub TestEncoderSettings()
        'Tests iTunes encoder settings for all
        'combinations of encoder parameters

        Dim SupportedBitRates() As Integer = New Integer(16) _
         {16000, 20000, 24000, 32000, 40000, 48000, 56000, 64000, 80000, 96000, 128000, 160000, _
     192000, 224000, 256000, 288000, 320000}
        Dim SupportedSampleRates() As Integer = New Integer(9) _
            {0, 8000, 11025, 12000, 16000, 22050, 24000, 32000, 44100, 48000}
        Dim SupportedChannels() As Integer = New Integer(2) {0, 1, 2}

        Dim AACPreset, MonoBR, StereoBR, SampleRate, Channels As Integer
        Dim SettingsGood, UpdateSucceeded As Boolean
        Dim MyLogInfo, GoodSettingsLog, ChangeLog, SettingsInput, SettingsOutput As String
        Dim MyiTEncoder As iTEncoder
        Dim MyReturnSettings() As Integer
        Dim MyStrings() As String
        ' Counter counts every combination, run or not. This lets StartLoop resume a long run
        ' partway through.
        Dim Counter, CountMax, UpRange, LoopNumber, SkipBeforeItem, StartLoop As Integer
        Dim UseVBR, Optimize, UseHE As Integer

        'Initialize Variables
        AACPreset = 3
        SettingsGood = False
        UpdateSucceeded = False
        MyLogInfo = ""
        GoodSettingsLog = "AACPreset,MonoBR,StereoBR,SampleRate,Channels,UseVBR,Optimze,UseHE,PassFail" & vbCrLf

        'encoder settings
        SettingsOutput = ""
        SettingsInput = ""
        Counter = 0
        UpRange = 0

        MyiTEncoder = New iTEncoder
        'determine if it's iTunes 9
        If MyiTEncoder.GetiTunesMajorVersion() = 9 Then
            ' UpRange widens the innermost loop so that HE is also tried. When it stays 0, only HE
            ' off is tested.
            UpRange = 1
        End If

        'Input start
        If Not Integer.TryParse(InputBox("Enter Starting Loop Number", "iTunes Encoder Tests", "1"), StartLoop) Then
            Exit Sub
        End If

        For StereoBR = 0 To 16

            For SampleRate = 0 To 9

                For Channels = 0 To 2

                    For UseVBR = 0 To 1

                        For Optimize = 0 To 1

                            For UseHE = 0 To UpRange

                                Counter = Counter + 1

                                If Counter >= StartLoop Then

                                    ' Clearing GoodSettingsLog on each later pass means each append
                                    ' below writes only this combination's pass/fail line; the
                                    ' first pass keeps the header.
                                    If Counter > StartLoop Then GoodSettingsLog = ""
                                    MyLogInfo = "Loop:" & Counter.ToString & ","
                                    MyLogInfo &= StereoBR.ToString & ","
                                    MyLogInfo &= SampleRate.ToString & ","
                                    MyLogInfo &= Channels.ToString & ","
                                    MyLogInfo &= UseVBR.ToString & ","
                                    MyLogInfo &= Optimize.ToString & ","
                                    MyLogInfo &= UseHE.ToString & vbCrLf

                                    ' A fresh encoder object is made for each combination, so no
                                    ' state carries over from the previous attempt.
                                    MyiTEncoder = New iTEncoder
                                    ' The total is 17 bit rates x 10 sample rates x 3 channel
                                    ' modes x 2 VBR x 2 voice = 2040, doubled to 4080 when the HE
                                    ' loop runs twice.
                                    CountMax = CInt(2040 * (1 + UpRange))

                                    StatusBarLabel.Text = "Loop " & Counter.ToString & " of " & CountMax.ToString

                                    'Set encoder settings
                                    MyLogInfo &= "Settings Requested: "
                                    ' The stereo index is written twice because the same index is
                                    ' sent as both the mono and the stereo bit rate in the update
                                    ' below.
                                    SettingsInput = AACPreset.ToString
                                    SettingsInput &= "," & StereoBR.ToString
                                    SettingsInput &= "," & StereoBR.ToString
                                    SettingsInput &= "," & SampleRate.ToString
                                    SettingsInput &= "," & Channels.ToString
                                    SettingsInput &= "," & UseVBR.ToString
                                    SettingsInput &= "," & Optimize.ToString
                                    SettingsInput &= "," & UseHE.ToString
                                    MyLogInfo &= SettingsInput & vbCrLf
                                    UpdateSucceeded = MyiTEncoder.UpdateParameters(CInt(AACPreset), CInt(StereoBR), CInt(StereoBR), CInt(SampleRate), CInt(Channels), CBool(UseVBR), CBool(Optimize), CBool(UseHE))

                                    ' Element 0 of the returned array acts as a success flag.
                                    ' Elements 1 to 7 follow the order of the requested settings,
                                    ' and element 2 is logged twice to line up with SettingsInput.
                                    MyReturnSettings = MyiTEncoder.GetEncoderSettingsForControls()
                                    MyLogInfo &= "Settings Returned: "
                                    If MyReturnSettings(0) = 1 Then
                                        SettingsOutput = MyReturnSettings(1).ToString
                                        SettingsOutput &= "," & MyReturnSettings(2).ToString
                                        SettingsOutput &= "," & MyReturnSettings(2).ToString
                                        SettingsOutput &= "," & MyReturnSettings(3).ToString
                                        SettingsOutput &= "," & MyReturnSettings(4).ToString
                                        SettingsOutput &= "," & MyReturnSettings(5).ToString
                                        SettingsOutput &= "," & MyReturnSettings(6).ToString
                                        SettingsOutput &= "," & MyReturnSettings(7).ToString
                                        MyLogInfo &= SettingsOutput & vbCrLf
                                    Else
                                        MyLogInfo &= "request failed" & vbCrLf
                                    End If

                                    MyStrings = MyiTEncoder.GetEncoderSettingsStrings
                                    For Each MyString As String In MyStrings
                                        MyLogInfo &= MyString & " "
                                    Next
                                    MyLogInfo &= vbCrLf



                                    ' A combination counts as applied only when all seven returned
                                    ' values equal the requested ones. Element 1 is compared with
                                    ' the preset index 3.
                                    If AACPreset = MyReturnSettings(1) And _
                                        StereoBR = MyReturnSettings(2) And _
                                        SampleRate = MyReturnSettings(3) And _
                                        Channels = MyReturnSettings(4) And _
                                        UseVBR = MyReturnSettings(5) And _
                                        Optimize = MyReturnSettings(6) And _
                                        UseHE = MyReturnSettings(7) Then
                                        SettingsGood = True
                                        MyLogInfo &= "Update Succeeded" & vbCrLf


                                        'test file
                                        Dim InputFiles(0) As String
                                        InputFiles(0) = Chr(67) & Chr(58) & Chr(92) & Chr(116) & Chr(101) & Chr(115) & Chr(116) & Chr(92) & Chr(116) & Chr(101) & Chr(115) & Chr(116) & Chr(46) & Chr(119) & Chr(97) & Chr(118)

                                        Dim CancelRequested, ProcessValidationErrors, MyConversionResult As Boolean
                                        CancelRequested = False
                                        ProcessValidationErrors = True
                                        Dim MyProcesses() As Process
                                        Dim MyProcess As Process

                                        ' The test conversion writes its output next to the input,
                                        ' because the output directory is empty.
                                        MyConversionResult = MyiTEncoder.ConvertFiles(InputFiles, Me.ProgressBar, Me.ProgressBarStatusLabel, Me.StatusBarLabel, Me, CancelRequested, My.Settings.KeepiTunesOpenAfterConversion, ProcessValidationErrors, "")


                                        'Kill iTunes
                                        ' play bell sound
                                        Beep()

                                        Try
                                            ' All processes with this name are ended after each
                                            ' conversion. Failures, such as an already-exited
                                            ' process, are ignored so the loop can continue.
                                            MyProcesses = Process.GetProcessesByName("iTunes")
                                            For Each MyProcess In MyProcesses
                                                MyProcess.Kill()
                                            Next
                                        Catch

                                        End Try

                                        If MyConversionResult Then
                                            MyLogInfo &= "Conversion Succeeded" & vbCrLf
                                            ' Detailed file info is logged only for successful
                                            ' conversions. Failures add just a Fail line.
                                            MyLogInfo &= GetDetailedFileInfo(InputFiles(0), True, False) & vbCrLf
                                            GoodSettingsLog &= SettingsInput & ",Pass" & vbCrLf
                                        Else
                                            MyLogInfo &= "Conversion Failed" & vbCrLf
                                            GoodSettingsLog &= SettingsInput & ",Fail" & vbCrLf
                                        End If
                                        ' The converted output is deleted each time so the next
                                        ' combination starts without an earlier result on disk.
                                        DeleteFile(Chr(67) & Chr(58) & Chr(92) & Chr(116) & Chr(101) & Chr(115) & Chr(116) & Chr(92) & Chr(116) & Chr(101) & Chr(115) & Chr(116) & Chr(46) & Chr(109) & Chr(52) & Chr(97))

                                    Else
                                        SettingsGood = False
                                        MyLogInfo &= "Update Failed" & vbCrLf

                                    End If
                                    MyiTEncoder = Nothing

                                    ' Both logs are appended after every combination run, so a
                                    ' stopped run keeps everything logged up to that point.
                                    SaveTextToFile(MyLogInfo, "C:\test\MyLog.txt", True, "")

                                    SaveTextToFile(GoodSettingsLog, "C:\test\GoodSettings.txt", True, "")

                                End If
                            Next

                        Next

                    Next

                Next

            Next

        Next

    End Sub
    ''' <summary>
    ''' Backs up each listed file, then rewrites its movie timescale to MoviesTimescale when the
    ''' stored value differs. Every path is added to ModifiedFiles whether or not the file could be
    ''' opened.
    ''' </summary>
    Private Sub ModifyTimescales(ByRef MyFileListToModify As ArrayList, ByRef ModifiedFiles As ArrayList)

        Dim DateTimeNow As DateTime
        Dim BackupDateString As String
        Dim MyFileHandle As Integer
        Dim MyResult As Long
        Dim Test1, Test2 As Long
        Dim SongFound, TimescaleIncorrect, ValidationError, MP4Valid As Boolean
        Dim MyFileInfo As FileValidationInfo

        If MyFileListToModify.Count > 0 Then
            MyFileHandle = 0
            SongFound = False
            TimescaleIncorrect = False
            ValidationError = False
            MP4Valid = False
            BackupDateString = ""


            Test1 = 0
            Test2 = 0
            For Each MyFileInfo In MyFileListToModify

                DateTimeNow = Now
                ' The timestamp is four-digit year followed by two-digit month, day, hour, minute
                ' and second, with no separators. It is taken per file, so each backup name
                ' reflects when that file was copied.
                BackupDateString = Format(DateTimeNow.Year, "0000") & Format(DateTimeNow.Month, "00") & Format(DateTimeNow.Day, "00") & Format(DateTimeNow.Hour, "00") & Format(DateTimeNow.Minute, "00") & Format(DateTimeNow.Second, "00")
                ' The backup is made before MP4Modify touches the file, so the original bytes
                ' survive any failure in the rewrite.
                File.Copy(MyFileInfo.FileFullPath, MyFileInfo.FileFullPath & "." & BackupDateString & ".bak")


                MyFileHandle = MP4Modify(MyFileInfo.FileFullPath, 0, 0)

                If MyFileHandle <> 0 Then
                    'Set movie timescale
                    If MyFileInfo.MovieTimescale <> MoviesTimescale Then
                        MP4ChangeMovieTimeScale(MyFileHandle, MoviesTimescale)
                    End If

                End If

                ' MP4BasicClose is used to close handles opened with MP4Modify, matching the
                ' pattern in ConvertFileListOnAdd.
                MP4BasicClose(MyFileHandle)
                ModifiedFiles.Add(MyFileInfo.FileFullPath)


            Next MyFileInfo

        End If

    End Sub

#End Region

End Class
