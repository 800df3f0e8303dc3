Imports System.IO
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Diagnostics
Imports System.Resources
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports Microsoft.VisualBasic

Imports ChapterAndVerse.XComponent.SliderBar
Imports WMPLib
Imports iTunesLib
Imports QTOControlLib
Imports QTOLibrary
Imports System.Threading
Imports System.Runtime.InteropServices.Marshal
Imports HtmlAgilityPack
Imports Microsoft.Win32.Registry

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Time of the latest up/down move; AutobuildTimerEventProcessor measures the quiet period from
    ''' it.
    ''' </summary>
    Public LastMoveUpDown As DateTime
    Public ExistingProjectOpen As Boolean


#Region "Add Files"
    ''' <summary>
    ''' Adds dragged or selected files in repeated passes: each pass validates the current list,
    ''' converts non-M4A audio and rescales M4A timescales, then feeds every resulting path back in
    ''' for another check; the loop stops when a pass finds nothing to convert or modify. The
    ''' accepted files become grid rows, the grid is sorted, chapters are rebuilt, the total sample
    ''' count is checked against the 32-bit limit, and then the book is built.
    ''' </summary>
    Private Sub AddFiles(ByVal FileNamesToAdd() As String)
        ' Returning here keeps a second add from starting while Application.DoEvents is pumping
        ' messages during an earlier one.
        If AutoBuildInProcess Then Exit Sub
        ProjectDirty = True
        ' This Sub adds the dragged or selected files to the input files grid view.
        Dim FilesToAdd() As String = FileNamesToAdd
        Dim FileList As New Collections.ArrayList
        Dim AddNextFileSet As Boolean
        Dim rowSet() As String
        Dim TimeScaleChanged As Boolean
        TimeScaleChanged = False
        Dim ValidatedAudioFiles As New Collections.ArrayList
        Dim ConvertedAudioFiles As New Collections.ArrayList
        Dim AudioFilesToConvert As New Collections.ArrayList
        Dim ConvertedM4AFiles As New Collections.ArrayList
        Dim ValidatedM4AFiles As New Collections.ArrayList
        Dim FinalRowSet As New Collections.ArrayList
        AddNextFileSet = True

        ' Called on every entry, even when the file array turns out to be empty.
        SetFixedCellColors()

        ' An empty array skips all work and goes straight to the final unlock at the end of the
        ' method.
        If FileNamesToAdd.Count > 0 Then
            ' You cannot change tabs during the file add process due to the user interface lock that is performed below. 

            ' This cant trip if you cannot access the rows object before 
            ' the lock is done and the files are being added.
            Dim CurrentNumberOfRows As Integer
            ' Taken before any row is added, so the annotation read further down runs only when
            ' the grid was empty before this add.
            CurrentNumberOfRows = InputFilesGridView.RowCount

            'User cant add files or start another autobuild on top of this process
            '  until the handle below is done
            TabControlEX1.SelectTab(InputFilesTab)
            ' These flags and the lock stay set until one of the three exit paths clears them:
            ' nothing added, duration too long, or a normal build.
            UpdatingInputFiles = True
            AutoBuildInProcess = True
            Me.Cursor = Cursors.WaitCursor
            LockInterface()
            ' Copied into a field so the first pass can be forced while later passes over already
            ' converted files are not.
            FirstPassForceConversion = My.Settings.ForceConversion
            ' Each pass refills the four lists from FilesToAdd; a pass that leaves
            ' AudioFilesToConvert and ValidatedM4AFiles empty is the last, and its
            ' ValidatedAudioFiles is what gets added.
            While AddNextFileSet
                'This sub performs 3 functions
                ' 1. It converts AAC and MP3 files to M4A (requires user interaction in unassisted mode)
                ' 2. It modifies M4A files if their timescale (sample rate) does not match the primary audio track
                '     (begins with the first file) as adding a track with a different timescale would mean transcoding the
                '      audio on playback.
                ' 3. It tests the input files to make sure they match standard codecs and formats.
                CollectingFileInfoOnAdd(FilesToAdd, FileList)
                ' Sorts each entry of FileList into already valid audio, audio that needs
                ' converting, or M4A files that need a timescale change, and reports through
                ' TimeScaleChanged whether the timescale was changed.
                ProcessFileInfoOnAdd(FileList, ValidatedAudioFiles, AudioFilesToConvert, ValidatedM4AFiles, TimeScaleChanged)

                ' When nothing needs converting or rescaling the loop ends here with
                ' ValidatedAudioFiles already holding the final list.
                If AudioFilesToConvert.Count > 0 Or ValidatedM4AFiles.Count > 0 Then
                    If AudioFilesToConvert.Count > 0 Then
                        'Convert the audio files to M4A format so the audio can be imported into the AudioTracks
                        ConvertFileListOnAdd(AudioFilesToConvert, ConvertedAudioFiles, TimeScaleChanged)
                    End If

                    If ValidatedM4AFiles.Count > 0 Then
                        'Synchronically convert M4A file timescales(sample rates)
                        ModifyTimescales(ValidatedM4AFiles, ConvertedM4AFiles)
                    End If

                    Dim FileCount As Integer
                    ' Already validated files are counted with the converted ones, so they too go
                    ' through the next validation pass. Example: 2 valid, 3 converted, 1 rescaled
                    ' gives a 6-element TempFiles array filled in that order.
                    FileCount = ValidatedAudioFiles.Count + ConvertedAudioFiles.Count + ConvertedM4AFiles.Count
                    If FileCount > 0 Then
                        'Reassign the old file array a new array with a new size of the number of rows.                       
                        Dim TempFiles(FileCount - 1) As String

                        Dim ArrayRowCount As Integer
                        ArrayRowCount = 0

                        Dim Fvi As FileValidationInfo
                        For Each Fvi In ValidatedAudioFiles
                            TempFiles(ArrayRowCount) = Fvi.FileFullPath
                            ArrayRowCount = ArrayRowCount + 1
                        Next

                        Dim FileName As String
                        For Each FileName In ConvertedAudioFiles
                            TempFiles(ArrayRowCount) = FileName
                            ArrayRowCount = ArrayRowCount + 1
                        Next

                        For Each FileName In ConvertedM4AFiles
                            TempFiles(ArrayRowCount) = FileName
                            ArrayRowCount = ArrayRowCount + 1
                        Next

                        'Loop back with the ReDimmed files to check again after the conversion process
                        FilesToAdd = TempFiles
                        ' All six lists are emptied so the next pass starts fresh; FinalRowSet is
                        ' still empty at this point because it is only filled after the loop.
                        AddNextFileSet = True

                        FileList.Clear()
                        ValidatedAudioFiles.Clear()
                        AudioFilesToConvert.Clear()
                        ConvertedAudioFiles.Clear()
                        ValidatedM4AFiles.Clear()
                        ConvertedM4AFiles.Clear()
                        FinalRowSet.Clear()

                        'Just first pass
                        FirstPassForceConversion = False

                    Else
                        'No files, bail from the loop
                        AddNextFileSet = False
                    End If

                Else
                    'If no files to convert or modify, bail from the loop
                    AddNextFileSet = False
                End If

            End While

            ' Turns the final validated files into row data; each FinalRowSet entry supplies the
            ' four values copied into a grid row below.
            PrepareFileListOnAdd(ValidatedAudioFiles, FinalRowSet)

            Dim Fr As Object
            For Each Fr In FinalRowSet
                ' A new four-element array is made for every row before it is filled, then handed
                ' to Rows.Add.
                ReDim rowSet(3)
                rowSet(0) = Fr(0)
                rowSet(1) = Fr(1)
                rowSet(2) = Fr(2)
                rowSet(3) = Fr(3)
                InputFilesGridView.Rows.Add(rowSet)
            Next
            'Check to see that at least one row exists
            If InputFilesGridView.RowCount > 0 Then
                ' The following sorts the InputFiles.
                Dim theColumn As DataGridViewColumn = InputFilesGridView.Columns(IFDGVFileNameIndex)
                ' Rows are sorted by the file name column in the direction of the checked radio
                ' button; with neither checked no sort is done and the added order stays.
                Dim theDirection As System.ComponentModel.ListSortDirection = System.ComponentModel.ListSortDirection.Ascending
                ' If the AscendingRadioButton is checked then we sort in Ascending order.
                If AscendingRadioButton.Checked Then
                    ' Send the selected sort direction to all tabs.
                    theDirection = System.ComponentModel.ListSortDirection.Ascending
                    theColumn.HeaderCell.SortGlyphDirection = System.Windows.Forms.SortOrder.Ascending
                    LastInputFilesSortOrder = System.Windows.Forms.SortOrder.Ascending
                    InputFilesGridView.Sort(theColumn, theDirection)
                    ' The glyph is set only for the duration of the sort and then removed, so the
                    ' header shows no arrow afterwards.
                    theColumn.HeaderCell.SortGlyphDirection = System.Windows.Forms.SortOrder.None
                Else
                    ' Send the selected sort direction to all tabs.
                    If DescendingRadioButton.Checked Then
                        theDirection = System.ComponentModel.ListSortDirection.Descending
                        theColumn.HeaderCell.SortGlyphDirection = System.Windows.Forms.SortOrder.Descending
                        LastInputFilesSortOrder = System.Windows.Forms.SortOrder.Descending
                        InputFilesGridView.Sort(theColumn, theDirection)
                        theColumn.HeaderCell.SortGlyphDirection = System.Windows.Forms.SortOrder.None
                    End If
                End If
                ' Get Artist, Album, Genre, and Year from the new data to pre display
                If My.Settings.AutoReadAnnotations And CurrentNumberOfRows = 0 Then
                    'Get the annotations only if this is the first files added to the grid
                    GetAnnotations(InputFilesGridView.Rows(0).Cells(IFDGVFileNameIndex).Value)
                End If
            Else
                ' Reached only when no row exists after the add: the lock, cursor and flags are
                ' restored here because the method returns before the shared cleanup at the end.
                UnlockInterface()
                Me.Cursor = Cursors.Default
                AutoBuildInProcess = False
                UpdatingInputFiles = False
                StatusBarLabel.Text = "Ready"
                Application.DoEvents()
                Exit Sub
            End If

            'Remove any Chapters already in the grid
            ChaptersGridView.Rows.Clear()
            ' Each Application.DoEvents lets the status text repaint during the long steps; the
            ' AutoBuildInProcess guard keeps other edits out while messages are pumped.
            StatusBarLabel.Text = "Status:  Generating Chapter Data"
            Application.DoEvents()
            ' Populate ChaptersGridView from the InputFilesGridView 
            PopulateChaptersFromGridView()
            ResizeInputFileColumns()
            ResizeChapterColumns()
            ' Set the InputFilesGridView to show the first item selected and visible .
            If InputFilesGridView.RowCount > 0 Then
                ' Both grids are scrolled to the top and their first row made current and selected
                ' after the rebuild.
                InputFilesGridView.FirstDisplayedScrollingRowIndex = 0
                ' Switching MultiSelect off and back on drops the old selection before row 0 is
                ' selected.
                InputFilesGridView.MultiSelect = False
                InputFilesGridView.MultiSelect = True
                InputFilesGridView.CurrentCell = InputFilesGridView.Rows(0).Cells(IFDGVFileNameIndex)
                InputFilesGridView.Rows(0).Selected = True
            End If
            ' Set the ChaptersGridView to show the last item selected and visible .
            If ChaptersGridView.RowCount > 0 Then
                ChaptersGridView.FirstDisplayedScrollingRowIndex = 0
                ChaptersGridView.MultiSelect = False
                ChaptersGridView.MultiSelect = True
                ChaptersGridView.CurrentCell = ChaptersGridView.Rows(0).Cells(CDGVStartTimeIndex)
                ChaptersGridView.Rows(0).Selected = True
            End If
            Application.DoEvents()

            Dim TotalNumberOfSamples As Long
            TotalNumberOfSamples = 0
            ' Sums the audio length column of every input row, the fourth value of each row added above; the
            ' total is in AudioTrackTimescale units until the rescale below.
            For Each Row In InputFilesGridView.Rows
                TotalNumberOfSamples = TotalNumberOfSamples + Row.Cells(IFDGVAudioLengthIndex).Value
            Next
            Dim AudioSampleRate As Integer
            If InputFilesGridView.RowCount > 0 Then
                ' The first row's file sets the sample rate used for the limit checks; a rate of 0
                ' or less leaves the total unrescaled.
                AudioSampleRate = GetFileAudioSampleRate(CType(InputFilesGridView.Rows(0).Cells(IFDGVFileNameIndex).Value, String))
                If AudioSampleRate > 0 And AudioSampleRate <> AudioTrackTimescale Then
                    TotalNumberOfSamples = ConvertTimescaleLength(TotalNumberOfSamples, AudioTrackTimescale, AudioSampleRate)
                End If
            End If
            ' Int32.MaxValue, 2147483647, is the largest 32-bit signed value. At 44100 samples per
            ' second that is about 48,696 seconds, roughly 13.5 hours, so a longer total at that
            ' rate ends in this branch.
            If TotalNumberOfSamples > Int32.MaxValue Then
                Dim MessageTemplate As String
                StatusBarLabel.Text = "Error: Maximum Audio Duration Exceeded"
                Application.DoEvents()
                MessageTemplate = "The total length and sample rate of the" & ControlChars.NewLine
                MessageTemplate += "audio files you selected exceeds the" & ControlChars.NewLine
                MessageTemplate += "MP4 32bit duration supported by the" & ControlChars.NewLine
                MessageTemplate += "iPod, iTunes and Quicktime." & ControlChars.NewLine & ControlChars.NewLine
                MessageTemplate += "The file created will not play correctly" & ControlChars.NewLine
                MessageTemplate += "on your iPod, iTunes or with Quicktime." & ControlChars.NewLine & ControlChars.NewLine
                MessageTemplate += "You must split your audiobook into" & ControlChars.NewLine
                MessageTemplate += "multiple parts or re-encode the files" & ControlChars.NewLine
                MessageTemplate += "at a lower sample rate." & ControlChars.NewLine & ControlChars.NewLine
                MessageTemplate += "The selected file list will now be cleared." & ControlChars.NewLine
                MessageBoxEx.MyMsgBox(MessageTemplate, MsgBoxStyle.Critical, "Maximum Audio Duration Exceeded")
                ' The whole project is reset, including the rows just added, and no book is built
                ' on this path.
                ClearAll()
                UpdatingInputFiles = False
                Me.Cursor = Cursors.Default
                StatusBarLabel.Text = "Ready"
                Application.DoEvents()
            Else

                ' Only reached when the total fits in 32 bits; the chapter and track updates below
                ' run after the book is built.
                BuildQuickTimeBook()
                AutoBuildInProcess = True
                Me.Cursor = Cursors.Default
                StatusBarLabel.Text = "Ready"
                Application.DoEvents()
                ' Both flags are cleared, and UpdatingInputFiles turned off, before
                ' ReBuildChapterNames and UpdateChapterTrack run.
                ChapterTrackUpdateNeeded = False
                ChaptersGridViewSortNeeded = False
                UpdatingInputFiles = False
                ReBuildChapterNames()
                UpdateChapterTrack()
                Dim AudiobookHours As Double
                'TotalMovieLength / MoviesTimescale is in seconds
                AudiobookHours = TotalMovieLength / MoviesTimescale / 3600
                ' A softer, user-set threshold that is checked only after the hard 32-bit limit
                ' has passed; a total above it still builds but may show a warning.
                If TotalNumberOfSamples > My.Settings.MaxSamplesWarningLength Then
                    Dim MessageTemplate As String
                    MessageTemplate = "The total duration of the audio files you" & ControlChars.NewLine
                    MessageTemplate += "selected is " & Format(TotalNumberOfSamples, "0,000") & " audio samples." & ControlChars.NewLine & ControlChars.NewLine
                    MessageTemplate += "Audiobooks longer than " & Format(My.Settings.MaxSamplesWarningLength, "0,000") & " samples" & ControlChars.NewLine
                    MessageTemplate += "may have problems playing on certain ipods." & ControlChars.NewLine & ControlChars.NewLine
                    MessageTemplate += "The latest generation of iPod's" & ControlChars.NewLine
                    MessageTemplate += "(e.g. iPod classic and iPod Touch)" & ControlChars.NewLine
                    MessageTemplate += "appear to have corrected the problem." & ControlChars.NewLine & ControlChars.NewLine
                    MessageTemplate += "It is recommended that you split" & ControlChars.NewLine
                    MessageTemplate += "your audiobook into multiple parts" & ControlChars.NewLine
                    MessageTemplate += "if you have an earlier generation" & ControlChars.NewLine
                    MessageTemplate += "iPod or experience playback issues" & ControlChars.NewLine
                    MessageTemplate += "with longer audiobooks." & ControlChars.NewLine
                    ' The warning is skipped once the user has ticked the do-not-show option,
                    ' whose setting is handed to the message box with the text.
                    If Not My.Settings.DoNotShowSizeWarning Then
                        Dim Result As MsgBoxResult
                        Result = MessageBoxEx.MyMsgBoxEx(MessageTemplate, MsgBoxStyle.Exclamation, "Audio Duration Warning", "Do not show this message again?", My.Settings.DoNotShowSizeWarning)
                    End If
                End If
            End If

        End If
        ' Shared cleanup for both the empty-input path and the two duration paths; the cursor is
        ' reset in each branch instead.
        UnlockInterface()
        AutoBuildInProcess = False
        ' Setting TopMost on and off again brings the form back in front once the interface is
        ' unlocked.
        Me.TopMost = True
        Application.DoEvents()
        Me.TopMost = False
    End Sub

    ''' <summary>
    ''' Writes a 1-based number into the header cell of every row of the given grid; a Nothing
    ''' argument is ignored.
    ''' </summary>
    Public Sub AutoNumberRowsForGridView(ByVal dataGridView As DataGridView)
        If dataGridView IsNot Nothing Then ' This auto numbers the row indexes of the given dataGridView.
            For i As Integer = 0 To dataGridView.Rows.Count - 1 ' For each row in the dataGridView.
                dataGridView.Rows(i).HeaderCell.Value = String.Format((i + 1).ToString, "0") ' Set the occurent row header cell to its index.
            Next
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Removes the selected input rows, or resets everything when every row is selected, then
    ''' rebuilds chapters and the book from what is left. ProjectDirty is set before the tab check,
    ''' so it turns on even when the chapters tab is showing and only a beep happens.
    ''' </summary>
    Private Sub DeleteButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteButton.Click, DeleteFileToolStripMenuItem.Click
        ' This Sub handles the removal of a single file or multiple file selections.
        If AutoBuildInProcess Then Exit Sub
        ProjectDirty = True
        ' If the selected tab is set to the InputFilesTab
        If TabControlEX1.TabPages(TabControlEX1.SelectedIndex).Name = InputFilesTab Then
            ' If all files are selected then just clear all data.
            If InputFilesGridView.Rows.Count = InputFilesGridView.SelectedRows.Count Then
                ' With every row selected, including an empty grid where both counts are 0, the
                ' whole project is reset through ClearAll instead of removing rows one by one.
                ClearAll()
            Else
                ' else check to see if there is something in the InputFilesGridView
                If InputFilesGridView.Rows.Count > 0 Then
                    ' then set the cursor to a waiting cursor.
                    Me.Cursor = Cursors.WaitCursor
                    ' With no selection the current row is selected, so the delete acts on the row
                    ' the user is on.
                    If InputFilesGridView.SelectedRows.Count = 0 Then
                        InputFilesGridView.CurrentRow.Selected = True
                    End If
                    ' if there is a single or multiple selection of InputFiles
                    ' then loop through those selected and remove them.
                    For Each selectedRow As DataGridViewRow In InputFilesGridView.SelectedRows
                        InputFilesGridView.Rows.RemoveAt(selectedRow.Index)
                    Next
                    ' Reset the numbering due to the removal of rows.
                    For Each selectedRow As DataGridViewRow In InputFilesGridView.Rows
                        ' Column 0 holds the 1-based position shown to the user, so it is
                        ' rewritten from each remaining row's index after removals leave gaps.
                        selectedRow.Cells(IFDGVFileNumIndex).Value = selectedRow.Index + 1
                    Next
                    'Populate Chapters from the InputFilesGridView
                    PopulateChaptersFromGridView()
                    ' Chapters are repopulated from the remaining input rows before the columns
                    ' are resized and the first rows selected.
                    ResizeInputFileColumns()
                    ResizeChapterColumns()
                    ' Set the InputFilesGridView to show the first item selected and visible .
                    If InputFilesGridView.RowCount > 0 Then
                        InputFilesGridView.FirstDisplayedScrollingRowIndex = 0
                        InputFilesGridView.MultiSelect = False
                        InputFilesGridView.MultiSelect = True
                        InputFilesGridView.CurrentCell = InputFilesGridView.Rows(0).Cells(IFDGVFileNameIndex)
                        InputFilesGridView.Rows(0).Selected = True
                    End If
                    ' Set the ChaptersGridView to show the last item selected and visible .
                    If ChaptersGridView.RowCount > 0 Then
                        ChaptersGridView.FirstDisplayedScrollingRowIndex = 0
                        ChaptersGridView.MultiSelect = False
                        ChaptersGridView.MultiSelect = True
                        ChaptersGridView.CurrentCell = ChaptersGridView.Rows(0).Cells(CDGVStartTimeIndex)
                        ChaptersGridView.Rows(0).Selected = True
                    End If
                    ' Build the ipod/qt book from the reamining input files.
                    If InputFilesGridView.RowCount > 0 Then
                        ' The book is rebuilt only if rows remain; otherwise both QuickTime
                        ' controls are emptied and a new empty movie is created.
                        BuildQuickTimeBook()
                    Else
                        'Blank Out the Movie
                        AxQTControl1.URL = ""
                        AxQTControl2.URL = ""
                        AxQTControl2.CreateNewMovie(True)
                    End If
                    ' Set Summary Data into statusbar summary tab
                    SummaryToolStripStatusLabel.Text = "Files: " & InputFilesGridView.RowCount.ToString
                    ' The summary text is rebuilt from the live row counts of both grids.
                    SummaryToolStripStatusLabel.Text += "    Chapters: " & ChaptersGridView.RowCount.ToString
                    ' set the cursor back to default arrow
                    Me.Cursor = Cursors.Default
                End If
            End If
        Else
            ' Allready selected so set focus to the upper tabcontrol tab.
            TabControlEX1.SelectTab(InputFilesTab)
            ' Throw Beep, error message to user.
            Beep()
        End If
    End Sub

