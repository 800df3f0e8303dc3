Imports System
Imports System.IO
Imports System.Threading
Imports System.Runtime.InteropServices
Imports QTOLibrary
Imports WMPLib

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "AutoBuild, media player and playlist functions"

    ''' <summary>
    ''' Clicks are ignored while an automatic build is running, like every player command in this
    ''' region.
    ''' </summary>
    Private Sub ToggleButton_Click(ByVal sender As System.Object,
                                   ByVal e As System.EventArgs) Handles ToggleButton.Click
        If AutoBuildInProcess Then Exit Sub
        ToggleAutoBuild()
    End Sub

    ''' <summary>
    ''' Flips AutoBuild and, with it, the enabled state of the add, move and save commands. Turning
    ''' it on with input files present enables the player and rebuilds the QuickTime book. If the
    ''' file order changed, chapters are first refilled from the grid, and the pending-update flags
    ''' are cleared because the rebuild covers them. Turning it off disables the player and replaces
    ''' AxQTControl2's movie with a new one.
    ''' </summary>
    Private Sub ToggleAutoBuild()
        If Not AutoBuild Then
            ToggleButton.ImageIndex = 1
            ToggleButton.Text = AutoBuildOnText
            AutoBuild = True
            AddNowButton.Enabled = True
            AddChapterNowToolStripMenuItem.Enabled = True
            SaveAudiobookButton.Enabled = True
            SaveToolStripMenuItem.Enabled = True
            MoveChapterToNowToolStripMenuItem.Enabled = True
            MoveChapterToNowButton.Enabled = True
            ' With no input files only the controls change and no book is built.
            If InputFilesGridView.RowCount > 0 Then
                EnablePlayer()
                If FileOrderChanged Then
                    PopulateChaptersFromGridView()
                    BuildQuickTimeBook()
                    Cursor = Cursors.Default
                    StatusBarLabel.Text = "Ready"
                    Application.DoEvents()
                    ChapterTrackUpdateNeeded = False
                    ChaptersGridViewSortNeeded = False
                    UpdatingInputFiles = False
                Else
                    BuildQuickTimeBook()
                End If
            End If
        Else
            ToggleButton.ImageIndex = 0
            ToggleButton.Text = AutoBuildOffText
            AutoBuild = False
            AddNowButton.Enabled = False
            AddChapterNowToolStripMenuItem.Enabled = False
            SaveAudiobookButton.Enabled = False
            MoveChapterToNowToolStripMenuItem.Enabled = False
            MoveChapterToNowButton.Enabled = False
            SaveToolStripMenuItem.Enabled = False
            DisablePlayer()
            AxQTControl2.CreateNewMovie(True)
        End If
    End Sub

    ''' <summary>
    ''' Replays a mouse press on NextChapButton: a synthetic left-button down, PerformClick,
    ''' Delay(0.15), then a button up, so the button goes through its down and up handling as well
    ''' as its click. The point is the button's centre in its parent's coordinates. For Location
    ''' (100, 20) and Size (31, 24), Width / 2 is 15.5, which converts to Integer by banker's
    ''' rounding, giving X 116 and Y 32.
    ''' </summary>
    Private Sub GotoNextChapterToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GotoNextChapterToolStripMenuItem.Click
        If AutoBuildInProcess Then Exit Sub
        NextChapButton.DoMouseDown(New System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.Left,
                                                                            1,
                                                                            NextChapButton.Location.X + NextChapButton.Size.Width / 2,
                                                                            NextChapButton.Location.Y + NextChapButton.Size.Height / 2,
                                                                            0))
        NextChapButton.PerformClick()
        Delay(0.15)
        NextChapButton.DoMouseUp(New System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.Left,
                                                                            1,
                                                                            NextChapButton.Location.X + NextChapButton.Size.Width / 2,
                                                                            NextChapButton.Location.Y + NextChapButton.Size.Height / 2,
                                                                            0))
    End Sub
    ''' <summary>
    ''' Same press sequence as the next-chapter command, aimed at PrevChapButton.
    ''' </summary>
    Private Sub GotoPreviousChapterToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GotoPreviousChapterToolStripMenuItem.Click
        If AutoBuildInProcess Then Exit Sub
        PrevChapButton.DoMouseDown(New System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.Left,
                                                                            1,
                                                                            PrevChapButton.Location.X + PrevChapButton.Size.Width / 2,
                                                                            PrevChapButton.Location.Y + PrevChapButton.Size.Height / 2,
                                                                            0))
        PrevChapButton.PerformClick()
        Delay(0.15)
        PrevChapButton.DoMouseUp(New System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.Left,
                                                                            1,
                                                                            PrevChapButton.Location.X + PrevChapButton.Size.Width / 2,
                                                                            PrevChapButton.Location.Y + PrevChapButton.Size.Height / 2,
                                                                            0))
    End Sub

    ''' <summary>
    ''' When the movie is stopped (Rate 0), the click only starts playback and reselects the current
    ''' row; it does not advance. While playing, it moves to the next chapter, so the first click
    ''' after a pause resumes and the second one jumps.
    ''' </summary>
    Private Sub NextChapButton_Click(ByVal sender As System.Object,
                                     ByVal e As System.EventArgs) Handles NextChapButton.Click
        If AutoBuildInProcess Then Exit Sub
        If AxQTControl2.Movie Is Nothing Then Exit Sub
        If AxQTControl2.Movie.Chapters.Count <= 0 Then Exit Sub
        If AxQTControl2.Movie.Duration <= 0 Then Exit Sub

        If AxQTControl2.Movie.Rate = 0 Then
            AxQTControl2.Movie.Play()
            PlayerPlayPauseControlsButton.ImageList = PauseImageList
            ' Changing MultiSelect clears the grid's selection, so switching it off and on drops
            ' any multi-row selection before the current row is selected again.
            ChaptersGridView.MultiSelect = False
            ChaptersGridView.MultiSelect = True
            ' Requires a current cell; focus moves to the start-time column of that row.
            ChaptersGridView.CurrentCell = ChaptersGridView.Rows(ChaptersGridView.CurrentCell.RowIndex).Cells(CDGVStartTimeIndex)
            ChaptersGridView.Rows(ChaptersGridView.CurrentCell.RowIndex).Selected = True
        Else
            Dim currChapter As Integer
            ChaptersGridView.MultiSelect = False
            ' Chapter numbers here are 1-based, as GoToChapter takes them, while combo and grid
            ' indexes are 0-based, hence the -1 below. On the last of 10 chapters, 11 is clamped
            ' back to 10, so it goes to chapter 10 again.
            currChapter = AxQTControl2.Movie.CurrentChapterIndex + 1
            If currChapter > AxQTControl2.Movie.Chapters.Count Then
                currChapter = AxQTControl2.Movie.Chapters.Count
            End If
            AxQTControl2.Movie.GoToChapter(currChapter)
            PlayerChapterListComboBox.SelectedIndex = currChapter - 1
            ' Scrolls only when the target row lies outside the seven rows starting at
            ' FirstDisplayedScrollingRowIndex. With row 3 at the top, index 11 exceeds 9 and
            ' becomes the new top row, while index 7 leaves the view alone.
            If (currChapter - 1) < ChaptersGridView.FirstDisplayedScrollingRowIndex Or (currChapter - 1) > ChaptersGridView.FirstDisplayedScrollingRowIndex + 6 Then
                ChaptersGridView.FirstDisplayedScrollingRowIndex = currChapter - 1
            End If
            ' Only the first eight characters of the timecode are shown.
            TimeLabel.Text = GetTimeCodeFromLength(AxQTControl2.Movie.Time, AxQTControl2.Movie.TimeScale).Substring(0, 8)
            ChaptersGridView.MultiSelect = True
            ChaptersGridView.CurrentCell = ChaptersGridView.Rows(currChapter - 1).Cells(CDGVStartTimeIndex)
            ChaptersGridView.Rows(currChapter - 1).Selected = True
        End If
        ' Brings the chapter tab forward so the newly selected row is visible.
        TabControlEX1.SelectTab(ChapterTab)

    End Sub

    Private Sub PrevChapButton_Click(ByVal sender As System.Object,
                                     ByVal e As System.EventArgs) Handles PrevChapButton.Click
        If AutoBuildInProcess Then Exit Sub
        If AxQTControl2.Movie Is Nothing Then Exit Sub
        If AxQTControl2.Movie.Chapters.Count <= 0 Then Exit Sub
        If AxQTControl2.Movie.Duration <= 0 Then Exit Sub

        If AxQTControl2.Movie.Rate = 0 Then
            AxQTControl2.Movie.Play()
            PlayerPlayPauseControlsButton.ImageList = PauseImageList
            ChaptersGridView.MultiSelect = False
            ChaptersGridView.MultiSelect = True
            ChaptersGridView.CurrentCell = ChaptersGridView.Rows(ChaptersGridView.CurrentCell.RowIndex).Cells(CDGVStartTimeIndex)
            ChaptersGridView.Rows(ChaptersGridView.CurrentCell.RowIndex).Selected = True
        Else
            Dim currChapter As Integer
            ChaptersGridView.MultiSelect = False
            ' Goes to the chapter before the current one, not to the start of the current one.
            ' From chapter 1, 0 is clamped back to 1.
            currChapter = AxQTControl2.Movie.CurrentChapterIndex - 1
            If currChapter < 1 Then
                currChapter = 1
            End If
            AxQTControl2.Movie.GoToChapter(currChapter)
            PlayerChapterListComboBox.SelectedIndex = currChapter - 1
            If (currChapter - 1) < ChaptersGridView.FirstDisplayedScrollingRowIndex Or (currChapter - 1) > ChaptersGridView.FirstDisplayedScrollingRowIndex + 6 Then
                ChaptersGridView.FirstDisplayedScrollingRowIndex = currChapter - 1
            End If
            TimeLabel.Text = GetTimeCodeFromLength(AxQTControl2.Movie.Time, AxQTControl2.Movie.TimeScale).Substring(0, 8)
            ChaptersGridView.MultiSelect = True
            ChaptersGridView.CurrentCell = ChaptersGridView.Rows(currChapter - 1).Cells(CDGVStartTimeIndex)
            ChaptersGridView.Rows(currChapter - 1).Selected = True
        End If
        TabControlEX1.SelectTab(ChapterTab)

    End Sub

    ''' <summary>
    ''' Same press sequence as the chapter commands, aimed at the play/pause button so that its
    ''' click handler does the toggling.
    ''' </summary>
    Private Sub PlayPauseToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PlayPauseToolStripMenuItem.Click
        If AutoBuildInProcess Then Exit Sub
        PlayerPlayPauseControlsButton.DoMouseDown(New System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.Left,
                                                                                    1,
                                                                                    PlayerPlayPauseControlsButton.Location.X + PlayerPlayPauseControlsButton.Size.Width / 2,
                                                                                    PlayerPlayPauseControlsButton.Location.Y + PlayerPlayPauseControlsButton.Size.Height / 2,
                                                                                    0))
        PlayerPlayPauseControlsButton.PerformClick()
        Delay(0.15)
        PlayerPlayPauseControlsButton.DoMouseUp(New System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.Left,
                                                                                    1,
                                                                                    PlayerPlayPauseControlsButton.Location.X + PlayerPlayPauseControlsButton.Size.Width / 2,
                                                                                    PlayerPlayPauseControlsButton.Location.Y + PlayerPlayPauseControlsButton.Size.Height / 2,
                                                                                    0))
    End Sub

    ''' <summary>
    ''' Steps back five seconds, converted to movie units by TimeScale and floored at 0: with
    ''' TimeScale 600 the step is 3000, so from time 1200 it lands at 0. Playback resumes only if
    ''' the rate was exactly 1 beforehand, so a movie scrubbing at 2 or -2 ends up paused.
    ''' </summary>
    Private Sub GoBackXSecToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GoBackXSecToolStripMenuItem.Click
        If AutoBuildInProcess Then Exit Sub
        Dim XSeconds As Double = 5
        Dim Play As Boolean = False
        If Not AxQTControl2.Movie Is Nothing Then
            If AxQTControl2.Movie.Rate = 1 Then Play = True
            AxQTControl2.Movie.Pause()
            AxQTControl2.Movie.Time = Math.Max(AxQTControl2.Movie.Time - CInt(XSeconds * AxQTControl2.Movie.TimeScale), 0)
            TimeLabel.Text = GetTimeCodeFromLength(AxQTControl2.Movie.Time, AxQTControl2.Movie.TimeScale).Substring(0, 8)
        End If
        If Play Then
            AxQTControl2.Movie.Play()
        End If
    End Sub

    ''' <summary>
    ''' Steps forward five seconds the same way, capped at TotalMovieLength instead of the movie's
    ''' own Duration.
    ''' </summary>
    Private Sub GoFwdXSecToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GoFwdXSecToolStripMenuItem.Click
        If AutoBuildInProcess Then Exit Sub
        Dim XSeconds As Double = 5
        Dim Play As Boolean = False
        If Not AxQTControl2.Movie Is Nothing Then
            If AxQTControl2.Movie.Rate = 1 Then Play = True
            AxQTControl2.Movie.Pause()
            AxQTControl2.Movie.Time = Math.Min(AxQTControl2.Movie.Time + CInt(XSeconds * AxQTControl2.Movie.TimeScale), TotalMovieLength)
            TimeLabel.Text = GetTimeCodeFromLength(AxQTControl2.Movie.Time, AxQTControl2.Movie.TimeScale).Substring(0, 8)
        End If
        If Play Then
            AxQTControl2.Movie.Play()
        End If
    End Sub

    ''' <summary>
    ''' The button mirrors the combo's text. Both this event and SelectedIndexChanged copy it, so
    ''' the button follows whichever event fires.
    ''' </summary>
    Private Sub PlayerChapterListComboBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PlayerChapterListComboBox.TextChanged
        PlayerChapterListButton.Text = PlayerChapterListComboBox.Text
    End Sub

    Private Sub PlayerChapterListComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PlayerChapterListComboBox.SelectedIndexChanged
        PlayerChapterListButton.Text = PlayerChapterListComboBox.Text
    End Sub

    ''' <summary>
    ''' Applies a chapter the user picked from the combo. The 0-based index plus 1 is passed to
    ''' GoToChapter, and that call is skipped when it exceeds the movie's chapter count. The grid is
    ''' scrolled and selected at that index regardless, so the combo must not list more entries than
    ''' the grid has rows. Playback starts if the movie is stopped, and focus always returns to the
    ''' track bar, even when no movie is loaded.
    ''' </summary>
    Private Sub PlayerChapterListComboBox_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles PlayerChapterListComboBox.SelectionChangeCommitted
        If AutoBuildInProcess Then Exit Sub
        If Not AxQTControl2.Movie Is Nothing AndAlso AxQTControl2.Movie.Chapters.Count > 0 Then

            If (PlayerChapterListComboBox.SelectedIndex + 1) <= AxQTControl2.Movie.Chapters.Count Then
                AxQTControl2.Movie.GoToChapter(PlayerChapterListComboBox.SelectedIndex + 1)
            End If
            If PlayerChapterListComboBox.SelectedIndex < ChaptersGridView.FirstDisplayedScrollingRowIndex Or PlayerChapterListComboBox.SelectedIndex > ChaptersGridView.FirstDisplayedScrollingRowIndex + 6 Then
                ChaptersGridView.FirstDisplayedScrollingRowIndex = PlayerChapterListComboBox.SelectedIndex
            End If

            ChaptersGridView.MultiSelect = False
            ChaptersGridView.MultiSelect = True
            ChaptersGridView.CurrentCell = ChaptersGridView.Rows(PlayerChapterListComboBox.SelectedIndex).Cells(CDGVStartTimeIndex)
            ChaptersGridView.Rows(PlayerChapterListComboBox.SelectedIndex).Selected = True
            TimeLabel.Text = GetTimeCodeFromLength(AxQTControl2.Movie.Time, AxQTControl2.Movie.TimeScale).Substring(0, 8)
            If AxQTControl2.Movie.Duration > 0 Then
                ' The track bar position is the time as a fraction of the duration in thousandths,
                ' floored: time 30 of duration 120 gives 250.
                PlayerTrackBar.Value = CType((Math.Floor(AxQTControl2.Movie.Time / AxQTControl2.Movie.Duration * 1000)), Int32)
                If AxQTControl2.Movie.Rate = 0 Then
                    AxQTControl2.Movie.Play()
                    PlayerPlayPauseControlsButton.ImageList = PauseImageList
                End If
            End If
            TabControlEX1.SelectTab(ChapterTab)
        End If
        PlayerTrackBar.Focus()
    End Sub

    ''' <summary>
    ''' Plain play/pause toggle on Rate. A stopped movie starts playing and gets the pause images;
    ''' any other rate, including scrubbing, pauses it and restores the play images.
    ''' </summary>
    Private Sub PlayerPlayPauseControlsButton_Click(ByVal sender As System.Object, _
                                                    ByVal e As System.EventArgs) Handles PlayerPlayPauseControlsButton.Click
        If AutoBuildInProcess Then Exit Sub
        If AxQTControl2.Movie Is Nothing Then Exit Sub
        If AxQTControl2.Movie.Duration <= 0 Then Exit Sub
        If AxQTControl2.Movie.Rate = 0 Then
            AxQTControl2.Movie.Play()
            PlayerPlayPauseControlsButton.ImageList = PauseImageList
        Else
            AxQTControl2.Movie.Pause()
            PlayerPlayPauseControlsButton.ImageList = PlayImageList
        End If
    End Sub

    ''' <summary>
    ''' Fast-forwards at twice normal speed for as long as the button is held; ScrubbingAudio stays
    ''' True until the matching MouseUp.
    ''' </summary>
    Private Sub FFPlayerControlsButton_MouseDown(ByVal sender As Object,
                                                 ByVal e As System.Windows.Forms.MouseEventArgs) Handles FFPlayerControlsButton.MouseDown
        If AutoBuildInProcess Then Exit Sub
        If AxQTControl2.Movie Is Nothing Then Exit Sub
        If AxQTControl2.Movie.Duration <= 0 Then Exit Sub
        ScrubbingAudio = True
        AxQTControl2.Movie.Rate = 2
        PlayerPlayPauseControlsButton.ImageList = PauseImageList
    End Sub

    Private Sub FFPlayerControlsButton_MouseUp(ByVal sender As Object,
                                               ByVal e As System.Windows.Forms.MouseEventArgs) Handles FFPlayerControlsButton.MouseUp
        If AutoBuildInProcess Then Exit Sub
        ' The flag is cleared before the movie check, so it is reset on every release outside an
        ' automatic build.
        ScrubbingAudio = False
        If AxQTControl2.Movie Is Nothing Then Exit Sub
        ' A movie still moving forward returns to normal speed, even if it was paused before the
        ' press. Otherwise scrubbing has stopped, and the button switches back to the play images
        ' only when it stopped at Duration.
        If AxQTControl2.Movie.Duration > 0 And AxQTControl2.Movie.Rate > 0 Then
            AxQTControl2.Movie.Rate = 1
        Else
            If AxQTControl2.Movie.Time = AxQTControl2.Movie.Duration Then
                PlayerPlayPauseControlsButton.ImageList = PlayImageList
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same as fast-forward, but at rate -2, scrubbing backwards.
    ''' </summary>
    Private Sub RevPlayerControlsButton_MouseDown(ByVal sender As Object,
                                                  ByVal e As System.Windows.Forms.MouseEventArgs) Handles RevPlayerControlsButton.MouseDown
        If AutoBuildInProcess Then Exit Sub
        If AxQTControl2.Movie Is Nothing Then Exit Sub
        If AxQTControl2.Movie.Duration <= 0 Then Exit Sub
        ScrubbingAudio = True
        AxQTControl2.Movie.Rate = -2
        PlayerPlayPauseControlsButton.ImageList = PauseImageList
    End Sub

    Private Sub RevPlayerControlsButton_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RevPlayerControlsButton.MouseUp
        If AutoBuildInProcess Then Exit Sub
        ScrubbingAudio = False
        If AxQTControl2.Movie Is Nothing Then Exit Sub
        ' A movie still moving backwards resumes forward play at rate 1; one that stopped at time
        ' 0 gets the play images back.
        If AxQTControl2.Movie.Duration > 0 And AxQTControl2.Movie.Rate < 0 Then
            AxQTControl2.Movie.Rate = 1
        Else
            If AxQTControl2.Movie.Time = 0 Then
                PlayerPlayPauseControlsButton.ImageList = PlayImageList
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Runs on MP4Thread. GetTempFileName creates an empty temp file, which is deleted at once so
    ''' that MP4Optimize writes a new file at that path; the timer reads its growing size as
    ''' progress. On success the temp file replaces the output by delete-then-move. If the output
    ''' cannot be deleted, the user is told, the temp file is discarded and the original stays as it
    ''' was. The log section is written at the end in every case.
    ''' </summary>
    Private Sub OptimizeMP4()
        Dim GenStr As String
        MyTempFile = System.IO.Path.GetTempFileName()
        DeleteFile(MyTempFile)
        OutputLines = vbCrLf & "Optimizing MP4 File" & vbCrLf
        OutputLines &= Date.Now.ToLongDateString() & vbCrLf
        OutputLines &= Date.Now.ToLongTimeString() & vbCrLf
        OutputLines &= "============================================================" & vbCrLf
        OutputLines &= "Beginning of OptimizeMP4 Output" & vbCrLf
        OutputLines &= "Output File = " & MyOutputFileName & vbCrLf
        OutputLines &= "Temp File = " & MyTempFile & vbCrLf

        ' Save output file
        Dim OutputRetCode As Boolean = libmp4v2.MP4Optimize(MyOutputFileName, MyTempFile, 0)
        If OutputRetCode Then
            OutputLines &= "Optimize Success:  Output File optimized to Temp File" & vbCrLf
            ' If the output file has vanished in the meantime, the optimized copy is simply moved
            ' into its place.
            If File.Exists(MyOutputFileName) Then
                If DeleteFile(MyOutputFileName) Then
                    My.Computer.FileSystem.MoveFile(MyTempFile, MyOutputFileName)
                    OutputLines &= "Optimize Success:  Output File replaced by Temp File" & vbCrLf
                Else
                    OutputLines &= "Optimize Failure:  Unable to delete the existing Output File" & vbCrLf
                    GenStr = ""
                    GenStr = "Unable to overwrite the existing output file." & vbCrLf
                    GenStr &= "Another applcation may be using the file or" & vbCrLf
                    GenStr &= "you do not have sufficient priviledges." & vbCrLf
                    GenStr &= "Free up the file, specify a new output filename" & vbCrLf
                    GenStr &= "or delete the file manually before trying again."
                    MessageBoxEx.MyMsgBox(GenStr, MsgBoxStyle.Exclamation, "Save Audiobook Error")
                    DeleteFile(MyTempFile)
                End If
            Else
                My.Computer.FileSystem.MoveFile(MyTempFile, MyOutputFileName)
                OutputLines &= "Optimize Success:  Output File replaced by Temp File" & vbCrLf
            End If
        Else
            OutputLines &= "Optimize Failure:  libmp4v2.MP4Optimize routine failed" & vbCrLf
            MessageBoxEx.MyMsgBox("Optimization Failed", MsgBoxStyle.Exclamation, "Save Audiobook Error")
            DeleteFile(MyTempFile)
        End If
        OutputLines &= "End of OptimizeMP4 Output" & vbCrLf
        OutputLines &= "============================================================" & vbCrLf
        Dim DummyString As String = ""
        SaveTextToFile(OutputLines, MyTempDir & "CandV.log", True, DummyString)
    End Sub

    ''' <summary>
    ''' Timer tick while MP4Thread is running. Progress is the temp file's size as a percentage of
    ''' the original, rounded with Decimal.Round (half to even) and capped at 100. For a
    ''' 50,000,000-byte original and 12,500,000 bytes written it shows 25. Any error, such as the
    ''' file being locked or moved, is ignored until the next tick.
    ''' </summary>
    Private Sub MyOptimizeTimerEventProcessor(ByVal myObject As Object,
                                   ByVal myEventArgs As EventArgs)
        If Not MP4Thread Is Nothing And MP4Thread.IsAlive Then
            Dim iFileLength As Long = -1
            Try
                If File.Exists(MyTempFile) Then
                    iFileLength = My.Computer.FileSystem.GetFileInfo(MyTempFile).Length
                Else
                    iFileLength = 0
                End If
                ' An absent or still-empty temp file leaves the bar where it was.
                If iFileLength > 0 Then
                    ' A zero MyOutputFileLength makes this conversion fail, and the catch below
                    ' leaves the bar unchanged.
                    Dim Progressvalue As Integer = Convert.ToInt32(Decimal.Round(New Decimal(CDbl(100 * iFileLength / MyOutputFileLength))))
                    ProgressBar.Value = Math.Min(Progressvalue, 100)
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Runs OptimizeMP4 on a background thread but does not return until it finishes: the UI thread
    ''' spins on DoEvents so the form repaints and the 250 ms progress timer keeps firing. The
    ''' output's length is recorded first as the denominator for progress. The progress controls are
    ''' shown before and hidden and reset after in every case, even when the output file does not
    ''' exist and no thread is started.
    ''' </summary>
    Private Sub OptimizeMP4InThread()
        StatusBarLabel.Text = "Status:  Optimizing MP4 File"
        ProgressBar.Value = 0
        ProgressBar.Visible = True
        ProgressBarStatusLabel.Text = ""
        ProgressBarStatusLabel.Visible = True
        Application.DoEvents()
        If File.Exists(MyOutputFileName) Then
            MyOutputFileLength = My.Computer.FileSystem.GetFileInfo(MyOutputFileName).Length
            ' Set the timer to update the chapter size
            MyOptimizeTimer.Interval = 250
            MyOptimizeTimer.Start()
            ' Launch the thread
            MP4Thread = New System.Threading.Thread(AddressOf OptimizeMP4)
            ' A background thread does not keep the process alive if the application exits while
            ' optimizing.
            MP4Thread.IsBackground = True
            MP4Thread.Start()
            While MP4Thread.IsAlive
                Application.DoEvents()
            End While
            ' The timer is stopped only once the thread has ended, so progress updates run for the
            ' whole optimization.
            MyOptimizeTimer.Stop()
        End If
        ProgressBarStatusLabel.Visible = False
        ProgressBar.Visible = False
        ProgressBar.Value = 0
        ProgressBarStatusLabel.Text = ""
        Application.DoEvents()
    End Sub

End Class
