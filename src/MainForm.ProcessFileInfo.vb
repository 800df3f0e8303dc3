Imports Microsoft.VisualBasic
Imports Microsoft.Win32

Imports System
Imports System.IO
Imports System.IO.Path
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.ComponentModel
Imports System.Object
Imports System.Collections.Generic

Imports System.Management

Imports System.Activator
Imports System.Runtime.InteropServices

Imports System.Security.Permissions


Imports WMPLib

Imports QTOControlLib

Imports QTOLibrary

Imports iTunesLib

Imports TagLib

Imports System.Windows.Forms

Imports System.Windows.Forms.Control
Imports HtmlAgilityPack

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sorts each FileValidationInfo in FileInfoList into one of five outcomes: rejected, converted
    ''' to AAC, re-encoded to match, timescale-fixed, or accepted as is. It then shows up to two
    ''' summary dialogs and returns results through the ByRef arguments. FileListToAdd always
    ''' receives the accepted files. FileListToConvert receives path strings and
    ''' FileListToModifyTimescale receives FileValidationInfo objects, but both are assigned only
    ''' when the user answers Yes in the encoding dialog. Otherwise the caller's lists are left as
    ''' they were.
    ''' </summary>
    Private Sub ProcessFileInfoOnAdd(ByVal FileInfoList As ArrayList, ByRef FileListToAdd As ArrayList, ByRef FileListToConvert As ArrayList, ByRef FileListToModifyTimescale As ArrayList, ByRef SettingsUpdateSucceeded As Boolean)

        ' Starts False and stays False when no encoding dialog is shown, for example when nothing
        ' needs conversion or no usable iTunes was found. It becomes True when the user declines
        ' the conversion, or else it takes the result of the iTunes settings update.
        SettingsUpdateSucceeded = False

        ' Each error row is a three-element array: a number column (filled in after sorting), the
        ' file name and the error text. This matches the column layout of
        ' SummaryForm.MyDataGridView1.
        Dim ErrorEntries() As String
        ' Despite its name, this collects files that are rejected. They feed the "File Error
        ' Summary" dialog and never reach FilesOK or any conversion list.
        Dim RejectedAudioFiles As New ArrayList
        Dim FilesToAAC As New ArrayList
        Dim FilesWithEncodingMismatch As New ArrayList
        Dim FilesOK As New ArrayList
        ' These are AAC files whose channels, format, bit rate and bit depth match the reference
        ' encoding, but whose movie or audio track timescale differs.
        Dim FileWithBadTimescaleErrors As New ArrayList

        Dim ConvertFlag As Boolean = False
        ' ErrorList holds rows for rejected files, shown in the first dialog. ErrorSummaryList
        ' holds rows for files that can be converted, shown in the second dialog.
        Dim ErrorList As New ArrayList
        Dim ErrorSummaryList As New ArrayList

        ' Once True, the form-level reference encoding fields are treated as set, so later AAC
        ' files are compared against them instead of becoming the reference.
        Dim SuppressEncodingWarning As Boolean = False

        ''If there is a row in the Input Files Grid then the list has already been validated and Suppress Encoding Warning will be set to True
        If InputFilesGridView.RowCount > 0 Then SuppressEncodingWarning = True
        ''**************************    BEGIN PROCESSING INPUT FILES   ***********************************
        StatusBarLabel.Text = "Status:  Processing file information"

        For Each FileInfo As FileValidationInfo In FileInfoList

            ' ConvertFlag is reset for every file. Despite its name, a True value here marks the
            ' file as rejected, not as a conversion candidate.
            ConvertFlag = False

            ' If QuickTime cannot open the file, only two cases are rejected: WMA cannot open it
            ' either, or WMA opens it but it is DRM protected. A file that WMA opens without DRM
            ' gets no error here and goes on to the MP4V2 checks below. The track checks in the
            ' Else branch apply only to files that QuickTime opened.
            If FileInfo.OpenByQT = False Then
                If FileInfo.OpenByWMA = False Then
                    ConvertFlag = True
                    ErrorEntries = New String() {"", FileInfo.FileName, "Cannot Be Opened By QuickTime"}
                    ErrorList.Add(ErrorEntries)
                ElseIf FileInfo.OpenByWMA And FileInfo.DRMProtected Then
                    ConvertFlag = True
                    ErrorEntries = New String() {"", FileInfo.FileName, "DRM Protected File"}
                    ErrorList.Add(ErrorEntries)
                End If
            Else
                If FileInfo.DRMProtected Then
                    ConvertFlag = True
                    ErrorEntries = New String() {"", FileInfo.FileName, "DRM Protected File"}
                    ErrorList.Add(ErrorEntries)
                End If
                If FileInfo.HasAudioTrack = False Then
                    ConvertFlag = True
                    ErrorEntries = New String() {"", FileInfo.FileName, "No Audio Track"}
                    ErrorList.Add(ErrorEntries)
                End If
                ' Only a count above one is flagged here; a missing audio track is caught by the
                ' check above.
                If FileInfo.AudioTrackCount > 1 Then
                    ConvertFlag = True
                    ErrorEntries = New String() {"", FileInfo.FileName, "Multiple Audio Tracks"}
                    ErrorList.Add(ErrorEntries)
                End If
                ' Because = binds tighter than And, this reads as HasVideoTrack And (HasJPEGTrack
                ' = False). A video track that comes with a JPEG track is therefore not an error.
                If FileInfo.HasVideoTrack And FileInfo.HasJPEGTrack = False Then
                    ConvertFlag = True
                    ErrorEntries = New String() {"", FileInfo.FileName, "Contains Video Track"}
                    ErrorList.Add(ErrorEntries)
                End If
                ' A timescale error reported by the validator rejects the file outright. This
                ' differs from the timescale mismatch against the reference encoding, which leads
                ' to a timescale fix instead.
                If FileInfo.HasTimescaleError Then
                    ConvertFlag = True
                    ErrorEntries = New String() {"", FileInfo.FileName, "Timescales Inconsistent"}
                    ErrorList.Add(ErrorEntries)
                End If
            End If

            ' Any error above sends the file to the rejected list and skips every encoding check.
            ' A file with several errors has one ErrorList row per error but appears once in
            ' RejectedAudioFiles.
            If ConvertFlag Then
                RejectedAudioFiles.Add(FileInfo)
            Else    ''All files are checked to see if they open in MP4V2
                If FileInfo.OpenByMP4V2 = False Then
                    ' VB's And binds tighter than Or, so this is (not AAC And not HE-AAC And not
                    ' the alternate HE-AAC) Or OpenByWMA. An AAC file that only WMA can open is
                    ' therefore handled as not AAC, while an AAC file that MP4V2 cannot open and
                    ' WMA cannot open falls to the Else branch and is rejected.
                    If FileInfo.AudioFormat <> AACFormat And FileInfo.AudioFormat <> HEAACFormat And FileInfo.AudioFormat <> HEAACAlternateFormat Or FileInfo.OpenByWMA Then ''The file cannot be opened by MP4V2 but it can be opened by either QT or WMA
                        ' AU audio is rejected even when a usable iTunes is present; it never
                        ' enters FilesToAAC.
                        If FileInfo.AudioFormat = "AU" Then
                            ErrorEntries = New String() {"", FileInfo.FileName, "AU Audio Type Not Supported"}
                            RejectedAudioFiles.Add(FileInfo)
                            ErrorList.Add(ErrorEntries)
                        Else
                            ErrorEntries = New String() {"", FileInfo.FileName, "Not AAC Encoded - " & FileInfo.AudioFormat & " Audio"}
                            ' Without a usable iTunes version, non-AAC audio cannot be converted,
                            ' so the same message is filed as a rejection instead.
                            If iTunesGoodVersionFound Then
                                FilesToAAC.Add(FileInfo)
                                ''later if Force Conversion has been turned on in the input form the user may "Show all files" and need to add unencoded files back into the FilesToAAC list
                                If FirstPassForceConversion And InputFilesGridView.Rows.Count = 0 Then
                                    ErrorEntries = New String() {"", FileInfo.FileName, "Conversion Forced By User"}
                                    ErrorSummaryList.Add(ErrorEntries)
                                Else
                                    ErrorSummaryList.Add(ErrorEntries)
                                End If
                            Else
                                RejectedAudioFiles.Add(FileInfo)
                                ErrorList.Add(ErrorEntries)
                            End If
                        End If
                    Else
                        ' This covers an AAC-encoded file that MP4V2 cannot open and WMA cannot
                        ' open. Since it cannot be re-read for its AAC properties, it is rejected.
                        RejectedAudioFiles.Add(FileInfo)
                        ErrorEntries = New String() {"", FileInfo.FileName, "Cannot Be Opened By MP4V2"}
                        ErrorList.Add(ErrorEntries)
                    End If
                Else
                    ' This is the same AAC test as above, without the WMA clause, because MP4V2
                    ' has opened the file.
                    If FileInfo.AudioFormat <> AACFormat And FileInfo.AudioFormat <> HEAACFormat And FileInfo.AudioFormat <> HEAACAlternateFormat Then ''The file can be opened by MP4V2 but the audio is not encoded in AAC
                        ErrorEntries = New String() {"", FileInfo.FileName, "Not AAC Encoded - " & FileInfo.AudioFormat & " Audio"}
                        If iTunesGoodVersionFound Then
                            FilesToAAC.Add(FileInfo)
                            ''later if Force Conversion has been turned on in the input form the user may "Show all files" and need to add unencoded files back into the FilesToAAC list
                            If FirstPassForceConversion And InputFilesGridView.Rows.Count = 0 Then
                                ErrorEntries = New String() {"", FileInfo.FileName, "Conversion Forced By User"}
                                ErrorSummaryList.Add(ErrorEntries)
                            Else
                                ErrorSummaryList.Add(ErrorEntries)
                            End If
                        Else
                            RejectedAudioFiles.Add(FileInfo)
                            ErrorList.Add(ErrorEntries)
                        End If
                    Else    ''ConvertFlag is False on this branch - audio encoding is AAC
                        ' With forced conversion on a first pass, even a matching AAC file is
                        ' queued for re-encoding. It also never becomes the reference, so
                        ' SuppressEncodingWarning can stay False for the whole batch.
                        If FirstPassForceConversion And InputFilesGridView.Rows.Count = 0 And iTunesGoodVersionFound Then
                            ErrorEntries = New String() {"", FileInfo.FileName, "Conversion Forced By User"}
                            FilesWithEncodingMismatch.Add(FileInfo)
                            ErrorSummaryList.Add(ErrorEntries)
                        Else
                            ''If the Input Files Grid is empty then FinalEncodingGroupFound is False
                            ''If it is not false then this is the first File added to the group
                            If SuppressEncodingWarning = False Then
                                MoviesTimescale = FileInfo.MovieTimescale
                                MoviesChannels = FileInfo.AudioChannels
                                MoviesAudioFormat = FileInfo.AudioFormatSummary
                                ''moviesaudiobitrate was retrieved but not stored prior to this change - there was a bug as it was not calculating variable bitrates
                                ''moviesaudiobitrate is being changed to audiotracktimescale to try to provide intelligence around the bsac/lc numbers
                                AudioTrackTimescale = FileInfo.AudioTrackTimescale
                                AudioAverageBitRate = FileInfo.AudioBitRate
                                AudioSampleRate = FileInfo.AudioSampleRate
                                AudioBitDepth = FileInfo.AudioBitDepth
                                AudioAACFormat = FileInfo.AudioFormat
                                SuppressEncodingWarning = True
                                FilesOK.Add(FileInfo)

                                ' ReadEncParam receives the reference file's path. EncParamVBR,
                                ' which the second dialog reads to decide whether to append ",
                                ' VBR", is not set anywhere in this method.
                                ReadEncParam(FileInfo.FileFullPath)
                            Else
                                ' A full match needs equal movie timescale, channels, format
                                ' summary, bit depth and audio track timescale. The bit rate may
                                ' equal either the reported or the calculated rate. For example, a
                                ' reference of 128000 matches a file reporting 127500 whose
                                ' calculated rate is 128000.
                                If MoviesTimescale = FileInfo.MovieTimescale And MoviesChannels = FileInfo.AudioChannels And MoviesAudioFormat = FileInfo.AudioFormatSummary And (AudioAverageBitRate = FileInfo.AudioBitRate Or AudioAverageBitRate = FileInfo.AudioBitRateCalc) And AudioBitDepth = FileInfo.AudioBitDepth And AudioTrackTimescale = FileInfo.AudioTrackTimescale Then
                                    FilesOK.Add(FileInfo)
                                ElseIf MoviesChannels = FileInfo.AudioChannels And MoviesAudioFormat = FileInfo.AudioFormatSummary And (AudioAverageBitRate = FileInfo.AudioBitRate Or AudioAverageBitRate = FileInfo.AudioBitRateCalc) And AudioBitDepth = FileInfo.AudioBitDepth And (Not MoviesTimescale = FileInfo.MovieTimescale Or Not AudioTrackTimescale = FileInfo.AudioTrackTimescale) And iTunesGoodVersionFound Then
                                    Dim ErrorString As String = ""
                                    ' The text shows the file's own values. For example, a movie
                                    ' timescale of 600 and an audio timescale of 44100 give
                                    ' "Movie/Audio Timescale: 600/44100".
                                    ErrorString = "Movie/Audio Timescale: " & FileInfo.MovieTimescale & "/" & FileInfo.AudioTrackTimescale
                                    ErrorEntries = New String() {"", FileInfo.FileName, ErrorString}
                                    FileWithBadTimescaleErrors.Add(FileInfo)
                                    ErrorSummaryList.Add(ErrorEntries)
                                ElseIf iTunesGoodVersionFound = True Then
                                    Dim ErrorString As String = ""
                                    ErrorString = FileInfo.AudioFormatSummary & ", "
                                    ' The value is rounded to whole kbps before formatting, so the
                                    ' decimal is always .0. For example, 127600 / 1000 = 127.6
                                    ' rounds to 128 and displays "128.0 kbps".
                                    ErrorString = ErrorString & Format(Math.Round(FileInfo.AudioBitRate / 1000), "0.0 kbps")
                                    ErrorString = ErrorString & ", " & FileInfo.AudioBitDepth & "-bit"
                                    ErrorEntries = New String() {"", FileInfo.FileName, ErrorString}
                                    FilesWithEncodingMismatch.Add(FileInfo)
                                    ErrorSummaryList.Add(ErrorEntries)
                                Else
                                    ErrorEntries = New String() {"", FileInfo.FileName, "AAC Encoding Does Not Match Other Files"}
                                    RejectedAudioFiles.Add(FileInfo)
                                    ErrorList.Add(ErrorEntries)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next

        ' MsgBoxString is reused for both dialogs and rebuilt from scratch in each.
        Dim MsgBoxString As String = ""
        ' The first dialog appears only when at least one file was rejected. It is informational:
        ' its result is ignored, and the rejected files are simply not added.
        If RejectedAudioFiles.Count <> 0 Then
            ' SummaryForm serves both dialogs, so its title, buttons, cancel button, grid header
            ' and rows are reset each time before it is shown.
            With SummaryForm
                .Text = "File Error Summary"
                .LeftButton.Visible = False
                .CenterButton.Visible = True
                .RightButton.Visible = False
                .CenterButton.Text = "OK"
                .CancelButton = .CenterButton
            End With

            MsgBoxString = "The " & RejectedAudioFiles.Count & " files listed below were not recognized as a valid audio files." & vbNewLine
            ' The error count can exceed the file count because one rejected file can carry
            ' several error rows.
            MsgBoxString = MsgBoxString & "A total of " & (ErrorList.Count) & " errors were found in " & RejectedAudioFiles.Count & " files.  "
            MsgBoxString = MsgBoxString & "Files with more than one error will be listed more than once." & vbNewLine
            MsgBoxString = MsgBoxString & vbNewLine
            MsgBoxString = MsgBoxString & vbNewLine
            MsgBoxString = MsgBoxString & vbNewLine
            MsgBoxString = MsgBoxString & vbNewLine
            MsgBoxString = MsgBoxString & "These files will not be added to the input file list."

            SummaryForm.MessageTextBox.Text = MsgBoxString

            SummaryForm.MyDataGridView1.Rows.Clear()
            ' The column header is renamed for each dialog, because the same grid holds either
            ' rejection errors or encoding errors.
            SummaryForm.MyDataGridView1.Columns("Notes").HeaderText = "Error"
            For Each Row() As String In ErrorList
                SummaryForm.MyDataGridView1.Rows.Add(Row)
            Next
            ' Sorting by the file name column groups all rows of the same file together. Numbers
            ' are assigned after the sort so they run 1, 2, 3 down the displayed order.
            SummaryForm.MyDataGridView1.Sort(SummaryForm.MyDataGridView1.Columns(IFDGVFileNameIndex), System.ComponentModel.ListSortDirection.Ascending)

            If SummaryForm.MyDataGridView1.RowCount > 0 Then
                For Each Row As DataGridViewRow In SummaryForm.MyDataGridView1.Rows
                    Row.Cells(0).Value = CStr(Row.Index + 1)
                Next
            End If

            SummaryForm.ShowDialogCentered()
        End If

        ' AndAlso skips the list counts when iTunes is unusable. In that case all three lists are
        ' empty anyway, because every such file was routed to ErrorList above.
        If iTunesGoodVersionFound AndAlso (FilesToAAC.Count <> 0 Or FilesWithEncodingMismatch.Count <> 0 Or FileWithBadTimescaleErrors.Count <> 0) Then
            Dim TotalFilesToConvertCount As Integer = 0
            TotalFilesToConvertCount = FilesToAAC.Count + FilesWithEncodingMismatch.Count + FileWithBadTimescaleErrors.Count
            Dim FinalEncodingGroupFound As Boolean
            Dim DialogResult As DialogResult

            ' FinalEncodingGroupFound is True when a reference encoding exists, either from
            ' earlier grid rows or from an AAC file in this batch. Converted files then have to
            ' match it, so the output settings are fixed and only the output directory can change.
            FinalEncodingGroupFound = SuppressEncodingWarning
            With SummaryForm
                .Text = "Audio Encoding Error Summary"
                ' There are two dialog shapes. With a reference group, the left button offers
                ' "Change Output Dir" and opens the options with the encoder tab locked. Without
                ' one, it offers "Update Settings" and opens the options with the encoder tab
                ' editable. Both use Retry on the left button to loop back to the dialog.
                If FinalEncodingGroupFound Then
                    .LeftButton.Visible = True
                    .CenterButton.Visible = True
                    .RightButton.Visible = True

                    .LeftButton.Text = "Change Output Dir"
                    .LeftButton.DialogResult = Windows.Forms.DialogResult.Retry
                    .CenterButton.Text = "Yes - Convert"
                    .CenterButton.DialogResult = Windows.Forms.DialogResult.Yes
                    .AcceptButton = .CenterButton
                    .RightButton.Text = "No - Do Not Add"
                    .RightButton.DialogResult = Windows.Forms.DialogResult.No
                    .CancelButton = .RightButton
                    Dim totalErrorButtonCount As Integer
                    ' This counts the files already accepted: matching files from this batch plus
                    ' rows already in the input grid.
                    totalErrorButtonCount = FilesOK.Count + InputFilesGridView.RowCount

                    MsgBoxString = "The " & TotalFilesToConvertCount & " files listed below are not AAC encoded or they "
                    MsgBoxString = MsgBoxString & "are encoded differently then the " & totalErrorButtonCount & " files already selected." & vbNewLine
                    MsgBoxString = MsgBoxString & "Files must be AAC encoded with the same settings to be added to a project." & vbNewLine
                    MsgBoxString = MsgBoxString & vbNewLine
                    Dim MsgBoxEncodingString As String = ""
                    Dim MsgBoxTimescaleString As String = ""
                    MsgBoxEncodingString = MoviesAudioFormat & ", "
                    ' The reference bit rate is rounded to whole kbps without a decimal. For
                    ' example, 128000 displays as "128 kbps".
                    MsgBoxEncodingString = MsgBoxEncodingString & Format(Math.Round(AudioAverageBitRate / 1000), "0 kbps")
                    If EncParamVBR Then
                        MsgBoxEncodingString = MsgBoxEncodingString & ", VBR"
                    End If
                    MsgBoxEncodingString = MsgBoxEncodingString & ", " & AudioBitDepth & "-bit"
                    MsgBoxTimescaleString = MsgBoxTimescaleString & MoviesTimescale & "/" & AudioTrackTimescale
                    MsgBoxString = MsgBoxString & "Encoding of Files Already Selected:  " & MsgBoxEncodingString & ", "
                    MsgBoxString = MsgBoxString & "Movie/Audio Timescale:  " & MsgBoxTimescaleString & vbNewLine ''NO PERIOD HERE on the next line because MsgBoxString is added below
                    MsgBoxString = MsgBoxString & vbNewLine
                    MsgBoxString = MsgBoxString & "Output Directory For Converted Files:  "
                    If My.Settings.UseSourceDirectory Then
                        MsgBoxString = MsgBoxString & "Same Directory As Input File"
                    Else
                        MsgBoxString = MsgBoxString & My.Settings.ConversionOutputDirectory
                    End If
                    MsgBoxString = MsgBoxString & vbNewLine & vbNewLine
                    MsgBoxString = MsgBoxString & "Do you want to convert these files and add them to the list?"

                    SummaryForm.MessageTextBox.Text = MsgBoxString

                    SummaryForm.MyDataGridView1.Rows.Clear()
                    SummaryForm.MyDataGridView1.Columns("Notes").HeaderText = "Encoding Error"
                    For Each Row() As String In ErrorSummaryList
                        SummaryForm.MyDataGridView1.Rows.Add(Row)
                    Next
                    SummaryForm.MyDataGridView1.Sort(SummaryForm.MyDataGridView1.Columns(IFDGVFileNameIndex), System.ComponentModel.ListSortDirection.Ascending)

                    If SummaryForm.MyDataGridView1.RowCount > 0 Then
                        For Each Row As DataGridViewRow In SummaryForm.MyDataGridView1.Rows
                            Row.Cells(0).Value = CStr(Row.Index + 1)
                        Next
                    End If

                    ' Initial focus goes to the left button. When the dialog is reshown inside the
                    ' Retry loop, focus goes to the center button instead.
                    SummaryForm.LeftButton.Select()
                    SummaryForm.CenterMe()
                    DialogResult = SummaryForm.ShowDialog(Me)     ''This is setting the form dialog result

                    ' Each Retry opens the options dialog and rebuilds only the message text, so a
                    ' changed output directory appears. The grid rows stay as they were filled
                    ' before the loop. The loop ends on Yes, No or any other result.
                    While DialogResult = Windows.Forms.DialogResult.Retry   ''We are using retry for "Change Output Dir" button
                        OptionsDialog.ShowDialogWithLockedEncoderTab()

                        MsgBoxString = "The " & TotalFilesToConvertCount & " files listed below are not AAC encoded or they "
                        MsgBoxString = MsgBoxString & "are encoded differently then the " & totalErrorButtonCount & " files already selected." & vbNewLine
                        MsgBoxString = MsgBoxString & "Files must be AAC encoded with the same settings to be added to a project." & vbNewLine
                        MsgBoxString = MsgBoxString & vbNewLine
                        MsgBoxEncodingString = ""
                        MsgBoxTimescaleString = ""
                        MsgBoxEncodingString = MoviesAudioFormat & ", "
                        MsgBoxEncodingString = MsgBoxEncodingString & Format(Math.Round(AudioAverageBitRate / 1000), "0 kbps")
                        If EncParamVBR Then
                            MsgBoxEncodingString = MsgBoxEncodingString & ", VBR"
                        End If
                        MsgBoxEncodingString = MsgBoxEncodingString & ", " & AudioBitDepth & "-bit"
                        MsgBoxTimescaleString = MsgBoxTimescaleString & MoviesTimescale & "/" & AudioTrackTimescale
                        MsgBoxString = MsgBoxString & "Encoding of Files Already Selected:  " & MsgBoxEncodingString & ", "
                        MsgBoxString = MsgBoxString & "Movie/Audio Timescale:  " & MsgBoxTimescaleString & vbNewLine ''NO PERIOD HERE on the next line because MsgBoxString is added below
                        MsgBoxString = MsgBoxString & vbNewLine
                        MsgBoxString = MsgBoxString & "Output Directory For Converted Files:  "
                        If My.Settings.UseSourceDirectory Then
                            MsgBoxString = MsgBoxString & "Same Directory As Input File"
                        Else
                            MsgBoxString = MsgBoxString & My.Settings.ConversionOutputDirectory
                        End If
                        MsgBoxString = MsgBoxString & vbNewLine & vbNewLine
                        MsgBoxString = MsgBoxString & "Do you want to convert these files and add them to the list?"

                        SummaryForm.MessageTextBox.Text = MsgBoxString
                        SummaryForm.CenterButton.Select()
                        SummaryForm.CenterMe()
                        DialogResult = SummaryForm.ShowDialog(Me)     ''This is setting the form dialog result
                        ' OptionsDialog is disposed after each pass, once the summary has been
                        ' shown again.
                        OptionsDialog.Dispose()
                    End While
                Else
                    .LeftButton.Visible = True
                    .CenterButton.Visible = True
                    .RightButton.Visible = True

                    .LeftButton.Text = "Update Settings"
                    .LeftButton.DialogResult = Windows.Forms.DialogResult.Retry
                    .CenterButton.Text = "Yes - Convert"
                    .CenterButton.DialogResult = Windows.Forms.DialogResult.Yes
                    .AcceptButton = .CenterButton
                    .RightButton.Text = "No - Do Not Add"
                    .RightButton.DialogResult = Windows.Forms.DialogResult.No
                    .CancelButton = .RightButton
                    Dim totalErrorButtonCount As Integer
                    totalErrorButtonCount = FilesOK.Count + InputFilesGridView.RowCount
                    ' This condition repeats the one used when filing rows. It picks the
                    ' forced-conversion wording when every file in this first batch was queued by
                    ' the user's choice.
                    If FirstPassForceConversion And InputFilesGridView.Rows.Count = 0 And iTunesGoodVersionFound Then  ''This branch occurrs if the user has used the Force Conversion for All Input Files button and a bitrate/samplerate is not recognized by iTunes
                        MsgBoxString = "The " & TotalFilesToConvertCount & " files listed below will be converted. The ""Force Conversion For All Input Files"" option was selected." & vbNewLine
                    Else
                        MsgBoxString = "The " & TotalFilesToConvertCount & " files listed below are not AAC encoded." & vbNewLine
                        MsgBoxString = MsgBoxString & "Files must be AAC encoded to be added to a project." & vbNewLine
                    End If
                    MsgBoxString = MsgBoxString & vbNewLine
                    ' The summary shows iTunes's own encoder settings only when both
                    ' ForceConversion and UseiTunesEncoderSettings are set. Otherwise it shows the
                    ' settings from GetConversionSettings.
                    If My.Settings.ForceConversion And My.Settings.UseiTunesEncoderSettings Then
                        MsgBoxString = MsgBoxString & "Default AAC Encoding Settings:  " & vbNewLine
                        MsgBoxString = MsgBoxString & "     The ""Use iTunes Encoder Settings"" option was selected." & vbNewLine
                        MsgBoxString = MsgBoxString & "     " & GetiTunesEncoderSettings() & vbNewLine
                    Else
                        MsgBoxString = MsgBoxString & "Default AAC Encoding Settings:  " & GetConversionSettings() & vbNewLine
                    End If
                    MsgBoxString = MsgBoxString & "Output Directory For Converted Files:  "
                    If My.Settings.UseSourceDirectory Then
                        MsgBoxString = MsgBoxString & "Same Directory As Input File"
                    Else
                        MsgBoxString = MsgBoxString & My.Settings.ConversionOutputDirectory
                    End If
                    MsgBoxString = MsgBoxString & vbNewLine & vbNewLine
                    MsgBoxString = MsgBoxString & "Do you want to convert these files and add them to the list?"

                    SummaryForm.MessageTextBox.Text = MsgBoxString

                    SummaryForm.MyDataGridView1.Rows.Clear()
                    SummaryForm.MyDataGridView1.Columns("Notes").HeaderText = "Encoding Error"
                    For Each Row() As String In ErrorSummaryList
                        SummaryForm.MyDataGridView1.Rows.Add(Row)
                    Next
                    SummaryForm.MyDataGridView1.Sort(SummaryForm.MyDataGridView1.Columns(IFDGVFileNameIndex), System.ComponentModel.ListSortDirection.Ascending)

                    If SummaryForm.MyDataGridView1.RowCount > 0 Then
                        For Each Row As DataGridViewRow In SummaryForm.MyDataGridView1.Rows
                            Row.Cells(0).Value = CStr(Row.Index + 1)
                        Next
                    End If

                    SummaryForm.LeftButton.Select()
                    SummaryForm.CenterMe()
                    DialogResult = SummaryForm.ShowDialog(Me)     ''This is setting the form dialog result

                    ' This works like the loop above, except the options open with the encoder tab
                    ' editable. The message is rebuilt so that changed encoding settings and the
                    ' output directory show up on the next display.
                    While DialogResult = Windows.Forms.DialogResult.Retry   ''We are using retry for "Update Settings" button
                        OptionsDialog.ShowDialogWithEncoderTab()

                        If FirstPassForceConversion And InputFilesGridView.Rows.Count = 0 And iTunesGoodVersionFound Then  ''This branch occurrs if the user has used the Force Conversion for All Input Files button and a bitrate/samplerate is not recognized by iTunes
                            MsgBoxString = "The " & TotalFilesToConvertCount & " files listed below will be converted. The ""Force Conversion For All Input Files"" option was selected." & vbNewLine
                        Else
                            MsgBoxString = "The " & TotalFilesToConvertCount & " files listed below are not AAC encoded." & vbNewLine
                            MsgBoxString = MsgBoxString & "Files must be AAC encoded to be added to a project." & vbNewLine
                        End If
                        MsgBoxString = MsgBoxString & vbNewLine
                        If My.Settings.ForceConversion And My.Settings.UseiTunesEncoderSettings Then
                            MsgBoxString = MsgBoxString & "Default AAC Encoding Settings:  " & vbNewLine
                            MsgBoxString = MsgBoxString & "     The ""Use iTunes Encoder Settings"" option was selected." & vbNewLine
                            MsgBoxString = MsgBoxString & "     " & GetiTunesEncoderSettings() & vbNewLine
                        Else
                            MsgBoxString = MsgBoxString & "Default AAC Encoding Settings:  " & GetConversionSettings() & vbNewLine
                        End If
                        MsgBoxString = MsgBoxString & "Output Directory For Converted Files:  "
                        If My.Settings.UseSourceDirectory Then
                            MsgBoxString = MsgBoxString & "Same Directory As Input File"
                        Else
                            MsgBoxString = MsgBoxString & My.Settings.ConversionOutputDirectory
                        End If
                        MsgBoxString = MsgBoxString & vbNewLine & vbNewLine
                        MsgBoxString = MsgBoxString & "Do you want to convert these files and add them to the list?"

                        SummaryForm.MessageTextBox.Text = MsgBoxString
                        SummaryForm.CenterButton.Select()
                        SummaryForm.CenterMe()
                        DialogResult = SummaryForm.ShowDialog(Me)     ''This is setting the form dialog result
                        OptionsDialog.Dispose()
                    End While
                End If
            End With

            ' Only Yes commits anything. No, or closing the dialog, leaves the caller's conversion
            ' and timescale lists unchanged and reports SettingsUpdateSucceeded as True.
            If DialogResult = Windows.Forms.DialogResult.Yes Then
                Dim FinalAudioList As New ArrayList

                ' Non-AAC files and mismatched AAC files go into one list of full paths, because
                ' both are re-encoded with the same target settings.
                For Each FileInfo As FileValidationInfo In FilesToAAC
                    FinalAudioList.Add(FileInfo.FileFullPath)
                Next

                For Each FileInfo As FileValidationInfo In FilesWithEncodingMismatch
                    FinalAudioList.Add(FileInfo.FileFullPath)
                Next

                FileListToConvert = FinalAudioList

                ' The timescale list is handed over as FileValidationInfo objects, not paths, and
                ' these files are not part of the conversion list.
                FileListToModifyTimescale = FileWithBadTimescaleErrors
                ' When only timescale fixes were requested, FileListToConvert is empty, no iTunes
                ' settings are touched, and SettingsUpdateSucceeded stays False.
                If FileListToConvert.Count > 0 Then     ''This protects if the UpdateiTunesSetting button is hit when the SetEncoderToAAC function returns fail
                    Dim AudioBitRate As Integer = 0
                    Dim AudioCompanionBitRate As Integer = 0

                    SettingsUpdateSucceeded = False

                    ' With a reference group, the target comes from the stored reference fields.
                    ' HE-AAC is used only when the reference itself was HE-AAC.
                    If FinalEncodingGroupFound Then
                        Dim Channels As Integer = MoviesChannels
                        Dim UseHE As Boolean = False
                        If AudioAACFormat = HEAACFormat Or AudioAACFormat = HEAACAlternateFormat Then
                            UseHE = True
                        End If
                        AudioBitRate = AudioAverageBitRate              ''AverageBitRate is a property that will retrieve the true BitRate of a file encoded in VBR Mode
                        AudioCompanionBitRate = AudioAverageBitRate
                        ' The second bit rate is derived from the reference channel count. For
                        ' mono at 64000, AudioBitRate becomes 128000 and the companion stays
                        ' 64000. For stereo at 128000, AudioBitRate stays 128000 and the companion
                        ' becomes 64000. For any other channel count, both equal the average. The
                        ' / operator produces a Double that is rounded on assignment to Integer.
                        If MoviesChannels = 1 Then
                            AudioBitRate = AudioAverageBitRate * 2
                        ElseIf MoviesChannels = 2 Then
                            AudioCompanionBitRate = AudioAverageBitRate / 2
                        End If

                        SettingsUpdateSucceeded = UpdateiTunesSettings(AudioBitRate, AudioCompanionBitRate, AudioSampleRate, Channels, UseHE)

                    Else
                        ' When iTunes's own encoder settings are chosen, the encoder is only
                        ' switched to AAC. SettingsUpdateSucceeded is set True before that call,
                        ' regardless of what SetEncoderToAAC does.
                        If My.Settings.ForceConversion And My.Settings.UseiTunesEncoderSettings Then
                            ''Code to handle the user has opened the Options dialog and selected the Use iTunes Encoder option.
                            ''Note - this wont be called with the Update Settings button code
                            SettingsUpdateSucceeded = True
                            Dim NewEncoder As New iTEncoder
                            NewEncoder.SetEncoderToAAC(Me)
                        Else
                            ' The user settings hold indexes into these tables, not rates. An
                            ' index outside a table's range throws IndexOutOfRangeException.
                            Dim AudioBitRateList As Integer() = New Integer() {16000, 20000, 24000, 32000, 40000, 48000, 56000, _
                                                                               64000, 80000, 96000, 128000, 160000, 192000, _
                                                                               224000, 256000, 288000, 320000}

                            Dim AudioSampleRateList As Integer() = New Integer() {0, 8000, 11025, 12000, 16000, _
                                                                            22050, 24000, 32000, 44100, 48000}

                            ' For example, StereoBitRateIndex 10 selects 128000, so the companion
                            ' is 64000. SampleRateIndex 8 selects 44100. Index 0 of the sample
                            ' rate table passes 0.
                            AudioBitRate = AudioBitRateList(My.Settings.StereoBitRateIndex)
                            AudioCompanionBitRate = AudioBitRate / 2
                            Dim SampleRateIndex As Integer
                            SampleRateIndex = AudioSampleRateList(My.Settings.SampleRateIndex)
                            ' The channel setting is passed as the raw ChannelsIndex value, while
                            ' the sample rate variable holds the looked-up rate despite its name.
                            SettingsUpdateSucceeded = UpdateiTunesSettings(AudioBitRate, AudioCompanionBitRate, SampleRateIndex, My.Settings.ChannelsIndex, My.Settings.UseHE)
                        End If
                    End If
                End If
            Else
                SettingsUpdateSucceeded = True
            End If
        End If

        ' The accepted files are returned even if the user declined conversion or closed a dialog.
        ' This includes the reference file when one was set in this batch.
        FileListToAdd = FilesOK

    End Sub


End Class