#Region "Clear List"

    ''' <summary>
    ''' Resets project state, metadata boxes, artwork, time labels, player controls and both
    ''' QuickTime controls, and finally marks the project as not dirty.
    ''' </summary>
    Private Sub ClearAll()
        ' Clear all data here.
        ExistingProjectOpen = False
        ' Default project name shown while no project file is open.
        CurrentProjectName = "the current project"
        InputFilesGridView.Rows.Clear() ' Clear out all input file rows.
        LastInputFilesSortOrder = SortOrder.None
        ChaptersGridView.Rows.Clear() ' Clear out all chapter rows.
        UserAddedChapters = 0 ' Reset the number of user rows counter to numm.
        ' Reset all text boxes.
        OpenedProjectFile = ""
        Me.Text = "Chapter and Verse"
        MyOutputFileName = ""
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
        ' then clear out any album art.
        ' and reset artwork filenames
        ArtworkPictureBox.Image = Nothing
        ArtLabel.Text = ""
        MyImageFileName = ""
        MyImageFileWidth = 0
        MyImageFileHeight = 0
        'Set length to 0
        TotalMovieLength = 0
        'Set "start length string accordingly
        TotalMovieDuration = "00:00:00.000"
        'Set time labels
        TotalTimeLabel.Text = "00:00:00"
        ' Both time labels go back to zero to match TotalMovieLength being 0.
        TimeLabel.Text = "00:00:00"
        ' Disable the player again and clear the QTControls.
        DisablePlayer()
        PlayerChapterListComboBox.Items.Clear()
        PlayerChapterListButton.Text = ""
        PlayerTrackBar.Enabled = False
        ' Update the status bar to show 0 files and/or chapters.
        SummaryToolStripStatusLabel.Text = "Files: " & InputFilesGridView.RowCount.ToString
        SummaryToolStripStatusLabel.Text += "    Chapters: " & ChaptersGridView.RowCount.ToString
        'Resize the input and chapter grids
        ResizeInputFileColumns()
        ResizeChapterColumns()
        ' A new movie is created before its event listeners are removed, so Movie refers to a
        ' movie object at that point; the control is then emptied and given another fresh empty
        ' movie.
        AxQTControl1.URL = ""
        AxQTControl2.CreateNewMovie(True)
        AxQTControl2.Movie.EventListeners.RemoveAll()
        AxQTControl2.URL = ""
        AxQTControl2.CreateNewMovie(True)
        ' Set last so the resets above, which run through the same controls, leave the project
        ' clean.
        ProjectDirty = False
    End Sub

    ''' <summary>
    ''' Shared handler for the clear, clear-all, new project menu and toolbar commands.
    ''' </summary>
    Private Sub ClearAllButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearButton.Click, ClearAllFilesToolStripMenuItem.Click, NewProjectToolStripMenuItem.Click, NewProjectToolStripButton.Click
        If AutoBuildInProcess Then Exit Sub
        Dim Result As Boolean
        Result = True
        'If the current project differs from the last project reopened then ask the user whether
        'or not we should switch the project.
        If ProjectDirty Then
            ' HandleDirtyProject decides whether to go on; a False result leaves the current
            ' project untouched.
            Result = HandleDirtyProject()
        End If
        If Result Then
            'Either there are no chnages or the current project is to be saved
            ClearAll()
            TabControlEX1.SelectTab(InputFilesTab)
        End If
    End Sub

#End Region

#Region "Up/Down Buttons"

    ''' <summary>
    ''' Runs on each 250 ms tick of AutobuildTimer during a burst of row moves and stops the timer
    ''' once the moves have paused long enough.
    ''' </summary>
    Private Sub AutobuildTimerEventProcessor(ByVal myObject As Object, ByVal myEventArgs As EventArgs)
        'This event disables the AutoBuild/play functionality when multiple command buttons have been pressed
        'within a quarter second of one another.
        Dim aSpan As TimeSpan = Now.Subtract(LastMoveUpDown)
        ' A TimeSpan tick is 100 nanoseconds, so 12500000 ticks is 1.25 seconds.
        Dim ModSpan As Integer = aSpan.Ticks
        ' Each new move resets LastMoveUpDown, so the timer only stops after 1.25 seconds with no
        ' move.
        If ModSpan >= 12500000 Then
            'If the time between up/down events was >= 1.25 seconds total then re-enable autobuild
            AutobuildTimer.Stop()
            ' Autobuild is toggled back on only if it was on when the burst began, undoing the
            ' toggle done in UpButton_Click.
            If AutobuildState Then
                ToggleAutoBuild()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves each selected input row up one place; if the top row is among them, the rows rotate,
    ''' sending the top row to the bottom. Only the file name, length and audio length cells move,
    ''' so the number in column 0 stays with the position.
    ''' </summary>
    Private Sub UpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpButton.Click, MoveFileUpToolStripMenuItem.Click
        If AutoBuildInProcess Then Exit Sub
        ProjectDirty = True
        ' If the selected tab is set to the InputFilesTab
        If TabControlEX1.TabPages(TabControlEX1.SelectedIndex).Name = InputFilesTab Then
            ' Make sure we have rows to work with!!
            If InputFilesGridView.Rows.Count > 0 And InputFilesGridView.Rows.Count > InputFilesGridView.SelectedRows.Count Then
                ' The outer test needs rows and at least one unselected row; with no selection the
                ' current row becomes the one moved.
                If InputFilesGridView.SelectedRows.Count = 0 Then InputFilesGridView.CurrentRow.Selected = True
                Dim AtLeastOneRowMoved As Boolean
                Dim MyRowIndex As Integer, MovedRowIndex As Integer
                Dim MoveRowFileName As String, MoveRowLength As String, MoveRowAudioLength As String
                Dim NextRowFileName As String, NextRowLength As String, NextRowAudioLength As String
                Dim RowsSelected As System.Windows.Forms.DataGridViewSelectedRowCollection
                RowsSelected = InputFilesGridView.SelectedRows
                ' Indexes are collected and sorted first because the swaps below change row
                ' contents while the loop is running.
                Dim SelectedRows As New List(Of Integer)
                Dim UpdatedSelectedRows As New List(Of Integer)
                FileOrderChanged = True
                For Each row As DataGridViewRow In RowsSelected
                    MyRowIndex = row.Index
                    SelectedRows.Add(MyRowIndex)
                Next
                SelectedRows.Sort()
                ' The selection is cleared here and rebuilt from UpdatedSelectedRows once every
                ' move is done.
                InputFilesGridView.ClearSelection()
                AtLeastOneRowMoved = False
                For Each MyRowIndex In SelectedRows
                    MovedRowIndex = MyRowIndex - 1
                    ' Only the first, smallest index can be 0, so this branch runs at most once
                    ' and sets AtLeastOneRowMoved.
                    If MovedRowIndex < 0 And AtLeastOneRowMoved = False Then
                        'If row 0 selected then get last row contents and move them to first row 
                        '(and the rest of the selections up one).
                        MovedRowIndex = InputFilesGridView.Rows.Count - 1
                        ' Rotation: the top row is saved, every row below shifts up one, and the
                        ' saved row goes into the last row. Example with rows A B C D E and A and
                        ' C selected: the result is B C D E A, and the later pass records C at
                        ' index 1.
                        MoveRowFileName = CStr(InputFilesGridView.Rows(MyRowIndex).Cells(IFDGVFileNameIndex).Value)
                        MoveRowLength = CStr(InputFilesGridView.Rows(MyRowIndex).Cells(IFDGVLengthIndex).Value)
                        MoveRowAudioLength = CStr(InputFilesGridView.Rows(MyRowIndex).Cells(IFDGVAudioLengthIndex).Value)
                        'If the top row was selected and its the first selected row what we do here is move
                        'the top row to the bottom of the list and then work our way up moving rows up. 
                        For r As Integer = 0 To MovedRowIndex - 1
                            NextRowFileName = CStr(InputFilesGridView.Rows(r + 1).Cells(IFDGVFileNameIndex).Value)
                            NextRowLength = CStr(InputFilesGridView.Rows(r + 1).Cells(IFDGVLengthIndex).Value)
                            NextRowAudioLength = CStr(InputFilesGridView.Rows(r + 1).Cells(IFDGVAudioLengthIndex).Value)
                            InputFilesGridView.Rows(r).Cells(IFDGVFileNameIndex).Value = NextRowFileName
                            InputFilesGridView.Rows(r).Cells(IFDGVLengthIndex).Value = NextRowLength
                            InputFilesGridView.Rows(r).Cells(IFDGVAudioLengthIndex).Value = NextRowAudioLength
                        Next
                        'Return MoveRow data to MovedRowIndex
                        InputFilesGridView.Rows(MovedRowIndex).Cells(IFDGVFileNameIndex).Value = MoveRowFileName
                        ' The saved top row lands in the last row, whose index is recorded for
                        ' reselection.
                        InputFilesGridView.Rows(MovedRowIndex).Cells(IFDGVLengthIndex).Value = MoveRowLength
                        InputFilesGridView.Rows(MovedRowIndex).Cells(IFDGVAudioLengthIndex).Value = MoveRowAudioLength
                        'Update the selection list for reselection
                        UpdatedSelectedRows.Add(MovedRowIndex)
                        ' Once a rotation has happened every other selected row has already moved
                        ' up one, so later passes only record index minus one and swap nothing.
                        AtLeastOneRowMoved = True
                    ElseIf AtLeastOneRowMoved = False Then
                        'Get MoveRow data 
                        MoveRowFileName = CStr(InputFilesGridView.Rows(MyRowIndex).Cells(IFDGVFileNameIndex).Value)
                        ' Without a rotation each selected row swaps with the row above. Example:
                        ' rows A B C D with B and D selected become B A D C, with rows 0 and 2
                        ' reselected.
                        MoveRowLength = CStr(InputFilesGridView.Rows(MyRowIndex).Cells(IFDGVLengthIndex).Value)
                        MoveRowAudioLength = CStr(InputFilesGridView.Rows(MyRowIndex).Cells(IFDGVAudioLengthIndex).Value)
                        'Get LastRow data
                        NextRowFileName = CStr(InputFilesGridView.Rows(MovedRowIndex).Cells(IFDGVFileNameIndex).Value)
                        NextRowLength = CStr(InputFilesGridView.Rows(MovedRowIndex).Cells(IFDGVLengthIndex).Value)
                        NextRowAudioLength = CStr(InputFilesGridView.Rows(MovedRowIndex).Cells(IFDGVAudioLengthIndex).Value)
                        'Swap the contents
                        'Return MoveRow data to MovedRowIndex
                        InputFilesGridView.Rows(MyRowIndex).Cells(IFDGVFileNameIndex).Value = NextRowFileName
                        InputFilesGridView.Rows(MyRowIndex).Cells(IFDGVLengthIndex).Value = NextRowLength
                        InputFilesGridView.Rows(MyRowIndex).Cells(IFDGVAudioLengthIndex).Value = NextRowAudioLength
                        'Return LastRow data to MyRowIndex 
                        InputFilesGridView.Rows(MovedRowIndex).Cells(IFDGVFileNameIndex).Value = MoveRowFileName
                        InputFilesGridView.Rows(MovedRowIndex).Cells(IFDGVLengthIndex).Value = MoveRowLength
                        InputFilesGridView.Rows(MovedRowIndex).Cells(IFDGVAudioLengthIndex).Value = MoveRowAudioLength
                        'Update the selection list for reselection
                        UpdatedSelectedRows.Add(MovedRowIndex)
                    ElseIf AtLeastOneRowMoved = True Then
                        'If we moved the row above, add the current to the list 
                        UpdatedSelectedRows.Add(MovedRowIndex)
                    End If

                Next
                ' Scrolls to the target index from the last pass of the loop.
                InputFilesGridView.FirstDisplayedScrollingRowIndex = MovedRowIndex
                ' Sorted so the smallest moved index becomes the current cell before all moved
                ' rows are reselected.
                UpdatedSelectedRows.Sort()
                InputFilesGridView.CurrentCell = InputFilesGridView.Rows(UpdatedSelectedRows.Item(0)).Cells(IFDGVFileNumIndex)
                For r As Integer = 0 To UpdatedSelectedRows.Count - 1
                    InputFilesGridView.Rows(UpdatedSelectedRows.Item(r)).Selected = True
                Next
                ' While the timer runs, each further move only pushes back the 1.25-second quiet
                ' period.
                If AutobuildTimer.Enabled Then
                    'If the timer is enabled due to another up/down command then reset the "last press" datetime
                    'current datetime
                    LastMoveUpDown = Now()
                Else
                    'basic event processor for moving rows up and down quickly
                    AutobuildState = AutoBuild
                    ' The autobuild state is captured at the first move of a burst, then the timer
                    ' polls every 250 ms.
                    AutobuildTimer.Interval = 250
                    AutobuildTimer.Start()
                    LastMoveUpDown = Now()
                End If
                ' Autobuild is switched off during rapid moves and switched back on by
                ' AutobuildTimerEventProcessor when the burst ends.
                If AutoBuild Then
                    'If autobuild enabled during this run, then disable it and reset the (enabled) autobuild
                    ToggleAutoBuild()
                End If
            End If
        Else
            ' Allready selected so set focus to the upper tabcontrol tab.
            TabControlEX1.SelectTab(InputFilesTab)
            ' Throw Beep, error message to user.
            Beep()
        End If
    End Sub

#End Region


End Class
