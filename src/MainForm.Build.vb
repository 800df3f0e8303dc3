Option Explicit On
Option Strict Off

Imports System.Windows.Forms
Imports System.IO


Imports System

Imports System.Collections.Generic

Partial Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' Shared log buffer: each step rebuilds it from scratch, then writes it to CandV.log at the
    ''' end of that step, so it holds only the current step's text.
    ''' </summary>
    Private Shared OutputLines As String
    Public iTunesFound As Boolean
    Private MergeCompleted As Boolean

#Region " Build "

    ''' <summary>
    ''' Runs the whole save: validate, choose the output, merge the audio, add chapters, pictures
    ''' and tags, optimize, log, optionally add to iTunes, and finally rebuild through QuickTime
    ''' when the output overwrote one of its own inputs.
    ''' </summary>
    Private Sub BuildAudiobookButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAudiobookButton.Click, SaveToolStripMenuItem.Click

        ' Both flags are cleared in the Finally block at the end of this handler, so every path
        ' through it, including an error, leaves later saves working.
        If AutoBuildInProcess = True Then
            'this is a non-modal form so we must guard against an impatient user
            Exit Sub
        End If
        AutoBuildInProcess = True
        SaveInProcess = True
        Try
            Dim MyBuildTotalTime As System.TimeSpan
            Dim MyBuildTotalTimeText As String _
                , CookedName As String

            Dim MyBuildStartTime _
                , MyBuildEndTime As System.DateTime

            Dim SaveFileDialogResult As System.Windows.Forms.DialogResult _
                , RetVal As String _
                , MyFileInfo As String

            Dim MySavedColor As System.Drawing.Color _
                , MyBadSavedColor As System.Drawing.Color

            Dim HasQuickTimeTracks As Boolean _
                , HasChapterTracks As Boolean _
                , MyResult As Boolean _
                , HasDestinationFile As Boolean

            Dim MyMsg As String _
                , MyInputFile As Object

            RetVal = ""

            ' UTC is used for both ends of the timing so the build duration is unaffected by local
            ' clock changes during a long build.
            MyBuildStartTime = System.DateTime.UtcNow

            'make sure there is something in the Chapter Definition Grid View
            AddStartChapter()

            'make sure there is something in the File Sequence Listing
            If InputFilesGridView.RowCount > 0 Then
                ' Validation comes before the save dialog, so a user with a bad chapter list is never
                ' asked for an output name.
                If Not ChapterGridErrorTextExists() Then
                    'it seems that everything is in order
                    'raise the Save File dialog
                    'setup the SaveFileDialog
                    If My.Settings.TrackLastUsedOutputDirectory Then
                        SaveFileDialog1.InitialDirectory = My.Settings.LastUsedOutputDirectory
                    Else
                        SaveFileDialog1.InitialDirectory = My.Settings.InitialOutputDirectory
                    End If
                    SaveFileDialog1.Filter = "mpeg4 files (*.m4a, *.m4b)|*.m4a;*.m4b|All files (*.*)|*.*"
                    SaveFileDialog1.FilterIndex = 1
                    SaveFileDialog1.RestoreDirectory = True
                    SaveFileDialog1.DefaultExt = "m4b"
                    CookedName = CleanFilename(NameTextBox.Text)
                    ' An empty cleaned name, for example a title made only of characters CleanFilename
                    ' removes, falls back to the fixed default name.
                    If Not (CookedName = "") Then
                        SaveFileDialog1.FileName = CookedName & ".m4b"
                    Else
                        SaveFileDialog1.FileName = "MyAudioBook.m4b"
                    End If
                    'Let's select our mp4 output file
                    SaveFileDialog1.Title = "Choose Output File And Location"

                    'show the dialog
                    SaveFileDialogResult = SaveFileDialog1.ShowDialog(Me)
                    If SaveFileDialogResult = System.Windows.Forms.DialogResult.OK Then
                        'use wait cursor
                        Me.Cursor = Cursors.WaitCursor

                        'lock the interface from user interaction
                        'to prevent any funny business while saving
                        LockInterface()

                        MyOutputFileName = SaveFileDialog1.FileName

                        'Save the directory to the settings if so desired
                        My.Settings.LastUsedOutputDirectory = My.Computer.FileSystem.GetParentPath(SaveFileDialog1.FileName)

                        RetVal = BuildTextTrackFromChapGrid()

                        AxQTControl1.URL = ""

                        ' Clearing the URL and starting an empty movie leaves the control without the
                        ' previous movie before the output file is written.
                        AxQTControl1.CreateNewMovie(True)

                        HasQuickTimeTracks = False
                        ' An existing output file that is also listed as an input sets
                        ' HasQuickTimeTracks, which clears the second control now and makes
                        ' BuildQuickTimeBook run once the main build has finished.
                        HasDestinationFile = System.IO.File.Exists(MyOutputFileName)

                        If HasDestinationFile Then
                            For Each MyInputFile In InputFilesGridView.Rows
                                ' Plain string equality: the output path matches only when it is
                                ' written exactly as in the input grid.
                                If MyOutputFileName = MyInputFile.Cells(IFDGVFileNameIndex).Value Then
                                    HasQuickTimeTracks = True
                                End If
                            Next
                            If HasQuickTimeTracks Then
                                AxQTControl2.URL = ""
                                AxQTControl2.CreateNewMovie(True)
                            End If
                        End If

                        ' The output is checked for a lock before anything is written, so a file held
                        ' open elsewhere stops the build before the merge starts.
                        If Not FileIsLocked(MyOutputFileName) Then
                            'write out mp4 audio file
                            MergeMP4Audio()
                            If Not MergeCompleted Then
                                Exit Sub
                            End If

                            HasChapterTracks = False

                            'add a chapter track and artwork tracks
                            'write chapter track
                            'write chapter artwork
                            If HasChapterTracks Then
                                WriteMP4ChapterTrack()
                                If CheckForChapterImages() Then
                                    WriteMP4ChapterImageTrack()
                                End If
                                WriteMP4Metadata()
                                MyResult = UpdateTrackBitRate()
                            Else
                                'add chapters to MP4 in background
                                'add artwork to MP4 in background
                                'add metadata to MP4 in background
                                WriteMP4ChapterTrackBackground()
                                ' The chapter picture track is added only when CheckForChapterImages
                                ' reports pictures, so books without artwork get no empty picture
                                ' track.
                                If CheckForChapterImages() Then
                                    WriteMP4ChapterImageTrackBackground()
                                End If
                                WriteMP4MetadataAndBitRateBackground()

                            End If

                            'make MP4 optimized in background
                            OptimizeMP4InThread()

                            RetVal = ""
                            'log the file info for the output file
                            MyFileInfo = GetDetailedFileInfo(MyOutputFileName, True, True) & vbNewLine
                            SaveTextToFile(MyFileInfo, MyTempDir & "CandV.log", True, RetVal)
                            'get the time required to build the audiobook
                            MyBuildEndTime = System.DateTime.UtcNow
                            MyBuildTotalTime = MyBuildEndTime - MyBuildStartTime
                            'write to log file
                            MyBuildTotalTimeText = "Status:  Build Completed In " & Format(MyBuildTotalTime.Hours, "00") & ":" & Format(MyBuildTotalTime.Minutes, "00") & ":" & Format(MyBuildTotalTime.Seconds, "00")
                            StatusBarLabel.Text = MyBuildTotalTimeText
                            ' DoEvents lets the status bar repaint before the log write and sound
                            ' play, because this handler runs on the UI thread.
                            System.Windows.Forms.Application.DoEvents()
                            SaveTextToFile(StatusBarLabel.Text, MyTempDir & "CandV.log", True, RetVal)
                            My.Computer.Audio.Play(My.Resources.notify, AudioPlayMode.Background)
                            If iTunesFound Then
                                'add to iTunes
                                If My.Settings.AddToiTunes = "True" Then
                                    'yes all the time
                                    StatusBarLabel.Text = "Status:  Adding Audiobook to iTunes"
                                    System.Windows.Forms.Application.DoEvents()
                                    Dim NewiTEncoder As New iTEncoder
                                    If NewiTEncoder.AddFileToiTunes(MyOutputFileName, Me) Then
                                        StatusBarLabel.Text = "Status:  Audiobook added to iTunes"
                                        System.Windows.Forms.Application.DoEvents()
                                        ' The short pause on success and the longer one on failure
                                        ' keep each message on screen long enough to read before the
                                        ' status changes again.
                                        Delay(0.5)
                                    Else
                                        StatusBarLabel.Text = "Status:  Unable to add Audiobook to iTunes"
                                        System.Windows.Forms.Application.DoEvents()
                                        Delay(2)
                                    End If
                                ElseIf My.Settings.AddToiTunes = "Ask" Then
                                    'only ask if we really want to
                                    MyMsg = "Do you want to add the" & vbNewLine
                                    MyMsg &= "completed audiobook to" & vbNewLine
                                    MyMsg &= "the iTunes Library?"

                                    ' The save dialog's result variable is reused here to hold the
                                    ' Yes/No answer.
                                    SaveFileDialogResult = MessageBoxEx.MyMsgBoxYN(MyMsg, MsgBoxStyle.Question, "Add to iTunes?")

                                    If SaveFileDialogResult = System.Windows.Forms.DialogResult.Yes Then
                                        Dim NewiTEncoder As New iTEncoder
                                        If NewiTEncoder.AddFileToiTunes(MyOutputFileName, Me) Then
                                            StatusBarLabel.Text = "Status:  Audiobook added to iTunes"
                                            System.Windows.Forms.Application.DoEvents()
                                            Delay(0.5)
                                        Else
                                            StatusBarLabel.Text = "Status:  Unable to add Audiobook to iTunes"
                                            System.Windows.Forms.Application.DoEvents()
                                            Delay(2)
                                        End If
                                    End If
                                End If
                            End If

                            'build is complete
                            'let the user know that we completed the save operation
                            StatusBarLabel.Text = MyBuildTotalTimeText
                            System.Windows.Forms.Application.DoEvents()

                        Else
                            'show that the build failed
                            StatusBarLabel.Text = "Status:  Build Failed"
                            System.Windows.Forms.Application.DoEvents()

                            MyMsg = ""
                            MyMsg = "Unable to overwrite the existing output file." & vbNewLine
                            MyMsg &= "Another applcation may be using the file or" & vbNewLine
                            MyMsg &= "you do not have sufficient priviledges." & vbNewLine
                            MyMsg &= "Free up the file, specify a new output filename" & vbNewLine
                            MyMsg &= "or delete the file manually before trying again."

                            MessageBoxEx.MyMsgBox(MyMsg, MsgBoxStyle.Exclamation, "Save Audiobook Error")

                        End If
                        ' The interface is unlocked on both the success and the locked-file paths, and
                        ' the 2-second delay keeps the final status visible before it returns to
                        ' "Ready".
                        UnlockInterface()
                        Delay(2)
                        StatusBarLabel.Text = "Ready"

                        If HasQuickTimeTracks Then
                            ' BuildQuickTimeBook runs after the interface is unlocked and after the
                            ' normal build, only for the case where the output overwrote one of its
                            ' inputs.
                            BuildQuickTimeBook()
                        End If
                        System.Windows.Forms.Application.DoEvents()
                        'set cursor back to normal
                        Me.Cursor = Cursors.Default
                    End If
                Else
                    'the user has stuff needing correction in the Chapter Definition List
                    'select that tab
                    TabControlEX1.SelectTab(ChapterTab) 'Show the ChapterDef tab
                    'move the cursor to the first thing that needs fixin
                    GotoFirstChapterGridError()

                    'something is wrong in the chapter page of the gui
                    My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)
                    ' The status text is shown in red for 2 seconds, then the original color and
                    ' "Ready" come back; the same pattern is used for the empty-file-list case below.
                    MySavedColor = StatusBarLabel.ForeColor
                    MyBadSavedColor = Color.Red
                    StatusBarLabel.ForeColor = MyBadSavedColor
                    StatusBarLabel.Text = "Error: Chapter definitions failed validation.  Please correct any errors."
                    Delay(2)
                    StatusBarLabel.ForeColor = MySavedColor
                    StatusBarLabel.Text = "Ready"
                    System.Windows.Forms.Application.DoEvents()
                End If
            Else
                'there are no input files listed as yet
                'let the user know
                My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)
                MySavedColor = StatusBarLabel.ForeColor
                MyBadSavedColor = Color.Red
                StatusBarLabel.ForeColor = MyBadSavedColor
                StatusBarLabel.Text = "Error: no audio files have been specified."
                Delay(2)
                StatusBarLabel.ForeColor = MySavedColor
                StatusBarLabel.Text = "Ready"
                ' Focus moves to the Add button because adding files is the only way out of this
                ' error.
                AddButton.Select()
                System.Windows.Forms.Application.DoEvents()
            End If
        Finally
            If Me.Cursor Is Cursors.WaitCursor Then
                UnlockInterface()
                Me.Cursor = Cursors.Default
            End If
            AutoBuildInProcess = False
            SaveInProcess = False
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Concatenates every listed input, in grid order, into a temp file, updating the progress bar
    ''' as it goes, then moves the temp file onto MyOutputFileName and writes the merge log. When an
    ''' input fails or the move does not happen, MergeCompleted is False and the build stops.
    ''' </summary>
    Private Sub MergeMP4Audio()
        Dim MyExitCode As Boolean
        Dim MyMsg As String
        Dim MyTotalLength As Long
        Dim MyPercentage As Integer
        Dim MyClipPercent As Double
        Dim MyIndex As Integer
        Dim MyInputFile As Object
        Try
            MergeCompleted = True
            StatusBarLabel.Text = "Status:  Merging MP4 Audio"
            ProgressBar.Value = 0
            ProgressBar.Visible = True
            ProgressBarStatusLabel.Text = ""
            ProgressBarStatusLabel.Visible = True
            System.Windows.Forms.Application.DoEvents()

            'keep track of how far we have progressed though the operation
            MyIndex = 0
            MyPercentage = 0
            'let's just put our output file in the temp directory for now
            MyTempFile = System.IO.Path.GetTempFileName()
            'clean up any dangling temporary files
            DeleteFile(MyTempFile)

            'log stuff
            OutputLines = "Merging MP4 Audio" & vbNewLine
            OutputLines &= System.DateTime.Now.ToLongDateString & vbNewLine
            OutputLines &= System.DateTime.Now.ToLongTimeString & vbNewLine
            OutputLines &= "============================================================" & vbNewLine
            OutputLines &= "Beginning of MergeMP4Audio Output" & vbNewLine
            OutputLines &= "Output File = " & MyOutputFileName & vbNewLine
            OutputLines &= "Temp File = " & MyTempFile & vbNewLine

            OutputLines &= "Concatenating " & InputFilesGridView.RowCount & " Files" & vbNewLine

            'log the details of all the source files
            MyIndex = 0
            ' Detail logging flags the first row with True in the second argument and the last row
            ' with True in the third; a single input is both first and last, so it gets True in
            ' both.
            For Each MyInputFile In InputFilesGridView.Rows
                MyIndex = MyIndex + 1
                If MyIndex = 1 Then
                    If InputFilesGridView.RowCount = 1 Then
                        OutputLines &= GetDetailedFileInfo(MyInputFile.Cells(IFDGVFileNameIndex).Value, True, True) & vbNewLine
                    Else
                        OutputLines &= GetDetailedFileInfo(MyInputFile.Cells(IFDGVFileNameIndex).Value, True, False) & vbNewLine
                    End If
                ElseIf MyIndex = InputFilesGridView.RowCount Then
                    OutputLines &= GetDetailedFileInfo(MyInputFile.Cells(IFDGVFileNameIndex).Value, False, True) & vbNewLine
                Else
                    OutputLines &= GetDetailedFileInfo(MyInputFile.Cells(IFDGVFileNameIndex).Value, False, False) & vbNewLine
                End If

            Next

            ' The percentages are fractions of the whole book, for example lengths 30, 60 and 10
            ' with TotalMovieLength 100 give clip shares 0.3, 0.6 and 0.1, and bar values 30, 90
            ' and 100 after each file.
            MyClipPercent = 0.0
            MyTotalLength = 0

            'concatenate files in the file listing
            MyIndex = 0
            For Each MyInputFile In InputFilesGridView.Rows
                MyIndex = MyIndex + 1
                ' MyTotalLength is a running sum of the files finished so far; it drives the bar
                ' when TotalMovieLength is known.
                MyTotalLength = MyTotalLength + MyInputFile.Cells(IFDGVLengthIndex).Value
                'get a percentage of the total 
                If TotalMovieLength > 0 Then
                    'when tuning from liisted audio
                    MyClipPercent = (MyInputFile.Cells(IFDGVLengthIndex).Value / TotalMovieLength)
                Else
                    'we do not have a file listing yet
                    MyClipPercent = (1 / InputFilesGridView.RowCount)
                End If

                ' Each call appends one input to MyTempFile and gets that file's share so it can
                ' advance the progress bar within its slice; a failed call is logged, the loop
                ' goes on to the next file, and the temp file is then discarded rather than saved.
                MyExitCode = libmp4v2.MP4ConcatenateAudio(MyInputFile.Cells(IFDGVFileNameIndex).Value, MyTempFile, MyClipPercent, ProgressBar)
                If TotalMovieLength > 0 Then
                    'we are tuning from a file listing
                    MyPercentage = CInt(Decimal.Round(CDec(100 * (MyTotalLength / TotalMovieLength))))
                Else
                    'we are tuning from scratch
                    MyPercentage = CInt(Decimal.Round(CDec(100 * (MyIndex / InputFilesGridView.RowCount))))
                End If
                ' Capped at 100 because summed row lengths can exceed TotalMovieLength, and the
                ' bar's value must stay within its range.
                ProgressBar.Value = System.Math.Min(MyPercentage, 100)
                System.Windows.Forms.Application.DoEvents()
                If MyExitCode Then
                    OutputLines += "ConCat Success:  " + MyInputFile.Cells(IFDGVFileNameIndex).Value + " concatenated" + vbNewLine
                Else
                    OutputLines += "ConCat Failure:  " + MyInputFile.Cells(IFDGVFileNameIndex).Value + " not concatenated" + vbNewLine
                    MergeCompleted = False
                End If

            Next
            System.Windows.Forms.Application.DoEvents()
            'now copy the temp file onto the destination file

            If Not MergeCompleted Then
                StatusBarLabel.Text = "Status:  Save Failed"
                DeleteFile(MyTempFile)
                OutputLines &= "Save Failure:  not all files were concatenated" & vbNewLine
            ElseIf System.IO.File.Exists(MyOutputFileName) Then
                'Delete it
                If DeleteFile(MyOutputFileName) Then
                    My.Computer.FileSystem.MoveFile(MyTempFile, MyOutputFileName)
                    OutputLines &= "Save Success:  temp file moved to output file" & vbNewLine
                Else
                    StatusBarLabel.Text = "Status:  Save Failed"
                    MyMsg = ""
                    MyMsg = "Unable to overwrite the existing output file." & vbNewLine
                    MyMsg &= "Another applcation may be using the file or" & vbNewLine
                    MyMsg &= "you do not have sufficient priviledges." & vbNewLine
                    MyMsg &= "Free up the file, specify a new output filename" & vbNewLine
                    MyMsg &= "or delete the file manually before trying again."

                    MessageBoxEx.MyMsgBox(MyMsg, MsgBoxStyle.Exclamation, "Save Audiobook Error")
                    'Delete the temp file from here
                    DeleteFile(MyTempFile)
                    OutputLines &= "Save Failure:  unable to move temp file to output file" & vbNewLine
                    MergeCompleted = False
                End If
            Else
                'Move the temp file to the output file
                My.Computer.FileSystem.MoveFile(MyTempFile, MyOutputFileName)
                OutputLines &= "Save Success:  temp file moved to output file" & vbNewLine
            End If

            OutputLines &= "End of MergeMP4Audio Output" & vbNewLine
            OutputLines &= "============================================================" & vbNewLine

            ' This is the only log write in this class that passes False as the third argument;
            ' the chapter step and the build handler pass True.
            SaveTextToFile(OutputLines, MyTempDir & "CandV.log", False, "")
            ProgressBarStatusLabel.Visible = False
            ProgressBar.Visible = False
            ProgressBar.Value = 0
            ProgressBarStatusLabel.Text = ""
            System.Windows.Forms.Application.DoEvents()
        Catch ex As System.Runtime.InteropServices.COMException
            StatusBarLabel.Text = "MP4 Audio File Creation Error : " & Hex(ex.ErrorCode)
            MergeCompleted = False
            Delay(1)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the merged output with libmp4v2, replaces any chapters with a text chapter track built
    ''' from the chapter grid, and returns True only when the audio track was found and the chapter
    ''' loop finished.
    ''' </summary>
    Private Function WriteMP4ChapterTrack() As Boolean
        Dim MyResult As Boolean
        Dim RetVal As String
        Dim MyMP4FileID As Integer
        Dim MyAudioTrackID As UInt32
        Dim MyChapterTrackID As UInt32
        Dim MyOldTotalTime As Long
        Dim MyEndTime As UInt64
        Dim MyChapterDuration As UInt64
        Dim MyTimeScale As UInt32
        Dim MyLastChapterStartTime As Long
        Dim MyChapterIndex As Integer
        Dim MyChapterStartTime As String
        Dim MyChapterName As String
        Dim MyAudioTrackDuration As UInt64
        Dim MyAudioTrackTimeScale As UInt32

        Try
            RetVal = ""

            'logging
            MyResult = False
            ' Starting with "=" rather than "&=" drops the merge step's text, so this step's log
            ' holds only chapter lines before it is written.
            OutputLines = vbNewLine & "Writing MP4 Chapter Track" & vbNewLine
            OutputLines &= System.DateTime.Now.ToLongDateString & vbNewLine
            OutputLines &= System.DateTime.Now.ToLongTimeString & vbNewLine
            OutputLines &= "============================================================" & vbNewLine
            OutputLines &= "Beginning of WriteMP4ChapterTrack Output" & vbNewLine

            ' Both empty cases are logged as successes and return False without opening the file.
            If InputFilesGridView.Rows.Count = 0 Then
                'no audio files in the list, let's let the user know this
                OutputLines &= "Chapter Success:  No Input files were specificed" & vbNewLine
                OutputLines &= "End of WriteMP4ChapterTrack Output" & vbNewLine
                OutputLines &= "============================================================" & vbNewLine
                SaveTextToFile(OutputLines, MyTempDir & "CandV.log", True, RetVal)
            ElseIf ChaptersGridView.Rows.Count = 0 Then
                'no chapters specified
                OutputLines &= "Chapter Success:  No Chapters were specificed" & vbNewLine
                OutputLines &= "End of WriteMP4ChapterTrack Output" & vbNewLine
                OutputLines &= "============================================================" & vbNewLine
                SaveTextToFile(OutputLines, MyTempDir & "CandV.log", True, RetVal)
            Else

                'let's make sure that file exists
                If System.IO.File.Exists(MyOutputFileName) Then
                    'write the chapter track
                    StatusBarLabel.Text = "Status:  Writing MP4 Chapter Track"
                    System.Windows.Forms.Application.DoEvents()

                    'lets get the list of chapters from the gui
                    'lets put those with times into our chapter track
                    'offerings should be in chapter list order
                    'get fileHandle for the output file 
                    MyMP4FileID = libmp4v2.MP4Modify(MyOutputFileName, 0, 0)

                    ' Option Strict Off lets the integer handle serve as a condition; any non-zero
                    ' handle counts as opened, and MP4Close is reached only on that path.
                    If MyMP4FileID Then
                        'remove existing chapters
                        libmp4v2.MP4DeleteChapters(MyMP4FileID, 1, True)

                        'get the track id of the audio track
                        MyAudioTrackID = libmp4v2.MP4FindTrackId(MyMP4FileID, 0, "soun", 0)

                        If MyAudioTrackID = 0 Then
                            OutputLines &= "Chapter Failure: Could not find audio track in file """ & MyOutputFileName & """" & vbNewLine
                        Else
                            'get the timescale of the file (we wil make the chapters the same timescale
                            'get the original audio track duration
                            MyAudioTrackDuration = libmp4v2.MP4GetTrackDuration(MyMP4FileID, MyAudioTrackID)
                            MyAudioTrackTimeScale = libmp4v2.MP4GetTrackTimeScale(MyMP4FileID, MyAudioTrackID)

                            If My.Settings.UseAudioTimescaleForChapters Then
                                MyTimeScale = MyAudioTrackTimeScale
                            Else
                                ' 1000 units per second means chapter times are stored in
                                ' milliseconds unless the setting asks for the audio track's own
                                ' sample rate.
                                MyTimeScale = 1000
                            End If

                            'create the text track
                            MyChapterTrackID = libmp4v2.MP4AddChapterTextTrack(MyMP4FileID, MyAudioTrackID, MyTimeScale)
                            'convert the time to our the timescale of our chapters if we need to
                            MyEndTime = libmp4v2.MP4ConvertTime(MyAudioTrackDuration, MyAudioTrackTimeScale, MyTimeScale)

                            'loop through chapters
                            For MyChapterIndex = 0 To ChaptersGridView.RowCount - 1
                                'are we in the middle of chapters?
                                If MyChapterIndex < (ChaptersGridView.RowCount - 1) Then
                                    'get the current chapter start time
                                    MyLastChapterStartTime = GetLengthFromTimeCode(ChaptersGridView.Rows(MyChapterIndex).Cells(CDGVStartTimeIndex).Value, MyTimeScale)
                                    MyOldTotalTime = GetLengthFromTimeCode(ChaptersGridView.Rows(MyChapterIndex + 1).Cells(CDGVStartTimeIndex).Value, MyTimeScale)
                                    'get the chapter duration
                                    MyChapterDuration = MyOldTotalTime - MyLastChapterStartTime
                                Else
                                    'we are the last chapter
                                    'get the current chapter start time
                                    MyLastChapterStartTime = GetLengthFromTimeCode(ChaptersGridView.Rows(MyChapterIndex).Cells(CDGVStartTimeIndex).Value, MyTimeScale)
                                    'get the chapter duration
                                    MyChapterDuration = CULng(MyEndTime - MyLastChapterStartTime)
                                End If
                                'get the chapter text
                                MyChapterName = ChaptersGridView.Rows(MyChapterIndex).Cells(CDGVChapterNameIndex).Value
                                'get the chapter start time
                                MyChapterStartTime = ChaptersGridView.Rows(MyChapterIndex).Cells(CDGVStartTimeIndex).Value
                                'write the chapter
                                'convert the text to utf-8 format
                                libmp4v2.MP4AddChapter(MyMP4FileID, MyChapterTrackID, MyChapterDuration, StrToUTF8ByteArray(MyChapterName))

                                OutputLines &= "Chapter Success: Name = " & MyChapterName & _
                                               ", Time = " & MyChapterStartTime & _
                                               ", Duration = " & MyChapterDuration & vbNewLine

                            Next

                            'declare success
                            MyResult = True
                        End If

                        'close the mp4 file
                        libmp4v2.MP4Close(MyMP4FileID)
                        MyMP4FileID = 0

                    End If
                Else
                    OutputLines &= "Chapter Failure:  Destination file does not exist" & vbNewLine
                    StatusBarLabel.Text = "Status:  MP4 Chapter Track Not Created"
                    System.Windows.Forms.Application.DoEvents()
                End If

                OutputLines &= "End of WriteMP4ChapterTrack Output" & vbNewLine
                OutputLines &= "============================================================" & vbNewLine
                SaveTextToFile(OutputLines, MyTempDir & "CandV.log", True, RetVal)
                ' The chapter log is appended to CandV.log after the merge log.
                AxQTControl1.URL = ""
            End If

        Catch ex As System.Runtime.InteropServices.COMException
            StatusBarLabel.Text = "MP4 Chapter Creation Error : " & Hex(ex.ErrorCode)
            Delay(1)
        Finally
            If MyMP4FileID Then
                libmp4v2.MP4Close(MyMP4FileID)
            End If
        End Try
        ' MyResult stays False when the file is missing, cannot be opened, has no audio track, or
        ' a COM error occurs partway through the chapter loop.
        Return MyResult
    End Function

End Class 'MainForm
