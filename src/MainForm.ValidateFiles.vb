Imports System.Threading
Imports System.IO
Imports System.Xml
Imports WMPLib
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Public Variables"

#End Region

#Region "Routines - InputFiles"


    ''' <summary>
    ''' Moves every selected row down one place by moving cell values, not DataGridViewRow objects.
    ''' A selection that includes the last row wraps: the last row goes to the top and every other
    ''' row shifts down one. Afterwards the moved rows are reselected and AutobuildTimer is started
    ''' or kept running.
    ''' </summary>
    Private Sub DownButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DownButton.Click, MoveFileDownToolStripMenuItem.Click
        'Called to move a file down in the list.
        If AutoBuildInProcess Then Return
        Dim c, d As Integer
        Dim col As DataGridViewRow
        Dim tSourceRowIndex, tDestRowIndex As Integer
        Dim sFileName, sLength, sAudioLength As String
        Dim sFileName2, sLength2, sAudioLength2 As String
        Dim ChangedRowList As Generic.List(Of Integer)
        Dim r As DataGridViewSelectedRowCollection

        ' The project is marked dirty even when nothing ends up moving, for example when the Input
        ' Files tab is not showing.
        ProjectDirty = True

        If TabControlEX1.TabPages(TabControlEX1.SelectedIndex).Name = InputFilesTab Then
            ' Nothing is done when the grid is empty or every row is selected. With every row
            ' selected, a move would only rotate the whole list.
            If InputFilesGridView.Rows.Count > 0 And InputFilesGridView.Rows.Count > InputFilesGridView.SelectedRows.Count Then
                ' With no selection, the current row becomes the one to move.
                If InputFilesGridView.SelectedRows.Count = 0 Then
                    InputFilesGridView.CurrentRow.Selected = True
                End If

                FileOrderChanged = True

                r = InputFilesGridView.SelectedRows

                Dim selectedlist As New Generic.List(Of Integer)
                ChangedRowList = New Generic.List(Of Integer)
                For Each col In r
                    selectedlist.Add(col.Index)
                Next

                ' Sorting descending handles the lowest row first, so a selected row is never
                ' overwritten by a neighbour that has not yet been moved. Example: rows 1 and 2 of
                ' five are selected. Row 2 swaps with 3, then row 1 swaps with the old row 3, now
                ' at 2. The order becomes 0, old3, old1, old2, 4, so the block stays together.
                selectedlist.Sort()
                selectedlist.Reverse()

                ' The selection is cleared here because the rows to reselect are only known once
                ' the moves are done.
                InputFilesGridView.ClearSelection()

                'Walk through the rows from the bottom up
                Dim atBottomList As Boolean = False
                ' Only the first pass, the bottom-most selected row, can take the wrap branch.
                ' Once atBottomList is set, the rest of the rows have already been shifted.
                For c = 0 To selectedlist.Count - 1

                    tSourceRowIndex = selectedlist.Item(c)
                    tDestRowIndex = tSourceRowIndex + 1

                    ' The bottom row is selected, so its values go to row 0 instead.
                    If tDestRowIndex > InputFilesGridView.Rows.Count - 1 And Not atBottomList Then
                        tDestRowIndex = 0

                        sFileName = InputFilesGridView.Rows(tSourceRowIndex).Cells(IFDGVFileNameIndex).Value
                        sLength = InputFilesGridView.Rows(tSourceRowIndex).Cells(IFDGVLengthIndex).Value
                        sAudioLength = InputFilesGridView.Rows(tSourceRowIndex).Cells(IFDGVAudioLengthIndex).Value

                        ' Copying runs from the second-last row upward, so each row is read before
                        ' it is overwritten. Example: with rows 0 to 4, row 3 goes to 4, then 2 to
                        ' 3, and so on down to 0 to 1.
                        For d = InputFilesGridView.Rows.Count - 2 To 0 Step -1

                            sFileName2 = CStr(InputFilesGridView.Rows(d).Cells(IFDGVFileNameIndex).Value)
                            sLength2 = CStr(InputFilesGridView.Rows(d).Cells(IFDGVLengthIndex).Value)
                            sAudioLength2 = CStr(InputFilesGridView.Rows(d).Cells(IFDGVAudioLengthIndex).Value)

                            InputFilesGridView.Rows(d + 1).Cells(IFDGVFileNameIndex).Value = sFileName2
                            InputFilesGridView.Rows(d + 1).Cells(IFDGVLengthIndex).Value = sLength2
                            InputFilesGridView.Rows(d + 1).Cells(IFDGVAudioLengthIndex).Value = sAudioLength2

                        Next

                        InputFilesGridView.Rows(tDestRowIndex).Cells(IFDGVFileNameIndex).Value = sFileName
                        InputFilesGridView.Rows(tDestRowIndex).Cells(IFDGVLengthIndex).Value = sLength
                        InputFilesGridView.Rows(tDestRowIndex).Cells(IFDGVAudioLengthIndex).Value = sAudioLength

                        ChangedRowList.Add(tDestRowIndex)
                        atBottomList = True
                    ElseIf Not atBottomList Then
                        sFileName = InputFilesGridView.Rows(tSourceRowIndex).Cells(IFDGVFileNameIndex).Value
                        sLength = InputFilesGridView.Rows(tSourceRowIndex).Cells(IFDGVLengthIndex).Value
                        sAudioLength = InputFilesGridView.Rows(tSourceRowIndex).Cells(IFDGVAudioLengthIndex).Value

                        sFileName2 = InputFilesGridView.Rows(tDestRowIndex).Cells(IFDGVFileNameIndex).Value
                        sLength2 = InputFilesGridView.Rows(tDestRowIndex).Cells(IFDGVLengthIndex).Value
                        sAudioLength2 = InputFilesGridView.Rows(tDestRowIndex).Cells(IFDGVAudioLengthIndex).Value

                        InputFilesGridView.Rows(tDestRowIndex).Cells(IFDGVFileNameIndex).Value = sFileName
                        InputFilesGridView.Rows(tDestRowIndex).Cells(IFDGVLengthIndex).Value = sLength
                        InputFilesGridView.Rows(tDestRowIndex).Cells(IFDGVAudioLengthIndex).Value = sAudioLength

                        InputFilesGridView.Rows(tSourceRowIndex).Cells(IFDGVFileNameIndex).Value = sFileName2
                        InputFilesGridView.Rows(tSourceRowIndex).Cells(IFDGVLengthIndex).Value = sLength2
                        InputFilesGridView.Rows(tSourceRowIndex).Cells(IFDGVAudioLengthIndex).Value = sAudioLength2

                        ChangedRowList.Add(tDestRowIndex)
                    ElseIf atBottomList Then
                        ChangedRowList.Add(tDestRowIndex)
                    End If
                Next c

                ' tDestRowIndex still holds the destination of the last row handled, which is the
                ' top-most moved row, so the view scrolls to it.
                InputFilesGridView.FirstDisplayedScrollingRowIndex = tDestRowIndex

                'Paint the rows as highlighted Sorting helps make the paint look better.
                ChangedRowList.Sort()

                ' The current cell moves to the lowest changed row before the rows are selected.
                ' ChangedRowList always has at least one entry here because at least one row was
                ' selected.
                InputFilesGridView.CurrentCell = InputFilesGridView.Rows(ChangedRowList(0)).Cells(IFDGVFileNumIndex)
                For c = 0 To ChangedRowList.Count - 1
                    InputFilesGridView.Rows(ChangedRowList(c)).Selected = True
                Next

                ' A click while the timer runs only pushes LastMoveUpDown forward. A burst of
                ' quick moves therefore keeps the AutoBuild state captured by the first click.
                If AutobuildTimer.Enabled Then
                    LastMoveUpDown = Now()
                Else
                    AutobuildState = AutoBuild
                    AutobuildTimer.Interval = 250
                    AutobuildTimer.Start()
                    LastMoveUpDown = Now()
                End If

                If AutoBuild = True Then
                    ' Called only when AutoBuild is set; the earlier value is kept in
                    ' AutobuildState.
                    ToggleAutoBuild()
                End If
            End If
        Else
            ' The move works only on the Input Files tab. From another tab the tab is switched to
            ' and a beep is the only result.
            TabControlEX1.SelectTab(InputFilesTab)
            Beep()
        End If


    End Sub

    ''' <summary>
    ''' Checks each path in FileNamesToAdd with QuickTime and libmp4v2 together. A file is accepted
    ''' only if it has exactly one AAC-family audio track, no video other than a track
    ''' FindJPEGTrackId finds, and the same movie timescale, movie channel count, audio format
    ''' summary and audio track timescale as the reference file. A rejected file gets its own
    ''' message box and the loop continues. ValidList receives one String(3) per accepted file: row
    ''' number, path, movie duration and audio track duration.
    ''' </summary>
    Private Sub ValidateFilesOnAdd(ByVal FileNamesToAdd() As String, ByRef ValidList As ArrayList)

        Dim RowCounter As Integer = 1
        Dim NumTimescales As Integer
        Dim CurrentFilename As String
        Dim CurrentFilepath As String
        Dim MyMsg As String
        Dim MyArrayList As New ArrayList
        Dim CurrentFileIncrement As Integer
        Dim MyStartFileDuration As Long
        Dim MyStartFileTimescale As String
        Dim MyNumChannels As Integer
        Dim MyIsWMA As Boolean
        Dim MyCodecName As String
        Dim CurrentFileMoviesTimescale As Integer
        Dim CurrentFileMoviesChannels As Integer
        Dim CurrentFileMoviesDuration As Long
        Dim CurrentFileMoviesAudioFormat As String
        Dim CurrentFileAudioTrackTimescale As Integer
        Dim MyNumSelectedFiles As Integer
        Dim StartTime As DateTime
        Dim EndTime As DateTime
        Dim TimeDiff As TimeSpan

        Dim ctr As Integer
        Dim NumFilesWithAudioTracks As Integer
        Dim MP4FileHandle As Integer
        Dim MP4FileTrackId As Integer
        Dim MP4FileDuration As Long
        Dim MP4FileTrackDuration As Long
        Dim MP4FileTrackTimescale As Long
        Dim MP4FileMovieTimescale As Long
        Dim NewMovieTimescale As Long
        Dim VideoTrackId As Integer
        Dim RepairDateTime As Date
        Dim ReturnMsg As MsgBoxResult
        Dim RepairDirname As String
        Dim MyDim As String
        Dim hresult As Boolean
        Dim hresult2 As Boolean
        Dim ITMP4DisplayInfo As New ArrayList
        Dim MyQtTrack As QTOLibrary.QTTrack
        Dim MyQtTrack2 As QTOLibrary.QTTrack
        Dim myMsgArray() As String
        Dim ModifiedFiles(0) As String
        Dim MyiTEncoder As iTEncoder
        Dim ConvertSuccessful As Boolean
        Dim MyqtTrack4 As QTOLibrary.QTTrack
        Dim MyMsgArray3() As String
        Dim MyCounter As Integer

        CurrentFileIncrement = 1
        CurrentFilename = ""
        CurrentFilepath = ""
        MyNumChannels = 0
        CurrentFileMoviesAudioFormat = ""

        Dim tStart As DateTime = System.DateTime.UtcNow

        VideoTrackId = 0

        StatusBarLabel.Text = "Status:  Validating files are uniform "
        ProgressBar.Value = 0
        ProgressBar.Visible = True
        ProgressBarStatusLabel.Text = ""
        ProgressBarStatusLabel.Visible = True
        MyNumSelectedFiles = FileNamesToAdd.Count()
        CurrentFileIncrement = 0

        ' Numbering continues after the rows already in the grid. RowCounter equals 1 only while
        ' the grid is empty and nothing has been accepted yet, which is the case that sets the
        ' reference values. A rejected first file leaves RowCounter at 1, so the next file becomes
        ' the reference.
        RowCounter = 1 + InputFilesGridView.RowCount

        ctr = 0
        For Each filename As String In FileNamesToAdd
            CurrentFilepath = filename
            CurrentFilename = My.Computer.FileSystem.GetName(CurrentFilepath)
            CurrentFileIncrement = CurrentFileIncrement + 1

            ProgressBarStatusLabel.Text = "Validating File " & CurrentFileIncrement

            ' From here on, any run-time error in this procedure moves on to the next statement
            ' instead of leaving the loop.
            On Error Resume Next
            Err.Clear()
            AxQTControl1.URL = CurrentFilepath
            ' If the control does not report the requested path, its URL is cleared so this file
            ' is never judged by a movie that belongs to something else.
            If AxQTControl1.URL.ToLower <> CurrentFilepath.ToLower Then
                AxQTControl1.URL = ""
            End If

            ' Zeroing first means an MP4Read that raises, skipped by Resume Next, still leaves 0.
            ' Zero is the value later treated as an invalid MP4 structure.
            MP4FileHandle = 0
            MP4FileHandle = libmp4v2.MP4Read(CurrentFilepath, 0)
            MP4FileTrackId = 0
            ' Reset for every file, so a Yes given for an earlier file never triggers a repair
            ' without being asked again.
            ReturnMsg = MsgBoxResult.No
            RepairDirname = ""

            'QuickTime Library Errors within the following restricted code cannot be trapped by -any- .NET error handler
            If Not AxQTControl1.Movie Is Nothing Then
                If AxQTControl1.Movie.HasCharacteristic(QTOLibrary.QTMovieCharacteristicsEnum.qtMovieCharacteristicHasAudio) = True Then
                    If MP4FileHandle <> 0 Then
                        ' Video is allowed only when FindJPEGTrackId finds a positive track ID in
                        ' the libmp4v2 handle. Otherwise the file gets the non-jpeg video message.
                        If AxQTControl1.Movie.HasCharacteristic(QTOLibrary.QTMovieCharacteristicsEnum.qtMovieCharacteristicHasVideo) = False Or FindJPEGTrackId(MP4FileHandle) > 0 Then
                            ctr = 0
                            NumFilesWithAudioTracks = 0

                            ' Every audio track is counted, but the values kept are those of the
                            ' last audio track found. The QuickTime UniqueID is used as the
                            ' libmp4v2 track ID for the same track.
                            For Each MyQtTrack In AxQTControl1.Movie.Tracks
                                If MyQtTrack.HasCharacteristic(QTOLibrary.QTTrackCharacteristicsEnum.qtTrackCharacteristicHasAudio) = True Then
                                    CurrentFileMoviesDuration = MyQtTrack.Duration
                                    CurrentFileAudioTrackTimescale = MyQtTrack.TimeScale
                                    CurrentFileMoviesAudioFormat = MyQtTrack.AudioFormatSummaryString
                                    MyStartFileTimescale = MyQtTrack.Format
                                    NumFilesWithAudioTracks = NumFilesWithAudioTracks + 1
                                    CurrentFileMoviesChannels = MyQtTrack.AudioChannelCount

                                    MP4FileDuration = libmp4v2.MP4GetDuration(MP4FileHandle)
                                    MP4FileMovieTimescale = libmp4v2.MP4GetTimeScale(MP4FileHandle)
                                    MP4FileTrackDuration = libmp4v2.MP4GetTrackDuration(MP4FileHandle, MyQtTrack.UniqueID)
                                    MP4FileTrackTimescale = libmp4v2.MP4GetTrackTimeScale(MP4FileHandle, MyQtTrack.UniqueID)
                                    MP4FileTrackId = MyQtTrack.UniqueID
                                End If
                            Next

                            ' Repair is considered only for a single audio track and when the
                            ' FixTimescales setting is not "False". "Ask" prompts; "True" repairs
                            ' without a prompt.
                            If NumFilesWithAudioTracks = 1 And My.Settings.FixTimescales <> "False" Then
                                ' Matches stereo files whose movie and track durations are the
                                ' same number while the movie timescale is exactly twice the track
                                ' timescale. Example: track timescale 44100, movie timescale
                                ' 88200, both durations 441000. The track then lasts 10 s but the
                                ' movie claims 5 s.
                                If CurrentFileMoviesChannels = 2 And (MP4FileDuration = MP4FileTrackDuration) And (CDbl(MP4FileMovieTimescale) / CDbl(MP4FileTrackTimescale) = 2) Then
                                    If My.Settings.FixTimescales = "Ask" Then
                                        MyMsg = "The movie timescale and duration for" & vbCrLf
                                        MyMsg = MyMsg & ControlChars.Quote & CurrentFilename & ControlChars.Quote & vbCrLf
                                        MyMsg = MyMsg & "is inconsistent with the audio track" & vbCrLf
                                        MyMsg = MyMsg & "timescale and duration." & vbCrLf & vbCrLf
                                        MyMsg = MyMsg & "Do you want Chapter and Verse to" & vbCrLf
                                        MyMsg = MyMsg & "attempt to fix this problem?"
                                        ReturnMsg = MessageBoxEx.MyMsgBoxYN(MyMsg, MsgBoxStyle.Exclamation, "File Error")
                                    End If
                                    If My.Settings.FixTimescales = "True" Or ReturnMsg = MsgBoxResult.Yes Then
                                        ' Both the libmp4v2 handle and the QuickTime control
                                        ' release the file before it is copied and rewritten.
                                        libmp4v2.MP4Close(MP4FileHandle)
                                        AxQTControl1.URL = ""
                                        RepairDateTime = Now()
                                        ' The backup name adds a yyyyMMddHHmmss stamp built from
                                        ' the local time, giving path.20xx...bak, so repeated
                                        ' repairs of one file produce different names.
                                        RepairDirname = Format(RepairDateTime.Year, "0000") & Format(RepairDateTime.Month, "00") & Format(RepairDateTime.Day, "00") & Format(RepairDateTime.Hour, "00") & Format(RepairDateTime.Minute, "00") & Format(RepairDateTime.Second, "00")
                                        System.IO.File.Copy(CurrentFilepath, CurrentFilepath & "." & RepairDirname & ".bak")
                                        If Err.Number = 0 Then
                                            MP4FileHandle = libmp4v2.MP4Modify(CurrentFilepath, 0, 0)
                                            ' The movie timescale is set to the audio track's
                                            ' timescale. In the example above, 88200 becomes 44100, so
                                            ' the movie duration 441000 reads as 10 s.
                                            NewMovieTimescale = MP4FileTrackTimescale
                                            hresult2 = libmp4v2.MP4SetTimeScale(MP4FileHandle, NewMovieTimescale)
                                            libmp4v2.MP4BasicClose(MP4FileHandle)
                                        End If
                                        ' The repaired file is reopened in both libraries and its
                                        ' audio tracks are read again, so the checks below see the
                                        ' new values.
                                        MP4FileHandle = libmp4v2.MP4Read(CurrentFilepath, 0)
                                        AxQTControl1.URL = CurrentFilepath
                                        NumFilesWithAudioTracks = 0
                                        For Each MyQtTrack2 In AxQTControl1.Movie.Tracks
                                            If MyQtTrack2.HasCharacteristic(QTOLibrary.QTTrackCharacteristicsEnum.qtTrackCharacteristicHasAudio) = True Then
                                                CurrentFileMoviesDuration = MyQtTrack2.Duration
                                                CurrentFileAudioTrackTimescale = MyQtTrack2.TimeScale
                                                CurrentFileMoviesAudioFormat = MyQtTrack2.AudioFormatSummaryString
                                                MyStartFileTimescale = MyQtTrack2.Format
                                                NumFilesWithAudioTracks = NumFilesWithAudioTracks + 1
                                                CurrentFileMoviesChannels = MyQtTrack2.AudioChannelCount

                                                MP4FileDuration = libmp4v2.MP4GetDuration(MP4FileHandle)
                                                MP4FileMovieTimescale = libmp4v2.MP4GetTimeScale(MP4FileHandle)
                                                MP4FileTrackDuration = libmp4v2.MP4GetTrackDuration(MP4FileHandle, MyQtTrack2.UniqueID)
                                                MP4FileTrackTimescale = libmp4v2.MP4GetTrackTimeScale(MP4FileHandle, MyQtTrack2.UniqueID)
                                                MP4FileTrackId = MyQtTrack2.UniqueID
                                            End If
                                        Next
                                    End If
                                End If
                            End If

                            If RowCounter = 1 Then
                                ' Reference values are taken from this first file. MoviesChannels
                                ' comes from the movie's frequency meter, but acceptance also
                                ' requires the track's format to be AAC-family.
                                MoviesTimescale = AxQTControl1.Movie.TimeScale
                                MoviesChannels = AxQTControl1.Movie.FrequencyMeter.ChannelCount
                                MoviesAudioFormat = CurrentFileMoviesAudioFormat
                                AudioTrackTimescale = CurrentFileAudioTrackTimescale
                            End If


                            'determine whether file should be added
                            If MoviesTimescale = AxQTControl1.Movie.TimeScale And MoviesChannels = AxQTControl1.Movie.FrequencyMeter.ChannelCount And MoviesAudioFormat = CurrentFileMoviesAudioFormat And AudioTrackTimescale = CurrentFileAudioTrackTimescale And NumFilesWithAudioTracks = 1 And (MyStartFileTimescale = AACFormat Or MyStartFileTimescale = HEAACFormat Or MyStartFileTimescale = HEAACAlternateFormat) Then
                                'file will be added
                                CurrentFileMoviesTimescale = AxQTControl1.Movie.TimeScale
                                MyStartFileDuration = AxQTControl1.Movie.Duration

                                'we can add directly to gridview or later when we pass allfiles back to InputFiles_DragDrop
                                myMsgArray = New String() {RowCounter, CurrentFilepath, MyStartFileDuration, CurrentFileMoviesDuration}
                                If Err.Number = 0 Then
                                    MyArrayList.Add(myMsgArray)
                                    RowCounter = RowCounter + 1
                                Else
                                    MyMsg = ControlChars.Quote & CurrentFilename & ControlChars.Quote & vbCrLf
                                    MyMsg = MyMsg & "could not be read completely." & vbCrLf
                                    MyMsg = MyMsg & "File was not added to the file list."
                                    MessageBoxEx.MyMsgBox(MyMsg, MsgBoxStyle.Exclamation, "File Error")
                                End If
                                ' Lets the form repaint and handle input between files. Message
                                ' boxes and progress updates happen inside this loop.
                                Application.DoEvents()
                            Else
                                ' Rejection messages are tried in order: several audio tracks,
                                ' then not AAC, then a mismatch with the reference values.
                                If NumFilesWithAudioTracks > 1 Then
                                    MyMsg = ControlChars.Quote & CurrentFilename & ControlChars.Quote & vbCrLf
                                    MyMsg = MyMsg & "contains multiple (" & NumFilesWithAudioTracks.ToString & ") audio tracks." & vbCrLf
                                    MyMsg = MyMsg & "File was not added to the file list."
                                    MessageBoxEx.MyMsgBox(MyMsg, MsgBoxStyle.Exclamation, "File Error")
                                Else
                                    If Not (MyStartFileTimescale = AACFormat Or MyStartFileTimescale = HEAACFormat Or MyStartFileTimescale = HEAACAlternateFormat) Then
                                        MyMsg = ControlChars.Quote & CurrentFilename & ControlChars.Quote & vbCrLf
                                        MyMsg = MyMsg & "is not in the AAC audio format." & vbCrLf
                                        MyMsg = MyMsg & "File was not added to the file list."
                                        MessageBoxEx.MyMsgBox(MyMsg, MsgBoxStyle.Exclamation, "File Error")
                                    Else
                                        MyMsg = ControlChars.Quote & CurrentFilename & ControlChars.Quote & vbCrLf
                                        MyMsg = MyMsg & "does not have the same timescale or" & vbCrLf
                                        MyMsg = MyMsg & "audio format as the other files selected." & vbCrLf
                                        MyMsg = MyMsg & "File was not added to the file list."
                                        MessageBoxEx.MyMsgBox(MyMsg, MsgBoxStyle.Exclamation, "File Error")
                                    End If
                                End If
                            End If
                        Else
                            MyMsg = ControlChars.Quote & CurrentFilename & ControlChars.Quote & vbCrLf
                            MyMsg = MyMsg & "contains a non-jpeg video track." & vbCrLf
                            MyMsg = MyMsg & "File was not added to the file list."
                            MessageBoxEx.MyMsgBox(MyMsg, MsgBoxStyle.Exclamation, "File Error")
                        End If
                    Else
                        ' libmp4v2 could not open the file, so this branch goes straight to the
                        ' invalid-structure message.
                        GoTo InvalidMp4File
                        'use itunes to convert, input, then continue
                        MyiTEncoder = New iTEncoder
                        ReDim ModifiedFiles(0)
                        ModifiedFiles(0) = CurrentFilepath
                        ' The one-element array carries the path to ConvertSingleFiles. Afterwards
                        ' ModifiedFiles(0) is read as the path of the file to check.
                        ConvertSuccessful = MyiTEncoder.ConvertSingleFiles(ModifiedFiles, ProgressBar, ProgressBarStatusLabel, Me, My.Settings.KeepiTunesOpenAfterConversion, "", "")
                        If ConvertSuccessful = True Then

                            'added 04-29-2013
                            'code repeated from MainForm.InputFiles.vb  
                            AxQTControl1.URL = ModifiedFiles(0)
                            NumFilesWithAudioTracks = 0
                            For Each MyqtTrack4 In AxQTControl1.Movie.Tracks
                                If MyqtTrack4.HasCharacteristic(QTOLibrary.QTTrackCharacteristicsEnum.qtTrackCharacteristicHasAudio) = True Then
                                    CurrentFileMoviesDuration = MyqtTrack4.Duration
                                    CurrentFileAudioTrackTimescale = MyqtTrack4.TimeScale
                                    CurrentFileMoviesAudioFormat = MyqtTrack4.AudioFormatSummaryString
                                    MyStartFileTimescale = MyqtTrack4.Format
                                    NumFilesWithAudioTracks = NumFilesWithAudioTracks + 1
                                    CurrentFileMoviesChannels = MyqtTrack4.AudioChannelCount

                                    MP4FileDuration = libmp4v2.MP4GetDuration(MP4FileHandle)
                                    MP4FileMovieTimescale = libmp4v2.MP4GetTimeScale(MP4FileHandle)
                                    MP4FileTrackDuration = libmp4v2.MP4GetTrackDuration(MP4FileHandle, MyqtTrack4.UniqueID)
                                    MP4FileTrackTimescale = libmp4v2.MP4GetTrackTimeScale(MP4FileHandle, MyqtTrack4.UniqueID)
                                    MP4FileTrackId = MyqtTrack4.UniqueID
                                End If
                            Next
                            '---------------------------------------------------------------------------------

                            If RowCounter = 1 Then
                                MoviesTimescale = AxQTControl1.Movie.TimeScale
                                MoviesChannels = AxQTControl1.Movie.FrequencyMeter.ChannelCount
                                MoviesAudioFormat = CurrentFileMoviesAudioFormat
                                AudioTrackTimescale = CurrentFileAudioTrackTimescale
                            End If

                            'determine whether file should be added
                            If MoviesTimescale = AxQTControl1.Movie.TimeScale And MoviesChannels = AxQTControl1.Movie.FrequencyMeter.ChannelCount And MoviesAudioFormat = CurrentFileMoviesAudioFormat And AudioTrackTimescale = CurrentFileAudioTrackTimescale And NumFilesWithAudioTracks = 1 And (MyStartFileTimescale = AACFormat Or MyStartFileTimescale = HEAACFormat Or MyStartFileTimescale = HEAACAlternateFormat) Then
                                'file will be added
                                CurrentFileMoviesTimescale = AxQTControl1.Movie.TimeScale
                                MyStartFileDuration = AxQTControl1.Movie.Duration

                                'we can add directly to gridview or later when we pass allfiles back to InputFiles_DragDrop
                                myMsgArray = New String() {RowCounter, ModifiedFiles(0), MyStartFileDuration, CurrentFileMoviesDuration}
                                MyArrayList.Add(myMsgArray)
                                RowCounter = RowCounter + 1
                                Application.DoEvents()
                            Else
                                'end added 04-29-2013
                                If NumFilesWithAudioTracks > 1 Then
                                    MyMsg = ControlChars.Quote & CurrentFilename & ControlChars.Quote & vbCrLf
                                    MyMsg = MyMsg & "contains multiple (" & NumFilesWithAudioTracks.ToString & ") audio tracks." & vbCrLf
                                    MyMsg = MyMsg & "File was not added to the file list."
                                    MessageBoxEx.MyMsgBox(MyMsg, MsgBoxStyle.Exclamation, "File Error")
                                ElseIf Not (MyStartFileTimescale = AACFormat Or MyStartFileTimescale = HEAACFormat Or MyStartFileTimescale = HEAACAlternateFormat) Then
                                    MyMsg = ControlChars.Quote & CurrentFilename & ControlChars.Quote & vbCrLf
                                    MyMsg = MyMsg & "is not in the AAC audio format." & vbCrLf
                                    MyMsg = MyMsg & "File was not added to the file list."
                                    MessageBoxEx.MyMsgBox(MyMsg, MsgBoxStyle.Exclamation, "File Error")
                                Else
                                    MyMsg = ControlChars.Quote & CurrentFilename & ControlChars.Quote & vbCrLf
                                    MyMsg = MyMsg & "does not have the same timescale or" & vbCrLf
                                    MyMsg = MyMsg & "audio format as the other files selected." & vbCrLf
                                    MyMsg = MyMsg & "File was not added to the file list."
                                    MessageBoxEx.MyMsgBox(MyMsg, MsgBoxStyle.Exclamation, "File Error")
                                End If
                            End If
                        Else
                            MessageBoxEx.MyMsgBox("Conversion Aborted", MsgBoxStyle.Information, "Output Files")
                            GoTo OutputFerror
