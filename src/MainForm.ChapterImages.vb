Imports System.IO
Imports System.Math
Imports System.Runtime.InteropServices
Imports System.Xml
Imports libmp4v2
Imports Microsoft.Win32
Imports WMPLib
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rows are written in grid display order, one line per row, after a fixed comment banner and a
    ''' header line, so a file read back in gets the same chapter order as the grid shows.
    ''' </summary>
    Private Sub WriteCSVFileToChaptersGridView(ByVal MyFile As String)
        ' Write all the details from the Chapters Grid view to an external .CSV (Comma Separated Values - actually Tab Separated Values) file 
        ' This file is intended for modification by another program (like MS Excel)
        ' NOTE: Always enforced the text format for HH:MM:SS values to prevent interpretation as Excel date time values *****
        ' If the file is to be modified in Excel, the Start Time cells must be imported or manually opened with
        ' the cells changed to text format or a start time like:
        '   00:01:30.23
        ' will eventually be converted to 00:00:01 by Excel when the file is saved.
        '*************

        Dim MySW As StreamWriter
        Dim MyText, MyString As String
        Dim MyRow As DataGridViewRow
        ' The file is only opened when FileIsLocked reports False; otherwise the user gets a
        ' message and any existing file is left as it was.
        If FileIsLocked(MyFile) = False Then
            ' This StreamWriter overload creates the file or overwrites an existing one, so a
            ' previous export at the same path is replaced entirely rather than appended to.
            MySW = New StreamWriter(MyFile)
            MyText = ""
            MyText &= "/*============================================================================*/" & vbCrLf
            MyText &= "/*  Chapter and Verse - Chapter File Version 1.0                              */" & vbCrLf
            MyText &= "/*                                                                            */" & vbCrLf
            MyText &= "/*  Chapter start times must be in proper format HH:MM:SS.FFF                 */" & vbCrLf
            MyText &= "/*  When modifying this file in Excel you must enter them as =""HH:MM:SS.FF""   */" & vbCrLf
            MyText &= "/*  or change the number format of the Start Time cells to ""Text"" to prevent  */" & vbCrLf
            MyText &= "/*  Excel from attempting to reformat as a date entry.                        */" & vbCrLf
            MyText &= "/*                                                                            */" & vbCrLf
            MyText &= "/*  The first Chapter must start at the beginning of the audio.               */" & vbCrLf
            MyText &= "/*  (i.e. the first Chapter start time = 00:00:00.00)                         */" & vbCrLf
            MyText &= "/*                                                                            */" & vbCrLf
            MyText &= "/*  Blank and/or duplicate Chapter Names are not allowed                      */" & vbCrLf
            MyText &= "/*============================================================================*/" & vbCrLf

            ' The column header line uses the same comment markers as the banner above it, and its
            ' three columns match the three fields written for each row below.
            MyText &= "/* Start Time */,/* Chapter Name */,/* Image Filename */" & vbCrLf
            MySW.Write(MyText)
            For Each MyRow In ChaptersGridView.Rows
                MyString = ""
                ' The start time field begins with an equals sign and a quote, as the banner asks
                ' for Excel; for a start time of 00:01:30.23 this line adds "=""00:01:30.23""", to
                ' the row text.
                MyString &= """=""""" & CStr(MyRow.Cells(CDGVStartTimeIndex).Value) & """"""","
                ' Chapter names are wrapped in quotes so a comma inside a name stays in one field;
                ' a quote character inside a name is written doubled.
                MyString &= """" & Replace(CStr(MyRow.Cells(CDGVChapterNameIndex).Value), """", """""") & ""","
                ' The last field has no trailing comma, so every data line has exactly three
                ' fields; an empty image cell gives an empty quoted field.
                MyString &= """" & CStr(MyRow.Cells(CDGVImageFileNameIndex).Value) & """"

                MySW.WriteLine(MyString)
            Next

            ' Closing flushes the buffered text to disk; nothing reaches the file until this
            ' point.
            MySW.Close()
            MySW.Dispose()
            MySW = Nothing
        Else
            MyText = ""
            MyText = "Unable to overwrite the existing output file." + vbCrLf
            MyText += "Another applcation may be using the file or" + vbCrLf
            MyText += "you do not have sufficient priviledges." + vbCrLf
            MyText += "Free up the file, specify a new output filename" + vbCrLf
            MyText += "or delete the file manually before trying again."
            MessageBoxEx.MyMsgBox(MyText, MsgBoxStyle.Exclamation, "Export Chapters Error")
        End If
    End Sub
    ''' <summary>
    ''' Only runs in AutoBuild mode, when no AutoBuild is running and both grids have rows; it finds
    ''' the chapter whose start time is nearest to the playhead minus the overshoot window and moves
    ''' that start time there.
    ''' </summary>
    Private Sub MoveClosestChapterToNowButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveChapterToNowToolStripMenuItem.Click, MoveChapterToNowButton.Click
        ' This is the action for the button that moves the closest chapter marker to the cursor on the chapterTrack
        ' Move it to the current location of the cursor on the Chapter Track

        ' If the ChaptersGridView is empty or if a Autobuild is in process, don't do stuff

        If AutoBuildInProcess Or AutoBuild = False Then Exit Sub ' Move Chapter to Now should not be active unless we are in AutoBuild Mode
        ' Without input files there is no loaded audio, so there is no position to move a marker
        ' to.
        If InputFilesGridView.RowCount = 0 Then Exit Sub
        If ChaptersGridView.RowCount = 0 Then Exit Sub

        ' Records whether playback was running at normal speed, so it can be resumed after the
        ' marker moves.
        Dim TrackStopped As Boolean = False
        ' Switch to Chapter Tab IF it is not the active tab
        TabControlEX1.SelectTab(ChapterTab)

        ' Move closest marker to the cursor location
        If AxQTControl2.Movie IsNot Nothing Then
            ProjectDirty = True
            ' Playback is paused first so Movie.Time stays fixed while it is read and later
            ' rewritten.
            If AxQTControl2.Movie.Rate = 1 Then
                TrackStopped = True
                AxQTControl2.Movie.Pause()
            End If

            Dim CurrentTicks As Long = AxQTControl2.Movie.Time
            ' The 750 is always replaced: the window becomes the OvershootAdjustment setting in
            ' milliseconds when AdjustForOvershoot is on, and zero otherwise.
            Dim MySearchWindow As Integer = 750
            If My.Settings.AdjustForOvershoot Then
                MySearchWindow = CInt(My.Settings.OvershootAdjustment)
            Else
                MySearchWindow = 0
            End If

            ' Converts the millisecond window to movie ticks and steps back that far, clamped at
            ' zero; with TimeScale 600 and a 750 ms window that is 450 ticks, so 1000 ticks
            ' becomes 550 and 300 ticks becomes 0.
            Dim CurrentNewSamplePosition As Long = Max(CurrentTicks - Math.Round(AxQTControl2.Movie.TimeScale * MySearchWindow / 1000, 0), 0)
            ' The new position is formatted with the same time code routine as the grid cells, so
            ' the duplicate check below can compare plain strings.
            Dim CurrentNewSamplePositionString As String = GetTimeCodeFromLength(CurrentNewSamplePosition, AxQTControl2.Movie.TimeScale)

            Dim DuplicateName As Boolean = False
            Dim ClosestIndex As Integer = 0
            Dim CGVSamplePosition As Long = 0
            Dim CurrentDelta As Long
            Dim LowestDelta As Long
            Dim MyChapterRow As DataGridViewRow
            ' Starting from the movie duration means any chapter nearer than the full length beats
            ' it; if none is nearer, ClosestIndex stays at row 0.
            LowestDelta = AxQTControl2.Movie.Duration

            For Each MyChapterRow In ChaptersGridView.Rows
                ' An exact text match with any existing start time, not only the closest one,
                ' blocks the move, so two chapters never end up at the same time through this
                ' button.
                If CurrentNewSamplePositionString = MyChapterRow.Cells(CDGVStartTimeIndex).Value Then DuplicateName = True
                CGVSamplePosition = GetLengthFromTimeCode(MyChapterRow.Cells(CDGVStartTimeIndex).Value, AxQTControl2.Movie.TimeScale)
                CurrentDelta = Math.Abs(CGVSamplePosition - CurrentNewSamplePosition)
                ' A strict less-than means that on a tie the earlier row in the grid wins; for
                ' chapters at 400 and 700 ticks and a target of 550, both deltas are 150 and the
                ' chapter at 400 is moved.
                If CurrentDelta < LowestDelta Then
                    LowestDelta = CurrentDelta
                    ClosestIndex = MyChapterRow.Index
                End If
            Next

            ' When a duplicate is found, no cell changes and the playhead is not moved or
            ' restarted; only a two-second red status message and a sound are shown.
            If DuplicateName Then
                Dim OldColor As Color = StatusBarLabel.ForeColor
                StatusBarLabel.ForeColor = Color.Red
                StatusBarLabel.Text = "Status:  Duplicate Chapter Start Time - Chapter Time Not Adjusted"
                My.Computer.Audio.PlaySystemSound(Media.SystemSounds.Exclamation)
                Delay(2)
                StatusBarLabel.ForeColor = OldColor
                StatusBarLabel.Text = "Ready"
            Else
                ' Only the start time cell changes; the chapter keeps its name and image, so it
                ' may now sit out of time order, which the sort flag below takes care of.
                ChaptersGridView.Rows(ClosestIndex).Cells(CDGVStartTimeIndex).Value = CurrentNewSamplePositionString
                ChaptersGridView.Rows(ClosestIndex).Cells(CDGVStartTimeIndex).Selected = True

                ' The remaining steps run in this order because the grid value must be changed
                ' before duplicate checking, recolouring and redrawing the chapter track read it.
                CheckForDuplicateChapters()

                ' The sort is only flagged here, not done here, so ClosestIndex still refers to
                ' the moved row when scrolling below.
                ChaptersGridViewSortNeeded = True
                Colorize()

                ' Set ChapterTrackUpdateNeeded to True since we have changed a chapter

                ChapterTrackUpdateNeeded = True
                UpdateChapterTrack()

                ' Scrolls the moved chapter into view using its index from before any sort.
                ChaptersGridView.FirstDisplayedScrollingRowIndex = ClosestIndex
                ' Moves the playhead to the new marker, so playback resumes from the adjusted
                ' chapter start rather than from where the button was pressed.
                AxQTControl2.Movie.Time = CurrentNewSamplePosition

                ' Only the first eight characters, HH:MM:SS, are shown; the fractional part of the
                ' time code is dropped.
                TimeLabel.Text = GetTimeCodeFromLength(AxQTControl2.Movie.Time, AxQTControl2.Movie.TimeScale).Substring(0, 8)

                ' A zero selection duration clears any selected range in the movie, so only the
                ' playhead position remains after the move.
                AxQTControl2.Movie.SelectionDuration = 0

                ' Restart playback if track was originally running
                If TrackStopped Then AxQTControl2.Movie.Play()

            End If
        End If
    End Sub

    ''' <summary>
    ''' Estimates whether the rows overflow the grid by adding the header height, two extra pixels
    ''' and each row's height plus divider; with a 23-pixel header and ten 22-pixel rows the total
    ''' is 245, so a 200-pixel grid reports True.
    ''' </summary>
    Private Function ChaptersVerticalScrollBarNeeded() As Boolean
        ' Check if a ChaptersGridView vertical scrollbar is visible
        Dim TestHeight As Integer = 0
        Dim MyRow As DataGridViewRow
        ' The two extra pixels are added to the header height before any rows are counted.
        TestHeight = ChaptersGridView.ColumnHeadersHeight + 2
        For Each MyRow In ChaptersGridView.Rows
            TestHeight += MyRow.Height + MyRow.DividerHeight
        Next
        If TestHeight > ChaptersGridView.Height Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The name column takes whatever width the number, start time and image columns leave; the two
    ''' totals differ by 18 pixels to leave room for the scrollbar, so with widths 40, 100 and 50
    ''' the name column is 375 or 393.
    ''' </summary>
    Private Sub ResizeChapterColumns()
        ' Resize Chapter Grid View Columns since the image column is narrower than the Image column by the width of the Vertical Scrollbar
        If ChaptersVerticalScrollBarNeeded() Then
            ChaptersGridView.Columns(CDGVChapterNameIndex).Width = 565 - ChaptersGridView.Columns(CDGVNumberIndex).Width - ChaptersGridView.Columns(CDGVStartTimeIndex).Width - ChaptersGridView.Columns(CDGVChapterImageIndex).Width
        Else
            ChaptersGridView.Columns(CDGVChapterNameIndex).Width = 583 - ChaptersGridView.Columns(CDGVNumberIndex).Width - ChaptersGridView.Columns(CDGVStartTimeIndex).Width - ChaptersGridView.Columns(CDGVChapterImageIndex).Width
        End If
    End Sub

    ''' <summary>
    ''' Does nothing while an AutoBuild runs; a cancelled dialog leaves the row and the remembered
    ''' folder unchanged.
    ''' </summary>
    Private Sub SetChapterImage(ByVal MyRow As Integer)
        ' This is the action for the button that assigns a specific image to a chapter entry in the Chapters CGV
        ' Open the filedialog in the current source folder (if set)
        ' When the image file is selected,

        If AutoBuildInProcess Then Exit Sub
        ' The dialog starts in the last folder used when that option is on, and in the fixed
        ' initial folder otherwise.
        If My.Settings.TrackLastUsedInputDirectory = True Then
            OpenFileDialog1.InitialDirectory = My.Settings.LastUsedInputDirectory
        Else
            OpenFileDialog1.InitialDirectory = My.Settings.InitialInputDirectory
        End If
        ' FilterIndex 1 selects the first filter pair, so the dialog opens showing jpg files only.
        OpenFileDialog1.Filter = "jpg files (*.jpg)|*.jpg|png files (*.png)|*.png|All files (*.*)|*.*"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.RestoreDirectory = True
        OpenFileDialog1.Multiselect = False
        ' Clearing FileName stops the previous selection from appearing as the default when the
        ' dialog is reused for the next row.
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.Title = "Select Image For Chapter"
        Dim MyResult As DialogResult = OpenFileDialog1.ShowDialog(Me)
        If MyResult = Windows.Forms.DialogResult.OK Then
            TabControlEX1.SelectTab(ChapterTab)
            ' The chapter tab is shown before the image is added, so the result is visible as soon
            ' as the dialog closes.
            AddChapterImage(MyRow, OpenFileDialog1.FileName)
            ' The folder is remembered even if AddChapterImage rejects the file, so the next
            ' dialog opens in the same place.
            My.Settings.LastUsedInputDirectory = My.Computer.FileSystem.GetParentPath(OpenFileDialog1.FileName)
        End If
    End Sub

    ''' <summary>
    ''' A missing file is ignored without a message; a file that fails to prepare shows an Invalid
    ''' Image message and leaves the row's filename and image as they were.
    ''' </summary>
    Private Sub AddChapterImage(ByVal MyRow As Integer, ByVal FileName As String)
        ' Add Chapter Image for the indicated row if the image file is valid
        ' If it is not valid, clear the image column
        Dim MyChapterImage As Bitmap
        Try
            If File.Exists(FileName) Then
                ' The project is marked changed as soon as the file exists, even if the image then
                ' turns out to be invalid.
                ProjectDirty = True
                Dim IsValid As Boolean = False
                ' Prepare the image for the chapter (resized and with transparency set to white appropriately)
                MyChapterImage = PrepChapterImage(FileName, 50, 50, My.Settings.ChapterImageBackColor, IsValid)
                If IsValid Then
                    ' The filename is stored alongside the image, because RefreshChapterImages and
                    ' CheckForChapterImages read this column rather than the bitmap.
                    ChaptersGridView.Rows(MyRow).Cells(CDGVImageFileNameIndex).Value = FileName
                    ChaptersGridView.Columns(CDGVChapterImageIndex).Width = 50
                    ' The row is set to 50 pixels high to match the 50 by 50 thumbnail;
                    ' ClearChapterImage later sets it back to 22.
                    ChaptersGridView.Rows(MyRow).Height = 50
                    ChaptersGridView.Rows(MyRow).Cells(CDGVChapterImageIndex).Value = MyChapterImage
                Else
                    MessageBoxEx.MyMsgBox("Invalid Image", MsgBoxStyle.Exclamation, "Image Error")
                End If
            End If
        Catch ex As OutOfMemoryException
            MessageBoxEx.MyMsgBox("Invalid Image", MsgBoxStyle.Exclamation, "Image Error")
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds every thumbnail from its stored filename using the current background colour
    ''' setting, then refits the name column because taller rows can bring in the scrollbar.
    ''' </summary>
    Public Sub RefreshChapterImages()
        ' Refresh the Chapter Images using the PrepChapterImage function to get images with adjusted background colors if necessary
        Dim MyFileName As String = ""
        Dim MyChapterRow As DataGridViewRow
        Dim MyChapterImage As Bitmap
        Dim IsValid As Boolean
        Try
            For Each MyChapterRow In ChaptersGridView.Rows
                ' The cell value is assigned to a String without a check, so an unset cell and an
                ' empty one are both skipped by the test below.
                MyFileName = MyChapterRow.Cells(CDGVImageFileNameIndex).Value
                If MyFileName <> String.Empty Then
                    ' Rows whose image file has been moved or deleted keep their current thumbnail
                    ' and filename, and no message is shown.
                    If File.Exists(MyFileName) Then
                        ' Prepare the image for the chapter (resized and with transparency set to white appropriately)
                        IsValid = False
                        MyChapterImage = PrepChapterImage(MyFileName, 50, 50, My.Settings.ChapterImageBackColor, IsValid)
                        If IsValid Then
                            ChaptersGridView.Columns(CDGVChapterImageIndex).Width = 50
                            MyChapterRow.Height = 50
                            MyChapterRow.Cells(CDGVChapterImageIndex).Value = MyChapterImage
                        Else
                            ' Each invalid image shows its own message, and the loop carries on
                            ' with the next row.
                            MessageBoxEx.MyMsgBox("Invalid Image", MsgBoxStyle.Exclamation, "Image Error")
                        End If
                    End If
                End If
            Next
            ResizeChapterColumns()

        Catch ex As OutOfMemoryException
            MessageBoxEx.MyMsgBox("Invalid Image", MsgBoxStyle.Exclamation, "Image Error")
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing while an AutoBuild runs; otherwise it clears the thumbnail and filename and
    ''' puts the row back to the 22-pixel height.
    ''' </summary>
    Private Sub ClearChapterImage(ByVal MyRow As Integer)
        ' Remove the image from the chapter row in the chapter grid view
        If AutoBuildInProcess Then Exit Sub
        ProjectDirty = True
        TabControlEX1.SelectTab(ChapterTab)
        ' The image column keeps its 50-pixel width even when no row has an image, so the other
        ' columns do not shift.
        ChaptersGridView.Columns(CDGVChapterImageIndex).Width = 50
        ChaptersGridView.Rows(MyRow).Height = 22
        ChaptersGridView.Rows(MyRow).Cells(CDGVChapterImageIndex).Value = Nothing
        ' The filename is set to an empty string rather than Nothing, which is what
        ' CheckForChapterImages and RefreshChapterImages treat as no image.
        ChaptersGridView.Rows(MyRow).Cells(CDGVImageFileNameIndex).Value = ""
        ' Resizing is done for every cleared row, so the name column stays correct even when only
        ' one row is cleared.
        ResizeChapterColumns()
    End Sub

    ''' <summary>
    ''' Checks the stored filenames rather than the bitmaps; an unset or empty cell counts as no
    ''' image, and the loop goes on after the first match, giving the same result.
    ''' </summary>
    Private Function CheckForChapterImages() As Boolean
        ' Return True if there is at least one chapter image specified
        Dim Result As Boolean = False
        For Each MyRow In ChaptersGridView.Rows
            If MyRow.Cells(CDGVImageFileNameIndex).Value <> String.Empty Then
                Result = True
            End If
        Next
        Return Result
    End Function

    Private Sub ChaptersGridView_CellMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles ChaptersGridView.CellMouseDoubleClick
        If ChaptersGridView.RowCount > 0 Then
            ' The image column index is read from the first row's cell, which is why the grid must
            ' have at least one row before this runs.
            Dim ImageCellNumber As Integer = ChaptersGridView.Rows(0).Cells(CDGVChapterImageIndex).ColumnIndex
            ' A RowIndex of -1 is the column header, so double-clicking the header never opens the
            ' image dialog.
            If (e.ColumnIndex = ImageCellNumber And e.RowIndex >= 0) Then
                SetChapterImage(e.RowIndex)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the image dialog once for every selected row, so selecting three chapters means
    ''' choosing three files, one per chapter.
    ''' </summary>
    Private Sub AddChapterImageButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddChapterImageButton.Click, AddImageToolStripMenuItem.Click
        ' This is the action for the button that associates a chapter image with selected chapters - or individual chapter
        ' Do not queue-up any more requests if a file_addition is currently being processed
        ' If the ChaptersGridView is empty, don't do stuff
        ' or if an Autobuild is in process, don't do stuff

        If AutoBuildInProcess Then Exit Sub
        TabControlEX1.SelectTab(ChapterTab)

        ' The tab switch happens before this check, so the chapter tab is shown even when there
        ' are no input files and nothing else happens.
        If InputFilesGridView.RowCount = 0 Then Exit Sub

        ' Add selection to all of the selected chapters in the ChaptersGridview
        Dim MyRow As DataGridViewRow
        If ChaptersGridView.Rows.Count > 0 Then
            ' Turning MultiSelect off and back on, then resetting CurrentCell to column 1 of the
            ' current row and selecting that row, makes sure the current row is among the selected
            ' rows before the loop runs.
            ChaptersGridView.MultiSelect = False
            ChaptersGridView.MultiSelect = True
            ' This reads CurrentCell.RowIndex, so it needs a current cell to exist whenever the
            ' grid has rows.
            ChaptersGridView.CurrentCell = ChaptersGridView.Rows(ChaptersGridView.CurrentCell.RowIndex).Cells(CDGVStartTimeIndex)
            ChaptersGridView.Rows(ChaptersGridView.CurrentCell.RowIndex).Selected = True
            For Each MyRow In ChaptersGridView.SelectedRows
                SetChapterImage(MyRow.Index)
            Next
        End If
        ' Called even when the grid is empty, and again after the per-row calls, so the final
        ' column widths match the finished row heights.
        ResizeChapterColumns()
    End Sub

    Private Sub RemoveChapterImageButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveChapterImageButton.Click, RemoveImageToolStripMenuItem.Click
        ' This is the action for the button that removes the chapter image from selected chapters - or individual chapter

        ' If the ChaptersGridView is empty, don't do stuff
        ' or if an Autobuild is in process, don't do stuff
        If AutoBuildInProcess Then Exit Sub
        TabControlEX1.SelectTab(ChapterTab)

        If InputFilesGridView.RowCount = 0 Then Exit Sub

        ' Add selection to all of the selected chapters in the ChaptersGridview
        Dim MyRow As DataGridViewRow
        If ChaptersGridView.Rows.Count > 0 Then
            ' When no whole row is selected, the current row is selected so the button always acts
            ' on at least one chapter.
            If ChaptersGridView.SelectedRows.Count = 0 Then ChaptersGridView.CurrentRow.Selected = True
            For Each MyRow In ChaptersGridView.SelectedRows
                ' ClearChapterImage also checks AutoBuildInProcess, sets ProjectDirty and refits
                ' the columns for each row; the loop only chooses which rows are cleared.
                ClearChapterImage(MyRow.Index)
            Next
        End If

        ResizeChapterColumns()
    End Sub

    Private Sub ClearAllChapterImagesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAllChapterImagesButton.Click, ClearAllImagesToolStripMenuItem.Click

        ' This is the action for the button that to clear all chapter images. There is no undo on this
        ' action. This will be recorded as a change in the project, which is not undone by the undo/redo.
        ' So, bear in mind that clearing all the chapter icons is a sure way to make waves - and a big mess!
        ' If the ChaptersGridView is empty or if a Autobuild is in process, don't do stuff

        If AutoBuildInProcess Then Exit Sub
        TabControlEX1.SelectTab(ChapterTab)

        If InputFilesGridView.RowCount = 0 Then Exit Sub

        ' Clear all chapter images in the chapter Grid View
        Dim MyRow As DataGridViewRow
        If ChaptersGridView.Rows.Count > 0 Then
            ' The project is marked changed once here and again for each row inside
            ' ClearChapterImage; setting it more than once has the same effect.
            ProjectDirty = True
            For Each MyRow In ChaptersGridView.Rows
                ClearChapterImage(MyRow.Index)
            Next
        End If
        ResizeChapterColumns()
    End Sub

    ''' <summary>
    ''' Takes an already opened libmp4v2 handle and returns the id of the first video track only
    ''' when that track has a jpeg sample description atom; it returns 0 for a zero handle, for no
    ''' video track, or for a video track in another format.
    ''' </summary>
    Public Function FindJPEGTrackId(ByVal hfile As Integer) As Integer
        Dim Result As Integer = 0

        If hfile <> 0 Then
            Dim trackId As UInteger = 0
            ' The index argument 0 asks for the first track of type vide; later video tracks are
            ' never checked.
            trackId = libmp4v2.MP4FindTrackId(hfile, 0, "vide", 0)

            If trackId > 0 Then
                Dim valid As Boolean = False
                ' The atom path is passed as a UTF-8 byte array, and any non-zero result from
                ' MP4HaveTrackAtom counts as present.
                valid = (libmp4v2.MP4HaveTrackAtom(hfile, trackId, StrToUTF8ByteArray("mdia.minf.stbl.stsd.jpeg")) <> 0)
                If valid Then
                    Result = trackId
                Else
                    Result = 0
                End If
            Else
                Result = 0
            End If

        End If

        Return Result

    End Function

    ''' <summary>
    ''' Opens the file read-only with libmp4v2, delegates to FindJPEGTrackId and closes the handle;
    ''' a file that does not exist gives 0 without being opened.
    ''' </summary>
    Public Function FindJPEGTrackIdFromFile(ByVal filename As String) As Integer
        Dim Result As Integer = 0

        Dim file_handle As Integer
        If File.Exists(filename) Then
            ' The file info string is read here but does not affect the result.
            Dim FileInfoPtr As IntPtr = libmp4v2.MP4FileInfo(filename, 0)
            Dim FileInfoString As String = PointerToString(FileInfoPtr)

            file_handle = libmp4v2.MP4Read(filename, 0)
            If file_handle <> 0 Then
                Result = FindJPEGTrackId(file_handle)
            End If
            ' Close is called after the lookup whether or not the read gave a handle.
            libmp4v2.MP4Close(file_handle)
        End If

        Return Result
    End Function

    ''' <summary>
    ''' Works on a movie already loaded in QuickTime instead of the file, matching tracks by their
    ''' format name, and returns the UniqueID of the first match, or 0 when no track matches.
    ''' </summary>
    Public Function FindJPEGTrackIdFromMovie(ByVal MyMovie As QTOLibrary.QTMovie) As Integer
        Dim Result As Integer = 0
        For Each mytrack As QTOLibrary.QTTrack In MyMovie.Tracks
            If mytrack.Format = "Photo - JPEG" Then
                Result = mytrack.UniqueID
                Exit For
            End If
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Opens the file, reads the sample count for the given track and closes it again; a missing
    ''' file or a failed open gives 0.
    ''' </summary>
    Public Function GetTrackNumberOfSamplesFromFile(ByVal filename As String, ByVal trackId As Integer) As Integer
        Dim Result As Integer = 0
        If File.Exists(filename) Then
            Dim file_handle As Integer
            file_handle = libmp4v2.MP4Read(filename, 0)
            If file_handle <> 0 Then
                Result = libmp4v2.MP4GetTrackNumberOfSamples(file_handle, CUInt(trackId))
            End If
            libmp4v2.MP4Close(file_handle)
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Fills the metadata fields from an MP4 file through libmp4v2, then loads its artwork; each
    ''' text field is cleared when its tag is absent, so nothing from a previous file remains.
    ''' </summary>
    Private Sub GetAnnotations(ByVal filename As String)
        ' Get annotations from file

        If File.Exists(filename) Then
            Dim cpfloc As String = ""
            Dim file_handle As Integer

            file_handle = libmp4v2.MP4Read(filename, 0)
            If file_handle <> 0 Then
                ' The project is marked changed only when the file could be opened, because only
                ' then are the fields overwritten.
                ProjectDirty = True

                ' The same pointer variable is reused for every tag below, and each call sets it
                ' before it is tested.
                Dim MetaCharPtr As IntPtr
                ' Every string tag follows one pattern: the getter must succeed and return a
                ' non-null pointer before the text is used, otherwise the field is emptied.
                If libmp4v2.MP4GetMetadataName(file_handle, MetaCharPtr) Then
                    If MetaCharPtr <> IntPtr.Zero Then
                        NameTextBox.Text = PointerToString(MetaCharPtr)
                    Else
                        NameTextBox.Text = ""
                    End If
                Else
                    NameTextBox.Text = ""
                End If

                If libmp4v2.MP4GetMetadataAlbum(file_handle, MetaCharPtr) Then
                    If MetaCharPtr <> IntPtr.Zero Then
                        AlbumTextBox.Text = PointerToString(MetaCharPtr)
                    Else
                        AlbumTextBox.Text = ""
                    End If
                Else
                    AlbumTextBox.Text = ""
                End If

                If libmp4v2.MP4GetMetadataArtist(file_handle, MetaCharPtr) Then
                    If MetaCharPtr <> IntPtr.Zero Then
                        ArtistTextBox.Text = PointerToString(MetaCharPtr)
                    Else
                        ArtistTextBox.Text = ""
                    End If
                Else
                    ArtistTextBox.Text = ""
                End If

                If libmp4v2.MP4GetMetadataComposer(file_handle, MetaCharPtr) Then
                    If MetaCharPtr <> IntPtr.Zero Then
                        ComposerTextBox.Text = PointerToString(MetaCharPtr)
                    Else
                        ComposerTextBox.Text = ""
                    End If
                Else
                    ComposerTextBox.Text = ""
                End If

                If libmp4v2.MP4GetMetadataComment(file_handle, MetaCharPtr) Then
                    If MetaCharPtr <> IntPtr.Zero Then
                        CommentsTextBox.Text = PointerToString(MetaCharPtr)
                    Else
                        CommentsTextBox.Text = ""
                    End If
                Else
                    CommentsTextBox.Text = ""
                End If

                If libmp4v2.MP4GetMetadataAlbumArtist(file_handle, MetaCharPtr) Then
                    If MetaCharPtr <> IntPtr.Zero Then
                        AlbumArtistTextBox.Text = PointerToString(MetaCharPtr)
                    Else
                        AlbumArtistTextBox.Text = ""
                    End If
                Else
                    AlbumArtistTextBox.Text = ""
                End If

                If libmp4v2.MP4GetMetadataGrouping(file_handle, MetaCharPtr) Then
                    If MetaCharPtr <> IntPtr.Zero Then
                        GroupingTextBox.Text = PointerToString(MetaCharPtr)
                    Else
                        GroupingTextBox.Text = ""
                    End If
                Else
                    GroupingTextBox.Text = ""
                End If

                If libmp4v2.MP4GetMetadataCopyright(file_handle, MetaCharPtr) Then
                    If MetaCharPtr <> IntPtr.Zero Then
                        CopyrightTextBox.Text = PointerToString(MetaCharPtr)
                    Else
                        CopyrightTextBox.Text = ""
                    End If
                Else
                    CopyrightTextBox.Text = ""
                End If

                If libmp4v2.MP4GetMetadataGenre(file_handle, MetaCharPtr) Then
                    If MetaCharPtr <> IntPtr.Zero Then
                        GenreComboBox.Text = PointerToString(MetaCharPtr)
                    Else
                        ' Genre is the one string field that is not left blank; a missing genre
                        ' tag becomes Audiobook.
                        GenreComboBox.Text = "Audiobook"
                    End If
                Else
                    GenreComboBox.Text = "Audiobook"
                End If

                If libmp4v2.MP4GetMetadataReleaseDate(file_handle, MetaCharPtr) Then
                    If MetaCharPtr <> IntPtr.Zero Then
                        YearTextBox.Text = PointerToString(MetaCharPtr)
                    Else
                        YearTextBox.Text = ""
                    End If
                Else
                    YearTextBox.Text = ""
                End If

                Dim MetaNumber As Integer
                Dim MetaTotal As Integer
                ' Track and disc tags return a number and a total together; a zero in either is
                ' shown as a blank field rather than 0, so track 3 of 0 shows 3 and an empty
                ' total.
                If libmp4v2.MP4GetMetadataTrack(file_handle, MetaNumber, MetaTotal) Then
                    If MetaNumber > 0 Then
                        TrackNTextBox.Text = MetaNumber
                    Else
                        TrackNTextBox.Text = ""
                    End If
                    If MetaTotal > 0 Then
                        TrackMTextBox.Text = MetaTotal
                    Else
                        TrackMTextBox.Text = ""
                    End If
                Else
                    TrackNTextBox.Text = ""
                    TrackMTextBox.Text = ""
                End If

                If libmp4v2.MP4GetMetadataDisk(file_handle, MetaNumber, MetaTotal) Then
                    If MetaNumber > 0 Then
                        DiscNTextBox.Text = MetaNumber
                    Else
                        DiscNTextBox.Text = ""
                    End If
                    If MetaTotal > 0 Then
                        DiscMTextBox.Text = MetaTotal
                    Else
                        DiscMTextBox.Text = ""
                    End If
                Else
                    DiscNTextBox.Text = ""
                    DiscMTextBox.Text = ""
                End If

            End If
            ' Close runs whether or not the read succeeded, and the artwork is then loaded by
            ' GetArtwork, which gets the filename rather than this handle.
            libmp4v2.MP4Close(file_handle)

            GetArtwork(filename)
        End If
    End Sub

    ''' <summary>
    ''' Loads the file into the first QuickTime control and fills the metadata fields from the
    ''' movie's annotations, writing any artwork to a temporary file first; album artist, grouping,
    ''' year, genre, track and disc fields end up blank on this path.
    ''' </summary>
    Private Sub GetAnnotationsQT(ByVal filename As String)
        ' Get annotations from non-updated m4b files opened by QTControl
        ' Adopted from SetAnnotations in MP4MetadataHelper. Please see the notes there for more detailed comments
        Try
            Dim MyFI As FileInfo = My.Computer.FileSystem.GetFileInfo(filename)
            Dim MyDirectory As String = MyFI.DirectoryName
            ' Setting URL loads the file into AxQTControl1, replacing whatever that control had
            ' open.
            AxQTControl1.URL = filename
            Dim MyMovie As QTOLibrary.QTMovie = AxQTControl1.Movie
            If MyMovie IsNot Nothing Then
                Dim Artwork As QTOLibrary.CFObject
                Dim MyArtwork As String
                ProjectDirty = True

                ' Clear UI Fields
                NameTextBox.Text = ""
                AlbumTextBox.Text = ""
                ArtistTextBox.Text = ""
                ComposerTextBox.Text = ""
                CommentsTextBox.Text = ""
                AlbumArtistTextBox.Text = ""
                GroupingTextBox.Text = ""
                CopyrightTextBox.Text = ""
                GenreComboBox.Text = ""
                YearTextBox.Text = ""
                TrackMTextBox.Text = ""
                TrackNTextBox.Text = ""
                DiscMTextBox.Text = ""
                DiscNTextBox.Text = ""
                ArtworkPictureBox.Image = Nothing
                ArtLabel.Text = ""

                ' Clear field values
                MyImageFileName = ""
                MyImageFileWidth = 0
                MyImageFileHeight = 0

                ' Update UI Fields
                AlbumTextBox.Text = GetAnnotation(MyMovie, 1634493037)
                ArtistTextBox.Text = GetAnnotation(MyMovie, 1634890867)
                ComposerTextBox.Text = GetAnnotation(MyMovie, 1635087464)
                CommentsTextBox.Text = GetAnnotation(MyMovie, 1668115828)
                NameTextBox.Text = GetAnnotation(MyMovie, 1851878757)
                ' AlbumArtist, Grouping and Year have no annotation read here, so they stay blank
                ' instead of taking the album name
                AlbumArtistTextBox.Text = ""

                GroupingTextBox.Text = ""

                YearTextBox.Text = ""
                ' These lines read the same keys again and write the same fields a second time,
                ' leaving each field as it was set above.
                CommentsTextBox.Text = GetAnnotation(MyMovie, 1668115828)
                NameTextBox.Text = GetAnnotation(MyMovie, 1851878757)
                AlbumTextBox.Text = GetAnnotation(MyMovie, 1634493037)
                ArtistTextBox.Text = GetAnnotation(MyMovie, 1634890867)
                ComposerTextBox.Text = GetAnnotation(MyMovie, 1635087464)
                CommentsTextBox.Text = GetAnnotation(MyMovie, 1668115828)
                NameTextBox.Text = GetAnnotation(MyMovie, 1851878757)
                ' The artwork annotation is looked up by the key artw; when there is none, the
                ' artwork box stays cleared from above.
                Artwork = MyMovie.Annotations.ChildItems.ItemByKey("artw")
                If Artwork IsNot Nothing Then
                    ' The artwork file sits in the temporary folder under a fixed name from
                    ' settings, so each extraction overwrites the previous one.
                    MyArtwork = MyTempDir + My.Settings.ExtractedArtworkFilename
                    Dim fs As New FileStream(MyArtwork, FileMode.Create)
                    Dim w As New BinaryWriter(fs)
                    ' The annotation value is written as raw bytes, and the file is closed before
                    ' LoadArtwork opens it by path.
                    w.Write(Artwork.Value)
                    w.Close()
                    fs.Close()
                    LoadArtwork(MyArtwork)
                End If
            End If
        Catch Ex1 As System.Runtime.InteropServices.COMException
            MessageBoxEx.MyMsgBox(Ex1.Message, MsgBoxStyle.Exclamation, "Load Metadata Error")
        End Try
    End Sub
End Class
