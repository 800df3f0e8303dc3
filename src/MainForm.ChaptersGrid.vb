Option Explicit On
Option Infer Off

Imports System
Imports System.IO 'For the Directory() function
Imports System.Math
Imports iTunesLib
Imports System.Security.Permissions
Imports System.ComponentModel
Imports System.Threading.Thread
Imports System.Text.Encoding
Imports Microsoft.VisualBasic
Imports System.Xml.Serialization
Imports System.Diagnostics


Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Form Property and Variable Declarations"
    ' Form Property and Variable Declarations
    Public MyChapters() As ChapterStructure

    ''' <summary>
    ''' Counts only start time errors that are not duplicate errors. A duplicate start time can go
    ''' away after a sort, so it must not block the sort that might resolve it.
    ''' </summary>
    Private Function TimeFormatErrorTextExists() As Boolean
        'Tests whether time format error text exists on the grid view
        Dim r As DataGridViewRow
        TimeFormatErrorTextExists = False
        For Each r In ChaptersGridView.Rows
            ' A cell counts only when its error text is not empty and does not contain the word
            ' "Duplicate". The loop stops at the first such row.
            If r.Cells(CDGVStartTimeIndex).ErrorText <> String.Empty And InStr(r.Cells(CDGVStartTimeIndex).ErrorText, "Duplicate") = 0 Then
                TimeFormatErrorTextExists = True
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Any start time or name cell whose error text contains "Duplicate" makes the result True. The
    ''' start time cell is tested first, but either match ends the scan.
    ''' </summary>
    Private Function DuplicateChapterErrorTextExists() As Boolean
        'Tests whether duplicate chapter error text exists on the grid view
        DuplicateChapterErrorTextExists = False
        For Each r As DataGridViewRow In ChaptersGridView.Rows
            If r.Cells(CDGVStartTimeIndex).ErrorText <> String.Empty And InStr(r.Cells(CDGVStartTimeIndex).ErrorText, "Duplicate") <> 0 Then
                DuplicateChapterErrorTextExists = True
                Exit For
            ElseIf r.Cells(CDGVChapterNameIndex).ErrorText <> String.Empty And InStr(r.Cells(CDGVChapterNameIndex).ErrorText, "Duplicate") <> 0 Then
                DuplicateChapterErrorTextExists = True
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Unlike the start time test, any non-empty error text on a name cell counts, duplicate or
    ''' not.
    ''' </summary>
    Private Function ChapterNameErrorTextExists() As Boolean
        'Tests whether chapter name error text exists on the grid view
        ChapterNameErrorTextExists = False
        For Each r As DataGridViewRow In ChaptersGridView.Rows
            If r.Cells(CDGVChapterNameIndex).ErrorText <> String.Empty Then
                ChapterNameErrorTextExists = True
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Combines the start time check with the name check. UpdateChapterTrack refuses to rebuild the
    ''' track while this returns True, and ImportChapters uses it to decide whether to jump to the
    ''' first error.
    ''' </summary>
    Private Function ChapterGridErrorTextExists() As Boolean
        'Checks for any error text in the chapters grid and returns the result (the cell to scroll to is added as a tag when error text is set)
        If StartTimeErrorTextExists() Or ChapterNameErrorTextExists() Then

            'A start time error or chapter name error was detected
            ChapterGridErrorTextExists = True
        Else
            ChapterGridErrorTextExists = False
        End If
    End Function
    ''' <summary>
    ''' Used only by SortChaptersGridView. It leaves out duplicate start time errors, so a grid
    ''' whose only problem is a duplicate time can still be sorted.
    ''' </summary>
    Private Function NonSortChapterGridErrorTextExists() As Boolean
        'Checks for time format and chapter name error text in the chapters grid and returns the result (the cell to scroll to is added as a tag when error text is set).  Errors that a sort may resolve, such as duplicate start times, are not included
        If TimeFormatErrorTextExists() Or ChapterNameErrorTextExists() Then
            'A time format error or chapter name error was detected
            NonSortChapterGridErrorTextExists = True
        Else
            NonSortChapterGridErrorTextExists = False
        End If
    End Function
    ''' <summary>
    ''' Selects only the first row in grid order that has error text. The start time cell is checked
    ''' before the name cell, so a row with both errors gets its start time cell selected.
    ''' </summary>
    Private Sub GotoFirstChapterGridError()
        Dim r As DataGridViewRow
        For Each r In ChaptersGridView.Rows
            If r.Cells(CDGVStartTimeIndex).ErrorText <> String.Empty Then
                ChaptersGridView.MultiSelect = False
                ChaptersGridView.MultiSelect = True
                ChaptersGridView.Rows(r.Index).Cells(CDGVStartTimeIndex).Selected = True
                Exit For
            ElseIf r.Cells(CDGVChapterNameIndex).ErrorText <> String.Empty Then
                ChaptersGridView.MultiSelect = False
                ChaptersGridView.MultiSelect = True
                ChaptersGridView.Rows(r.Index).Cells(CDGVChapterNameIndex).Selected = True
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' All three conditions must hold. There must be no format or name errors, no input file update
    ''' in progress, and a pending sort request. Otherwise the flag stays set and a later call tries
    ''' again.
    ''' </summary>
    Private Sub SortChaptersGridView()
        If Not NonSortChapterGridErrorTextExists() And Not UpdatingInputFiles And ChaptersGridViewSortNeeded Then
            'Here we should sort based on start time column if the sort is needed
            ChaptersGridView.Sort(ChaptersGridView.Columns(CDGVStartTimeIndex), System.ComponentModel.ListSortDirection.Ascending)
            ChaptersGridViewSortNeeded = False
        End If
    End Sub
    ''' <summary>
    ''' Central refresh point, called after edits, selection changes, imports and renaming. It
    ''' always attempts the sort first. The track is rebuilt only when AutoBuild is on, the grid has
    ''' no errors of any kind, input files are not being updated, and an update has been flagged.
    ''' </summary>
    Public Sub UpdateChapterTrack()
        ' The guard is raised before sorting, because sorting can raise grid events such as
        ' SelectionChanged that call back into this method. Those nested calls see the guard and
        ' return.
        If UpdatingChapterTrackNow = False Then
            UpdatingChapterTrackNow = True
            SortChaptersGridView()
            If AutoBuild And Not ChapterGridErrorTextExists() And Not UpdatingInputFiles And ChapterTrackUpdateNeeded Then
                ' Both editable columns are locked while the track is replaced, so a user edit
                ' cannot change a cell while ReplaceChapters is reading the grid. They are
                ' unlocked again once the flag is cleared.
                ChaptersGridView.Columns(CDGVStartTimeIndex).ReadOnly = True
                ChaptersGridView.Columns(CDGVChapterNameIndex).ReadOnly = True
                'We need to stop the quicktime movie (if rendering audio) because of an error caused by the chapter track being removed while
                'chapters are showing on screen.
                If Not AxQTControl2.Movie Is Nothing Then
                    ' Playback is paused before the track is replaced. The play/pause button is
                    ' switched to the play image list so that it matches the paused movie.
                    AxQTControl2.Movie.Pause()
                End If
                PlayerPlayPauseControlsButton.ImageList = PlayImageList
                ReplaceChapters()
                ' Cleared only after ReplaceChapters returns, so a change flagged during the
                ' rebuild is cleared along with it.
                ChapterTrackUpdateNeeded = False
                ChaptersGridView.Columns(CDGVStartTimeIndex).ReadOnly = False
                ChaptersGridView.Columns(CDGVChapterNameIndex).ReadOnly = False
            End If
            ' The guard is lowered on both paths, whether the rebuild ran or its conditions
            ' failed.
            UpdatingChapterTrackNow = False
        End If
    End Sub
    Private Sub ChaptersGridView_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChaptersGridView.SelectionChanged
        'Selection management code copied from http://www.vbforums.com/archive/index.php/t-476069.html
        'As designed this code prevents row spanning of selections
        'A quick fix for the multi select issue where right clicking inadvertently selects multiple rows
        Dim c As DataGridViewCell
        Dim FirstTime As Boolean
        Dim MultiSelectError As Boolean
        Dim PrevIndex As Integer
        ' A selection spanning several rows is widened to whole rows. For example, cells selected
        ' in rows 2 and 5 become full selections of rows 2 and 5. A selection that stays within
        ' one row is left alone.
        If ChaptersGridView.SelectedCells.Count > 1 Then
            MultiSelectError = False
            ' PrevIndex is set from the first selected cell. Each later cell is compared with it,
            ' and cells with a negative row index are ignored.
            PrevIndex = -10
            FirstTime = True
            For Each c In ChaptersGridView.SelectedCells
                If FirstTime Then
                    PrevIndex = c.RowIndex
                    FirstTime = False
                Else
                    If PrevIndex <> c.RowIndex And c.RowIndex >= 0 Then
                        MultiSelectError = True
                        Exit For
                    End If
                End If
            Next
            ' Selecting each row raises SelectionChanged again. The selected cells then all lie in
            ' fully selected rows, and the nested call runs UpdateChapterTrack as well.
            If MultiSelectError Then
                For Each h As DataGridViewCell In ChaptersGridView.SelectedCells
                    ChaptersGridView.Rows(h.RowIndex).Selected = True
                Next
            End If
        End If
        'End quick fix
        UpdateChapterTrack()
    End Sub
    Private Sub ChaptersGridView_UserDeletingRow(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowCancelEventArgs) Handles ChaptersGridView.UserDeletingRow
    End Sub
    Private Sub ChaptersGridView_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ChaptersGridView.CellValueChanged
        'the following was modified because we sometimes want a track update even when chapters don't change (such as import text)
        If e.ColumnIndex = CDGVStartTimeIndex Then
            ChaptersGridViewSortNeeded = True
        End If
        If e.ColumnIndex = CDGVStartTimeIndex Or e.ColumnIndex = CDGVChapterNameIndex Then
            ChapterTrackUpdateNeeded = True
            If ChaptersGridView.RowCount > 0 Then
            End If
        End If
        ProjectDirty = True
    End Sub
    ''' <summary>
    ''' The Enter key only gets special handling on the start time cell of the last row. There the
    ''' current cell moves right to the chapter name cell in the same row, and marking the key
    ''' handled suppresses the grid's default Enter move.
    ''' </summary>
    Private Sub ChaptersGridView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ChaptersGridView.KeyDown
        If ChaptersGridView.RowCount > 0 Then
            If e.KeyCode = Keys.Enter Then
                If ChaptersGridView.CurrentCell.ColumnIndex = CDGVStartTimeIndex Then
                    If ChaptersGridView.CurrentCell.RowIndex = ChaptersGridView.Rows.Count - 1 Then
                        ChaptersGridView.CurrentCell = ChaptersGridView.Item(ChaptersGridView.CurrentCell.ColumnIndex + 1, ChaptersGridView.CurrentCell.RowIndex)
                        e.Handled = True
                    End If

                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Adds a chapter at the movie's current time, named "Time (timecode)" with type "U". It then
    ''' runs the same duplicate check, colouring, sort and rebuild sequence as import, and scrolls
    ''' the new row into view. Playback is paused during the add and resumed afterwards if it was
    ''' running.
    ''' </summary>
    Private Sub AddNowButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNowButton.Click, AddChapterNowToolStripMenuItem.Click
        Dim StartTimeCode As String
        Dim StartTime As String
        Dim StartTimeInt As Integer
        Dim StartTimeDuplicate As Boolean
        Dim ChapterTypeString As String
        Dim r As DataGridViewRow
        Dim Color As Color
        Dim PauseNeeded As Boolean = False

        'Disable this function if AutoBuilding
        If AutoBuildInProcess Then
            Exit Sub
        End If
        'Do nothing if no audio files have been specified
        If InputFilesGridView.RowCount = 0 Then
            Exit Sub
        End If
        'If the audio file is currently playing then pause it before adding the chapter
        TabControlEX1.SelectTab(ChapterTab)
        If Not AxQTControl2.Movie Is Nothing Then
            ProjectDirty = True
            ' A Rate of 1 is taken to mean the movie is playing at normal speed. Only in that case
            ' is it paused and later resumed; a movie that was already paused stays paused.
            If AxQTControl2.Movie.Rate = 1 Then
                PauseNeeded = True
                AxQTControl2.Movie.Pause()
            End If
            ' The current time is kept as an Integer. It is formatted with the movie's TimeScale
            ' for the duplicate test, and assigned back to Movie.Time at the end to restore the
            ' playback position.
            StartTimeInt = AxQTControl2.Movie.Time
            StartTimeDuplicate = False
            ' Every row is compared with the formatted current time without stopping early. A
            ' single match is enough to block the add.
            For Each row As DataGridViewRow In ChaptersGridView.Rows
                If GetTimeCodeFromLength(CLng(StartTimeInt), AxQTControl2.Movie.TimeScale) = row.Cells(CDGVStartTimeIndex).Value Then
                    StartTimeDuplicate = True
                End If
            Next
            ChapterTypeString = ""
            StartTimeCode = ""
            If StartTimeDuplicate = False Then
                'We will not create a duplicate time code
                StartTimeCode = GetTimeCodeFromLength(CLng(StartTimeInt), AxQTControl2.Movie.TimeScale)
                ChapterTypeString = "Time (" & StartTimeCode & ")"
                ' The new chapter's fourth argument is empty, unlike imported chapters, which
                ' receive a running number there. A start chapter is added only if
                ' CheckForStartChapter reports that none exists.
                AddChapterToGridView(StartTimeCode, ChapterTypeString, "U", "", False, "", "")
                If Not CheckForStartChapter() Then
                    AddStartChapter()
                End If
            Else
                'Flash the status bar to warn the user the new chapter was not added
                Color = StatusBarLabel.ForeColor
                StatusBarLabel.ForeColor = System.Drawing.Color.Red
                StatusBarLabel.Text = "Status:  Duplicate Chapter Start Time - Chapter Not Added"
                My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)
                Delay(2)
                StatusBarLabel.ForeColor = Color
                StatusBarLabel.Text = "Ready"
            End If

            ' This sequence runs whether or not a chapter was added. CheckForDuplicateChapters and
            ' Colorize run first, then the sort and rebuild flags are set before
            ' UpdateChapterTrack, so the new row is sorted into place and the track is rebuilt if
            ' AutoBuild permits.
            CheckForDuplicateChapters()
            ChaptersGridViewSortNeeded = True
            Colorize()
            ChapterTrackUpdateNeeded = True
            UpdateChapterTrack()
            ResizeChapterColumns()
            If StartTimeDuplicate = False Then
                'The chapter was added. Now, scroll through from top until the chapter is seen
                'This code applies when autoscroll is set to false (the default condition)
                For Each row As Object In ChaptersGridView.Rows
                    If row.Cells(CDGVStartTimeIndex).Value = StartTimeCode And row.Cells(CDGVChapterNameIndex).Value = ChapterTypeString Then
                        ChaptersGridView.FirstDisplayedScrollingRowIndex = row.Index
                    End If
                Next

            End If
            ' Restores the time read before the grid work and clears any selection on the audio
            ' track. Play is only resumed if this method itself paused the movie.
            AxQTControl2.Movie.Time = StartTimeInt 'put the movie back to the original point in time
            AxQTControl2.Movie.SelectionDuration = 0 'remove the selection from the audio track
            If PauseNeeded = True Then
                AxQTControl2.Movie.Play()
            End If
        End If
    End Sub
    Private Sub ImportChaptersToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImportChaptersToolStripMenuItem.Click, ImportChaptersToolStripButton.Click
        Dim MyString As String
        Dim MyDialogResult As DialogResult

        'Disable this function if AutoBuilding
        If AutoBuildInProcess Then
            Exit Sub
        End If
        Try
            'Do nothing if no audio files have been specified
            If InputFilesGridView.Rows.Count > 0 Then
                ' Imports start in either the last used input directory or the configured initial
                ' directory, depending on the TrackLastUsedInputDirectory setting. Filter index 1
                ' preselects the csv filter.
                If My.Settings.TrackLastUsedInputDirectory = True Then
                    OpenFileDialog1.InitialDirectory = My.Settings.LastUsedInputDirectory
                Else
                    OpenFileDialog1.InitialDirectory = My.Settings.InitialInputDirectory
                End If
                OpenFileDialog1.Filter = "csv files (*.csv)|*.csv|chap files (*.chap)|*.chap|All files(*.*)|*.*"
                OpenFileDialog1.FilterIndex = 1
                OpenFileDialog1.RestoreDirectory = True
                OpenFileDialog1.Multiselect = False
                OpenFileDialog1.FileName = ""
                OpenFileDialog1.Title = "Select Chapter File For Import"
                MyDialogResult = OpenFileDialog1.ShowDialog(Me)
                If MyDialogResult = Windows.Forms.DialogResult.OK Then
                    ' The last used directory is updated only after a file is confirmed with OK.
                    ' ImportChapters shows its own error messages, so this Catch mainly covers the
                    ' dialog and settings code around it.
                    ImportChapters(OpenFileDialog1.FileName)
                    My.Settings.LastUsedInputDirectory = My.Computer.FileSystem.GetParentPath(OpenFileDialog1.FileName)
                End If
            Else
                MyString = "No audio files have been specified." & vbCrLf
                MyString = MyString & "Specify audio files before importing" & vbCrLf
                MyString = MyString & "chapters."
                MessageBoxEx.MyMsgBox(MyString, MsgBoxStyle.Information, "Chapter Import Error")
            End If
        Catch ex As Exception
            MyString = "The file could not be read:" & vbCrLf
            MyString &= ex.Message
            MessageBoxEx.MyMsgBox(MyString, MsgBoxStyle.Exclamation, "File Read Error")
        End Try
    End Sub
    ''' <summary>
    ''' Import replaces the whole chapter list. .chap and .csv files are routed to different
    ''' readers, and both clear the grid first. Afterwards the start chapter is added, duplicates
    ''' are checked, the rows are coloured, a sort and a track rebuild are requested, and the first
    ''' grid error, if any, is selected.
    ''' </summary>
    Private Sub ImportChapters(ByVal MyChapterFileName As String)
        'This routine will import chapters from a specified CSV chapter file.  The chapter file is validated
        'against malformedlineexceptions.  Also, the chapter importer checks in realtime whether chapter times
        'exceed the length of the audio and whether a chapter time has already been used.  In either of these cases
        'an importexception is thrown since the proper relationship between chapter times has been compromised.
        Dim ValidChapterFormatExceptionStartLine As Integer, ValidChapterTimeExceptionStartLine As Integer
        Dim MyString As String, CheckString As String
        Dim ValidChapterTimeException As Boolean, ValidChapterFormatException As Boolean
        Dim MyCount As Integer, MyChapterString() As String
        Dim ChapterFileReader As StreamReader = Nothing, ExceptionCounter As Integer

        'Disable this function if AutoBuilding
        If AutoBuildInProcess Then
            Exit Sub
        End If
        Try
            ' After the file dialog closes, focus is given back to the form and TopMost is briefly
            ' set and cleared, with message processing in between. This raises the main window
            ' before the import messages appear.
            Me.Focus()
            Application.DoEvents()
            Me.TopMost = True
            Application.DoEvents()
            Me.TopMost = False
            Application.DoEvents()
            'Do nothing if no audio files have been specified
            If InputFilesGridView.Rows.Count > 0 Then
                If File.Exists(MyChapterFileName) Then
                    ProjectDirty = True
                    'Select the chapter tab
                    TabControlEX1.SelectTab(ChapterTab)

                    MyCount = 1
                    ValidChapterTimeException = False
                    ValidChapterFormatException = False
                    ' ExceptionCounter numbers the line pairs read, starting at 1. It is used only
                    ' to report the file line where the first error of each kind occurred.
                    ExceptionCounter = 1

                    'The following test is necessary to ensure that existing chapters are cleared before data is read from the .chap file
                    If String.Equals(Path.GetExtension(MyChapterFileName), ".chap", StringComparison.OrdinalIgnoreCase) Then
                        ChaptersGridView.Rows.Clear()
                        ChapterFileReader = New StreamReader(MyChapterFileName)
                        Do
                            ' A .chap file is read two lines at a time. The first line of each
                            ' pair is taken as the start time and the second as the chapter name.
                            ' The loop ends once the time line comes back as Nothing at end of
                            ' file.
                            MyString = ChapterFileReader.ReadLine
                            CheckString = ChapterFileReader.ReadLine
                            If MyString IsNot Nothing Then  'MyString = Nothing at end of file
                                'Strip off title information
                                'This is for .chap files only

                                MyString = Strings.Right(MyString, MyString.Length - InStr(MyString, "="))
                                If CheckString Is Nothing Then
                                    CheckString = ""
                                End If
                                CheckString = Strings.Right(CheckString, CheckString.Length - InStr(CheckString, "="))
                                If ValidateTimeString(MyString) Then
                                    'MyString is a validly formatted time
                                    If CompareTimeCodes(MyString, TotalMovieDuration) = -1 Then
                                        'We are verifying that chapters being imported do not exceed the length of the audoi file

                                        'Check for and correct blank chapter times
                                        If CheckString = "" Then
                                            CheckString = "Blank"
                                        End If
                                        MyChapterString = New String() {CStr(MyCount), MyString, CheckString, "I", CStr(MyCount)}
                                        ' Accepted chapters get type "I" and a running number that
                                        ' counts only accepted entries. Rejected pairs do not
                                        ' advance MyCount.
                                        AddChapterToGridView(MyString, CheckString, "I", CStr(MyCount), False, "", "")
                                        MyCount += 1
                                    Else
                                        If ValidChapterTimeException = False Then
                                            ValidChapterTimeExceptionStartLine = (ExceptionCounter * 2) - 1
                                        End If
                                        ValidChapterTimeException = True
                                    End If
                                Else
                                    'The chapter time format is invalid
                                    'Gather information for the exception
                                    If ValidChapterFormatException = False Then
                                        ValidChapterFormatExceptionStartLine = (ExceptionCounter * 2) - 1
                                    End If
                                    ValidChapterFormatException = True
                                End If
                            End If
                            ExceptionCounter += 1
                        Loop While MyString IsNot Nothing
                        ' The reader is closed before any message box is shown. Format and time
                        ' errors are reported separately, so a file with both kinds produces two
                        ' messages.
                        ChapterFileReader.Close()
                        ChapterFileReader.Dispose()
                        ChapterFileReader = Nothing
                        If ValidChapterFormatException Then
                            MyString = "Some Chapters could not be imported." & vbCrLf & vbCrLf
                            MyString = MyString & "Chapter file format errors were detected." & vbCrLf
                            MyString = MyString & "The first Chapter format error was" & vbCrLf
                            MyString = MyString & "detected on line " & ValidChapterFormatExceptionStartLine.ToString
                            MessageBoxEx.MyMsgBox(MyString, MsgBoxStyle.Exclamation, "Chapter Format Error")
                        End If
                        If ValidChapterTimeException Then
                            MyString = "Some Chapters could not be imported." & vbCrLf & vbCrLf
                            MyString = MyString & "Chapter times exceeded audio length." & vbCrLf
                            MyString = MyString & "The first Chapter time error was" & vbCrLf
                            MyString = MyString & "detected on line " & ValidChapterTimeExceptionStartLine.ToString
                            MessageBoxEx.MyMsgBox(MyString, MsgBoxStyle.Exclamation, "Chapter Time Error")
                        End If
                    ElseIf String.Equals(Path.GetExtension(MyChapterFileName), ".csv", StringComparison.OrdinalIgnoreCase) Then
                        ' ReadCSVFileToChaptersGridView also clears the grid itself, so both
                        ' formats start from an empty list.
                        ChaptersGridView.Rows.Clear()
                        ReadCSVFileToChaptersGridView(MyChapterFileName)
                    Else
                        ' Only a message is shown for an unrecognized extension. The grid is not
                        ' cleared, but the steps below still run on the existing rows.
                        MyString = "File extension was not recognized." & vbCrLf & vbCrLf
                        MyString = MyString & "Please specify a valid chapter file." & vbCrLf
                        MessageBoxEx.MyMsgBox(MyString, MsgBoxStyle.Exclamation, "Chapter Import Error")
                    End If

                    ' Input files were already confirmed to exist above, so a start chapter is
                    ' requested after every import of a file that exists.
                    If InputFilesGridView.Rows.Count > 0 Then
                        AddStartChapter()
                    End If
                    ResizeChapterColumns()

                    'Update the summary toolstrip
                    SummaryToolStripStatusLabel.Text = "Files: " & CStr(InputFilesGridView.RowCount)
                    SummaryToolStripStatusLabel.Text &= "    Chapters: " & CStr(ChaptersGridView.RowCount)
                    CheckForDuplicateChapters()

                    ' The sort and rebuild are flagged unconditionally because import can replace
                    ' the chapters with an identical set, which would not otherwise request a
                    ' track update.
                    ChaptersGridViewSortNeeded = True
                    ChapterTrackUpdateNeeded = True
                    Colorize()
                    UpdateChapterTrack()

                    ' When errors remain, the first offending cell is selected. That selection
                    ' change fires SelectionChanged, which calls UpdateChapterTrack again.
                    If ChapterGridErrorTextExists() Then
                        GotoFirstChapterGridError()
                    End If
                Else
                    MyString = "The chapter file does not exist."
                    MessageBoxEx.MyMsgBox(MyString, MsgBoxStyle.Exclamation, "Chapter File Read Error")
                End If
            Else
                MyString = "No audio files have been specified." & vbCrLf
                MyString = MyString & "Specify audio files before importing" & vbCrLf
                MyString = MyString & "chapters."
                MessageBoxEx.MyMsgBox(MyString, MsgBoxStyle.Information, "Chapter Import Error")
            End If
            ' TopMost is cleared on both the normal path and the Catch path, so the window never
            ' stays pinned above others.
            Me.TopMost = False
            Application.DoEvents()
        Catch ex As Exception
            If ChapterFileReader IsNot Nothing Then
                ChapterFileReader.Close()
            End If
            MyString = "The file could not be read:" & vbCrLf
            MyString &= ex.Message
            MessageBoxEx.MyMsgBox(MyString, MsgBoxStyle.Exclamation, "File Read Error")
            Me.TopMost = False
            Application.DoEvents()
        End Try
    End Sub
    Private Sub ExportChaptersToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportToolStripMenuItem.Click, ExportChaptersToolStripButton.Click
        Dim MyDialogResult As DialogResult
        Dim DefaultFileName As String
        Dim MyString As String
        'Select the chapter tab
        TabControlEX1.SelectTab(ChapterTab)
        ' Export needs at least one chapter row. It uses the same directory settings as import.
        If ChaptersGridView.Rows.Count > 0 Then
            If My.Settings.TrackLastUsedInputDirectory = True Then
                SaveFileDialog1.InitialDirectory = My.Settings.LastUsedInputDirectory
            Else
                SaveFileDialog1.InitialDirectory = My.Settings.InitialInputDirectory
            End If
            SaveFileDialog1.Filter = "csv files (*.csv*)|*.csv*|All files (*.*)|*.*"
            SaveFileDialog1.FilterIndex = 1
            SaveFileDialog1.RestoreDirectory = True
            ' The default export name is built from the cleaned project name plus "-Chapters.csv".
            ' If CleanFilename returns an empty string, "MyChapters.csv" is used instead.
            DefaultFileName = CleanFilename(NameTextBox.Text)
            If DefaultFileName <> "" Then
                SaveFileDialog1.FileName = DefaultFileName & "-Chapters.csv"
            Else
                SaveFileDialog1.FileName = "MyChapters.csv"
            End If
            SaveFileDialog1.Title = "Specify Chapter File And Location For Export"
            SaveFileDialog1.DefaultExt = "csv"
            MyDialogResult = SaveFileDialog1.ShowDialog(Me)
            If MyDialogResult = Windows.Forms.DialogResult.OK Then
                ' The write happens only after the user confirms with OK. DefaultExt supplies
                ' ".csv" when the typed name has no extension.
                WriteCSVFileToChaptersGridView(SaveFileDialog1.FileName)
            End If
        Else
            MyString = "No chapters to export." & vbCrLf
            MessageBoxEx.MyMsgBox(MyString, MsgBoxStyle.Information, "Chapter Export Error")
        End If
    End Sub
    ''' <summary>
    ''' Refreshes the chapter data from the grid and requests a sort. The track itself is rebuilt
    ''' only if ChapterTrackUpdateNeeded is True by the time UpdateChapterTrack runs.
    ''' </summary>
    Public Sub UpdateChapterNames()
        PopulateChaptersFromGridView()
        ChaptersGridViewSortNeeded = True
        UpdateChapterTrack()
    End Sub
    Private Sub InputFilePrefixComboBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles InputFilePrefixComboBox.KeyDown
        ' Key code 13 is Enter, so a typed prefix takes effect only when Enter is pressed or a
        ' list item is picked.
        If e.KeyCode = 13 Then
            'The return key was pressed
            ReBuildChapterNames()
            UpdateChapterTrack()
        End If
    End Sub
    Private Sub InputFilePrefixComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles InputFilePrefixComboBox.SelectedIndexChanged
        ReBuildChapterNames()
        UpdateChapterTrack()
    End Sub
    Private Sub IntervalsPrefixComboBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles IntervalsPrefixComboBox.KeyDown
        If e.KeyCode = 13 Then
            'The return key was pressed
            ReBuildChapterNames()
            UpdateChapterTrack()
        End If
    End Sub
    Private Sub IntervalsPrefixComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IntervalsPrefixComboBox.SelectedIndexChanged
        ReBuildChapterNames()
        UpdateChapterTrack()
    End Sub
    Private Sub IndependentRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IndependentRadioButton.CheckedChanged
        ' CheckedChanged fires on the button being cleared as well as the one being set. Testing
        ' Checked means only the newly selected mode rebuilds the names, once per switch.
        If IndependentRadioButton.Checked Then
            ReBuildChapterNames()
            LeadingZerosCheckBox.Enabled = True
            UpdateChapterTrack()
        End If
    End Sub
    Private Sub CombinedRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CombinedRadioButton.CheckedChanged
        ' Combined mode uses the leading zeros option, so the checkbox is re-enabled in case
        ' Outline mode had disabled it.
        If CombinedRadioButton.Checked Then
            ReBuildChapterNames()
            LeadingZerosCheckBox.Enabled = True
            UpdateChapterTrack()
        End If
    End Sub
    Private Sub OutlineRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OutlineRadioButton.CheckedChanged
        ' In Outline mode the leading zeros option is disabled but its checked state is left
        ' unchanged. Switching back to another mode restores its effect.
        If OutlineRadioButton.Checked Then
            ReBuildChapterNames()
            'Disable the leading zero checkbox
            LeadingZerosCheckBox.Enabled = False
            UpdateChapterTrack()
        End If
    End Sub
    ''' <summary>
    ''' Toggling leading zeros rebuilds the names in whichever naming mode is currently selected.
    ''' </summary>
    Private Sub LeadingZerosCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LeadingZerosCheckBox.CheckedChanged
        ReBuildChapterNames()
        UpdateChapterTrack()


    End Sub
    ''' <summary>
    ''' Suspends layout on the grid first and then on each of its child controls.
    ''' ChaptersGridView_ResumeLayout reverses this order, so the two must be called as a pair.
    ''' </summary>
    Private Sub ChaptersGridView_SuspendLayout()
        Dim c As Control
        ChaptersGridView.SuspendLayout()
        For Each c In ChaptersGridView.Controls
            c.SuspendLayout()
        Next
    End Sub
    Private Sub ChaptersGridView_ResumeLayout()
        Dim c As Control
        For Each c In ChaptersGridView.Controls
            c.ResumeLayout()
        Next
        ChaptersGridView.ResumeLayout()
    End Sub
#End Region

    ''' <summary>
    ''' Parses a comma-delimited file with TextFieldParser. Each usable line becomes an imported
    ''' chapter: field 0 is the start time, field 1 the name, and an optional field 2 is an image
    ''' path. Malformed lines and missing images are reported, and reading continues.
    ''' </summary>
    Private Sub ReadCSVFileToChaptersGridView(ByVal MyFile As String)
        'Reads chapter data from a CSV file into the chapters grid view.
        'This routine will skip any lines which begin with "/*" such as the title information
        'This code is only called from the ImportChapters routine. Therefore, all validation is assumed to be done
        'by the calling program. 
        Dim SplitArray As String()
        Dim LineNo As Integer
        ' A file that does not exist is silently ignored here. ImportChapters has already checked
        ' that the file exists.
        If System.IO.File.Exists(MyFile) Then
            ProjectDirty = True
            'This general routine should only be called if the chapters grid view has no data
            ChaptersGridView.Rows.Clear()
            'Read the CSV file and populate the chapters grid view with its contents
            Dim MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(MyFile)
            MyReader.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited
            MyReader.SetDelimiters(",")
            Dim MyChaptersGridView As New List(Of String)
            ' LineNo counts only the chapters actually added, starting at 1, so skipped title
            ' lines and malformed lines do not leave gaps in the numbering.
            LineNo = 0
            Dim MyErrorString As String
            While Not MyReader.EndOfData
                Try
                    SplitArray = MyReader.ReadFields()
                    'If the first field begins with /* skip it.  This is the case with the titles in the
                    'exported chapter file.
                    'LineNo rather than the reader's line index is used to number the imported chapters.
                    'Verify the structure has at least two fields
                    If SplitArray(0).StartsWith("/*") = False AndAlso SplitArray.Count >= 2 And SplitArray.Length >= 2 Then
                        LineNo += 1

                        ' Removes every "=" and double quote from the start time. For example, a
                        ' field read as ="00:01:00" becomes 00:01:00 before it is added.
                        SplitArray(0) = SplitArray(0).Replace("=", "")  'chop off equal signs in the start time (this was a problem with WMV files.)
                        SplitArray(0) = SplitArray(0).Replace(Chr(34), "")  'chop off quotes characters in the start time

                        'Add the chapter data to the chapters grid view
                        AddChapterToGridView(SplitArray(0), SplitArray(1), "I", CStr(LineNo), False, "", "")

                        'Attach an image to the newly added chapter if one has been specified
                        'We must check for an array with < 3 elements because SplitArray(2) will throw an exception if SplitArray has
                        'less than 3 elements (i.e. it does not exist). String.Empty does not need to be included in this check
                        'because a valid array of 3 elements with an empty SplitArray(2) element would not be trapped by the 
                        'preceding test and will not throw an exception.

                        If SplitArray.Length > 2 AndAlso SplitArray(2) <> String.Empty Then
                            If File.Exists(SplitArray(2)) Then
                                ' Chapter images are addressed by a zero-based index while LineNo
                                ' starts at 1, so the chapter added just above sits at LineNo - 1.
                                AddChapterImage(LineNo - 1, SplitArray(2)) 'we subtract 1 from LineNo to get the correct chapter index
                            Else
                                'Notify the user the image file was not found.
                                'imagefile not found message here
                                MyErrorString = ""
                                MyErrorString = "The specified chapter image file was not found." & vbCrLf & vbCrLf
                                MyErrorString &= SplitArray(2) & vbCrLf & vbCrLf
                                MyErrorString &= "The chapter image above will be skipped." & vbCrLf
                                MyErrorString &= "Reading of chapter data will continue."
                                MessageBoxEx.MyMsgBox(MyErrorString, MsgBoxStyle.Exclamation, "Chapter Image Error")
                            End If
                        End If
                    End If
                Catch malfoermedLine As Microsoft.VisualBasic.FileIO.MalformedLineException
                    'Notify the user of the invalid line; it is skipped and reading continues.
                    MessageBoxEx.MyMsgBox("Line " & malfoermedLine.Message & "is not valid and will be skipped.", MsgBoxStyle.Exclamation, "Import Chapter Error")
                End Try
            End While
            ' The parser is closed once the end of the data is reached, and the columns are
            ' resized to fit the imported text.
            MyReader.Close()
            MyReader.Dispose()
            MyReader = Nothing
            ResizeChapterColumns()
        End If
    End Sub
End Class
