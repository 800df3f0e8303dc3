Imports System.IO
Imports System.Math
Imports QTOLibrary
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports WMPLib
Imports libmp4v2

Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports iTunesLib
Imports ITDETECTORLib
Imports System.Threading.Thread
Imports HtmlAgilityPack
Imports System.Security.Permissions
Imports Microsoft.Win32
Imports System.Xml
Imports System.Xml.XPath

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Background Tasks"

    ''' <summary>
    ''' Validates each path in FileNamesToAdd and builds one FileValidationInfo per file. It reads
    ''' movie and first-audio-track details through the QuickTime control and MP4v2, and falls back
    ''' to GetWMAInfo when QuickTime cannot open the file. Files flagged with a timescale error that
    ''' have exactly one audio track can then be backed up and rewritten. FileInfoList is replaced,
    ''' not appended to, with the result in sorted order.
    ''' </summary>
    Private Sub CollectingFileInfoOnAdd(ByVal FileNamesToAdd() As String, ByRef FileInfoList As ArrayList)

        Dim TimeBegin As DateTime
        Dim TimeEnd As DateTime
        Dim TimeDifference As TimeSpan

        ' Holds every file in processing order; the final list is rebuilt from this so fixed
        ' entries keep their original position.
        Dim FileInfoTempList As New ArrayList
        Dim FileValidationInfoListInvalidTimescale As New ArrayList
        Dim FileValidationInfoListInvalidTimescaleFixed As New ArrayList
        Dim FileValidationInfoListFinal As New ArrayList
        Dim FileNameForList As String = ""
        Dim FileErrorMsg As String = ""
        Dim FileMovie As QTOLibrary.QTMovie
        ' Collects one name per flagged file, separated by line breaks, for the prompt shown when
        ' FixTimescales is "Ask".
        Dim FileFullPath As String
        Dim FileName As String
        Dim FileIndex As Integer
        Dim ErrorMsg As String
        Dim MP4FileID As Integer

        Dim FileValidationEntry As New FileValidationInfo
        Dim TotalSize As Double
        Dim BackupFileName As String = ""

        Dim A_Track As IQTTrack
        Dim Audio_Track_Index As Integer
        Dim Audio_Track_Exists As Boolean
        Dim Video_Track_Exists As Boolean
        Dim Video_Track_Checker As IQTTrack
        Dim MimeType As String
        Dim Track_Count As Integer
        Dim TimescaleModification As Boolean

        TimeBegin = Date.UtcNow
        FileIndex = 0

        StatusBarLabel.Text = "Status:  Validating file information "
        ProgressBar.Value = 0
        ProgressBar.Visible = True
        ProgressBarStatusLabel.Text = ""
        ProgressBarStatusLabel.Visible = True

        Dim ItemCount As Integer = FileNamesToAdd.Count
        Dim ProgressNumerator As Integer = 0
        Dim TrackItemCount As Integer = 0

        ' Sorting is done in place on the caller's array with the default string comparer. When
        ' neither radio button is checked, the files keep the order they were given in.
        If AscendingRadioButton.Checked Then
            Array.Sort(FileNamesToAdd)
        ElseIf DescendingRadioButton.Checked Then
            Array.Sort(FileNamesToAdd)
            Array.Reverse(FileNamesToAdd)
        End If

        For Each MovieFilePath As String In FileNamesToAdd
            Video_Track_Exists = False
            FileFullPath = MovieFilePath
            FileName = My.Computer.FileSystem.GetName(FileFullPath)

            ' Every field is reset at the start of each pass so a file that QuickTime or MP4v2
            ' cannot open reports zeros, empty strings and False rather than leftover values.
            FileValidationEntry.FileFullPath = FileFullPath
            FileValidationEntry.FileName = FileName
            FileValidationEntry.OpenByQT = False
            FileValidationEntry.OpenByWMA = False
            FileValidationEntry.DRMProtected = False
            FileValidationEntry.OpenByMP4V2 = False
            FileValidationEntry.HasAudioTrack = False
            FileValidationEntry.HasVideoTrack = False
            FileValidationEntry.HasJPEGTrack = False
            FileValidationEntry.HasTimescaleError = False
            FileValidationEntry.HasChapters = False
            FileValidationEntry.MovieDuration = 0
            FileValidationEntry.MovieTimescale = 0
            FileValidationEntry.AudioDuration = 0
            FileValidationEntry.AudioTrackTimescale = 0
            FileValidationEntry.AudioChannels = 0
            FileValidationEntry.AudioSampleRate = 0
            FileValidationEntry.AudioBitRateCalc = 0
            FileValidationEntry.AudioBitRate = 0
            FileValidationEntry.AudioBitDepth = 0
            FileValidationEntry.AudioFormatSummary = ""
            FileValidationEntry.AudioFormat = ""
            FileValidationEntry.AudioTrackCount = 0
            FileValidationEntry.AudioTrackID = 0
            FileValidationEntry.MediaDuration = 0
            FileValidationEntry.MediaTimescale = 0

            ProgressNumerator += 1

            ' Shows "File 3 of 8" style progress, counted before the file is actually opened.
            ProgressBarStatusLabel.Text = "File " & ProgressNumerator & " of " & FileNamesToAdd.Count

            ' From here to the end of the procedure any runtime error skips to the next statement,
            ' so a failing call leaves the affected fields at their reset defaults instead of
            ' aborting the batch.
            On Error Resume Next

            AxQTControl1.URL = FileFullPath

            ' The URL is compared case-insensitively; a mismatch is reported and the control's URL
            ' is cleared before the file is probed further.
            If AxQTControl1.URL.ToLower <> FileFullPath.ToLower Then
                FileErrorMsg = "Quicktime control load error.  URL does not match file path." & vbCrLf
                FileErrorMsg &= "URL:  " & AxQTControl1.URL.ToLower & vbCrLf
                FileErrorMsg &= "File:    " & FileFullPath.ToLower & vbCrLf & vbCrLf
                MessageBoxEx.MyMsgBox(FileErrorMsg, MsgBoxStyle.Exclamation, "Quicktime Error")
                FileErrorMsg = ""
                AxQTControl1.URL = ""
            End If

            ' Zeroed first so that if MP4Read raises an error, the skipped assignment leaves 0,
            ' which every later check treats as "not opened by MP4v2".
            MP4FileID = 0
            MP4FileID = MP4Read(FileFullPath, 0)

            ' A loaded QuickTime movie selects the QuickTime/MP4v2 path; otherwise the file is
            ' probed as Windows Media.
            If AxQTControl1.Movie IsNot Nothing Then

                FileValidationEntry.OpenByQT = True

                FileValidationEntry.MovieDuration = AxQTControl1.Movie.Duration
                FileValidationEntry.MovieTimescale = AxQTControl1.Movie.TimeScale

                If MP4FileID <> 0 Then
                    FileValidationEntry.OpenByMP4V2 = True

                    ' Any positive track id from FindJPEGTrackId counts as a JPEG track.
                    If FindJPEGTrackId(MP4FileID) > 0 Then
                        FileValidationEntry.HasJPEGTrack = True
                    End If

                End If

                ' Track, format and timescale details are gathered only when the movie reports
                ' audio; a silent movie keeps its duration and timescale but nothing else.
                If AxQTControl1.Movie.HasCharacteristic(QTMovieCharacteristicsEnum.qtMovieCharacteristicHasAudio) Then
                    FileValidationEntry.HasAudioTrack = True

                    If AxQTControl1.Movie.HasCharacteristic(QTMovieCharacteristicsEnum.qtMovieCharacteristicHasChapters) Then
                        FileValidationEntry.HasChapters = True
                    End If

                    Audio_Track_Index = 0

                    ' Walks every track but records details from the first audio track only; later
                    ' audio tracks are just counted.
                    For Each A_Track In AxQTControl1.Movie.Tracks

                        If A_Track.HasCharacteristic(QTTrackCharacteristicsEnum.qtTrackCharacteristicHasAudio) Then

                            If Audio_Track_Index = 0 Then

                                FileValidationEntry.AudioDuration = A_Track.Duration
                                FileValidationEntry.AudioTrackTimescale = A_Track.TimeScale
                                FileValidationEntry.AudioChannels = A_Track.AudioChannelCount
                                FileValidationEntry.AudioSampleRate = A_Track.AudioSampleRate
                                FileValidationEntry.AudioFormatSummary = A_Track.AudioFormatSummaryString

                                ' Container MIME types for AIFF, AU and WAV override the track's
                                ' codec name. GetMimeType returns "Unknown" on failure, which
                                ' matches none of them, so the track format is used.
                                MimeType = GetMimeType(AxQTControl1.Movie)
                                If MimeType.Contains("aiff") Then
                                    FileValidationEntry.AudioFormat = "AIFF"
                                ElseIf MimeType.Contains("basic") Then
                                    FileValidationEntry.AudioFormat = "AU"
                                ElseIf MimeType.Contains("wav") Then
                                    FileValidationEntry.AudioFormat = "WAV"
                                Else
                                    FileValidationEntry.AudioFormat = A_Track.Format
                                End If

                                FileValidationEntry.AudioTrackID = A_Track.UniqueID

                                If MP4FileID <> 0 Then
                                    ' The same QuickTime track id is passed to MP4v2, so these
                                    ' values describe the same first audio track as seen in the
                                    ' media header.
                                    FileValidationEntry.MediaDuration = MP4GetTrackDuration(MP4FileID, A_Track.UniqueID)
                                    FileValidationEntry.MediaTimescale = MP4GetTrackTimeScale(MP4FileID, A_Track.UniqueID)
                                    FileValidationEntry.AudioBitRate = MP4GetTrackBitRate(MP4FileID, A_Track.UniqueID)
                                    FileValidationEntry.AudioBitDepth = MP4GetTrackBitDepth(MP4FileID, A_Track.UniqueID)
                                    ' The track counts as DRM protected when its sample
                                    ' description contains a drms atom; the atom path is passed to
                                    ' the native call as UTF-8 bytes.
                                    FileValidationEntry.DRMProtected = (MP4HaveTrackAtom(MP4FileID, A_Track.UniqueID, StrToUTF8ByteArray("mdia.minf.stbl.stsd.drms")) > 0)
                                End If


                            End If
                            Audio_Track_Index += 1

                        ElseIf A_Track.HasCharacteristic(QTTrackCharacteristicsEnum.qtTrackCharacteristicHasVideo) And _
                            Not A_Track.HasCharacteristic(QTTrackCharacteristicsEnum.qtTrackCharacteristicHasText) Then

                            Video_Track_Exists = True

                        End If

                    Next

                    If Video_Track_Exists Then
                        FileValidationEntry.HasVideoTrack = True
                    End If

                    FileValidationEntry.AudioTrackCount = Audio_Track_Index

                    ' Estimates the overall bit rate from file size and running time. For example,
                    ' a size of 1,000,000 with timescale 600 and duration 60,000 (100 seconds)
                    ' gives 10,000 per second, times 8 is 80,000, which is rounded to whole
                    ' thousands as 80,000.
                    TotalSize = AxQTControl1.Movie.Size
                    TotalSize *= AxQTControl1.Movie.TimeScale
                    TotalSize /= AxQTControl1.Movie.Duration
                    TotalSize *= 8.0
                    TotalSize /= 1000.0
                    TotalSize = Round(TotalSize)
                    TotalSize *= 1000.0
                    FileValidationEntry.AudioBitRateCalc = StandardBitrate(FileValidationEntry.AudioChannels, TotalSize)

                    ' The MP4v2 bit rate passes through the same StandardBitrate step; for files
                    ' MP4v2 could not open, it is still 0 here.
                    FileValidationEntry.AudioBitRate = StandardBitrate(FileValidationEntry.AudioChannels, FileValidationEntry.AudioBitRate)

                    ' Flags stereo files whose movie header uses the same duration count as the
                    ' audio media but twice its timescale. For example, media 441,000 at 44,100 is
                    ' 10 seconds, while the movie at 441,000 over 88,200 claims only 5 seconds.
                    If FileValidationEntry.AudioChannels = 2 And _
                        FileValidationEntry.MovieDuration = FileValidationEntry.MediaDuration And _
                        FileValidationEntry.MovieTimescale = (2.0 * FileValidationEntry.MediaTimescale) Then
                        FileValidationEntry.HasTimescaleError = True
                    End If

                    Application.DoEvents()

                End If
            Else
                ' The WMA probe fills OpenByWMA, DRMProtected and AudioFormat for files QuickTime
                ' could not load.
                GetWMAInfo(FileFullPath, FileValidationEntry.OpenByWMA, Audio_Track_Exists, _
                           FileValidationEntry.DRMProtected, FileValidationEntry.AudioFormat)

            End If

            ' Runs for every file, whichever branch was taken, so the MP4v2 handle opened above is
            ' released before the next file.
            MP4Close(MP4FileID)

            ' Clearing the URL releases the current file from the control before the next one is
            ' loaded.
            AxQTControl1.URL = ""

            ' Only single-audio-track files are queued for repair; flagged files with more audio
            ' tracks are listed unchanged.
            If FileValidationEntry.HasTimescaleError And FileValidationEntry.AudioTrackCount = 1 Then
                FileValidationInfoListInvalidTimescale.Add(FileValidationEntry)
                FileNameForList += FileValidationEntry.FileName & vbCrLf
            End If

            FileInfoTempList.Add(FileValidationEntry)

            ' Percent complete uses Decimal.Round, which rounds halves to even. For example, 1 of
            ' 8 is 12.5 and shows 12, while 3 of 8 is 37.5 and shows 38.
            ProgressBar.Value = Convert.ToInt32(Decimal.Round(New Decimal((100.0 * (CDbl(ProgressNumerator) / CDbl(ItemCount))))))

            Application.DoEvents()

        Next

        AxQTControl2.URL = ""
        AxQTControl2.CreateNewMovie(True)


        If FileValidationInfoListInvalidTimescale.Count > 0 Then

            ' Defaults to No so that a FixTimescales value other than "Ask" or "True" never
            ' triggers a repair.
            Dim FixBadTimescale As MsgBoxResult = MsgBoxResult.No
            Dim ChapterAndVerseAlertFormResult As DialogResult
            Dim BackupTime As Date
            Dim BackupTimeString As String = ""

            If My.Settings.FixTimescales = "Ask" Then

                FileErrorMsg = "The movie timescale and duration" & vbCrLf
                FileErrorMsg &= "for the following files are inconsistent" & vbCrLf
                FileErrorMsg &= "with the audio track timescale and " & vbCrLf
                FileErrorMsg &= "duration." & vbCrLf
                FileErrorMsg &= vbCrLf
                FileErrorMsg &= FileNameForList
                FileErrorMsg &= vbCrLf
                FileErrorMsg &= "Do you want Chapter and Verse to" & vbCrLf
                FileErrorMsg &= "attempt to fix this problem?"

                FixBadTimescale = MessageBoxEx.MyMsgBoxYN(FileErrorMsg, MsgBoxStyle.Exclamation, "File Error")

            End If

            If My.Settings.FixTimescales = "True" Or FixBadTimescale = MsgBoxResult.Yes Then

                For Each FileOfInterest In FileValidationInfoListInvalidTimescale

                    Dim InvalidFile As FileValidationInfo = CType(FileOfInterest, FileValidationInfo)
                    BackupTime = Date.Now
                    BackupTimeString = Format(BackupTime.Year, "0000") & Format(BackupTime.Month, "00") & Format(BackupTime.Day, "00") & _
                        Format(BackupTime.Hour, "00") & Format(BackupTime.Minute, "00") & Format(BackupTime.Second, "00")
                    ' The backup sits beside the original as the full path plus a fourteen-digit
                    ' year-month-day-hour-minute-second stamp and ".bak". File.Copy does not
                    ' overwrite an existing backup of that name.
                    Err.Clear()
                    File.Copy(InvalidFile.FileFullPath, InvalidFile.FileFullPath & "." & BackupTimeString & ".bak")
                    If Err.Number <> 0 Then
                        Err.Clear()
                        Continue For
                    End If

                    ' Sets the movie timescale to the audio media timescale, which makes the movie
                    ' duration match the audio length because both use the same duration count.
                    FileIndex = MP4Modify(InvalidFile.FileFullPath, 0, 0)
                    Dim TimescaleResult As Boolean = MP4SetTimeScale(FileIndex, InvalidFile.MediaTimescale)
                    MP4BasicClose(FileIndex)

                    ' Reopens the file read-only to read back the values actually written, rather
                    ' than assuming the change succeeded.
                    FileIndex = MP4Read(InvalidFile.FileFullPath, 0)

                    If FileIndex <> 0 Then
                        InvalidFile.MovieDuration = MP4GetDuration(FileIndex)
                        InvalidFile.MovieTimescale = MP4GetTimeScale(FileIndex)
                        InvalidFile.AudioTrackTimescale = InvalidFile.MovieTimescale
                        InvalidFile.MediaDuration = MP4GetTrackDuration(FileIndex, InvalidFile.AudioTrackID)
                        InvalidFile.MediaTimescale = MP4GetTrackTimeScale(FileIndex, InvalidFile.AudioTrackID)

                        ' The same test as before is repeated on the rewritten values, so
                        ' HasTimescaleError stays True only if the movie still claims double the
                        ' media timescale.
                        If InvalidFile.AudioChannels = 2 And _
                            InvalidFile.MovieDuration = InvalidFile.MediaDuration And _
                            InvalidFile.MovieTimescale = (2.0 * InvalidFile.MediaTimescale) Then
                            InvalidFile.HasTimescaleError = True
                        Else
                            InvalidFile.HasTimescaleError = False
                        End If
                    End If

                    MP4Close(FileIndex)

                    FileValidationInfoListInvalidTimescaleFixed.Add(InvalidFile)

                Next

            End If

            Dim FileValidationList_Fix As FileValidationInfo

            ' Rebuilds the list in the original order, substituting the repaired entry wherever
            ' its full path matches. When no repair ran, the fixed list is empty and every
            ' original entry is copied through unchanged.
            For Each FileValidationList As FileValidationInfo In FileInfoTempList
                Dim FoundFile As Boolean = False
                For Each FileValidationList_Fix In FileValidationInfoListInvalidTimescaleFixed
                    If FileValidationList.FileFullPath = FileValidationList_Fix.FileFullPath Then
                        FoundFile = True
                        FileValidationInfoListFinal.Add(FileValidationList_Fix)
                    End If
                Next

                If Not FoundFile Then FileValidationInfoListFinal.Add(FileValidationList)
            Next

            FileInfoList = FileValidationInfoListFinal

        Else

            FileInfoList = FileInfoTempList

        End If


        TimeEnd = Date.UtcNow
        TimeDifference = TimeEnd - TimeBegin

        ' Hides and resets the progress display once all files and repairs are done.
        ProgressBarStatusLabel.Visible = False
        ProgressBar.Visible = False
        ProgressBar.Value = 0
        ProgressBarStatusLabel.Text = ""

    End Sub

    ''' <summary>
    ''' Reads the MIME type from the movie currently loaded in AxQTControl1, and falls back to
    ''' "Unknown" when the control throws.
    ''' </summary>
    Private Function GetMimeType(ByVal MyMovie As QTMovie) As String

        Try
            Return (AxQTControl1.Movie.MIMEType)
        Catch
            Return ("Unknown")
        End Try

    End Function

#End Region

End Class
