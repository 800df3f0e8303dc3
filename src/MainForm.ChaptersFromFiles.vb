Imports System.IO
Imports QTOLibrary

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "   Menu Functions"
    ''' <summary>
    ''' Builds the summary text piece by piece and shows it in one message box; the movie and audio
    ''' sections are added only when at least one input file is listed.
    ''' </summary>
    Private Sub ViewProjectInfoToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ViewProjectInfoToolStripMenuItem.Click, ViewProjectInfoToolStripButton.Click
        ' Information Summary
        ' Movie Length & Timescale
        ' Audio Format, Bitrate, Encode Type, Channels, BitDepth, Samplerate
        ' Length, %Max

        Dim fileInfoText As String = ""
        Dim audioLength As Long = TotalMovieLength
        Dim audioLengthSec As Double

        ' Any runtime error skips just the failing statement, so the box still appears with
        ' whatever text was built, and a failed conversion leaves audioLength at TotalMovieLength.
        On Error Resume Next

        fileInfoText &= "File Information" & vbCrLf
        fileInfoText &= "Count:              "
        fileInfoText &= CStr(InputFilesGridView.RowCount) & vbCrLf
        fileInfoText &= vbCrLf

        fileInfoText &= "Chapter Information" & vbCrLf
        fileInfoText &= "Count:              "
        fileInfoText &= CStr(ChaptersGridView.RowCount) & vbCrLf

        If InputFilesGridView.RowCount > 0 Then
            fileInfoText &= vbCrLf

            fileInfoText &= "Movie Information" & vbCrLf
            ' Only when a sample rate is known and differs from the track timescale does
            ' audioLength take the converted value; Duration and % of Max then use it, while
            ' Length keeps the raw TotalMovieLength with MoviesTimescale.
            If AudioSampleRate > 0 And _
                AudioSampleRate <> AudioTrackTimescale Then
                audioLength = ConvertTimescaleLength(audioLength, AudioTrackTimescale, AudioSampleRate)
            End If

            fileInfoText &= "Length:             "
            fileInfoText &= CStr(GetTimeCodeFromLength(TotalMovieLength, MoviesTimescale)) & vbCrLf
            fileInfoText &= "Timescale:       "
            fileInfoText &= CStr(MoviesTimescale) & vbCrLf
            fileInfoText &= vbCrLf

            fileInfoText &= "Audio Information" & vbCrLf
            fileInfoText &= "AAC Format:     "
            ' Either of the two HE-AAC format strings is shown as "AAC-HE"; any other value is
            ' printed as it stands.
            If AudioAACFormat = HEAACFormat Or AudioAACFormat = HEAACAlternateFormat Then
                fileInfoText &= "AAC-HE" & vbCrLf
            Else
                fileInfoText &= CStr(AudioAACFormat) & vbCrLf
            End If

            fileInfoText &= "Bitrate:             "
            ' Math.Round uses banker's rounding, so 127,800 becomes 128 kbps but 64,500 rounds to
            ' 64 kbps rather than 65.
            fileInfoText &= Format(Math.Round(AudioAverageBitRate / 1000), "0 kbps")
            If EncParamVBR = True Then
                fileInfoText &= " (VBR)" & vbCrLf
            End If
            fileInfoText &= vbCrLf

            fileInfoText &= "Channels:         "
            If MoviesChannels = 1 Then
                fileInfoText &= "Mono" & vbCrLf
            ElseIf MoviesChannels = 2 Then
                fileInfoText &= "Stereo" & vbCrLf
            End If

            fileInfoText &= "Bit Depth:        "
            fileInfoText &= CStr(AudioBitDepth) & "-bit" & vbCrLf
            fileInfoText &= "Samplerate:     "
            fileInfoText &= CStr(AudioSampleRate) & vbCrLf
            fileInfoText &= "Duration:          "
            fileInfoText &= Format(audioLength, "0,000") & vbCrLf

            ' Expresses the length as a share of Int32.MaxValue; the "%" in the format multiplies
            ' by 100, so a length of 1,073,741,823 shows as "50.0 %".
            audioLengthSec = audioLength / Int32.MaxValue
            fileInfoText &= "% of Max:         "
            fileInfoText &= Format(audioLengthSec, "00.0 %") & vbCrLf
        End If

        MessageBoxEx.MyMsgBox(fileInfoText, MsgBoxStyle.Information, "Project Information")
    End Sub
