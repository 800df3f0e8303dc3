#Region " Imports Statements "
Imports System.IO
Imports System.Xml
Imports iTunesLib
Imports ITDETECTORLib
#End Region

''' <summary>
''' Drives iTunes through a single COM connection held in iTunesApp, and edits the AAC encoder
''' entries of iTunesPrefs.xml under the user's roaming application data folder. The conversion
''' methods follow one sequence: check the version, ConnectToiTunes, wait until iTunesCOMEnabled
''' is True, make "AAC Encoder" current, convert, move the files iTunes produced, remove their
''' library entries and call iTunesQuit. The settings writers edit the preference file directly,
''' and UpdateParameters quits a running iTunes before it calls them.
''' </summary>
Public Class iTEncoder

#Region " API Declarations "
    ' The FindWindow API retrieves the window handle for the specified window.
    Public Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer

    ' The ShowWindow API sets the specified window's show state, controlling 
    ' whether the window is visible or hidden, and if visible, how it is displayed.
    Public Declare Function ShowWindow Lib "user32" (ByVal hwnd As Integer, ByVal nCmdShow As Integer) As Integer

#End Region

#Region " Class Variables "
    ''' <summary>
    ''' Declared WithEvents so the two handlers below follow whether iTunes accepts calls. Every
    ''' ConnectToiTunes call replaces this field. iTunesQuit and AddFileToiTunes set it to
    ''' Nothing, so every method that uses it connects again first.
    ''' </summary>
    Private WithEvents iTunesApp As iTunesApp = Nothing

    ''' <summary>
    ''' Shared by all methods. ConnectToiTunes resets it to True before connecting, and the wait
    ''' loops read it. After a failure, only OnCOMCallsEnabledEvent sets it back to True, so
    ''' those Retry loops end only when that event arrives or the user cancels.
    ''' </summary>
    Private iTunesCOMEnabled As Boolean = True ' Flag when iTunes is not responding to COM calls
#End Region

#Region " iTunesApp Events "
    ''' <summary>
    ''' The reason code is not inspected; any disable notice blocks the wait loops until the
    ''' enabled event arrives.
    ''' </summary>
    Private Sub OnCOMCallsDisabledEvent(ByVal ITCOMDisabledReason As Integer) Handles iTunesApp.OnCOMCallsDisabledEvent
        iTunesCOMEnabled = False
    End Sub
    ''' <summary>
    ''' The wait loops process messages through DoEvents and the modal Retry prompt, which lets
    ''' this handler run while they wait.
    ''' </summary>
    Private Sub OnCOMCallsEnabledEvent() Handles iTunesApp.OnCOMCallsEnabledEvent
        iTunesCOMEnabled = True
    End Sub

#End Region

#Region " New() Stuff "
    ''' <summary>
    ''' Chooses the preset name and key tables once, from the installed major version. Any value
    ''' other than 7 or 8 gets the version 9 tables, including 0 when no iTunes is detected.
    ''' </summary>
    Sub New()
        Dim iTunesVersion As Integer
        iTunesVersion = GetiTunesMajorVersion()
        If iTunesVersion = 7 Then
            AACEncoderSettingName = iTunes7AACEncoderSettingName
            AACEncoderSettingKey = iTunes7AACEncoderSettingKey
        ElseIf iTunesVersion = 8 Then
            AACEncoderSettingName = iTunes8AACEncoderSettingName
            AACEncoderSettingKey = iTunes8AACEncoderSettingKey
        ElseIf iTunesVersion = 9 Then
            AACEncoderSettingName = iTunes9AACEncoderSettingName
            AACEncoderSettingKey = iTunes9AACEncoderSettingKey
        Else ' Currently ties v9 as most recent version
            AACEncoderSettingName = iTunes9AACEncoderSettingName
            AACEncoderSettingKey = iTunes9AACEncoderSettingKey
        End If

    End Sub
#End Region

#Region " AAC Encoder Arrays "
    ''' <summary>
    ''' These two parallel arrays are indexed by preset number 0–3 and filled by the
    ''' constructor. Index 3 is "Custom...", whose detailed values are stored in the separate
    ''' "AAC Encoder:Custom" block. A key is searched for as a substring of the base64 text
    ''' under "iTunes.exe:AAC Encoder", and it is written back as the prefix of that text.
    ''' </summary>
    Private AACEncoderSettingName() As String
    Private AACEncoderSettingKey() As String

    Private iTunes7AACEncoderSettingName() As String = { _
        "High Quality (128 kbps)", _
        "Higher Quality (256 kbps)", _
        "Spoken Podcast (64 kbps)", _
        "Custom..."}

    ''' <summary>
    ''' Each version's key table keeps the order of its name table, so a match at position i in
    ''' any of them means preset i. The readers try all three version tables, so a preset
    ''' written by another version is still recognised.
    ''' </summary>
    Private iTunes7AACEncoderSettingKey() As String = { _
        "AAAAAAZCZXR0ZXIAAAAAAAAA" _
        , "AAAAAARCZXN0ZXIAAAAAAAAA" _
        , "AAAAAAdQb2RjYXN0AAAAAAAA" _
        , "AAAAAAZDdXN0b20AAAAAAAAA"}

    Private iTunes8AACEncoderSettingName() As String = { _
        "High Quality (128 kbps)", _
        "iTunes Plus (256 kbps)", _
        "Spoken Podcast (64 kbps)", _
        "Custom..."}

    Private iTunes8AACEncoderSettingKey() As String = { _
         "AAAAAAZCZXR0ZXJ0bHVzAAAA" _
         , "AAAAAAppVHVuZXNQbHVzAAAA" _
         , "AAAAAAdQb2RjYXN0bHVzAAAA" _
         , "AAAAAAZDdXN0b210bHVzAAAA"}

    Private iTunes9AACEncoderSettingName() As String = { _
        "High Quality (128 kbps)", _
        "iTunes Plus (256 kbps)", _
        "Spoken Podcast (64 kbps)", _
        "Custom..."}

    Private iTunes9AACEncoderSettingKey() As String = { _
         "AAAAAAZCZXR0ZXJQbHVzAAAA" _
         , "AAAAAAppVHVuZXNQbHVzAAAA" _
         , "AAAAAAdQb2RjYXN0bHVzAAAA" _
         , "AAAAAAZDdXN0b21QbHVzAAAA"}


    ' iTunes 7
    Private iTunes7MinSampleRateIndex() As Integer = { _
        0, 0, 0, 0, _
        0, 0, 2, 2, _
        4, 4, 5, 7, _
        7, 8, 8, 8, _
        8 _
    }
    ''' <summary>
    ''' Each group of validation tables is indexed by stereo bitrate index 0–16, in
    ''' AACStereoBitRates order. For each bitrate it gives the lowest and highest allowed index
    ''' into AACSampleRates, and whether Auto (sample rate index 0) is allowed. For iTunes 7 and
    ''' 8, every bitrate allows rates up to index 9 (48000 Hz) and Auto.
    ''' </summary>
    Private iTunes7MaxSampleRateIndex() As Integer = { _
        9, 9, 9, 9, _
        9, 9, 9, 9, _
        9, 9, 9, 9, _
        9, 9, 9, 9, _
        9 _
    }
    Private iTunes7AutoSampleRate() As Boolean = { _
       True, True, True, True, _
       True, True, True, True, _
       True, True, True, True, _
       True, True, True, True, _
       True _
    }
    ''' <summary>
    ''' Used in place of iTunes7MinSampleRateIndex when Optimize For Voice is on. It raises the
    ''' lower limit for stereo indexes 0–7 (16000–64000 bps) to sample rate index 3 (12000 Hz),
    ''' so 8000 and 11025 Hz are rejected at those bitrates.
    ''' </summary>
    Private iTunes7OptimizeMinSampleRateIndex() As Integer = { _
        3, 3, 3, 3, _
        3, 3, 3, 3, _
        4, 4, 5, 7, _
        7, 8, 8, 8, _
        8 _
    }

    ' iTunes 8
    Private iTunes8MinSampleRateIndex() As Integer = { _
        0, 0, 0, 0, _
        0, 0, 2, 2, _
        4, 4, 5, 7, _
        7, 8, 8, 8, _
        8 _
    }
    Private iTunes8MaxSampleRateIndex() As Integer = { _
        9, 9, 9, 9, _
        9, 9, 9, 9, _
        9, 9, 9, 9, _
        9, 9, 9, 9, _
        9 _
    }
    Private iTunes8AutoSampleRate() As Boolean = { _
       True, True, True, True, _
       True, True, True, True, _
       True, True, True, True, _
       True, True, True, True, _
       True _
    }

    ' iTunes 9 Non-HE
    Private iTunes9MinSampleRateIndex() As Integer = { _
        0, 0, 0, 0, _
        0, 0, 2, 2, _
        4, 4, 5, 7, _
        7, 8, 8, 8, _
        8 _
    }
    ''' <summary>
    ''' Without HE, iTunes 9 lowers the upper limit at low bitrates. For example, stereo index 0
    ''' (16000 bps) allows only sample rate indexes up to 2 (11025 Hz), and index 2 (24000 bps)
    ''' allows up to index 4 (16000 Hz).
    ''' </summary>
    Private iTunes9MaxSampleRateIndex() As Integer = { _
        2, 2, 4, 6, _
        6, 7, 7, 9, _
        9, 9, 9, 9, _
        9, 9, 9, 9, _
        9 _
    }
    ''' <summary>
    ''' Auto is allowed only up to stereo index 7 (64000 bps); from 80000 bps upward an explicit
    ''' sample rate must be chosen.
    ''' </summary>
    Private iTunes9AutoSampleRate() As Boolean = { _
       True, True, True, True, _
       True, True, True, True, _
       False, False, False, False, _
       False, False, False, False, _
       False _
    }

    ' iTunes 9 w/ HE-AAC
    Private iTunes9UseHEMinSampleRateIndex() As Integer = { _
        10, 10, 7, 7, _
        7, 7, 7, 7, _
        7, 10, 10, 10, _
        10, 10, 10, 10, _
        10 _
    }
    ''' <summary>
    ''' Where the maximum is -1 and the minimum is 10, no explicit rate fits, and Auto is also
    ''' off. So with HE, stereo indexes 0, 1 and 9–16 are never valid, and index 2 (24000 bps)
    ''' allows only 32000 Hz or Auto.
    ''' </summary>
    Private iTunes9UseHEMaxSampleRateIndex() As Integer = { _
        -1, -1, 7, 9, _
        9, 9, 9, 9, _
        9, -1, -1, -1, _
        -1, -1, -1, -1, _
        -1 _
    }
    Private iTunes9UseHEAutoSampleRate() As Boolean = { _
       False, False, True, True, _
       True, True, True, True, _
       True, False, False, False, _
       False, False, False, False, _
       False _
    }


    ''' <summary>
    ''' These lists turn control indexes into stored values: UpdateParameters maps indexes
    ''' through them before writing, and the Get...Index functions map values back. Each bitrate
    ''' list has 17 entries, matching the 17-entry validation tables.
    ''' </summary>
    Private AACStereoBitRates() As Integer = {16000, 20000, 24000, 32000, 40000, 48000, 56000, 64000, 80000, 96000, 128000, 160000, 192000, 224000, 256000, 288000, 320000}
    Private AACMonoBitRates() As Integer = {8000, 10000, 12000, 16000, 20000, 24000, 28000, 32000, 40000, 48000, 64000, 80000, 96000, 112000, 128000, 144000, 160000}
    ''' <summary>
    ''' Index 0 holds 0. ValidateSettings treats it as Auto, and GetEncoderSettingsStrings shows
    ''' a stored 0 as "Auto".
    ''' </summary>
    Private AACSampleRates() As Integer = {0, 8000, 11025, 12000, 16000, 22050, 24000, 32000, 44100, 48000}
    ''' <summary>
    ''' Same meaning as the stored channel byte: 0 Auto, 1 Mono, 2 Stereo, as decoded by
    ''' GetEncoderSettingsStrings.
    ''' </summary>
    Private AACChannels() As Integer = {0, 1, 2}

    ''' <summary>
    ''' Byte offsets into the decoded "AAC Encoder:Custom" block. The three rate fields are
    ''' 4-byte integers at offsets 4, 8 and 16; channels, optimize, VBR and HE are single bytes
    ''' at 12, 20, 24 and 32. The block must therefore decode to at least 33 bytes, or the reads
    ''' and writes throw.
    ''' </summary>
    Private MonoBitrateStartIndex As Integer = &H4
    Private StereoBitrateStartIndex As Integer = &H8
    Private SampleRateStartIndex As Integer = &H10
    Private ChannelsIndex As Integer = &HC
    Private OptimizeForVoiceIndex As Integer = &H14
    Private UseVBRIndex As Integer = &H18
    Private UseHEIndex As Integer = &H20
#End Region

#Region " Class Boolean Variables "
    Private Converting As Boolean = False
#End Region

#Region " HideiTunes "
    'Hides the iTunes Application
    Public Function HideiTunes() As Boolean
        Dim handle As Long
        ' Finds a top-level window whose class name and title are both "iTunes"; a result of
        ' zero means no such window exists.
        handle = iTEncoder.FindWindow("iTunes", "iTunes")

        If handle > 0 Then
            ' Uses the standard Win32 show codes: 2 minimizes the window, then 0 hides it, so
            ' it disappears from the taskbar as well.
            iTEncoder.ShowWindow(CInt(handle), 2)
            iTEncoder.ShowWindow(CInt(handle), 0)
        End If
    End Function
#End Region

#Region " ShowiTunes "
    'Shows the iTunes Application
    Public Function ShowiTunes() As Boolean
        Dim handle As Long
        handle = iTEncoder.FindWindow("iTunes", "iTunes")
        If handle > 0 Then
            ' Code 5 shows the window in its current state. A window hidden by HideiTunes
            ' after minimizing therefore comes back minimized.
            iTEncoder.ShowWindow(CInt(handle), 5)
        End If
    End Function
#End Region

#Region " SetEncoderToAAC "
    ''' <summary>
    ''' Connects to iTunes and makes "AAC Encoder" the current encoder, returning True only when
    ''' iTunes reports that name afterwards. iTunes is left running. Any exception on the way,
    ''' COM or otherwise, makes the result False.
    ''' </summary>
    Public Function SetEncoderToAAC(ByRef MyForm As Form) As Boolean
        Dim MyMsg As String = ""
        Dim Retry As MsgBoxResult
        Dim Cancel As Boolean = False
        Dim RetVal As Boolean = False

        Try
            If iTunesGoodVersionFound() Then
                If ConnectToiTunes(MyForm) Then

                    ' Waits until a connection exists and iTunes accepts COM calls. A missing
                    ' iTunesApp forces the flag to False so the user is prompted. Retry only
                    ' shows the prompt again, because nothing in the loop reconnects; Cancel
                    ' ends the loop with the flag still False.
                    Do Until (iTunesCOMEnabled And Not iTunesApp Is Nothing) Or Cancel
                        If iTunesApp Is Nothing Then
                            iTunesCOMEnabled = False
                        End If
                        If iTunesCOMEnabled = False Then
                            If Not MyForm Is Nothing Then
                                ' Setting TopMost and processing messages brings the caller's
                                ' form to the front before the prompt is shown.
                                MyForm.TopMost = True
                                Application.DoEvents()
                                MyForm.TopMost = False
                            End If
                            MyMsg = "Unable to communicate with iTunes." & Chr(13) & Chr(10)
                            MyMsg = MyMsg + "Please close any open iTunes dialog" & Chr(13) & Chr(10)
                            MyMsg = MyMsg + "boxes and retry."
                            Retry = MessageBoxEx.MyMsgBoxRetryCancel(MyMsg, MsgBoxStyle.Exclamation, "iTunes Did Not Respond")
                            If Retry <> MsgBoxResult.Retry Then
                                Cancel = True
                            End If
                        End If
                    Loop

                    ' Skipped after a cancelled prompt, so RetVal stays False.
                    If iTunesCOMEnabled Then
                        Dim PriorEncoder As IITEncoder

                        ' Save current encoder setting
                        PriorEncoder = iTunesApp.CurrentEncoder

                        ' Switch to AAC Encoder
                        iTunesApp.CurrentEncoder = iTunesApp.Encoders.ItemByName("AAC Encoder")

                        If iTunesApp.CurrentEncoder.Name = "AAC Encoder" Then
                            RetVal = True
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any COM failure while reading or switching the encoder ends here with False.
            RetVal = False
        End Try

        Return RetVal
    End Function