' Label for files libmp4v2 could not open; control arrives here by GoTo.
InvalidMp4File:
                            MyMsg = ControlChars.Quote & CurrentFilename & ControlChars.Quote & vbCrLf
                            MyMsg = MyMsg & "has an invalid MP4 file structure." & vbCrLf
                            MyMsg = MyMsg & "File was not added to the file list."
                            MessageBoxEx.MyMsgBox(MyMsg, MsgBoxStyle.Exclamation, "File Error")
' Label that ends the failure branch without a second message.
OutputFerror:
                        End If
                    End If
                Else
                    ' QuickTime opened the file but found no audio characteristic in it.
                    MyMsg = ControlChars.Quote & CurrentFilename & ControlChars.Quote & vbCrLf
                    MyMsg = MyMsg & "does not contain an audio track." & vbCrLf
                    MyMsg = MyMsg & "File was not added to the file list."
                    MessageBoxEx.MyMsgBox(MyMsg, MsgBoxStyle.Exclamation, "File Error")
                End If
            Else
                ' QuickTime produced no movie for this path, either because the load failed or
                ' because the URL was cleared above.
                MyMsg = ControlChars.Quote & CurrentFilename & ControlChars.Quote & vbCrLf
                MyMsg = MyMsg & "was not recognized as a valid audiofile." & vbCrLf
                MyMsg = MyMsg & "File was not added to the file list."
                MessageBoxEx.MyMsgBox(MyMsg, MsgBoxStyle.Exclamation, "File Error")
            End If

            ' Both libraries release the file after every path, whatever the outcome. The repair
            ' and the next file's load depend on the file not being held open.
            libmp4v2.MP4Close(MP4FileHandle)
            AxQTControl1.URL = ""
            '---------------------------------------------------------------
            ProgressBar.Value = CDec(100 * (CDbl(CurrentFileIncrement) / CDbl(MyNumSelectedFiles)))
            Application.DoEvents()
        Next

        ' Leaves the second QuickTime control holding a new empty movie.
        AxQTControl2.URL = ""
        AxQTControl2.CreateNewMovie(True)

        Dim tEnd As DateTime = System.DateTime.UtcNow
        Dim tDiff As TimeSpan = tEnd - tStart

        ProgressBarStatusLabel.Visible = False
        ProgressBar.Visible = False
        ProgressBar.Value = 0
        ProgressBarStatusLabel.Text = ""

        ' ValidList is replaced, not appended to. An input where every file is rejected returns an
        ' empty list.
        ValidList = MyArrayList

    End Sub

    ''' <summary>
    ''' Fills four ByRef results. Windows Media Player reports protection and whether the file
    ''' opens, and WMA_Info decides whether it is WMA. All results are reset to defaults first, so a
    ''' failure part-way still leaves defined values.
    ''' </summary>
    Private Sub GetWMAInfo(ByVal fullFilePath As String, ByRef CanBeOpened As Boolean, ByRef MyIsWMA As Boolean, ByRef IsProtected As Boolean, ByRef MyCodecName As String)
        ' Tries to detect if a file is a WMA. No guarantees.
        Dim wmplayer As WindowsMediaPlayerClass
        Dim mymedia As WMPLib.IWMPMedia
        Dim MyWMA As WMA_Info

        Try

            MyIsWMA = False
            CanBeOpened = False
            IsProtected = False
            MyCodecName = "Unknown"

            wmplayer = New WindowsMediaPlayerClass
            mymedia = wmplayer.newMedia(fullFilePath)
            Dim prot As String = ""
            ' Only the exact string "True" marks the file as protected.
            prot = mymedia.getItemInfo("Is_Protected")
            If prot = "True" Then IsProtected = True
            ' A positive duration reported by Windows Media Player is taken to mean the file can
            ' be opened.
            If mymedia.duration > 0 Then CanBeOpened = True

            MyWMA = New WMA_Info
            ' MyCodecName is passed to IsWMA and otherwise keeps the default "Unknown".
            If MyWMA.IsWMA(fullFilePath, MyCodecName) Then
                MyIsWMA = True
            End If
            wmplayer.close()

        Catch
            ' When anything in the Try fails, the result depends only on the extension. The
            ' comparison is case-sensitive, so only a lower-case ".wma" is reported as an
            ' unprotected, openable WMA with codec "WMA".
            If Path.GetExtension(fullFilePath) = ".wma" Then
                MyIsWMA = True
                CanBeOpened = True
                IsProtected = False
                MyCodecName = "WMA"
            Else
                MyIsWMA = False
                CanBeOpened = False
                IsProtected = False
                MyCodecName = "Unknown"
            End If
        End Try
    End Sub

#End Region
End Class