#End Region

#Region "   Populate Chapters From GridView"
    ''' <summary>
    ''' Fills the chapter grid, the player's chapter list and the totals from the file in the first
    ''' input row, then uses libmp4v2 on the same file to extract an embedded JPEG chapter-image
    ''' track.
    ''' </summary>
    Private Sub PopulateChapterGridFromSingleFile()
        Dim chapterFile As String
        Dim chapterTitle As String
        Dim timestamp As String
        Dim chapterTime As Long
        Dim chapterNumber As Integer
        Dim namedChapters As Boolean = True
        Dim fileName As String
        Dim mP As QTMovie = Nothing
        Dim mP4 As Integer
        Dim timeScale As Integer
        Dim movieLength As Long
        Dim ret As Integer
        Dim qtChapters As QTChapters
        Dim qtChapter As QTChapter
        Dim chapterPtr As IntPtr
        Dim delta As ULong
        Dim chapterCount As Integer
        Dim chapterTrack As UInteger
        Dim chapterImageTrack As UInteger
        Dim mediaType As Boolean
        Dim idx As Integer
        Dim imageTrackDuration As ULong
        Dim chapterImageCount As Integer
        Dim moviePath As String
        Dim outputPath As String
        Dim imageFile As String
        Dim saveImages As Boolean
        Dim msg As String
        Dim msgResult As DialogResult

        Dim retMsg As MsgBoxResult

        ' Every display that depends on the loaded media is cleared first, so a file that fails to
        ' load leaves an empty grid and zero totals rather than the previous project's values.
        Try
            TotalMovieLength = 0
            TotalMovieDuration = "00:00:00.000"
            TotalTimeLabel.Text = "00:00:00"
            PlayerChapterListComboBox.Items.Clear()
            PlayerChapterListButton.Text = ""
            ChaptersGridView.Rows.Clear()

            AxQTControl1.URL = ""
            ' Column 1 of the row holds the file path; only row 0 is read because this path runs
            ' when the grid holds exactly one file.
            AxQTControl1.URL = CStr(InputFilesGridView.Rows(0).Cells(IFDGVFileNameIndex).Value)
            mP = AxQTControl1.Movie
            chapterCount = 0

            If Not mP Is Nothing Then
                With mP
                    timeScale = .TimeScale
                    movieLength = .Duration

                    ' QuickTime chapters are read only when ExtractFromFilesCheckBox is ticked;
                    ' otherwise chapterCount stays 0 and the grid stays empty.
                    If ExtractFromFilesCheckBox.Checked = True Then
                        chapterCount = .Chapters.Count
                        If chapterCount > 0 Then
                            If namedChapters = True Then
                                qtChapters = .Chapters
                                For Each qtChapter In qtChapters
                                    chapterNumber = qtChapter.Number
                                    chapterTime = qtChapter.StartTime
                                    ' Chapter start times are in the movie's own timescale, so the
                                    ' same timeScale is passed when converting them to a timecode
                                    ' string.
                                    timestamp = GetTimeCodeFromLength(chapterTime, timeScale)
                                    chapterTitle = qtChapter.Name
                                    PlayerChapterListComboBox.Items.Add(chapterTitle)

                                    AddChapterToGridView(timestamp, chapterTitle, "I", CStr(chapterNumber), False, "", "")
                                Next
                            End If
                        End If
                    End If
                    TotalMovieLength = movieLength
                    TotalMovieDuration = GetTimeCodeFromLength(movieLength, timeScale)
                    ' The first eight characters give the hh:mm:ss part of a timecode shaped like
                    ' the "00:00:00.000" reset value above.
                    TotalTimeLabel.Text = TotalMovieDuration.Substring(0, 8)
                    SummaryToolStripStatusLabel.Text = "Files: " & CStr(InputFilesGridView.RowCount)
                    SummaryToolStripStatusLabel.Text &= "    Chapters: " & CStr(ChaptersGridView.RowCount)

                    EnablePlayer()
                    PlayerTrackBar.Enabled = True
                    ' The movie is unloaded once its values are copied, before the file is opened
                    ' again through libmp4v2.
                    AxQTControl1.URL = ""
                End With
            End If

            fileName = CStr(InputFilesGridView.Rows(0).Cells(IFDGVFileNameIndex).Value)
            ' A returned handle of 0 means the file could not be opened, and all libmp4v2 work
            ' below is skipped.
            mP4 = libmp4v2.MP4Read(fileName, 0)

            If mP4 <> 0 Then
                ret = 2

                chapterTime = 0
                timeScale = 0
                chapterTrack = 0

                chapterTrack = CUInt(libmp4v2.MP4FindChapterTrack(mP4))

                If chapterTrack <> 0 AndAlso namedChapters = False Then
                    chapterCount = 0
                    timeScale = CInt(libmp4v2.MP4GetTrackTimeScale(mP4, chapterTrack))

                    ret = libmp4v2.MP4GetChapterCount(mP4, chapterCount, ret)
                    For idx = 1 To chapterCount
                        ' Each call returns the chapter's length as delta; chapterTime holds the
                        ' running sum, so with deltas 1000 and 2500 at timescale 1000 the chapters
                        ' start at 0, 1.000 s and 3.500 s.
                        ret = libmp4v2.MP4GetSingleChapter(mP4, CUInt(idx), delta, chapterPtr, ret)
                        timestamp = GetTimeCodeFromLength(chapterTime, timeScale)
                        chapterTitle = ChapterTitlePtrToString(chapterPtr)
                        PlayerChapterListComboBox.Items.Add(chapterTitle)

                        AddChapterToGridView(timestamp, chapterTitle, "I", CStr(chapterNumber), False, "", "")

                        chapterTime = CLng(chapterTime + delta)
                    Next

                    SummaryToolStripStatusLabel.Text = "Files: " & CStr(InputFilesGridView.RowCount)
                    SummaryToolStripStatusLabel.Text &= "    Chapters: " & CStr(ChaptersGridView.RowCount)
                End If

                chapterImageTrack = CUInt(FindJPEGTrackId(mP4))
                mediaType = True

                If chapterImageTrack <> 0 Then
                    imageTrackDuration = libmp4v2.MP4GetTrackDuration(mP4, chapterImageTrack)
                    chapterImageCount = libmp4v2.MP4GetTrackNumberOfSamples(mP4, chapterImageTrack)

                    ' Images are loaded only when the JPEG track has exactly one sample per
                    ' chapter; chapterCount here is still the QuickTime count from above, which
                    ' stays 0 when extraction was off or no movie loaded.
                    If chapterImageCount = chapterCount Then
                        moviePath = CStr(InputFilesGridView.Rows(0).Cells(IFDGVFileNameIndex).Value)
                        outputPath = ""
                        imageFile = ""
                        saveImages = False

                        ' The SaveExtractedImages setting chooses the mode: "True" saves beside
                        ' the movie, "Ask" prompts, and any other value uses temporary files.
                        If My.Settings.SaveExtractedImages = "True" Then
                            saveImages = True
                            outputPath = Path.GetDirectoryName(moviePath)
                        Else
                            If My.Settings.SaveExtractedImages = "Ask" Then
                                msg = "Do you want to save the" & vbCrLf
                                msg &= "extracted chapter images?"
                                msgResult = MessageBoxEx.MyMsgBoxYN(msg, MsgBoxStyle.Question, "Chapter Images Extract")

                                If msgResult = DialogResult.Yes Then
                                    FolderBrowserDialog1.Description = "Select The Directory To Save Chapter Images To:"
                                    FolderBrowserDialog1.ShowNewFolderButton = True
                                    FolderBrowserDialog1.SelectedPath = Path.GetDirectoryName(moviePath)

                                    msgResult = FolderBrowserDialog1.ShowDialog(Me)
                                    ' Cancelling the folder dialog still saves the images, falling
                                    ' back to the movie's own folder.
                                    If msgResult = DialogResult.OK Then
                                        outputPath = FolderBrowserDialog1.SelectedPath
                                    Else
                                        outputPath = Path.GetDirectoryName(moviePath)
                                    End If
                                    saveImages = True
                                Else
                                    saveImages = False
                                End If
                            Else
                                saveImages = False
                            End If
                        End If

                        If saveImages = True Then
                            ' Path.Combine gives no doubled separator at a drive root (and a path the
                            ' image loader can open under Mono); a movie named Book.m4b yields names
                            ' like Book_Chapter_Image_3.jpg.
                            imageFile = Path.Combine(outputPath, Path.GetFileNameWithoutExtension(moviePath))
                        Else
                            ' GetTempFileName creates an empty .tmp file; it is deleted and its
                            ' four-character ".tmp" extension cut off, so "tmp1234.tmp" becomes
                            ' the base "tmp1234" for the image names.
                            imageFile = Path.GetTempFileName()
                            DeleteFile(imageFile)

                            imageFile = Microsoft.VisualBasic.Left(imageFile, imageFile.Length - 4)
                        End If

                        chapterFile = ""
                        For idx = 1 To chapterImageCount
                            chapterFile = imageFile & "_Chapter_Image_" & idx & ".jpg"

                            If saveImages = False Then
                                TempFiles.Add(chapterFile)
                            End If

                            ' Track samples are numbered from 1 while AddChapterImage takes a
                            ' zero-based chapter index, hence idx for the extraction and idx - 1
                            ' for the grid.
                            libmp4v2.ExtractTrack(mP4, chapterImageTrack, mediaType, CUInt(idx), chapterFile)
                            AddChapterImage(idx - 1, chapterFile)
                        Next
                    Else
                        msg = "The number of chapter images does" & vbCrLf
                        msg &= "not equal the number of chapters." & vbCrLf & vbCrLf
                        msg &= "This kind of chapter image track" & vbCrLf
                        msg &= "is not supported at this time." & vbCrLf & vbCrLf
                        msg &= "Chapters images will not be" & vbCrLf
                        msg &= "loaded from the jpeg track." & vbCrLf
                        retMsg = MessageBoxEx.MyMsgBox(msg, MsgBoxStyle.Information, "Single Input File Read Warning")
                    End If
                End If
            End If
            ' The handle is closed on every path that reaches this point, whether or not the file
            ' opened or had an image track.
            libmp4v2.MP4Close(mP4)

            If PlayerChapterListComboBox.Items.Count > 0 Then
                PlayerChapterListComboBox.SelectedIndex = 0
            End If

            ResizeChapterColumns()
        Catch ex As System.Runtime.InteropServices.COMException
            ChaptersGridView.Rows.Clear()
            PlayerChapterListComboBox.Items.Clear()
            SummaryToolStripStatusLabel.Text = "Error : " & Hex(ex.ErrorCode)
        End Try
    End Sub

    ''' <summary>
    ''' Builds one chapter list across all input files in grid order, offsetting each file's chapter
    ''' times by the summed lengths of the files before it. Files with their own chapters contribute
    ''' those chapters, cleaned and filtered by the OverDrive setting; files without chapters
    ''' contribute one chapter named from InputFilePrefixComboBox.
    ''' </summary>
    Private Sub PopulateChapterGridFromMultipleFiles()
        Dim chapterName As String
        Dim chapterTitle As String
        Dim timestamp As String
        Dim chapterTime As Long
        Dim chapterNumber As Integer
        Dim prefixIndex As String
        Dim chapterList As New List(Of String)
        Dim position As Long = 0
        Dim utils As New QTOLibrary.QTUtils()
        Dim chapterCount As Integer = 0
        Dim theRow As Object
        Dim qT As QTMovie
        Dim qtDuration As Long
        Dim qtTimescale As Integer
        Dim qtChapters As QTChapters
        Dim allowDuplicate As Boolean
        Dim numRangeEnd As Integer
        Dim excludeChapter As Boolean
        Dim chapterTocLowerDrive As Boolean
        Dim chapterTocNoShortPage As Boolean
        Dim chapterTocNoShortName As Boolean
        Dim chapterTocBlankName As String
        Dim blankChapter As Boolean
        Dim numRangeStart As Integer
        Dim pageIdx As Integer
        Dim chapterPageNum As String
        Dim modifiedTitle As String
        Dim removeFlag As String

        Try
            TotalMovieLength = 0
            TotalMovieDuration = "00:00:00.000"
            TotalTimeLabel.Text = "00:00:00"
            PlayerChapterListComboBox.Items.Clear()
            PlayerChapterListButton.Text = ""
            ChaptersGridView.Rows.Clear()

            chapterNumber = 0
            If (InputFilesGridView.Rows.Count = 0) Then Exit Sub

            ' Sets the number format for file numbers from the row count: under 10 rows gives "0"
            ' (row 1 is "1"), 10 to 99 gives "00" ("01"), 100 to 999 gives "000" ("001"); 1000 or
            ' more rows keeps "0".
            prefixIndex = "0"
            If LeadingZerosCheckBox.Checked = True Then
                If InputFilesGridView.RowCount < 10 Then
                    prefixIndex = "0"
                ElseIf InputFilesGridView.RowCount > 9 And InputFilesGridView.RowCount < 100 Then
                    prefixIndex = "00"
                ElseIf InputFilesGridView.RowCount > 99 And InputFilesGridView.RowCount < 1000 Then
                    prefixIndex = "000"
                End If
            Else
                prefixIndex = "0"
            End If

            position = 0
            For Each theRow In InputFilesGridView.Rows
                AxQTControl1.URL = ""
                ' Each row's file is loaded in turn into the same control, so only one movie is
                ' open at a time.
                AxQTControl1.URL = theRow.Cells(IFDGVFileNameIndex).Value
                qT = AxQTControl1.Movie
                chapterCount = 0

                If Not qT Is Nothing Then
                    qtTimescale = qT.TimeScale
                    qtDuration = qT.Duration

                    chapterCount = qT.Chapters.Count
                    If chapterCount > 0 Then
                        qtChapters = qT.Chapters
                        For Each qtChapter As QTChapter In qtChapters
                            excludeChapter = False
                            chapterTocLowerDrive = False
                            chapterTocNoShortName = False
                            chapterTocNoShortPage = False
                            ' Five non-breaking spaces (Chr 160); a chapter name containing them,
                            ' or starting with "-", counts as blank.
                            chapterTocBlankName = Chr(160) & Chr(160) & Chr(160) & Chr(160) & Chr(160)
                            removeFlag = "-"
                            blankChapter = False
                            pageIdx = 0
                            allowDuplicate = False

                            ' With OverDriveChapterHandling on, blank chapters are dropped, the
                            ' "(..)" part and any "- Page" suffix are cut, and repeated names are
                            ' skipped; with it off every chapter is kept unchanged except for
                            ' trailing spaces.
                            If My.Settings.OverDriveChapterHandling = True Then
                                chapterTocLowerDrive = True
                                chapterTocNoShortName = True
                                chapterTocNoShortPage = True
                                allowDuplicate = False
                            Else
                                chapterTocLowerDrive = False
                                chapterTocNoShortName = False
                                chapterTocNoShortPage = False
                                allowDuplicate = True
                            End If

                            ' Read in the chapter data from the movie
                            chapterName = qtChapter.Name
                            ' Chapter start plus the offset of all earlier files gives the
                            ' chapter's position in the joined project.
                            chapterTime = ConvertTimescaleLength(qtChapter.StartTime, qtTimescale, MoviesTimescale) + position

                            ' The blank test uses the name as read, before any cleaning below
                            ' changes it.
                            If (chapterName.Length > 0 AndAlso chapterName.Substring(0, 1) = removeFlag) Or chapterName.Contains(chapterTocBlankName) = True Then
                                blankChapter = True
                            Else
                                blankChapter = False
                            End If

                            ' Find the part "(##) " and remove
                            If chapterTocNoShortName = True Then
                                ' From the first "(" to the first ")" is removed, keeping text on
                                ' both sides: "Chapter 3 (05) - Page 12" becomes "Chapter 3  -
                                ' Page 12". A "(" at the very start is left alone because the test
                                ' needs an index above 0.
                                numRangeStart = chapterName.IndexOf("(")
                                numRangeEnd = chapterName.IndexOf(")")

                                If numRangeStart > 0 And numRangeEnd > 0 Then
                                    modifiedTitle = chapterName.Substring(0, numRangeStart)
                                    chapterPageNum = chapterName.Substring(numRangeEnd + 1, chapterName.Length - (numRangeEnd + 1))
                                    chapterName = modifiedTitle + chapterPageNum
                                End If
                            End If

                            If chapterTocNoShortPage = True Then
                                ' Everything from "- Page" on is dropped when it sits past the
                                ' second character, so the example above becomes "Chapter 3" after
                                ' the trim below.
                                pageIdx = chapterName.IndexOf("- Page")
                                If pageIdx > 1 Then
                                    chapterName = chapterName.Substring(0, pageIdx)
                                End If
                            End If

                            ' Remove any trailing spaces
                            chapterName = chapterName.TrimEnd()

                            ' See if chapter is already added
                            If chapterList.Contains(chapterName) Then
                                excludeChapter = True
                            Else
                                excludeChapter = False
                            End If

                            ' A chapter is added unless OverDrive handling marks it blank, or
                            ' unless it repeats an earlier name while duplicates are not allowed;
                            ' chapterNumber counts only added chapters, so numbering stays
                            ' gapless.
                            If Not (chapterTocLowerDrive And blankChapter) And (Not excludeChapter Or allowDuplicate) Then
                                chapterNumber += 1

                                ' Convert the time stamp into a string
                                timestamp = GetTimeCodeFromLength(chapterTime, MoviesTimescale)

                                PlayerChapterListComboBox.Items.Add(chapterName)

                                chapterList.Add(chapterName)

                                AddChapterToGridView(timestamp, chapterName, "I", CStr(chapterNumber), False, "", "")
                            End If
                        Next
                    Else
                        ' A file with no chapters gets exactly one chapter at its offset, and it
                        ' is marked "F" rather than "I".
                        chapterNumber += 1
                        timestamp = GetTimeCodeFromLength(position, MoviesTimescale)

                        If InputFilePrefixComboBox.Text = "<Filename>" Then
                            chapterTitle = Path.GetFileNameWithoutExtension(theRow.Cells(IFDGVFileNameIndex).Value)
                        ElseIf InputFilePrefixComboBox.Text = "<Filename #>" Then
                            chapterTitle = Path.GetFileNameWithoutExtension(theRow.Cells(IFDGVFileNameIndex).Value) & " " & Format(theRow.Index + 1, prefixIndex)
                        ElseIf InputFilePrefixComboBox.Text = "<Metadata Title>" Then
                            chapterTitle = GetMetaName(theRow.Cells(IFDGVFileNameIndex).Value)
                        ElseIf InputFilePrefixComboBox.Text = "<Metadata Title #>" Then
                            chapterTitle = GetMetaName(theRow.Cells(IFDGVFileNameIndex).Value) & " " & Format(theRow.Index + 1, prefixIndex)
                        Else
                            ' Any text other than the four special entries is used as a prefix
                            ' followed by the one-based row number: "Part" on the fifth of twelve
                            ' files gives "Part 05".
                            chapterTitle = InputFilePrefixComboBox.Text & " " & Format(theRow.Index + 1, prefixIndex)
                        End If

                        PlayerChapterListComboBox.Items.Add(chapterTitle)

                        chapterList.Add(chapterTitle)

                        AddChapterToGridView(timestamp, chapterTitle, "F", CStr(chapterNumber), False, "", "")
                    End If
                End If

                ' The offset grows for every row, even when its movie failed to load and added no
                ' chapter, so later chapters keep their place in time.
                position += theRow.Cells(IFDGVLengthIndex).Value
            Next theRow

            TotalMovieLength = position
            ' The total is formatted with MoviesTimescale while chapter times inside files use
            ' each file's own timescale, so the sum in column 2 is taken to be in that project
            ' timescale.
            TotalMovieDuration = GetTimeCodeFromLength(position, MoviesTimescale)
            TotalTimeLabel.Text = TotalMovieDuration.Substring(0, 8)

            SummaryToolStripStatusLabel.Text = "Files: " & CStr(InputFilesGridView.RowCount)
            SummaryToolStripStatusLabel.Text &= "    Chapters: " & CStr(ChaptersGridView.RowCount)

            EnablePlayer()
            PlayerTrackBar.Enabled = True
            If PlayerChapterListComboBox.Items.Count > 0 Then
                PlayerChapterListComboBox.SelectedIndex = 0
            End If

            AxQTControl1.URL = ""

            ResizeChapterColumns()

            ' Selecting the first title cell leaves the first chapter ready for editing.
            If ChaptersGridView.Rows.Count > 0 Then
                ChaptersGridView.Rows(0).Cells(CDGVStartTimeIndex).Selected = True
            End If
        Catch ex As System.Runtime.InteropServices.COMException
            StatusStrip1.Text = "Error : " & Hex(ex.ErrorCode)
        End Try
    End Sub

    ''' <summary>
    ''' Changing the checkbox rebuilds chapter names only when files are listed; with an empty grid
    ''' nothing is done.
    ''' </summary>
    Private Sub ExtractFromFilesCheckBox_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles ExtractFromFilesCheckBox.CheckedChanged
        ' Toggle the chapter names from the media content to the file names.
        If InputFilesGridView.RowCount > 0 Then
            UpdateChapterNames()
        End If
    End Sub

    ''' <summary>
    ''' Exactly one file always takes the single-file path, which checks the checkbox itself; with
    ''' any other count the checkbox picks between reading each file's chapters and the grid-based
    ''' method, and the multi-file path returns at once when there are no files.
    ''' </summary>
    Private Sub PopulateChaptersFromGridView()
        If InputFilesGridView.RowCount = 1 Then
            PopulateChapterGridFromSingleFile()
        Else
            If ExtractFromFilesCheckBox.Checked = True Then
                PopulateChapterGridFromMultipleFiles()
            Else
                PopulateChaptersFromGrid()
            End If
        End If
    End Sub