#End Region

#Region " ConvertFiles "
    ' Multi-file Version of ConvertFile
    '   This version takes a reference to an array of strings for the input files to convert
    '       and a status bar progress bar object reference.
    '   It will set the progress bar to show how many files are being converted
    '       (only applicable if more than one file is being converted.)
    Public Function ConvertFiles(ByRef MyInputFileNames() As String _
    , ByRef MyProgressBar As ToolStripProgressBar _
    , ByRef MyProgressBarLabel As ToolStripStatusLabel _
    , ByRef MyStatusLabel As ToolStripStatusLabel _
    , ByRef MyForm As Form _
    , ByRef UserCancelled As Boolean _
    , ByVal KeepiTunesOpenAfterConversion As Boolean _
    , ByRef AllFilesCopied As Boolean, Optional ByVal OutputDir As String = "") As Boolean

        Dim MyMsg As String = ""

        ' The dialog supplies the Cancel button. Its DialogResult is polled during conversion
        ' and checked again after cleanup.
        Dim frmConversion As New ConversionForm()

        Dim Retry As MsgBoxResult
        Dim RetVal As Boolean = False
        Dim PriorEncoder As IITEncoder
        Dim MPF As String
        Dim OutputFilename As String
        Dim InputDir As String
        Dim InputFileName As String
        Dim ConvertedTrackName As String
        Dim VarConversionTime As Date
        Dim BackupFilename As String
        Dim CopyFile As String
        Dim ClipLength As Integer

        ' UserCancelled is reset here. It becomes True through Cancel in the connection prompt
        ' or through the conversion dialog. AllFilesCopied is assigned only when every input
        ' produced a track, so after a failed batch the caller still sees its earlier value.
        UserCancelled = False
        RetVal = False
        Converting = True


        If iTunesGoodVersionFound() Then
            If ConnectToiTunes(MyForm) Then

                ' The same wait as in SetEncoderToAAC, except that Cancel here is reported to
                ' the caller through UserCancelled.
                Do Until (iTunesCOMEnabled And Not iTunesApp Is Nothing) Or UserCancelled
                    If iTunesApp Is Nothing Then
                        iTunesCOMEnabled = False
                    End If
                    If iTunesCOMEnabled = False Then
                        If Not MyForm Is Nothing Then
                            MyForm.TopMost = True
                            Application.DoEvents()
                            MyForm.TopMost = False
                        End If
                        MyMsg = "Unable to communicate with iTunes." & Chr(13) & Chr(10)
                        MyMsg = MyMsg + "Please close any open iTunes dialog" & Chr(13) & Chr(10)
                        MyMsg = MyMsg + "boxes and retry."
                        Retry = MessageBoxEx.MyMsgBoxRetryCancel(MyMsg, MsgBoxStyle.Exclamation, "iTunes Did Not Respond")
                        If Retry <> MsgBoxResult.Retry Then
                            UserCancelled = True
                        End If
                    End If
                Loop

                If iTunesCOMEnabled Then

                    ' Save current encoder setting
                    PriorEncoder = iTunesApp.CurrentEncoder
                    ' Switch to AAC Encoder
                    iTunesApp.CurrentEncoder = iTunesApp.Encoders.ItemByName("AAC Encoder")

                    ' ConvertFiles2 starts one batch for all paths. The returned status object
                    ' is polled for progress; afterwards it lists the converted tracks, whose
                    ' files and library entries are removed below.
                    With iTunesApp.ConvertFiles2(MyInputFileNames)

                        MyProgressBar.Minimum = 0
                        ' The bar takes its range from iTunes, so progressValue can be
                        ' assigned to it directly.
                        MyProgressBar.Maximum = .maxProgressValue
                        MyProgressBar.Value = 0

                        MyStatusLabel.Text = "Status:  Converting"

                        MyProgressBarLabel.Text = ""
                        MyProgressBarLabel.Visible = True

                        MyProgressBar.Visible = True

                        MPF = ""

                        Dim MaxLength As Integer = 40

                        frmConversion.ShowCentered()
                        ' Polls about every 0.15 s until iTunes reports that the batch has
                        ' finished. An exception in one pass is swallowed and polling
                        ' continues.
                        While .InProgress
                            Try

                                ' Cancel asks iTunes to stop, then goes straight back to the
                                ' InProgress test. Tracks already produced are removed by the
                                ' cleanup after the loop.
                                If frmConversion.DialogResult = DialogResult.Cancel Then
                                    .StopConversion()
                                    Continue While
                                End If

                                MPF = .trackName
                                ' Limits the label to MaxLength characters: a 50-character
                                ' track name becomes its first 37 characters plus "...",
                                ' exactly 40.
                                If MPF.Length > MaxLength Then
                                    MPF = MPF.Substring(0, MaxLength - 3) & "..."
                                End If

                                ' Processing messages before and after the label update lets
                                ' the status strip repaint while the thread is otherwise busy
                                ' polling.
                                Application.DoEvents()
                                MyProgressBarLabel.Text = Chr(34) & MPF & Chr(34)
                                Application.DoEvents()

                                ' Negative values are skipped, because
                                ' ToolStripProgressBar.Value throws for values below Minimum.
                                If .progressValue >= 0 Then
                                    MyProgressBar.Value = .progressValue
                                End If

                                ' Delay keeps processing messages, which is how the dialog's
                                ' Cancel click gets handled during the wait.
                                Delay(0.15)

                            Catch ex As Exception
                                Application.DoEvents()
                            End Try
                        End While

                        ' Save Tracks
                        Dim ConvertedTracksCount As Integer = 0
                        ' Reading Count can fail after a stopped or failed batch; that case is
                        ' treated as no tracks.
                        Try
                            ConvertedTracksCount = .Tracks.Count
                        Catch
                            ConvertedTracksCount = 0
                        End Try
                        ' With zero tracks the upper bound is -1, which declares an empty
                        ' array, so the cleanup loops below do nothing.
                        Dim TracksToDelete(ConvertedTracksCount - 1) As String
                        Try
                            If ConvertedTracksCount > 0 Then
                                For i = 0 To ConvertedTracksCount - 1
                                    ' CObj makes Location a late-bound call, because the
                                    ' property belongs to the file-track interface rather than
                                    ' the track type the collection returns. Item is 1-based
                                    ' while the array is 0-based.
                                    TracksToDelete(i) = CObj(.Tracks.Item(i + 1)).Location
                                Next
                            End If

                            ' Files are copied out only when every input produced a track and
                            ' the dialog was not cancelled. The i-th track is paired with the
                            ' i-th input path, so the pairing depends on iTunes returning
                            ' tracks in input order.
                            If ConvertedTracksCount > 0 And ConvertedTracksCount = MyInputFileNames.Count And frmConversion.DialogResult <> DialogResult.Cancel Then

                                AllFilesCopied = True

                                ' ClipLength serves only as the 1-based loop counter here.
                                For ClipLength = 1 To ConvertedTracksCount
                                    ConvertedTrackName = My.Computer.FileSystem.GetName(MyInputFileNames(ClipLength - 1))
                                    InputFileName = Path.GetFileNameWithoutExtension(MyInputFileNames(ClipLength - 1))
                                    InputDir = My.Computer.FileSystem.GetParentPath(MyInputFileNames(ClipLength - 1))

                                    CopyFile = TracksToDelete(ClipLength - 1)

                                    ' The output keeps the input's base name and takes the
                                    ' converted file's extension. For example,
                                    ' C:\Music\song.wav converted to an .m4a file becomes
                                    ' C:\Music\song.m4a. OutputDir is joined without a
                                    ' separator, so a non-empty value must end with a
                                    ' backslash.
                                    If OutputDir = "" Then
                                        OutputFilename = InputDir.TrimEnd("\"c) & "\" & InputFileName & My.Computer.FileSystem.GetFileInfo(CopyFile).Extension
                                    Else
                                        OutputFilename = OutputDir & InputFileName & My.Computer.FileSystem.GetFileInfo(CopyFile).Extension
                                    End If


                                    If File.Exists(OutputFilename) Then
                                        ' Equal strings mean the input already had the
                                        ' converted extension and is about to be overwritten.
                                        ' The original is first copied to
                                        ' "<path>.<yyyyMMddHHmmss>.bak" and then overwritten
                                        ' by the copy below; a failed backup is ignored.
                                        If OutputFilename = MyInputFileNames(ClipLength - 1) Then
                                            BackupFilename = ""
                                            VarConversionTime = Now()


                                            BackupFilename = Format(VarConversionTime.Year, "0000") & Format(VarConversionTime.Month, "00") & Format(VarConversionTime.Day, "00") & Format(VarConversionTime.Hour, "00") & Format(VarConversionTime.Minute, "00") & Format(VarConversionTime.Second, "00")


                                            Try
                                                My.Computer.FileSystem.CopyFile(OutputFilename, OutputFilename & "." & BackupFilename & ".bak", True)
                                            Catch ex As IOException
                                            Catch ex As Exception
                                            End Try

                                        Else
                                            ' Any other existing file is kept, and the output
                                            ' takes a numbered name instead, such as "song
                                            ' (2).m4a".
                                            OutputFilename = IfExistsReturnNewFilename(OutputFilename)

                                        End If
                                    End If

                                    ' When iTunes already wrote the file at the target path,
                                    ' nothing is copied or deleted.
                                    If CopyFile <> OutputFilename Then

                                        Try
                                            My.Computer.FileSystem.CopyFile(CopyFile, OutputFilename, True)
                                            ' The caller's array now holds the output path. If
                                            ' the copy fails, the element keeps the input path,
                                            ' AllFilesCopied becomes False, and the loop goes on
                                            ' with the next file.
                                            MyInputFileNames(ClipLength - 1) = OutputFilename

                                        Catch ex As IOException
                                            AllFilesCopied = False

                                        Catch ex As UnauthorizedAccessException
                                            AllFilesCopied = False

                                        Catch ex As Exception
                                            AllFilesCopied = False
                                        End Try

                                        Try
                                            ' This delete runs whether or not the copy above
                                            ' succeeded; errors from it are ignored.
                                            My.Computer.FileSystem.DeleteFile(CopyFile)
                                        Catch ex As IOException

                                        Catch ex As Exception

                                        End Try
                                    End If
                                Next

                                RetVal = True
                            Else
                                RetVal = False
                                ' On failure or cancel, every file produced is deleted, so a
                                ' partial batch leaves no output files, and RetVal stays
                                ' False.
                                For Each eek1 As String In TracksToDelete
                                    Try
                                        My.Computer.FileSystem.DeleteFile(eek1)
                                    Catch
                                    End Try
                                Next
                            End If

                            ' Removes the library entries from last to first, so removing one
                            ' does not shift the 1-based positions still to be removed.
                            For i = ConvertedTracksCount To 1 Step -1
                                .Tracks.Item(i).Delete()
                            Next

                            ' Puts back the encoder that was current before the switch. If
                            ' iTunes has stopped accepting calls, the result is forced to
                            ' False even when the files were copied.
                            If iTunesCOMEnabled Then
                                iTunesApp.CurrentEncoder = PriorEncoder
                            Else
                                RetVal = False
                            End If

                            MyProgressBar.Value = 0
                            MyProgressBar.Visible = False
                            MyProgressBarLabel.Text = ""
                            MyProgressBarLabel.Visible = False
                            MyStatusLabel.Text = "Status:  Closing iTunes Connection..."

                        Catch
                        End Try

                    End With

                End If
            End If

            ' Runs whenever the version check passed, including after a cancelled connection
            ' prompt.
            iTunesQuit()

            ' To leave iTunes running, the method waits, starts a new connection and releases
            ' that connection's COM reference. This class then holds no active reference to
            ' the new instance.
            If KeepiTunesOpenAfterConversion Then
                Delay(1)
                ConnectToiTunes(MyForm)
                Delay(1)
                If Runtime.InteropServices.Marshal.IsComObject(iTunesApp) Then Runtime.InteropServices.Marshal.ReleaseComObject(iTunesApp)
            End If

            ' Cancel in the conversion dialog reaches the caller only here, after all cleanup
            ' has run.
            If frmConversion.DialogResult = DialogResult.Cancel Then
                UserCancelled = True
            End If

            frmConversion.Close()
            frmConversion.Dispose()

        End If

        ' Every path reaches this reset, because the method has no early return; the bar
        ' always ends on the 0–100 range.
        MyProgressBar.Minimum = 0
        MyProgressBar.Maximum = 100
        Converting = False

        Return RetVal


    End Function
#End Region

#Region " ReadCD "

    ' Read Source CD and print all tracks. 
    ' This code only works if there is only one CD in the CD drive. 
    ' Needs additional code if there are multiple CDs mounted.
    Public Sub ReadCD(ByRef MyForm As Form)
        Dim MyMsg As String = ""
        Dim Retry As MsgBoxResult
        Dim Cancel As Boolean = False

        Dim iTT As IITFileOrCDTrack

        If iTunesGoodVersionFound() Then
            If ConnectToiTunes(MyForm) Then

                Do Until iTunesCOMEnabled Or Cancel
                    If iTunesCOMEnabled = False Then
                        If Not MyForm Is Nothing Then
                            MyForm.TopMost = True
                            Application.DoEvents()
                            MyForm.TopMost = False
                        End If
                        MyMsg = "Unable to communicate with iTunes." & Chr(13) & Chr(10)
                        MyMsg = MyMsg + "Please close any open iTunes dialog" & Chr(13) & Chr(10)
                        MyMsg = MyMsg + "boxes and retry."
                        Retry = MessageBoxEx.MyMsgBoxRetryCancel(MyMsg, MsgBoxStyle.Exclamation, "iTunes Did Not Respond")
                        If Retry <> MsgBoxResult.Retry Then
                            Cancel = True
                        End If
                    End If
                Loop

                MyMsg = ""

                If iTunesCOMEnabled Then

                    ' Walks every source and keeps only audio CD sources. For each track of
                    ' each of their playlists it appends the drive letter (the first character
                    ' of Location), the full location, the name and the duration.
                    Dim iTSs As IITSourceCollection = iTunesApp.Sources
                    For Each iTS As IITSource In iTSs
                        If iTS.Kind = ITSourceKind.ITSourceKindAudioCD Then
                            MyMsg = MyMsg & "Source Name: " & iTS.Name & vbNewLine

                            For Each iTP As IITPlaylist In iTS.Playlists
                                MyMsg = MyMsg & "Playlist Name: " & iTP.Name & vbNewLine
                                For Each iTT In iTP.Tracks
                                    MyMsg = MyMsg & "Drive: " & iTT.Location.Substring(0, 1) & vbNewLine

                                    MyMsg = MyMsg & "Location: " & iTT.Location & vbNewLine
                                    MyMsg = MyMsg & "Name: " & iTT.Name & vbNewLine
                                    MyMsg = MyMsg & "Duration: " & iTT.Duration.ToString & vbNewLine
                                Next

                            Next
                        End If
                    Next

                End If

                ' The collected text is shown even when it is empty, for example when no audio
                ' CD source exists or the prompt was cancelled.
                MessageBoxEx.MyMsgBox(MyMsg, MsgBoxStyle.Information, "CD Info")

                ' iTunes is quit after the report in every connected case.
                iTunesQuit()
            End If
        End If

    End Sub

#End Region

#Region " IfExistsReturnNewFilename "
    ' Takes a file name and generates a new name if a file with that name already exists.
    '   Sequentially adds integer values surrounded by parenthesis to the file name, 
    '   then checks if the file exists before moving on. Originally starts with (2) then
    '   (3) if (2) exists, then (4) if (3) exists, and so on.
    '   This ensures no files are accidentally overwritten.
    Private Function IfExistsReturnNewFilename(ByVal MyFile As String) As String
        Dim RetVal As String
        Dim DirName As String
        Dim BaseName As String
        Dim Extension As String
        Dim NewName As String

        Dim i As Integer
        Try
            If File.Exists(MyFile) Then
                DirName = Path.GetDirectoryName(MyFile)
                BaseName = Path.GetFileNameWithoutExtension(MyFile)
                Extension = Path.GetExtension(MyFile)

                NewName = MyFile

                ' The first pass always runs, because MyFile is known to exist, so numbering
                ' starts at 2. For example, C:\a\song.m4a becomes C:\a\song (2).m4a, or song
                ' (3).m4a if that also exists.
                i = 2
                While (File.Exists(NewName))
                    NewName = DirName.TrimEnd("\"c) & "\" & BaseName & " (" & i & ")" & Extension
                    i = i + 1
                End While
                RetVal = NewName

            Else
                RetVal = MyFile
            End If

        Catch ex As System.Exception
            ' A path error returns the input unchanged, and ConvertFiles then copies over that
            ' name with overwrite enabled.
            RetVal = MyFile
        End Try

        Return RetVal

    End Function

#End Region

#Region " ConvertSingleFiles "
    ' Multi-file Version of ConvertFile
    '   This version takes a reference to an array of strings containing file paths
    '       to convert, one file at a time.
    '       It will update the array containing file paths to reflect the converted file paths
    '       The return value will be True if successful
    '   Options:
    '       MyOutputPath - Folder for the converted files
    '       MyOutputFileName - File name to use for the converted file
    Public Function ConvertSingleFiles(ByRef MyInputFilePaths() As String _
    , ByRef MyProgressBar As ToolStripProgressBar, ByRef MyLabel As ToolStripStatusLabel, ByRef MyForm As Form _
    , ByVal KeepiTunesOpenAfterConversion As Boolean _
    , Optional ByVal MyOutputPath As String = "", Optional ByVal MyOutputFileName As String = "") As Boolean

        ' Collects one result path per input. The caller's array is replaced only on the
        ' success path near the end, so a failed version check or connection leaves the input
        ' paths untouched.
        Dim MyOutputFilePaths(MyInputFilePaths.Length - 1) As String

        Dim MyMsg As String = ""
        Dim Retry As MsgBoxResult
        Dim Cancel As Boolean = False
        Dim RetVal As Boolean = False
        If iTunesGoodVersionFound() Then
            If ConnectToiTunes(MyForm) Then

                Do Until (iTunesCOMEnabled And Not iTunesApp Is Nothing) Or Cancel
                    If iTunesApp Is Nothing Then
                        iTunesCOMEnabled = False
                    End If
                    If iTunesCOMEnabled = False Then
                        If Not MyForm Is Nothing Then
                            MyForm.TopMost = True
                            Application.DoEvents()
                            MyForm.TopMost = False
                        End If
                        MyMsg = "Unable to communicate with iTunes." & Chr(13) & Chr(10)
                        MyMsg = MyMsg + "Please close any open iTunes dialog" & Chr(13) & Chr(10)
                        MyMsg = MyMsg + "boxes and retry."
                        Retry = MessageBoxEx.MyMsgBoxRetryCancel(MyMsg, MsgBoxStyle.Exclamation, "iTunes Did Not Respond")
                        If Retry <> MsgBoxResult.Retry Then
                            Cancel = True
                        End If
                    End If
                Loop

                If iTunesCOMEnabled Then
                    Dim PriorEncoder As IITEncoder

                    ' Save current encoder setting
                    PriorEncoder = iTunesApp.CurrentEncoder

                    ' Switch to AAC Encoder
                    iTunesApp.CurrentEncoder = iTunesApp.Encoders.ItemByName("AAC Encoder")

                    ' Becomes False once any file yields no track; the remaining files are
                    ' still converted.
                    Dim MyReturnValue As Boolean = True

                    For i = 0 To MyInputFilePaths.Length - 1
                        Dim MyInputFilePath As String = MyInputFilePaths(i)

                        ' Each file is converted and handled separately, so one failed file
                        ' does not affect the others.
                        With iTunesApp.ConvertFile2(MyInputFilePath)

                            ' A Nothing trackName counts as a failed start: the result slot
                            ' keeps the input path and the progress bar is left alone.
                            If .trackName Is Nothing Then
                                MyOutputFilePaths(i) = MyInputFilePath
                                MyReturnValue = False
                            Else
                                MyProgressBar.Minimum = 0
                                MyProgressBar.Maximum = .maxProgressValue
                                MyProgressBar.Value = 0

                                MyLabel.Text = ""
                                MyProgressBar.Visible = True

                                ' Polls with DoEvents and no pause until iTunes finishes this
                                ' one file.
                                While .InProgress
                                    MyLabel.Text = "Converting " & Chr(34) & .trackName & Chr(34)
                                    If .progressValue >= 0 Then
                                        MyProgressBar.Value = .progressValue
                                    End If

                                    Application.DoEvents()
                                End While

                                ' Save Tracks
                                Dim ConvertedTracksCount As Integer = .Tracks.Count
                                Dim DefaultOutputFileName As String = My.Computer.FileSystem.GetName(MyInputFilePath)
                                ' Removes the extension from the file name: "song.wav" gives
                                ' LastIndexOf 4 and the base name "song". A name whose only
                                ' dot is its first character, such as ".wav", gives 0 and is
                                ' used whole.
                                Dim LastLocation As Integer = DefaultOutputFileName.LastIndexOf(".")
                                Dim DefaultOutputFilenameMinusExtension As String = ""
                                If LastLocation <> 0 Then
                                    DefaultOutputFilenameMinusExtension = DefaultOutputFileName.Substring(0, LastLocation)
                                Else
                                    DefaultOutputFilenameMinusExtension = DefaultOutputFileName
                                End If

                                ' Only the first track of the result is used; any further
                                ' tracks of the same operation stay in the library.
                                Dim MyConvertedTrack As String = CObj(.Tracks.Item(1)).Location
                                Dim MyOutputFilePath As String = ""

                                ' There are four naming cases. With neither option set, the
                                ' file goes to the input folder with the input's base name and
                                ' the converted extension. With only MyOutputFileName set, it
                                ' goes to the input folder under that name exactly as given,
                                ' extension included. With only MyOutputPath set, it goes to
                                ' MyOutputPath with the base name and converted extension.
                                ' With both set, the result is MyOutputPath &
                                ' MyOutputFileName. MyOutputPath is concatenated without a
                                ' separator.
                                If MyOutputPath = "" Then
                                    Dim MyOutputFileNamePath As String = ""
                                    If MyOutputFileName = "" Then
                                        MyOutputFileNamePath = My.Computer.FileSystem.GetParentPath(MyInputFilePath).TrimEnd("\"c) & "\" & _
                                                               DefaultOutputFilenameMinusExtension & _
                                                               My.Computer.FileSystem.GetFileInfo(MyConvertedTrack).Extension
                                    Else
                                        MyOutputFileNamePath = My.Computer.FileSystem.GetParentPath(MyInputFilePath).TrimEnd("\"c) & "\" & MyOutputFileName
                                    End If

                                    MyOutputFilePath = MyOutputFileNamePath
                                Else
                                    Dim MyOutputPathOnly As String = ""
                                    If MyOutputFileName = "" Then
                                        MyOutputPathOnly = MyOutputPath & _
                                                           DefaultOutputFilenameMinusExtension & _
                                                           My.Computer.FileSystem.GetFileInfo(MyConvertedTrack).Extension
                                    Else
                                        MyOutputPathOnly = MyOutputPath & MyOutputFileName
                                    End If

                                    MyOutputFilePath = MyOutputPathOnly
                                End If

                                'Overwriting without asking if you want to do so.
                                My.Computer.FileSystem.CopyFile(MyConvertedTrack, MyOutputFilePath, True)
                                ' An existing output file is replaced without a backup. Copy
                                ' and delete errors are not caught in this method.
                                My.Computer.FileSystem.DeleteFile(MyConvertedTrack)
                                ' Removes the library entry that the conversion created, after
                                ' its file has been moved out.
                                .Tracks.Item(1).Delete()
                                MyOutputFilePaths(i) = MyOutputFilePath
                            End If
                        End With

                    Next

                    If Runtime.InteropServices.Marshal.IsComObject(PriorEncoder) Then Runtime.InteropServices.Marshal.ReleaseComObject(PriorEncoder)
                    iTunesApp.CurrentEncoder = PriorEncoder

                    MyProgressBar.Value = 0
                    MyProgressBar.Visible = False
                    MyLabel.Text = "Ready"
                    RetVal = MyReturnValue
                    ' Because the parameter is ByRef, the caller's variable now refers to the
                    ' new array. Failed entries in it hold their input paths.
                    MyInputFilePaths = MyOutputFilePaths

                End If

                iTunesQuit()
                ' The same keep-open sequence as in ConvertFiles: quit, pause, reconnect, then
                ' release the new reference.
                If KeepiTunesOpenAfterConversion Then
                    Delay(1)
                    ConnectToiTunes(MyForm)
                    Delay(1)
                    If Runtime.InteropServices.Marshal.IsComObject(iTunesApp) Then Runtime.InteropServices.Marshal.ReleaseComObject(iTunesApp)
                End If

            End If

        End If
        ' Reset on every path, including a failed version check, so the bar always ends on the
        ' 0–100 range.
        MyProgressBar.Minimum = 0
        MyProgressBar.Maximum = 100
        Return RetVal

    End Function

#End Region

#Region " Get... Index Functions "
    ' Returns the index of the value in AACMonoBitRates
    '   Can return -1 on error
    Public Function GetMonoBitRateIndex(ByVal MonoBitRate As Integer) As Integer
        Try
            ' Array.IndexOf gives -1 for an unlisted value: 48000 gives 9, while 50000 gives
            ' -1. The Catch handles only unexpected errors.
            Return Array.IndexOf(AACMonoBitRates, MonoBitRate)
        Catch
            Return -1
        End Try

    End Function

    ' Returns the index of the value in AACStereoBitRates
    '   Can return -1 on error
    Public Function GetStereoBitRateIndex(ByVal StereoBitRate As Integer) As Integer
        Try
            ' For example, 128000 gives 10, and a rate missing from the list gives -1.
            Return Array.IndexOf(AACStereoBitRates, StereoBitRate)
        Catch
            Return -1
        End Try
    End Function

    ' Returns the index of the value in AACSampleRates
    '   Can return -1 on error
    Public Function GetSampleRateIndex(ByVal SampleRate As Integer) As Integer
        Try
            ' 44100 gives 8, and 0 (Auto) gives 0.
            Return Array.IndexOf(AACSampleRates, SampleRate)
        Catch
            Return -1
        End Try
    End Function

#End Region

#Region " UpdateParametersNeeded "
    ''' <summary>
    ''' Returns False only when the preference file was read (slot 0 is 1) and all eight
    ''' requested values equal the stored ones. A missing file or unrecognised data always
    ''' reports that an update is needed. The stored flags go through CBool, so any non-zero
    ''' byte counts as True. Reading goes through AddAACNodes, so this check can itself rewrite
    ''' the file.
    ''' </summary>
    Public Function UpdateParametersNeeded(ByVal AACPreset As Integer, ByVal MonoBitrateIndex As Integer, ByVal StereoBitrateIndex As Integer, ByVal SampleRateIndex As Integer, ByVal ChannelsIndex As Integer, ByVal UseVBR As Boolean, ByVal OptimizeForVoice As Boolean, ByVal UseHE As Boolean) As Boolean
        Dim RetVal As Boolean = True
        Dim AACSettingsForControls() As Integer = GetEncoderSettingsForControls()
        If AACSettingsForControls(0) = 1 Then
            If AACPreset = AACSettingsForControls(1) And _
                MonoBitrateIndex = AACSettingsForControls(8) And _
                StereoBitrateIndex = AACSettingsForControls(2) And _
                SampleRateIndex = AACSettingsForControls(3) And _
                ChannelsIndex = AACSettingsForControls(4) And _
                UseVBR = CBool(AACSettingsForControls(5)) And _
                OptimizeForVoice = CBool(AACSettingsForControls(6)) And _
                UseHE = CBool(AACSettingsForControls(7)) Then

                RetVal = False

            Else
                RetVal = True
            End If
        Else
            RetVal = True
        End If

        Return RetVal
    End Function
#End Region

#Region " UpdateParameters "
    ' Returns True if the encoder settings match the requested values afterwards
    Public Function UpdateParameters(Optional ByVal AACPreset As Integer = 0, _
                                    Optional ByVal MonoBitrate As Integer = 3, _
                                    Optional ByVal StereoBitrate As Integer = 3, _
                                    Optional ByVal SampleRate As Integer = 3, _
                                    Optional ByVal Channels As Integer = 1, _
                                    Optional ByVal UseVBR As Boolean = False, _
                                    Optional ByVal OptimizeForVoice As Boolean = False, _
                                    Optional ByVal UseHE As Boolean = False) As Boolean

        Dim MyMsg As String = ""
        Dim Retry As MsgBoxResult
        Dim Cancel As Boolean = False
        Dim MyRetVal As Boolean = False
        Dim RetVal As Boolean = False

        If iTunesGoodVersionFound() Then

            ' Takes control indexes, not values. When the file already matches, nothing is
            ' written and iTunes is not touched.
            If UpdateParametersNeeded(AACPreset, MonoBitrate, StereoBitrate, SampleRate, Channels, UseVBR, OptimizeForVoice, UseHE) = False Then
                Return True
            End If

            ' The file is edited only while iTunes is not running. A running instance is
            ' connected to and quit first. If it stops accepting calls and the user cancels,
            ' nothing is written and False is returned.
            If iTunesRunning() Then

                If (ConnectToiTunes) Then

                    Do Until iTunesCOMEnabled Or Cancel
                        If iTunesCOMEnabled = False Then
                            MyMsg = "Unable to communicate with iTunes." & Chr(13) & Chr(10)
                            MyMsg = MyMsg + "Please close any open iTunes dialog" & Chr(13) & Chr(10)
                            MyMsg = MyMsg + "boxes and retry."
                            Retry = MessageBoxEx.MyMsgBoxRetryCancel(MyMsg, MsgBoxStyle.Exclamation, "iTunes Did Not Respond")
                            If Retry <> MsgBoxResult.Retry Then
                                Cancel = True
                            End If
                        End If
                    Loop

                    If iTunesCOMEnabled Then
                        iTunesQuit()
                        Delay(1)
                        MyRetVal = True
                    Else
                        MyRetVal = False
                    End If
                Else
                    MyRetVal = False
                End If

            Else
                ' When iTunes is not running, the method goes straight to writing.
                MyRetVal = True
            End If


            If MyRetVal Then

                ' Indexes become values here: with the defaults, mono index 3, stereo index 3
                ' and sample index 3 become 16000, 32000 and 12000. Channels is passed through
                ' unchanged. An index outside its table throws IndexOutOfRangeException, which
                ' this method does not catch.
                UpdateAACEncoderParameters(AACPreset, AACMonoBitRates(MonoBitrate), AACStereoBitRates(StereoBitrate), AACSampleRates(SampleRate), Channels, UseVBR, OptimizeForVoice, UseHE)

                Delay(1)

                ' After writing, iTunes is started once and quit again before the file is read
                ' back.
                ConnectToiTunes()

                iTunesQuit()

                ' The read-back compares against the same indexes. Any difference yields
                ' False, including a write that failed quietly inside
                ' UpdateAACEncoderParameters.
                If UpdateParametersNeeded(AACPreset, MonoBitrate, StereoBitrate, SampleRate, Channels, UseVBR, OptimizeForVoice, UseHE) Then
                    RetVal = False
                Else : RetVal = True
                End If
            End If

        End If
        Return RetVal
    End Function
#End Region

#Region " iTunesQuit "
    ''' <summary>
    ''' Quits the instance held in iTunesApp, then polls every 0.5 s for the process to exit, up
    ''' to 41 polls. Returns True when there is no connection, or when iTunes is still running
    ''' after the wait. Returns False only when every Quit attempt threw.
    ''' </summary>
    Public Function iTunesQuit() As Boolean
        Dim RetVal As Boolean = True

        Dim QCount As Integer = 0

        Dim MaxCount As Integer = 40
        Dim ErrorCount As Integer = 0
        Dim MaxErrorCount As Integer = 10

        If Not iTunesApp Is Nothing Then
            Dim Error1 As Boolean = False
            Try
                iTunesApp.Quit()
                iTunesApp = Nothing

                ' QCount is shared with the retry loop below, so the total wait stays within
                ' the same limit.
                Do While iTunesRunning() And QCount <= MaxCount
                    Delay(0.5)
                    QCount = QCount + 1
                Loop

            Catch
                Error1 = True
                Delay(1)

            End Try
            ' A failed Quit is retried after a 1 s pause. ErrorCount allows 11 retries before
            ' it exceeds MaxErrorCount, so Quit is called at most 12 times.
            If Error1 Then
qit:
                Try
                    iTunesApp.Quit()
                    iTunesApp = Nothing
                    Error1 = False
                    Do While iTunesRunning() And QCount <= MaxCount
                        Delay(0.5)
                        QCount = QCount + 1
                    Loop
                Catch
                    Error1 = True
                    ErrorCount = ErrorCount + 1
                    Delay(1)

                End Try

                If Error1 And ErrorCount <= MaxErrorCount Then
                    GoTo qit
                End If

                If Error1 Then
                    RetVal = False
                End If
            End If

        End If

        Return RetVal
    End Function
#End Region

#Region " ValidateSettings "
    ' Works in conjunction with the AACSampleRates() global array
    ' and other global arrays recording valid values for AAC Encoder quality settings.
    Public Function ValidateSettings(ByVal MyStereoBitRateIndex As Integer, ByVal MySampleRateIndex As Integer, ByVal MyOptimize As Integer, ByVal MyUseHE As Boolean) As Boolean

        ' Decides whether a sample rate index is allowed with a stereo bitrate index, using
        ' the table group for the installed version. A non-zero MyOptimize matters only for
        ' iTunes 7, and MyUseHE only for 9 and later; channels are not considered.
        Dim Temp As Boolean = False
        Dim MyMinSampleRateIndex() As Integer
        Dim MyMaxSampleRateIndex() As Integer
        Dim MyAutoSampleRate() As Boolean
        ' Each GetiTunesMajorVersion call creates a new detector object, so up to three
        ' detector queries can run here.
        If GetiTunesMajorVersion() = 7 Then
            If MyOptimize <> 0 Then
                MyMinSampleRateIndex = iTunes7OptimizeMinSampleRateIndex
            Else
                MyMinSampleRateIndex = iTunes7MinSampleRateIndex
            End If
            MyMaxSampleRateIndex = iTunes7MaxSampleRateIndex
            MyAutoSampleRate = iTunes7AutoSampleRate
        ElseIf GetiTunesMajorVersion() = 8 Then
            MyMinSampleRateIndex = iTunes8MinSampleRateIndex
            MyMaxSampleRateIndex = iTunes8MaxSampleRateIndex
            MyAutoSampleRate = iTunes8AutoSampleRate
        ElseIf GetiTunesMajorVersion() >= 9 Then
            If MyUseHE = True Then
                MyMinSampleRateIndex = iTunes9UseHEMinSampleRateIndex
                MyMaxSampleRateIndex = iTunes9UseHEMaxSampleRateIndex
                MyAutoSampleRate = iTunes9UseHEAutoSampleRate

            Else
                MyMinSampleRateIndex = iTunes9MinSampleRateIndex
                MyMaxSampleRateIndex = iTunes9MaxSampleRateIndex
                MyAutoSampleRate = iTunes9AutoSampleRate
            End If

        Else
            ' A version below 7, including 0 when nothing is detected, uses the iTunes 8
            ' tables.
            MyMinSampleRateIndex = iTunes8MinSampleRateIndex
            MyMaxSampleRateIndex = iTunes8MaxSampleRateIndex
            MyAutoSampleRate = iTunes8AutoSampleRate
        End If

        ' MyStereoBitRateIndex must be between 0 and 16; any other value throws
        ' IndexOutOfRangeException out of this method.
        Dim MyMinSampleRateIndexValue As Integer = MyMinSampleRateIndex(MyStereoBitRateIndex)
        Dim MyMaxSampleRateIndexValue As Integer = MyMaxSampleRateIndex(MyStereoBitRateIndex)
        Dim MyAutoSampleRateValue As Boolean = MyAutoSampleRate(MyStereoBitRateIndex)

        ' For example, with iTunes 9 without HE at stereo index 2 (24000 bps): Auto is valid,
        ' index 4 (16000 Hz) is valid, and index 5 (22050 Hz) exceeds the maximum of 4, so it
        ' is rejected. Index 0 is judged by the Auto flag alone.
        If MySampleRateIndex = 0 Then
            ' Sample Rate is 0 ie Auto...
            ' In iTunes 7 the MyMinSampleRateIndexValue
            '   is different based on Optimize For Voice 
            If MyAutoSampleRateValue Then
                Temp = True
            End If
        ElseIf MySampleRateIndex >= MyMinSampleRateIndexValue And MySampleRateIndex <= MyMaxSampleRateIndexValue Then
            Temp = True
        End If

        Return Temp


    End Function
#End Region

#Region " OldValidateSettings "
    ' Checks the combination of stereo bitrate, sample rate and channels
    '   against a list of valid combination codes.
    Public Function OldValidateSettings(ByVal MyStereoBitRateIndex As Integer, ByVal MySampleRateIndex As Integer, ByVal MyChannelsIndex As Boolean, ByVal MyUseHE As Boolean) As Boolean
        ' Each code has three letters: the stereo bitrate index, the sample rate index and the
        ' channel value, each written as 'A' plus the value.
        Dim s() As String = { _
        "AAA", "AAC", "ABA", "ABC", _
        "ACA", "ACC", "BAA", "BAC", _
        "BBA", "BBC", "BCA", "BCC", _
        "CAA", "CAC", "CBA", "CBC", _
        "CCA", "CCC", "CDA", "CDC", _
        "CEA", "CEC", "DAA", "DAB", _
        "DAC", "DBA", "DBB", "DBC", _
        "DCA", "DCB", "DCC", "DDA", _
        "DDB", "DDC", "DEA", "DEB", _
        "DEC", "DFA", "DFB", "DFC", _
        "DGA", "DGB", "DGC", "EAA", _
        "EAB", "EAC", "EBA", "EBB", _
        "EBC", "ECA", "ECB", "ECC", _
        "EDA", "EDB", "EDC", "EEA", _
        "EEB", "EEC", "EFA", "EFB", _
        "EFC", "EGA", "EGB", "EGC", _
        "FAA", "FAB", "FAC", "FBA", _
        "FBB", "FBC", "FCA", "FCB", _
        "FCC", "FDA", "FDB", "FDC", _
        "FEA", "FEB", "FEC", "FFA", _
        "FFB", "FFC", "FGA", "FGB", _
        "FGC", "FHA", "FHB", "FHC", _
        "GAA", "GAB", "GAC", "GCA", _
        "GCB", "GCC", "GDA", "GDB", _
        "GDC", "GEA", "GEB", "GEC", _
        "GFA", "GFB", "GFC", "GGA", _
        "GGB", "GGC", "GHA", "GHB", _
        "GHC", "HAA", "HAB", "HAC", _
        "HCA", "HCB", "HCC", "HDA", _
        "HDB", "HDC", "HEA", "HEB", _
        "HEC", "HFA", "HFB", "HFC", _
        "HGA", "HGB", "HGC", "HHA", _
        "HHB", "HHC", "HIA", "HIB", _
        "HIC", "IAA", "IAB", "IAC", _
        "IEA", "IEB", "IEC", "IFA", _
        "IFB", "IFC", "IGA", "IGB", _
        "IGC", "IHA", "IHB", "IHC", _
        "IIA", "IIB", "IIC", "JAA", _
        "JAB", "JAC", "JEA", "JEB", _
        "JEC", "JFA", "JFB", "JFC", _
        "JGA", "JGB", "JGC", "JHA", _
        "JHB", "JHC", "JIA", "JIB", _
        "JIC", "KAA", "KAB", "KAC", _
        "KFA", "KFB", "KFC", "KGA", _
        "KGB", "KGC", "KHA", "KHB", _
        "KHC", "KIA", "KIB", "KIC", _
        "LAA", "LAB", "LAC", "LHA", _
        "LHB", "LHC", "LIA", "LIB", _
        "LIC", "MAA", "MAB", "MAC", _
        "MHA", "MHB", "MHC", "MIA", _
        "MIB", "MIC", "NAA", "NAB", _
        "NAC", "NIA", "NIB", "NIC", _
        "OAA", "OAB", "OAC", "OIA", _
        "OIB", "OIC", "PAA", "PAB", _
        "PAC", "PIA", "PIB", "PIC", _
        "QAA", "QAB", "QAC", "QIA", _
        "QIB", "QIC"}
        Dim Temp As Boolean = False

        ' For example, stereo index 3 and sample rate index 7 give 'D' and 'H' as the first
        ' two letters.
        Dim MyOptionStereoBitRateIndex As String = Chr(65 + MyStereoBitRateIndex)
        Dim MyOptionSampleRateIndex As String = Chr(65 + MySampleRateIndex)
        Dim MyOptionChannelsIndex As String = Chr(65 + CInt(MyChannelsIndex))
        Dim MyOptionLongCode As String = MyOptionStereoBitRateIndex & MyOptionSampleRateIndex & MyOptionChannelsIndex

        ' The HE path ignores the code list. In Visual Basic, And binds tighter than Or, so
        ' the test passes when the sample index is 0, 7 or 8 with stereo index 3–8, or when it
        ' is 0 or 7 with stereo index 2–8 and a channel value other than 1.
        If MyUseHE = True Then
            ' Conditions for True Return Value
            If (MySampleRateIndex = 0 Or MySampleRateIndex = 7 Or MySampleRateIndex = 8) And
               (MyStereoBitRateIndex >= 3 And MyStereoBitRateIndex <= 8) _
            Or
            (MySampleRateIndex = 0 Or MySampleRateIndex = 7) And
            (MyStereoBitRateIndex >= 2 And MyStereoBitRateIndex <= 8) And
                    (CInt(MyChannelsIndex) <> 1) Then
                Temp = True
            End If

        Else
            ' A linear scan of the list; it keeps going after a match, and the result is
            ' simply whether any entry matched.
            For Each MySetting In s
                If MySetting = MyOptionLongCode Then
                    Temp = True
                End If
            Next
        End If
        Return Temp


    End Function

#End Region

#Region " AddAACNodes "
    ' Function should only be called if Encoder is already set to AAC Encoder
    '   AND we know the iTunesPrefs.xml file exists
    ' Add the AAC Encoder and AAC Encoder:Custom data to the iTunesPrefs.xml file
    '   since they are missing. Destroys current encoder setting...
    Private Sub AddAACNodes()

        ' The outer Try swallows everything, so a failure to find the folder passes silently.
        Try

            Dim iTunesPrefs As String = ""
            Dim AppSettingsPath As String
            AppSettingsPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)

            iTunesPrefs = AppSettingsPath & "\Apple Computer\iTunes\iTunesPrefs.xml"

            If File.Exists(iTunesPrefs) Then
                Try
                    Dim doc As XmlDocument = New XmlDocument()
                    Dim DocType As XmlDocumentType
                    ' Clearing XmlResolver stops Load from fetching the DTD or other external
                    ' resources named in the file.
                    doc.XmlResolver = Nothing
                    doc.Load(iTunesPrefs)
                    DocType = doc.DocumentType
                    '   Get list of nodes called "key"
                    Dim ElementList As XmlNodeList = doc.GetElementsByTagName("key")

                    Dim MyAACEncoderExists As Boolean = False
                    Dim MyAACCustomEncoderExists As Boolean = False
                    Dim MyVizEncoderExists As Boolean = False
                    Dim MyVizEncoder As XmlNode = Nothing
                    Dim NewNodeFragment As XmlDocumentFragment = doc.CreateDocumentFragment()
                    Dim Permanent As XmlNode = doc.DocumentElement
                    Dim DocChildCount As Integer = doc.ChildNodes.Count

                    ' A single pass records which of the two AAC entries exist and remembers
                    ' the visualizer key, which serves as the insertion point.
                    For Each MyNode As XmlNode In ElementList
                        If MyNode.InnerXml = "iTunes.exe:AAC Encoder" Then
                            MyAACEncoderExists = True
                        End If
                        If MyNode.InnerXml = "iTunes.exe:AAC Encoder:Custom" Then
                            MyAACCustomEncoderExists = True
                        End If
                        If MyNode.InnerXml = "iTunes.exe:iTunes Classic Visualizer" Then
                            MyVizEncoderExists = True
                            MyVizEncoder = MyNode
                        End If
                    Next

                    ' A newline followed by two tabs ends each inserted line of text.
                    Dim LF As String = vbLf + vbTab + vbTab

                    ' Nothing is inserted when the visualizer key is absent, so this method
                    ' never adds the AAC entries to a file that lacks it.
                    If MyVizEncoderExists And Not MyVizEncoder Is Nothing Then
                        NewNodeFragment.InnerXml = ""
                        If Not MyAACEncoderExists Then
                            Dim MyAACEncoder As String = ""
                            MyAACEncoder = "<key>iTunes.exe:AAC Encoder</key>" & LF
                            MyAACEncoder = MyAACEncoder & "<data>" & LF
                            Dim MyAACPrefSwitchKey As String = ""

                            ' Chooses the version's Custom preset key, the same string as
                            ' index 3 of that version's key table, and falls back to the
                            ' version 8 key. A newly created AAC Encoder entry therefore
                            ' selects the Custom preset.
                            If GetiTunesMajorVersion() = 7 Then
                                MyAACPrefSwitchKey = "AAAAAAZDdXN0b20AAAAAAAAA"
                            ElseIf GetiTunesMajorVersion() = 8 Then
                                MyAACPrefSwitchKey = "AAAAAAZDdXN0b210bHVzAAAA"
                            ElseIf GetiTunesMajorVersion() = 9 Then
                                MyAACPrefSwitchKey = "AAAAAAZDdXN0b21QbHVzAAAA"
                            Else
                                MyAACPrefSwitchKey = "AAAAAAZDdXN0b210bHVzAAAA"
                            End If

                            MyAACEncoder = MyAACEncoder & MyAACPrefSwitchKey

                            ' The preset key is followed by fixed filler lines;
                            ' UpdateAACEncoderParameters writes the same filler when it
                            ' changes presets.
                            MyAACEncoder = MyAACEncoder & "AAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAA" & LF
                            MyAACEncoder = MyAACEncoder & "AAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAA" & LF
                            MyAACEncoder = MyAACEncoder & "AAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAA" & LF
                            MyAACEncoder = MyAACEncoder & "AAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAA" & LF
                            MyAACEncoder = MyAACEncoder & "AAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAA" & LF
                            MyAACEncoder = MyAACEncoder & "AAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAA" & LF
                            MyAACEncoder = MyAACEncoder & "AAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAA" & LF
                            MyAACEncoder = MyAACEncoder & "AAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAA" & LF
                            MyAACEncoder = MyAACEncoder & "AAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAA==" & LF

                            MyAACEncoder = MyAACEncoder & "</data>" & LF

                            ' Setting InnerXml parses the text, so each key/data pair must be
                            ' well-formed XML.
                            NewNodeFragment.InnerXml = MyAACEncoder

                        End If
                        If Not MyAACCustomEncoderExists Then

                            Dim MyAACCustomEncoder As String = ""
                            MyAACCustomEncoder = "<key>iTunes.exe:AAC Encoder:Custom</key>" & LF
                            MyAACCustomEncoder = MyAACCustomEncoder & "<data>" & LF
                            MyAACCustomEncoder = MyAACCustomEncoder & "AAAAAIA+AAAAfQAAAQAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAA" & LF
                            MyAACCustomEncoder = MyAACCustomEncoder & "AAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAA" & LF
                            MyAACCustomEncoder = MyAACCustomEncoder & "AAAAAAAAAAAAAA==" & LF
                            MyAACCustomEncoder = MyAACCustomEncoder & "</data>"

                            ' Appending to InnerXml parses the combined text again, which
                            ' keeps an AAC Encoder pair built above in front of the Custom
                            ' pair.
                            NewNodeFragment.InnerXml = NewNodeFragment.InnerXml & MyAACCustomEncoder

                        End If
                        If Not MyAACEncoderExists Or Not MyAACCustomEncoderExists Then
                            For i = 0 To MyVizEncoder.ParentNode.ChildNodes.Count - 1
                                ' The new pairs go directly before the visualizer key among
                                ' that key's siblings, and the file is written as soon as they
                                ' are inserted.
                                If MyVizEncoder.ParentNode.ChildNodes(i).InnerXml = "iTunes.exe:iTunes Classic Visualizer" Then
                                    MyVizEncoder.ParentNode.InsertBefore(NewNodeFragment, MyVizEncoder.ParentNode.ChildNodes(i))

                                    ' The writer overwrites the preference file with the whole
                                    ' document, in UTF-8 with 3-space indentation.
                                    Dim myWriter As New NullSubsetXmlTextWriter(iTunesPrefs, Text.Encoding.UTF8)
                                    With myWriter
                                        .Formatting = Formatting.Indented
                                        .Indentation = 3
                                        .IndentChar = " "c
                                    End With
                                    doc.WriteTo(myWriter)
                                    myWriter.Close()

                                End If
                            Next

                        End If
                    End If


                Catch ex As Exception
                    ' XML errors are shown to the user rather than passed to the caller.
                    MessageBoxEx.MyMsgBox("Error = " & ex.Message, MsgBoxStyle.Exclamation, "XML Load Error")
                End Try
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region " UpdateAACEncoderParameters "
    ''' <summary>
    ''' Takes stored values, not indexes; UpdateParameters converts them first. Rewrites the
    ''' preset entry and, for preset 3, the Custom block, then saves the file after a once-a-day
    ''' backup. XML errors are shown to the user; other errors are swallowed.
    ''' </summary>
    Private Sub UpdateAACEncoderParameters(Optional ByVal AACPreset As Integer = 0, Optional ByVal MonoBitrate As Integer = 16000, Optional ByVal StereoBitrate As Integer = 32000, Optional ByVal SampleRate As Integer = 12000, Optional ByVal Channels As Integer = 1, Optional ByVal UseVBR As Boolean = False, Optional ByVal OptimizeForVoice As Boolean = False, Optional ByVal UseHE As Boolean = False)

        Dim CurrentSetting As Integer

        Try

            Dim BytestoXML As String = ""
            Dim iTunesPrefs As String
            Dim AppSettingsPath As String
            AppSettingsPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)

            iTunesPrefs = AppSettingsPath & "\Apple Computer\iTunes\iTunesPrefs.xml"

            If File.Exists(iTunesPrefs) Then
                ' AddAACNodes may rewrite the file first. The document is loaded only after it
                ' returns, so any entries it inserted are present for the search below.
                AddAACNodes()
                Try
                    Dim doc As XmlDocument = New XmlDocument()
                    Dim DocType As XmlDocumentType
                    doc.XmlResolver = Nothing
                    doc.Load(iTunesPrefs)
                    DocType = doc.DocumentType
                    '   Get list of nodes called "key"
                    Dim ElementList As XmlNodeList = doc.GetElementsByTagName("key")

                    Dim LF As String = vbLf + vbTab + vbTab

                    Dim CurrentSettingString As String

                    For Each MyNode As XmlNode In ElementList
                        Dim AACPresetData As String
                        Dim mybytes() As Byte
                        Dim AACPrefData As String
                        Dim AACBinaryPrefData As String
                        If MyNode.InnerXml = "iTunes.exe:AAC Encoder" Then

                            AACPresetData = MyNode.NextSibling.InnerText

                            ' Each preset index is tested against all four key tables, and
                            ' later matches overwrite earlier ones. If nothing matches,
                            ' CurrentSetting stays 0.
                            For i = 0 To AACEncoderSettingKey.Length - 1
                                If AACPresetData.Contains(AACEncoderSettingKey(i)) Then
                                    CurrentSetting = i
                                    CurrentSettingString = AACEncoderSettingName(i)
                                ElseIf AACPresetData.Contains(iTunes7AACEncoderSettingKey(i)) Then
                                    CurrentSetting = i
                                    CurrentSettingString = AACEncoderSettingName(i)
                                ElseIf AACPresetData.Contains(iTunes8AACEncoderSettingKey(i)) Then
                                    CurrentSetting = i
                                    CurrentSettingString = AACEncoderSettingName(i)
                                ElseIf AACPresetData.Contains(iTunes9AACEncoderSettingKey(i)) Then
                                    CurrentSetting = i
                                    CurrentSettingString = AACEncoderSettingName(i)
                                End If
                            Next

                            ' A change of preset replaces the whole data text with the
                            ' requested key plus the fixed filler, discarding whatever else
                            ' was stored there. For example, requesting preset 1 writes
                            ' AACEncoderSettingKey(1) as the new prefix.
                            If CurrentSetting <> AACPreset Then
                                AACBinaryPrefData = AACEncoderSettingKey(AACPreset)

                                AACBinaryPrefData = AACBinaryPrefData & "AAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAA" & LF
                                AACBinaryPrefData = AACBinaryPrefData & "AAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAA" & LF
                                AACBinaryPrefData = AACBinaryPrefData & "AAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAA" & LF
                                AACBinaryPrefData = AACBinaryPrefData & "AAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAA" & LF
                                AACBinaryPrefData = AACBinaryPrefData & "AAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAA" & LF
                                AACBinaryPrefData = AACBinaryPrefData & "AAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAA" & LF
                                AACBinaryPrefData = AACBinaryPrefData & "AAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAA" & LF
                                AACBinaryPrefData = AACBinaryPrefData & "AAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAA" & LF
                                AACBinaryPrefData = AACBinaryPrefData & "AAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAA==" & LF

                                MyNode.NextSibling.InnerText = AACBinaryPrefData
                            End If

                        End If
                        If MyNode.InnerXml = "iTunes.exe:AAC Encoder:Custom" Then
                            ' The Custom block is edited only when the Custom preset (index 3)
                            ' is requested; other presets leave it as it is.
                            If AACPreset = 3 Then

                                AACPrefData = MyNode.NextSibling.InnerText

                                ' Convert.FromBase64String ignores whitespace, so the line
                                ' breaks and tabs inside the stored text do not break
                                ' decoding.
                                mybytes = Convert.FromBase64String(AACPrefData)

                                AACBinaryPrefData = Convert.ToBase64String(mybytes)

                                Dim s1 As String = BitConverter.ToString(mybytes)

                                For myIndex = 0 To mybytes.Length - 1
                                    If mybytes(myIndex) <> 0 Then
                                        BytestoXML &= myIndex & ": " & mybytes(myIndex) & vbNewLine
                                    End If
                                Next

                                ' BitConverter writes each integer in the machine's byte
                                ' order, lowest byte first on x86 and x64. For example, a
                                ' StereoBitrate of 128000 (0x0001F400) becomes 00 F4 01 00 at
                                ' offsets 8–11.
                                Array.Copy(BitConverter.GetBytes(MonoBitrate), 0, mybytes, MonoBitrateStartIndex, 4)
                                Array.Copy(BitConverter.GetBytes(StereoBitrate), 0, mybytes, StereoBitrateStartIndex, 4)
                                Array.Copy(BitConverter.GetBytes(SampleRate), 0, mybytes, SampleRateStartIndex, 4)
                                If UseVBR Then
                                    mybytes(UseVBRIndex) = 1
                                Else
                                    mybytes(UseVBRIndex) = 0
                                End If

                                If OptimizeForVoice Then
                                    mybytes(OptimizeForVoiceIndex) = 1
                                Else
                                    mybytes(OptimizeForVoiceIndex) = 0
                                End If

                                If UseHE Then
                                    mybytes(UseHEIndex) = 1
                                Else
                                    mybytes(UseHEIndex) = 0
                                End If

                                ' Channel values 0 and 1 are stored as given; any other value,
                                ' including a negative one, is stored as 2.
                                If Channels = 0 Then
                                    mybytes(ChannelsIndex) = 0
                                ElseIf Channels = 1 Then
                                    mybytes(ChannelsIndex) = 1
                                Else
                                    mybytes(ChannelsIndex) = 2
                                End If


                                ' Re-encoded as a single base64 line without the original line
                                ' breaks.
                                AACBinaryPrefData = Convert.ToBase64String(mybytes)

                                MyNode.NextSibling.InnerText = AACBinaryPrefData

                            End If


                        End If

                    Next

                    ' Writes only when the preset changed or Custom was requested. The Custom
                    ' path always writes, even when the values equal the stored ones.
                    If CurrentSetting <> AACPreset Or AACPreset = 3 Then

                        Dim MyTS As String = ""
                        Dim DateStr As String = ""
                        Dim MyNow As Date = Now

                        MyTS = Format(MyNow.Year, "0000") & Format(MyNow.Month, "00") & Format(MyNow.Day, "00") & Format(MyNow.Hour, "00") & Format(MyNow.Minute, "00") & Format(MyNow.Second, "00")

                        DateStr = Format(MyNow.Year, "0000") & Format(MyNow.Month, "00") & Format(MyNow.Day, "00")

                        ' One backup per day: the first write of a day copies the file to
                        ' "iTunesPrefs.xml.yyyyMMdd.bak", and later writes that day keep the
                        ' existing copy.
                        Dim BackupFilename As String = iTunesPrefs & "." & DateStr & ".bak"
                        If Not File.Exists(BackupFilename) Then
                            File.Copy(iTunesPrefs, BackupFilename)
                        End If

                        ' The writer replaces the preference file in place.
                        Dim myWriter As New NullSubsetXmlTextWriter(iTunesPrefs, Text.Encoding.UTF8)
                        With myWriter
                            .Formatting = Formatting.Indented
                            .Indentation = 3
                            .IndentChar = " "c
                        End With
                        doc.WriteTo(myWriter)
                        myWriter.Close()

                    End If
                Catch ex As Exception
                    MessageBoxEx.MyMsgBox("Error = " & ex.Message, MsgBoxStyle.Exclamation, "XML Load Error")
                End Try


            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region " GetEncoderSettingsStrings "
    ' Returns an array of 8 string values corresponding
    '   to encoder settings in the iTunes AAC Encoder
    '   dialog box.
    '   Index - Setting 
    '    -----------------------
    '      0   - Preset 
    '      1     - Channels
    '      2     - MonoBitrate 
    '      3     - StereoBitrate 
    '      4     - SampleRate 
    '      5     - OptimizeForVoice 
    '      6     - UseVBR
    '      7     - UseHE
    Public Function GetEncoderSettingsStrings() As String()

        ' All eight slots start empty. Output refers to the same array as RetVal, so anything
        ' filled in before an error is returned as it is.
        Dim RetVal(7) As String
        Dim Output() As String

        RetVal(0) = ""
        RetVal(1) = ""
        RetVal(2) = ""
        RetVal(3) = ""
        RetVal(4) = ""
        RetVal(5) = ""
        RetVal(6) = ""
        RetVal(7) = ""
        Output = RetVal


        Try

            Dim iTunesPrefs As String = ""
            Dim AppSettingsPath As String
            AppSettingsPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)

            iTunesPrefs = AppSettingsPath & "\Apple Computer\iTunes\iTunesPrefs.xml"

            ' A missing file is reported in slot 0, and the other slots stay empty.
            If Not File.Exists(iTunesPrefs) Then
                Output(0) = "iTunesPref.xml file not found"
                Return Output
            End If

            Try
                ' Reading can still modify the file, because AddAACNodes inserts any missing
                ' entries first.
                AddAACNodes()

                Dim doc As XmlDocument = New XmlDocument()
                Dim DocType As XmlDocumentType
                doc.XmlResolver = Nothing
                doc.Load(iTunesPrefs)
                DocType = doc.DocumentType
                '   Get list of nodes called "key"
                Dim ElementList As XmlNodeList = doc.GetElementsByTagName("key")

                Dim ErrStr As String = ""
                Dim mybytes() As Byte
                Dim AACPresetData As String
                Dim AACPrefData As String
                Dim AACValue As Integer

                For Each MyNode As XmlNode In ElementList
                    If MyNode.InnerXml = "iTunes.exe:AAC Encoder" Then
                        AACPresetData = MyNode.NextSibling.InnerText

                        ' Slot 0 gets the name of the last preset whose key is found. The name
                        ' always comes from the installed version's table, even when the match
                        ' was with another version's key.
                        For i = 0 To AACEncoderSettingKey.Length - 1
                            If AACPresetData.Contains(AACEncoderSettingKey(i)) Then
                                Output(0) = AACEncoderSettingName(i)
                            ElseIf AACPresetData.Contains(iTunes7AACEncoderSettingKey(i)) Then
                                Output(0) = AACEncoderSettingName(i)
                            ElseIf AACPresetData.Contains(iTunes8AACEncoderSettingKey(i)) Then
                                Output(0) = AACEncoderSettingName(i)
                            ElseIf AACPresetData.Contains(iTunes9AACEncoderSettingKey(i)) Then
                                Output(0) = AACEncoderSettingName(i)
                            End If
                        Next
                        ' Checked only when the AAC Encoder key is present; a file without
                        ' that key leaves slot 0 empty.
                        If Output(0) = "" Then
                            Output(0) = "AAC Preset Not Recognized"
                        End If
                    End If
                    If MyNode.InnerXml = "iTunes.exe:AAC Encoder:Custom" Then

                        AACPrefData = MyNode.NextSibling.InnerText

                        mybytes = Convert.FromBase64String(AACPrefData)

                        ' A channel byte outside 0–2 leaves slot 1 empty, and it becomes
                        ' "Error" below.
                        Select Case mybytes(ChannelsIndex)
                            Case 0 : Output(1) = "Auto"
                            Case 1 : Output(1) = "Mono"
                            Case 2 : Output(1) = "Stereo"
                        End Select

                        ' Rates are read as 4-byte unsigned integers, and 0 is shown as
                        ' "Auto". A value above Integer.MaxValue makes CInt throw, and the XML
                        ' error message reports it.
                        AACValue = CInt(BitConverter.ToUInt32(mybytes, MonoBitrateStartIndex))
                        Output(2) = If(AACValue = 0, "Auto", AACValue.ToString)

                        AACValue = CInt(BitConverter.ToUInt32(mybytes, StereoBitrateStartIndex))
                        Output(3) = If(AACValue = 0, "Auto", AACValue.ToString)

                        AACValue = CInt(BitConverter.ToUInt32(mybytes, SampleRateStartIndex))
                        Output(4) = If(AACValue = 0, "Auto", AACValue.ToString)

                        Output(5) = If(mybytes(OptimizeForVoiceIndex) = 0, "No", "Yes")
                        Output(6) = If(mybytes(UseVBRIndex) = 0, "No", "Yes")
                        Output(7) = If(mybytes(UseHEIndex) = 0, "No", "Yes")

                        If Output(1) = "" Then
                            Output(1) = "Error"
                        End If
                        If Output(2) = "" Then
                            Output(2) = "Error"
                        End If
                        If Output(3) = "" Then
                            Output(3) = "Error"
                        End If
                        If Output(4) = "" Then
                            Output(4) = "Error"
                        End If
                        If Output(5) = "" Then
                            Output(5) = "Error"
                        End If
                        If Output(6) = "" Then
                            Output(6) = "Error"
                        End If
                        If Output(7) = "" Then
                            Output(7) = "Error"
                        End If


                    End If

                Next
                Return Output

            Catch ex As Exception
                MessageBoxEx.MyMsgBox("Error = " & ex.Message, MsgBoxStyle.Exclamation, "XML Load Error")
                Return Output
            End Try
        Catch e As Exception
            ' An error outside the XML handling overwrites slot 0 with a file error message.
            Output(0) = "iTunesPref.xml file error"
            Return Output
        End Try

    End Function

#End Region

#Region " GetEncoderSettingsForControls "
    ' Array returned is Integer with values corresponding
    ' to specified AAC settings for proper loading into
    ' controls.
    ' INDEX   SEEKING             TYPE     <INITIAL VALUE>
    'int[0]   Success             Integer  <0>
    '     1   Preset              Integer  <0>
    '     2   StereoBitrate index Integer  <0>
    '     3   SampleRate index    Integer  <0>
    '     4   Channels            Integer  <0>
    '     5   VBRMode             Integer  <0>
    '     6   Optimize            Integer  <0>
    '     7   HEAAC               Integer  <0>
    '     8   MonoBitrate index   Integer  <0>

    Public Function GetEncoderSettingsForControls() As Integer()

        ' RetVal becomes 1 once a preset key matches or the Custom block is decoded. Otherwise
        ' slot 0 stays 0, and UpdateParametersNeeded then treats the settings as unknown.
        Dim RetVal As Integer = 0
        Dim ACPreset As Integer = 0
        Dim MonoBr As Integer = 0
        Dim SampleRate As Integer = 0
        Dim Channels As Integer = 0
        Dim Optimize As Integer = 0
        Dim VBRMode As Integer = 0
        Dim HEAAC As Integer = 0
        Dim MonoBrIndex As Integer = 0

        Dim Output(8) As Integer
        Output(0) = 0
        Output(1) = 0
        Output(2) = 0
        Output(3) = 0
        Output(4) = 0
        Output(5) = 0
        Output(6) = 0
        Output(7) = 0
        Output(8) = 0

        Try

            Dim iTunesPrefs As String = ""
            Dim AppSettingsPath As String
            AppSettingsPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)

            iTunesPrefs = AppSettingsPath & "\Apple Computer\iTunes\iTunesPrefs.xml"

            ' A missing file returns all zeros.
            If Not File.Exists(iTunesPrefs) Then
                Output(0) = 0
                Return Output
            End If

            Try
                ' Has the same side effect as the string reader: missing AAC entries may be
                ' written into the file first.
                AddAACNodes()

                Dim doc As XmlDocument = New XmlDocument()
                Dim DocType As XmlDocumentType
                doc.XmlResolver = Nothing
                doc.Load(iTunesPrefs)
                DocType = doc.DocumentType
                '   Get list of nodes called "key"
                Dim ElementList As XmlNodeList = doc.GetElementsByTagName("key")

                Dim ErrStr As String = ""
                Dim mybytes() As Byte
                Dim AACPresetData As String
                Dim AACPrefData As String
                Dim RetVal2 As Integer
                Dim RetVal3 As Integer

                For Each MyNode As XmlNode In ElementList
                    If MyNode.InnerXml = "iTunes.exe:AAC Encoder" Then
                        AACPresetData = MyNode.NextSibling.InnerText

                        For i = 0 To AACEncoderSettingKey.Length - 1

                            If AACPresetData.Contains(AACEncoderSettingKey(i)) Then
                                ACPreset = i
                                RetVal = 1
                            ElseIf AACPresetData.Contains(iTunes7AACEncoderSettingKey(i)) Then
                                ACPreset = i
                                RetVal = 1
                            ElseIf AACPresetData.Contains(iTunes8AACEncoderSettingKey(i)) Then
                                ACPreset = i
                                RetVal = 1
                            ElseIf AACPresetData.Contains(iTunes9AACEncoderSettingKey(i)) Then
                                ACPreset = i
                                RetVal = 1
                            End If
                        Next

                    End If
                    If MyNode.InnerXml = "iTunes.exe:AAC Encoder:Custom" Then
                        AACPrefData = MyNode.NextSibling.InnerText
                        mybytes = Convert.FromBase64String(AACPrefData)

                        RetVal = 1
                        Channels = mybytes(ChannelsIndex)
                        RetVal2 = CInt(BitConverter.ToUInt32(mybytes, StereoBitrateStartIndex))

                        ' Maps the stored stereo bitrate to its index in AACStereoBitRates;
                        ' for example, 128000 gives 10. An unlisted value also gives 0, the
                        ' same index as 16000.
                        Select Case RetVal2
                            Case 16000 : MonoBr = 0
                            Case 20000 : MonoBr = 1
                            Case 24000 : MonoBr = 2
                            Case 32000 : MonoBr = 3
                            Case 40000 : MonoBr = 4
                            Case 48000 : MonoBr = 5
                            Case 56000 : MonoBr = 6
                            Case 64000 : MonoBr = 7
                            Case 80000 : MonoBr = 8
                            Case 96000 : MonoBr = 9
                            Case 128000 : MonoBr = 10
                            Case 160000 : MonoBr = 11
                            Case 192000 : MonoBr = 12
                            Case 224000 : MonoBr = 13
                            Case 256000 : MonoBr = 14
                            Case 288000 : MonoBr = 15
                            Case 320000 : MonoBr = 16
                            Case Else : MonoBr = 0
                        End Select
                        ' The stored mono bitrate's index in AACMonoBitRates; an unlisted value
                        ' gives -1, which matches no requested index.
                        MonoBrIndex = Array.IndexOf(AACMonoBitRates, CInt(BitConverter.ToUInt32(mybytes, MonoBitrateStartIndex)))

                        ' Maps the stored sample rate to its AACSampleRates index: 44100 gives
                        ' 8, and an unlisted rate gives 0 (Auto).
                        RetVal3 = CInt(BitConverter.ToUInt32(mybytes, SampleRateStartIndex))

                        Select Case RetVal3
                            Case 0 : SampleRate = 0
                            Case 8000 : SampleRate = 1
                            Case 11025 : SampleRate = 2
                            Case 12000 : SampleRate = 3
                            Case 16000 : SampleRate = 4
                            Case 22050 : SampleRate = 5
                            Case 24000 : SampleRate = 6
                            Case 32000 : SampleRate = 7
                            Case 44100 : SampleRate = 8
                            Case 48000 : SampleRate = 9
                            Case Else : SampleRate = 0
                        End Select

                        ' The three flags and Channels are copied as raw stored bytes, so
                        ' values other than 0 and 1 pass through unchanged.
                        Optimize = mybytes(OptimizeForVoiceIndex)
                        VBRMode = mybytes(UseVBRIndex)
                        HEAAC = mybytes(UseHEIndex)

                    End If
                Next
                ' Slot 2 is filled from MonoBr, which holds the stereo bitrate index computed
                ' above. VBR comes before Optimize here, whereas GetEncoderSettingsStrings
                ' lists Optimize first.
                Output(0) = RetVal
                Output(1) = ACPreset
                Output(2) = MonoBr
                Output(3) = SampleRate
                Output(4) = Channels
                Output(5) = VBRMode
                Output(6) = Optimize
                Output(7) = HEAAC
                Output(8) = MonoBrIndex


            Catch ex As Exception
                MessageBoxEx.MyMsgBox("Error = " & ex.Message, MsgBoxStyle.Exclamation, "XML Load Error")
            End Try
        Catch e As Exception

        End Try
        ' The slots are filled only after a successful scan, so after an XML error the caller
        ' gets all zeros.
        Return Output

    End Function

#End Region

#Region " FormatTextBlock "
    ' Breaks up a long set of values of MyData into separate
    '   lines of <SegmentLen> in length, each followed by a
    '   newline and two tab characters, with the same three
    '   characters at the start.
    Private Function FormatTextBlock(ByVal MyData As String, ByVal SegmentLen As Integer) As String
        Dim SectionCount As Integer
        Dim i As Integer
        ' The text is cut into ceil(length / SegmentLen) pieces. Tracing 10 characters with
        ' SegmentLen 4 gives three pieces starting at 1, 5 and 9, of lengths 4, 4 and 1, so
        ' character 0 is not copied. The block starts with LF and every piece is followed by
        ' LF. An empty string returns LF alone, and a Substring error returns MyData
        ' unchanged.
        SectionCount = CInt(Math.Ceiling(MyData.Length / SegmentLen))
        Dim SubString As String = ""
        Dim LF As String = vbLf + vbTab + vbTab

        Dim BlockText As String = LF

        Try
            For j = 0 To SectionCount - 1
                i = j * (SegmentLen) + 1
                SubString = MyData.Substring(i, (Math.Min(MyData.Length - i, SegmentLen)))

                If j < SectionCount - 1 Then
                    BlockText = BlockText & SubString & LF
                Else
                    BlockText = BlockText & SubString & LF
                End If

            Next
            Return BlockText
        Catch e As Exception
            Return MyData
        End Try
    End Function

#End Region

#Region " Delay "
    ''' <summary>
    ''' Waits at least dblSecs seconds by polling Now and calling DoEvents. The UI and COM event
    ''' handlers keep running during the wait, so code that calls Delay can be re-entered by
    ''' their actions.
    ''' </summary>
    Private Sub Delay(ByVal dblSecs As Double)
        Dim T As Date = Now()
        T.AddSeconds(1.1574074074074073E-05)
        T = Now()
        Dim DT As Date = T.AddSeconds(1.1574074074074073E-05).AddSeconds(dblSecs)
        While Now() <= DT

            Application.DoEvents()
        End While
    End Sub

#End Region

#Region " iTunesDetected "
    ' Uses ITDETECTORLib.iTunesDetector COM function
    ' Returns True if iTunes is detected
    Public Function iTunesDetected() As Boolean
        Dim RetVal As Boolean = False
        Dim tempiTunesDect As iTunesDetector
        tempiTunesDect = Nothing
        '   Next line actually calls COM object
        Try
            ' Creating the detector fails when its COM library is not registered. That error
            ' is swallowed, and the method then returns False.
            tempiTunesDect = New iTunesDetectorClass
        Catch ex As System.Exception
        End Try
        Try
            '   Test to see if COM object was instantiated
            '   and is there.
            If Not tempiTunesDect Is Nothing Then
                '   Actual function call that checks if iTunes is installed.
                If tempiTunesDect.IsiTunesAvailable = True Then
                    RetVal = True
                End If
            End If

        Catch ex As Exception
            RetVal = False
        End Try
        Return RetVal
    End Function

#End Region

#Region " iTunesVersionFound "
    ' Uses ITDETECTORLib.iTunesDetector COM function
    ' Returns True if iTunes version is equal to or greater
    '   than the major version passed in parameter MajorVer
    Public Function iTunesVersionFound(ByVal MajorVer As Integer) As Boolean
        Dim RetVal As Boolean = False

        Dim tempiTunesDect As iTunesDetector
        tempiTunesDect = Nothing
        '   Next line actually calls COM object
        Try
            tempiTunesDect = New iTunesDetectorClass
        Catch ex As System.Exception
        End Try
        If Not tempiTunesDect Is Nothing Then
            If tempiTunesDect.IsiTunesAvailable = True Then
                Dim iTunesVersion As Integer
                iTunesVersion = tempiTunesDect.iTunesVersion
                ' A reported version of 0 or less leaves the result False.
                If iTunesVersion > 0 Then
                    ' Only the major version is compared: for example, MajorVer 8 with an
                    ' installed 9.x gives True.
                    Dim iTunesVer As Integer = MajorVersionNum(iTunesVersion)
                    If iTunesVer >= MajorVer Then
                        RetVal = True
                    Else
                        RetVal = False
                    End If
                End If
            End If
        End If
        Return RetVal
    End Function

#End Region

#Region " iTunesGoodVersionFound "
    ''' <summary>
    ''' Requires a major.minor value from GetiTunesMMVersion of at least 7.3. A missing
    ''' installation gives 0 and fails; for example, 7.2 fails and 8.0 passes. The conversion,
    ''' CD and UpdateParameters paths all call this first.
    ''' </summary>
    Public Function iTunesGoodVersionFound() As Boolean
        If (GetiTunesMMVersion() >= 7.3) Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region

#Region "Get..."

    ' Returns Major Version of iTunes as Integer
    Public Function GetiTunesMajorVersion() As Integer
        ' Stays 0 when the detector cannot be created, iTunes is not found, or the version is
        ' not positive. The constructor then falls back to the version 9 tables and
        ' ValidateSettings to the version 8 tables.
        Dim iTunesMajorVersion As Integer = 0

        Dim tempiTunesDect As iTunesDetector
        tempiTunesDect = Nothing
        '   Next line actually calls COM object
        Try
            tempiTunesDect = New iTunesDetectorClass
        Catch ex As System.Exception
        End Try
        If Not tempiTunesDect Is Nothing Then
            If tempiTunesDect.IsiTunesAvailable = True Then
                Dim iTunesVersion As Integer
                iTunesVersion = tempiTunesDect.iTunesVersion
                If iTunesVersion > 0 Then
                    iTunesMajorVersion = MajorVersionNum(iTunesVersion)
                End If
            End If
        End If
        Return iTunesMajorVersion

    End Function

    ' Returns Major.Minor Version of iTunes as Double
    Public Function GetiTunesMMVersion() As Double
        Dim iTunesMMVersion As Double = 0

        Dim tempiTunesDect As iTunesDetector
        tempiTunesDect = Nothing
        '   Next line actually calls COM object
        Try
            tempiTunesDect = New iTunesDetectorClass
        Catch ex As System.Exception
        End Try
        If Not tempiTunesDect Is Nothing Then
            If tempiTunesDect.IsiTunesAvailable = True Then
                Dim iTunesVersion As Integer
                iTunesVersion = tempiTunesDect.iTunesVersion
                If iTunesVersion > 0 Then
                    Dim iTunesMajor As Double = MajorVersionNum(iTunesVersion)
                    Dim iTunesMinor As Double = MinorVersionNum(iTunesVersion)
                    ' The minor number is a single digit divided by 10, so major 9 with minor
                    ' 2 gives 9.2.
                    iTunesMMVersion = iTunesMajor + iTunesMinor / 10
                End If
            End If
        End If
        Return iTunesMMVersion

    End Function
    ' Returns the version of iTunes as a string
    '   or the message "Not Found"
    Public Function GetiTunesVersion() As String
        ' Returned unchanged whenever the detector or the version is unavailable.
        Dim iTunesVersionString As String = "Not Found"

        Dim tempiTunesDect As iTunesDetector
        tempiTunesDect = Nothing
        '   Next line actually calls COM object
        Try
            tempiTunesDect = New iTunesDetectorClass
        Catch ex As System.Exception
        End Try
        If Not tempiTunesDect Is Nothing Then
            If tempiTunesDect.IsiTunesAvailable = True Then
                Dim iTunesVersion As Integer
                iTunesVersion = tempiTunesDect.iTunesVersion
                If iTunesVersion > 0 Then
                    iTunesVersionString = VersionString(iTunesVersion)
                End If
            End If
        End If
        Return iTunesVersionString

    End Function

#End Region

#Region "VersionString"
    Public Function VersionString(ByVal iTVersion As Integer) As String
        Try
            Dim temp As String = ""

            Dim hstr As String = Hex(iTVersion)
            Dim BuildValueString As String = ""
            Dim BuildValue As Integer
            If hstr.Length = 7 Then
                BuildValueString = hstr.Substring(4)
                BuildValue = Convert.ToInt32(BuildValueString, 16)

                BuildValueString = BuildValue.ToString
                temp = hstr.Substring(0, 1).ToString & "." & hstr.Substring(1, 1).ToString & "." _
                    & hstr.Substring(2, 1).ToString & "." & BuildValueString
            ElseIf hstr.Length = 8 Then
                BuildValueString = hstr.Substring(5)
                BuildValue = Convert.ToInt32(BuildValueString, 16)

                BuildValueString = BuildValue.ToString
                temp = hstr.Substring(0, 2).ToString & "." & hstr.Substring(2, 1).ToString & "." _
                    & hstr.Substring(3, 1).ToString & "." & BuildValueString
            End If
            Return temp
        Catch
            Return iTVersion.ToString
        End Try
    End Function
#End Region

#Region "MajorVersionNum"
    ' Returns the Major version portion of the
    '   iTunes version number passed
    Public Function MajorVersionNum(ByVal iTVersion As Integer) As Integer
        Dim temp As Integer
        Try
            temp = 0
            Dim hstr As String = Hex(iTVersion)
            ' Uses the same digit positions as VersionString. CInt parses the hex digit text
            ' as a decimal number, so "9" gives 9 and "10" gives 10, while a digit A–F throws
            ' and yields 0. A length other than 7 or 8 yields 0.
            If hstr.Length = 7 Then
                temp = CInt(hstr.Substring(0, 1))
            ElseIf hstr.Length = 8 Then
                temp = CInt(hstr.Substring(0, 2))
            End If

        Catch
            temp = 0
        End Try

        Return temp

    End Function
#End Region

#Region "MinorVersionNum"
    ' Returns the Minor version portion of the
    '   iTunes version number passed
    Public Function MinorVersionNum(ByVal iTVersion As Integer) As Integer
        Dim temp As Integer
        Try
            temp = 0
            Dim hstr As String = Hex(iTVersion)
            ' The result is the second hex digit, or the third for 8-digit values. It is
            ' always 0–9, or 0 when that digit is A–F.
            If hstr.Length = 7 Then
                temp = CInt(hstr.Substring(1, 1))
            ElseIf hstr.Length = 8 Then
                temp = CInt(hstr.Substring(2, 1))
            End If

        Catch
            temp = 0
        End Try

        Return temp

    End Function
#End Region

#Region " iTunesRunning "
    ' Determines if iTunes is currently running
    Public Function iTunesRunning() As Boolean
        Dim RetVal As Boolean = False
        ' Matches the process name "iTunes" without an extension; any number of instances
        ' counts as running.
        If ProcessesRunning("iTunes") > 0 Then
            RetVal = True
        End If

        Return RetVal
    End Function

#End Region

#Region " ProcessesRunning "
    ' Determines the number of active processes with
    '   the specified name that are currently running
    Public Function ProcessesRunning(ByVal ProcessName As String) As Integer

        Try

            ' GetUpperBound(0) + 1 equals the array length, since an empty result has an upper
            ' bound of -1 and gives 0. Errors also give 0.
            Dim RetVal As Integer = Process.GetProcessesByName(ProcessName).GetUpperBound(0) + 1

            Return RetVal

        Catch

            Return 0

        End Try

    End Function

#End Region

#Region " ConnectToiTunes "
    ''' <summary>
    ''' Creates a new iTunesApp in place of the old one and prepares it for conversion. Returns
    ''' False when the user cancels either prompt, and True once the window is minimized and the
    ''' volume has been checked.
    ''' </summary>
    Private Function ConnectToiTunes(Optional ByRef MyForm As Form = Nothing) As Boolean
        Dim NotConnected As Boolean = True
        Dim MyMsg As String = ""
        Dim Retry As MsgBoxResult
        Dim Cancel As Boolean = False
        Dim RetVal As Boolean = False

        ' Calls are assumed to work until shown otherwise; the failure path further down sets
        ' this to False.
        iTunesCOMEnabled = True

        ' Creation is retried until it succeeds or the user picks Cancel. Each failure beeps
        ' when a form is given, then shows the Retry/Cancel prompt.
        Do While NotConnected And Not Cancel
            Try
                If Not MyForm Is Nothing Then
                    MyForm.TopMost = True
                    Application.DoEvents()
                    MyForm.TopMost = False
                End If
                ' Assigning the WithEvents field also connects the two event handlers to the
                ' new instance.
                iTunesApp = New iTunesApp
                NotConnected = False
                If Not MyForm Is Nothing Then
                    MyForm.TopMost = True
                    Application.DoEvents()
                    MyForm.TopMost = False
                End If
            Catch
                NotConnected = True
                If Not MyForm Is Nothing Then
                    Application.DoEvents()
                    MyForm.TopMost = False
                    Application.DoEvents()
                    Beep()
                End If
                MyMsg = "Unable to communicate with iTunes." & Chr(13) & Chr(10)
                MyMsg = MyMsg + "Please close any open iTunes dialog" & Chr(13) & Chr(10)
                MyMsg = MyMsg + "boxes and retry."
                Retry = MessageBoxEx.MyMsgBoxRetryCancel(MyMsg, MsgBoxStyle.Exclamation, "iTunes Did Not Respond")
                If Retry <> MsgBoxResult.Retry Then
                    Cancel = True
                    RetVal = False
                    If Not MyForm Is Nothing Then
                        MyForm.TopMost = False
                    End If
                    ' Exits with the default result False and leaves iTunesApp as it was,
                    ' which may still be an earlier instance.
                    Exit Function
                Else
                    If Not MyForm Is Nothing Then
                        MyForm.TopMost = False
                    End If
                End If


            End Try

        Loop
        If Not iTunesApp Is Nothing Then

            ' iTunes Volume has to be greater than 0 for conversion to work
            Try
                ' The window is minimized before the volume check. If either call throws, COM
                ' is treated as unavailable.
                iTunesApp.BrowserWindow.Minimized = True
                If iTunesApp.SoundVolume = 0 Then
                    iTunesApp.SoundVolume = 1
                End If
            Catch
                Cancel = False
                iTunesCOMEnabled = False
                ' Retry only shows the prompt again. The loop ends when OnCOMCallsEnabledEvent
                ' sets the flag during message processing, or when the user cancels.
                Do Until iTunesCOMEnabled Or Cancel
                    If iTunesCOMEnabled = False Then
                        If Not MyForm Is Nothing Then
                            MyForm.TopMost = True
                            Application.DoEvents()
                            MyForm.TopMost = False
                            Application.DoEvents()
                            Beep()
                        End If
                        MyMsg = "Unable to communicate with iTunes." & Chr(13) & Chr(10)
                        MyMsg = MyMsg + "Please close any open iTunes dialog" & Chr(13) & Chr(10)
                        MyMsg = MyMsg + "boxes and retry."
                        Retry = MessageBoxEx.MyMsgBoxRetryCancel(MyMsg, MsgBoxStyle.Exclamation, "iTunes Did Not Respond")
                        If Retry <> MsgBoxResult.Retry Then
                            Cancel = True
                            RetVal = False
                            If Not MyForm Is Nothing Then
                                MyForm.TopMost = False
                            End If
                            Exit Function
                        Else
                            If Not MyForm Is Nothing Then
                                MyForm.TopMost = False

                            End If
                        End If

                    End If
                Loop
            End Try

            ' The minimize and volume steps are repeated once calls are accepted; an exception
            ' here is not caught in this method.
            If iTunesCOMEnabled Then
                iTunesApp.BrowserWindow.Minimized = True
                If iTunesApp.SoundVolume = 0 Then
                    iTunesApp.SoundVolume = 1
                End If
                RetVal = True
            Else
                RetVal = False
            End If
        Else
            RetVal = False
        End If


        Return RetVal
    End Function

#End Region

#Region " AddFileToiTunes "
    ''' <summary>
    ''' Adds one file to the main library playlist and waits for the add to finish. Returns True
    ''' only when exactly one track was created. It runs no version check and does not quit
    ''' iTunes.
    ''' </summary>
    Public Function AddFileToiTunes(ByVal MyFilename As String, Optional ByRef MyForm As Form = Nothing) As Boolean
        Dim MyMsg As String = ""
        Dim Retry As MsgBoxResult
        Dim Cancel As Boolean = False
        Dim RetVal As Boolean = False
        If ConnectToiTunes(MyForm) Then

            Do Until iTunesCOMEnabled Or Cancel
                If iTunesCOMEnabled = False Then
                    If Not MyForm Is Nothing Then
                        MyForm.TopMost = True
                        Application.DoEvents()
                        MyForm.TopMost = False
                        Application.DoEvents()
                        Beep()
                    End If
                    MyMsg = "Unable to communicate with iTunes." & Chr(13) & Chr(10)
                    MyMsg = MyMsg + "Please close any open iTunes dialog" & Chr(13) & Chr(10)
                    MyMsg = MyMsg + "boxes and retry."
                    Retry = MessageBoxEx.MyMsgBoxRetryCancel(MyMsg, MsgBoxStyle.Exclamation, "iTunes Did Not Respond")
                    If Retry <> MsgBoxResult.Retry Then
                        Cancel = True
                    End If
                    If Not MyForm Is Nothing Then
                        MyForm.TopMost = False
                    End If

                End If
            Loop

            If iTunesCOMEnabled Then
                Dim iTunesOpStatus As IITOperationStatus

                iTunesOpStatus = iTunesApp.LibraryPlaylist.AddFile(MyFilename)
                ' Polls with DoEvents and no pause until the add operation finishes.
                While iTunesOpStatus.InProgress
                    Application.DoEvents()
                End While

                ' Any other count, including zero for a file iTunes rejects, gives False.
                If iTunesOpStatus.Tracks.Count = 1 Then

                    RetVal = True
                End If
                ' Drops the reference without quitting. iTunes stays running, and a later
                ' iTunesQuit finds nothing to quit.
                iTunesApp = Nothing

            End If
        End If
        Return RetVal

    End Function

#End Region

    ''' <summary>
    ''' An XmlTextWriter used by AddAACNodes and UpdateAACEncoderParameters to save the
    ''' preference document. Everything except DOCTYPE output is inherited unchanged.
    ''' </summary>
    Private Class NullSubsetXmlTextWriter
        Inherits XmlTextWriter

        ''' <summary>
        ''' The base constructor opens inputFileName for writing with the given encoding and
        ''' replaces any existing file.
        ''' </summary>
        Public Sub New(ByVal inputFileName As String, ByVal encoding As System.Text.Encoding)

            MyBase.New(inputFileName, encoding)
        End Sub


        ' An empty subset is passed on as Nothing so that
        ' no empty brackets are written for the DOCTYPE.
        Public Overrides Sub WriteDocType(ByVal name As String, ByVal pubid As String, ByVal sysid As String, ByVal subset As String)

            If (subset = String.Empty) Then
                subset = Nothing
            End If
            MyBase.WriteDocType(name, pubid, sysid, subset)
        End Sub
    End Class
End Class