#End Region

#Region "   Standard Bitrate"
    ' The average AAC bitrate as reported in a movies information is seldom the
    ' standard bitrate used to encode the audio. So we'll find the closest bitrate.
    Private Function StandardBitrate(ByVal NumChannels As Integer, ByVal RawBitRate As Integer) As Integer
        ' Define the standard bitrates
        Dim StereoRates() As Integer = {16000, 20000, 24000, 32000, 40000, 48000, 56000, 64000, 80000, 96000, 128000, 160000, 192000, 224000, 256000, 288000, 320000}
        ' The mono table holds half of each stereo value except at the top end, where it runs on
        ' in 16,000 steps from 112,000 to 160,000 instead of halving 224,000 to 320,000.
        Dim MonoRates() As Integer = {8000, 10000, 12000, 16000, 20000, 24000, 28000, 32000, 40000, 48000, 64000, 80000, 96000, 112000, 128000, 144000, 160000}

        ' BestFit starts at 640,000, so a rate is taken only if it lies within that distance; a
        ' raw 1,000,000 stereo rate is 680,000 from 320,000 and the function returns 0.
        Dim BestDiff As Integer = 640000
        Dim BestFit As Integer = 640000
        Dim BestRate As Integer = 0
        Dim OutRate As Integer

        Dim Rates() As Integer
        ' Only a count of exactly 1 uses the mono table; 0, 2 or more channels all use the stereo
        ' table.
        If NumChannels = 1 Then
            Rates = MonoRates
        Else
            Rates = StereoRates
        End If

        For Each BenchRate As Integer In Rates
            BestDiff = Math.Abs(RawBitRate - BenchRate)

            ' Using <= lets a later, higher rate win a tie: a raw 36,000 stereo rate is 4,000 from
            ' both 32,000 and 40,000 and returns 40,000, while 130,000 returns 128,000.
            If BestDiff <= BestFit Then
                BestFit = BestDiff
                BestRate = BenchRate
            End If
        Next BenchRate

        OutRate = BestRate

        Return OutRate
    End Function
#End Region

End Class
