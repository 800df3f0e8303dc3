Imports QTOLibrary
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Math
Imports System.Security
Imports System.Drawing.Imaging

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the chapter grid with one "F" chapter per input file, in the input grid's order.
    ''' Each file's mark starts at the sum of the lengths of the files above it, so the marks run
    ''' back to back. The method also resets the totals, the time label and the player's chapter
    ''' list, then sets them again from the same pass.
    ''' </summary>
    Private Sub PopulateChaptersFromGrid()

        Dim startTime As Long = 0
        Dim TimeCode As String
        Dim AudioSweep() As String
        Dim ChapterName As String
        Dim Index As Integer
        Dim IndexO As Object
        Dim ChapterQtu As New QTUtils
        Dim ticksPerSecond As Integer = 1000
        Dim FormattedIndex As String

        ' The grid is about to be rebuilt from the current file order, so the pending-order flag
        ' is cleared first.
        FileOrderChanged = False
        Try

            TotalMovieLength = 0
            TotalMovieDuration = "00:00:00.000"
            TotalTimeLabel.Text = "00:00:00"

            PlayerChapterListComboBox.Items.Clear()
            PlayerChapterListButton.Text = ""

            ' With no input files the method returns here, after the totals and the combo box are
            ' reset but before ChaptersGridView is cleared, so any existing chapter rows stay.
            If InputFilesGridView.Rows.Count = 0 Then
                Exit Sub
            End If

            ChaptersGridView.Rows.Clear()

            Dim x As Integer = 0

            FormattedIndex = "0"

            ' The mask pads the file number to the digit count of the file total, so a list of 12
            ' files gives Format(7, "00") = "07". Totals of 1000 or more keep the plain "0" mask.
            If LeadingZerosCheckBox.Checked Then
                If InputFilesGridView.RowCount < 10 Then
                    FormattedIndex = "0"
                ElseIf InputFilesGridView.RowCount > 9 And InputFilesGridView.RowCount < 100 Then
                    FormattedIndex = "00"
                ElseIf InputFilesGridView.RowCount > 99 And InputFilesGridView.RowCount < 1000 Then
                    FormattedIndex = "000"
                End If
            Else
                FormattedIndex = "0"
            End If

            startTime = 0

            For Each IndexO In InputFilesGridView.Rows

                ' Row indexes are zero-based, so the chapter number shown to the user starts at 1.
                Index = IndexO.Index + 1

                ' startTime is in MoviesTimescale units and holds the sum of all earlier rows'
                ' length cells. For example, lengths of 3000 and 4500 at a timescale of 600
                ' give starts of 0 and 3000, which is 5 seconds.
                TimeCode = GetTimeCodeFromLength(startTime, MoviesTimescale)

                'Examine Chapter Standard to determine name required
                If InputFilePrefixComboBox.Text = "<Filename>" Then

                    'The Chapter Name is the name of the file
                    ChapterName = Path.GetFileNameWithoutExtension(IndexO.Cells(IFDGVFileNameIndex).Value)
                ElseIf InputFilePrefixComboBox.Text = "<Filename #>" Then

                    'The Chapter Name is the name of the file

                    ChapterName = (Path.GetFileNameWithoutExtension(IndexO.Cells(IFDGVFileNameIndex).Value)) & " " & Format(Index, FormattedIndex)

                ElseIf InputFilePrefixComboBox.Text = "<Metadata Title>" Then
                    ' The title is read from the file named in the row, the same path the
                    ' filename branches use.
                    ChapterName = GetMetaName(IndexO.Cells(IFDGVFileNameIndex).Value)
                ElseIf InputFilePrefixComboBox.Text = "<Metadata Title #>" Then
                    ' This name gets the same padded number suffix as the "<Filename #>" branch.
                    ChapterName = GetMetaName(IndexO.Cells(IFDGVFileNameIndex).Value) & " " & Format(Index, FormattedIndex)
                Else 'The Chapter name does not depend upon the File name or metadata title.
                    'As such, it applies generically to every File specified in the Input File
                    'listing.
                    ChapterName = InputFilePrefixComboBox.Text & " " & Format(Index, FormattedIndex)
                End If

                'Flag that the Source file for this chapter is the input file itself
                AudioSweep = {Index, TimeCode, ChapterName, "F", Index}

                'Now add the Chapter to the grid
                AddChapterToGridView(TimeCode, ChapterName, "F", Index, False)

                'Add Chapter Name to Chapter Combobox
                PlayerChapterListComboBox.Items.Add(ChapterName)

                'Compute running total of time covered
                startTime += IndexO.Cells(IFDGVLengthIndex).Value

            Next

            'Update the variables which document the total length of the presentation
            TotalMovieLength = startTime
            ' The final running total becomes the presentation length, and it is also converted to
            ' a timecode for display.
            TotalMovieDuration = GetTimeCodeFromLength(startTime, MoviesTimescale)


            ' Only the first 8 characters, HH:MM:SS, are shown, so the milliseconds are dropped
            ' from the label.
            TotalTimeLabel.Text = TotalMovieDuration.Substring(0, 8)

            'Update the StatusStrip File and Chapter Counts
            SummaryToolStripStatusLabel.Text = "Files: " & InputFilesGridView.RowCount.ToString
            SummaryToolStripStatusLabel.Text &= "    Chapters: " & ChaptersGridView.RowCount.ToString

            EnablePlayer()

            PlayerTrackBar.Enabled = True

            If PlayerChapterListComboBox.Items.Count > 0 Then
                PlayerChapterListComboBox.SelectedIndex = 0
            End If

            ResizeChapterColumns()

            ' The loop above added at least one row, because an empty input grid already returned,
            ' so row 0 exists here. Selecting its time cell puts focus on the first chapter.
            ChaptersGridView.Rows.Item(0).Cells(CDGVStartTimeIndex).Selected = True

        Catch ex As COMException

            ' A COM failure stops the rebuild partway through, and the status strip shows the
            ' HRESULT in hex.
            SummaryToolStripStatusLabel.Text = "Error : " & Hex(ex.ErrorCode)

        End Try

    End Sub

    ''' <summary>
    ''' Adds a "V" chapter at every multiple of the interval, counted from the start up to
    ''' TotalMovieLength. It skips times that already have a chapter. It then re-sorts, renames and
    ''' pushes the result to the player's chapter track.
    ''' </summary>
    Private Sub AddChapAtIntervalsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddAtIntervalsToolStripMenuItem.Click, AddChapAtIntervalsButton.Click

        Dim Interval As Long
        Dim TotalChapters As Long
        Dim ElapsedTime As Long
        Dim IntervalCount As Long
        Dim IntervalChapterExists As Boolean
        Dim gridRow As DataGridViewRow
        Dim stringX As String
        Dim stringY As String
        Dim stringZ As String

        ' No grid edits are allowed while an automatic build is running.
        If AutoBuildInProcess = True Then
            Exit Sub
        End If

        TabControlEX1.SelectTab(ChapterTab)

        If InputFilesGridView.RowCount > 0 Then

            If Not (IntervalNumericUpDown.Value = 0) Then

                ' The interval is given in minutes and converted to timescale units, and Int
                ' truncates the result. For example, 2.5 minutes at a timescale of 600 gives 2.5 *
                ' 60 * 600 = 90000.
                Interval = Int(Convert.ToDouble(IntervalNumericUpDown.Value) * 60 * MoviesTimescale)
                ' The first interval mark is one interval in, because the mark at zero is handled
                ' separately as the Start chapter.
                ElapsedTime = Interval
                IntervalCount = 1
                TotalChapters = 0
                ' Convert.ToInt64 rounds the quotient, so this count is an estimate used only for
                ' the size limit and the padding width. The loop below decides the real number of
                ' marks.
                TotalChapters = (Convert.ToInt64(CDbl(TotalMovieLength) / CDbl(Interval)))

                ' The interval is refused when the estimated mark count reaches 1000.
                If TotalChapters < 1000 Then

                    ProjectDirty = True

                    Cursor = Cursors.WaitCursor

                    ' A zero-time "V" Start chapter is added only if no row already has the exact
                    ' time "00:00:00.000".
                    If ChaptersGridView.RowCount > 0 Then
                        If CheckForStartChapter() = False Then
                            AddChapterToGridView("00:00:00.000", "Start", "V", 0, False)
                        End If
                    Else
                        AddChapterToGridView("00:00:00.000", "Start", "V", 0, False)
                    End If

                    Dim FormattedIndex As String = "0"

                    ' The padding width follows the estimated interval count, using the same bands
                    ' as the per-file numbering.
                    If LeadingZerosCheckBox.Checked Then
                        If TotalChapters < 10 Then
                            FormattedIndex = "0"
                        ElseIf TotalChapters > 9 And TotalChapters < 100 Then
                            FormattedIndex = "00"
                        ElseIf TotalChapters > 99 And TotalChapters < 1000 Then
                            FormattedIndex = "000"
                        End If
                    Else
                        FormattedIndex = "0"
                    End If

                    ' The comparison is <=, so a mark that lands exactly on the total length is
                    ' still added.
                    While ElapsedTime <= TotalMovieLength

                        'Clear test criteria
                        IntervalChapterExists = False

                        'Test to see if the interval chapter already exists
                        For Each gridRow In ChaptersGridView.Rows
                            ' Duplicate detection compares formatted timecode strings with column
                            ' 1, so two times only match when their text is identical.
                            If GetTimeCodeFromLength(ElapsedTime, MoviesTimescale) = gridRow.Cells(CDGVStartTimeIndex).Value Then
                                'The chapter currently exists
                                IntervalChapterExists = True
                            End If
                        Next

                        'If it does not, add it
                        If Not IntervalChapterExists Then
                            ' Unlike the file names, the prefix and the number are joined with no
                            ' space. IntervalCount advances even when a time is skipped, so a
                            ' number always matches the mark's place in the interval sequence.
                            AddChapterToGridView(GetTimeCodeFromLength(ElapsedTime, MoviesTimescale), IntervalsPrefixComboBox.Text & Format(IntervalCount, FormattedIndex), "V", IntervalCount, False)
                        End If

                        IntervalCount += 1
                        ElapsedTime += Interval
                    End While


                    ' New rows were appended at the bottom, so they must be sorted into time order
                    ' before names are rebuilt and the chapter track is regenerated.
                    ChaptersGridViewSortNeeded = True

                    SortChaptersGridView()

                    ReBuildChapterNames()

                    UpdateChapterTrack()

                    ResizeChapterColumns()

                    If Not AxQTControl2.Movie Is Nothing Then
                        ' The player is rewound and its selection is cleared, so playback starts
                        ' from the top of the regenerated track.
                        AxQTControl2.Movie.Time = 0
                        AxQTControl2.Movie.Time = 0
                        AxQTControl2.Movie.SelectionDuration = 0
                    End If

                    TimeLabel.Text = "00:00:00"

                    'Begin Status Strip counting
                    SummaryToolStripStatusLabel.Text = "Files: " & InputFilesGridView.RowCount.ToString
                    SummaryToolStripStatusLabel.Text &= "    Chapters: " & ChaptersGridView.RowCount.ToString
                    'End Status strip counting

                    If DuplicateChapterErrorTextExists() = True Then
                        stringZ = "Please resolve Chapter errors." & vbCrLf
                        stringZ &= "Chapters with duplicate times" & vbCrLf
                        stringZ &= "exist."
                        MessageBoxEx.MyMsgBox(stringZ, MsgBoxStyle.Information, "Chapter Error")
                    End If

                    Cursor = Cursors.Default

                Else
                    stringX = "The specified chapter interval is" & vbCrLf
                    stringX &= "too small.  The number of interval" & vbCrLf
                    stringX &= "chapters will exceed 10,000." & vbCrLf & vbCrLf
                    stringX &= "Please increase the chapter" & vbCrLf
                    stringX &= "interval and try again."
                    MessageBoxEx.MyMsgBox(stringX, MsgBoxStyle.Information, "Interval Error")

                End If
            Else
                stringY = "Chapter interval must be" & vbCrLf
                stringY &= "greater than zero."
                MessageBoxEx.MyMsgBox(stringY, MsgBoxStyle.Information, "Interval Error")

            End If
        End If

    End Sub

    ''' <summary>
    ''' Appends one chapter row, flags an empty name or a bad time with cell error text, and colours
    ''' the row by its source type: "F" for file, "V" for interval, "I" for import, "U" for user.
    ''' Any other type gets the default colour. The columns in ValuesArray are, in order: serial
    ''' number, start time, name, type, sequence, set value and special prefix.
    ''' </summary>
    Private Sub AddChapterToGridView(ByVal ChapterTimeCode As String, ByVal ChapterText As String, ByVal ChapterType As String, ByVal ChapterSeq As String, ByVal Reposition As Boolean, Optional ByVal ChapterSetValue As String = "", Optional ByVal ChapterSpecialPrefix As String = "")

        Dim RowNum As String
        Dim RowIndex As Integer
        Dim ValuesArray() As String

        ' The serial number is one-based and assumes the new row goes at the bottom. Sorting or
        ' deleting later renumbers every row.
        RowNum = ChaptersGridView.Rows.Count + 1

        If ValidateTimeString(ChapterTimeCode) = True Then
            ValuesArray = {RowNum, ChapterTimeCode, ChapterText, ChapterType, ChapterSeq, ChapterSetValue, ChapterSpecialPrefix}
        Else
            ' When the time is invalid, both the time and the sequence are stored blank, and the
            ' error text below marks the time cell.
            ValuesArray = {RowNum, "", ChapterText, ChapterType, "", ChapterSetValue, ChapterSpecialPrefix}
        End If

        ' Cells in the image column that hold no value draw nothing.
        ChaptersGridView.Columns(CDGVChapterImageIndex).DefaultCellStyle.NullValue = Nothing

        RowIndex = ChaptersGridView.Rows.Add(ValuesArray)

        If ChapterText = String.Empty Then ChaptersGridView.Rows.Item(RowIndex).Cells(CDGVChapterNameIndex).ErrorText = "Chapter Name must not be empty."

        If Not ValidateTimeString(ChapterTimeCode) Then ChaptersGridView.Rows.Item(RowIndex).Cells(CDGVStartTimeIndex).ErrorText = "Format [HH:MM:SS:FFF], FFF must be between 0 and 999"

        ' The colour is picked from the type value read back from the added row, not from the
        ' parameter.
        Select Case CStr(ChaptersGridView.Rows.Item(RowIndex).Cells(CDGVChapterTypeIndex).Value)

            Case "F"
                'From Import Chapter Color
                ChaptersGridView.Rows.Item(RowIndex).Cells(CDGVStartTimeIndex).Style.BackColor = FileColor
                ChaptersGridView.Rows.Item(RowIndex).Cells(CDGVChapterNameIndex).Style.BackColor = FileColor
                ChaptersGridView.Rows.Item(RowIndex).Cells(CDGVChapterImageIndex).Style.BackColor = FileColor

            Case "V"
                'Interval Chapter Color
                ChaptersGridView.Rows.Item(RowIndex).Cells(CDGVStartTimeIndex).Style.BackColor = IntervalColor
                ChaptersGridView.Rows.Item(RowIndex).Cells(CDGVChapterNameIndex).Style.BackColor = IntervalColor
                ChaptersGridView.Rows.Item(RowIndex).Cells(CDGVChapterImageIndex).Style.BackColor = IntervalColor

            Case "I"
                'Import Chapter Color
                ChaptersGridView.Rows.Item(RowIndex).Cells(CDGVStartTimeIndex).Style.BackColor = ImportColor
                ChaptersGridView.Rows.Item(RowIndex).Cells(CDGVChapterNameIndex).Style.BackColor = ImportColor
                ChaptersGridView.Rows.Item(RowIndex).Cells(CDGVChapterImageIndex).Style.BackColor = ImportColor

            Case "U"
                'User Added Chapter Color
                ChaptersGridView.Rows.Item(RowIndex).Cells(CDGVStartTimeIndex).Style.BackColor = UserColor
                ChaptersGridView.Rows.Item(RowIndex).Cells(CDGVChapterNameIndex).Style.BackColor = UserColor
                ChaptersGridView.Rows.Item(RowIndex).Cells(CDGVChapterImageIndex).Style.BackColor = UserColor

            Case Else
                'Default Color
                ChaptersGridView.Rows.Item(RowIndex).Cells(CDGVStartTimeIndex).Style.BackColor = DefaultColor
                ChaptersGridView.Rows.Item(RowIndex).Cells(CDGVChapterNameIndex).Style.BackColor = DefaultColor
                ChaptersGridView.Rows.Item(RowIndex).Cells(CDGVChapterImageIndex).Style.BackColor = DefaultColor

        End Select

        ' Reposition scrolls the new row into view. The user-add button passes True so that the
        ' blank row it creates can be seen.
        If Reposition = True Then

            ChaptersGridView.FirstDisplayedScrollingRowIndex = RowIndex

        End If

        'Begin Status strip counting
        SummaryToolStripStatusLabel.Text = "Files: " & InputFilesGridView.RowCount.ToString
        SummaryToolStripStatusLabel.Text &= "    Chapters: " & ChaptersGridView.RowCount.ToString
        'End Status strip counting

    End Sub

    ''' <summary>
    ''' Adds a blank user chapter for the user to fill in. A Start chapter at zero is ensured first,
    ''' so a grid that holds any chapters always has one.
    ''' </summary>
    Private Sub AddChapButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddChapButton.Click, AddChapterToolStripMenuItem.Click

        If AutoBuildInProcess = True Then
            Exit Sub
        End If

        TabControlEX1.SelectTab(ChapterTab)

        If InputFilesGridView.RowCount > 0 Then

            'Add a Start Chapter if none exist
            AddStartChapter()

            ' The blank time and name go through the same checks in AddChapterToGridView as any
            ' other row.
            AddChapterToGridView("", "", "U", "", True)

            ResizeChapterColumns()
            Colorize()

            ProjectDirty = True

        End If

    End Sub

    ''' <summary>
    ''' Adds a zero-time "U" Start chapter when input files exist and no row already starts at
    ''' "00:00:00.000". Adding it marks the project dirty.
    ''' </summary>
    Private Sub AddStartChapter()

        If InputFilesGridView.RowCount > 0 Then

            If CheckForStartChapter() = False Then
                AddChapterToGridView("00:00:00.000", "Start", "U", 0, False)
                ResizeChapterColumns()
                ProjectDirty = True
            End If

        End If

    End Sub

    ''' <summary>
    ''' Reports whether any chapter row's start time is exactly the string "00:00:00.000". The loop
    ''' stops at the first match.
    ''' </summary>
    Private Function CheckForStartChapter() As Boolean

        Dim ChapterPresent As Boolean = False
        Dim rowO As Object

        For Each rowO In ChaptersGridView.Rows

            If rowO.Cells(CDGVStartTimeIndex).Value = "00:00:00.000" Then
                ChapterPresent = True
                ChapterPresent = True

                Exit For
            End If
        Next

        Return ChapterPresent

    End Function

    ''' <summary>
    ''' Deletes the selected chapters but protects the Start chapter. A zero-time row is removed
    ''' only if it carries "Duplicate" error text, meaning another start row exists, or if it is the
    ''' last row left. The remaining rows are then renumbered, rechecked for duplicates and pushed
    ''' to the chapter track.
    ''' </summary>
    Private Sub DeleteChapButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteChapButton.Click, DeleteChapterToolStripMenuItem.Click

        Dim selrow As DataGridViewRow
        Dim selrows As DataGridViewSelectedRowCollection
        Dim Message As String

        If AutoBuildInProcess = True Then
            Exit Sub
        End If

        TabControlEX1.SelectTab(ChapterTab)

        If InputFilesGridView.RowCount = 0 Then
            Exit Sub
        End If

        If ChaptersGridView.Rows.Count > 0 Then

            Cursor = Cursors.WaitCursor

            ProjectDirty = True

            ' With nothing selected, the current row becomes the target, so the button always acts
            ' on at least one row.
            If ChaptersGridView.SelectedRows.Count = 0 Then
                ChaptersGridView.CurrentRow.Selected = True
            End If

            selrows = ChaptersGridView.SelectedRows

            For Each selrow In selrows

                'Test for start chapter
                If selrow.Cells(CDGVStartTimeIndex).Value = "00:00:00.000" Then

                    ' Or does not short-circuit, but both sides are plain reads, so nothing
                    ' depends on which one runs first.
                    If selrow.Cells(CDGVStartTimeIndex).ErrorText.Contains("Duplicate") Or ChaptersGridView.RowCount = 1 Then

                        ChaptersGridView.Rows.RemoveAt(selrow.Index)

                    Else
                        Message = ""
                        Message &= "The start chapter cannot be removed." & vbCrLf & vbCrLf
                        Message &= "A chapter mark must be present at the" & vbCrLf
                        Message &= "start of an audiobook, so long as any" & vbCrLf
                        Message &= "other chapter marks have been specified." & vbCrLf
                        MessageBoxEx.MyMsgBox(Message, MsgBoxStyle.Information, "Chapter Remove Error")
                    End If

                Else

                    ChaptersGridView.Rows.RemoveAt(selrow.Index)

                End If
            Next

            'Repair serial numbering
            For Each selrow In ChaptersGridView.Rows
                ' Deletion leaves gaps in the serial column, so every row gets its index + 1
                ' again.
                selrow.Cells(CDGVNumberIndex).Value = selrow.Index + 1
            Next

            ' Duplicate flags are recomputed, because removing one of a pair of same-time rows can
            ' clear the other row's error.
            CheckForDuplicateChapters()

            'Begin Status strip counting
            SummaryToolStripStatusLabel.Text = "Files: " & InputFilesGridView.RowCount.ToString
            SummaryToolStripStatusLabel.Text &= "    Chapters: " & ChaptersGridView.RowCount.ToString
            'End Status strip counting

            ResizeChapterColumns()

            ' The flag is set before the call so that UpdateChapterTrack sees the deletion.
            ChapterTrackUpdateNeeded = True

            UpdateChapterTrack()

            Cursor = Cursors.Default

        End If

    End Sub

    ''' <summary>
    ''' Empties the chapter grid, resets the user-added counter and removes the chapter track from
    ''' the player. The input files are left as they are.
    ''' </summary>
    Private Sub ClearChapButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearChapButton.Click, ClearAllChaptersToolStripMenuItem.Click

        If AutoBuildInProcess = True Then
            Exit Sub
        End If

        TabControlEX1.SelectTab(ChapterTab)

        If InputFilesGridView.RowCount = 0 Then
            Exit Sub
        End If

        ProjectDirty = True

        ChaptersGridView.Rows.Clear()
        UserAddedChapters = 0

        'Begin Status strip counting
        SummaryToolStripStatusLabel.Text = "Files: " & InputFilesGridView.RowCount.ToString
        SummaryToolStripStatusLabel.Text &= "    Chapters: " & ChaptersGridView.RowCount.ToString
        'End Status strip counting

        ResizeChapterColumns()

        RemoveChapterTrack()

    End Sub

    ''' <summary>
    ''' Handles a file dropped on the chapter grid, using only the first dropped path. With no
    ''' chapters present, the file is always imported as chapters. With chapters present, a ".chap"
    ''' or ".csv" file is imported, and any other file is treated as a chapter image only when it
    ''' lands in the image column of a real row.
    ''' </summary>
    Private Sub ChaptersGridView_DragDrop(sender As Object, e As DragEventArgs) Handles ChaptersGridView.DragDrop

        Dim s() As String

        'Handle dragging of files into Chapters grid and import start chapters based on this content
        Dim location As Point
        Dim hti As DataGridView.HitTestInfo
        Dim stringX As String

        If e.Data.GetDataPresent(DataFormats.FileDrop) Then

            s = e.Data.GetData(DataFormats.FileDrop)

            ' Setting TopMost on and then off, with DoEvents in between, raises the form above the
            ' window the file was dragged from.
            TopMost = True
            Application.DoEvents()
            TopMost = False

            If File.Exists(s(0)) Then

                'Determine if chapters previously exist.  If they do and the
                'import is using a track from a media file, assume update of chapter
                'image.  If the import is using a chapter file (extension]), then
                'assume import of chapter file.  If chapters do not exist, import
                'chapter file for initial start chapters.
                If ChaptersGridView.RowCount > 0 Then
                    ' This extension check ignores case, so ".CSV" is imported like ".csv".
                    If Path.GetExtension(s(0)).ToLowerInvariant() = ".chap" Or Path.GetExtension(s(0)).ToLowerInvariant() = ".csv" Then
                        ImportChapters(s(0))

                    Else

                        Dim dgv As DataGridView = CType(sender, DataGridView)

                        ' The drop point arrives in screen coordinates and must be converted to
                        ' grid client coordinates before the hit test.
                        location = dgv.PointToClient(New Point(e.X, e.Y))
                        hti = dgv.HitTest(location.X, location.Y)

                        ' A RowIndex of -1 means the drop landed on a header or empty space, so it
                        ' is rejected.
                        If (hti.ColumnIndex = CDGVChapterImageIndex) And (hti.RowIndex >= 0) Then

                            AddChapterImage(hti.RowIndex, s(0))
                            ResizeChapterColumns()
                        Else
                            stringX = ""
                            stringX = "File extension was not recognized." & vbCrLf & vbCrLf
                            stringX &= "Please specify a valid chapter file." & vbCrLf
                            MessageBoxEx.MyMsgBox(stringX, MsgBoxStyle.Exclamation, "Chapter Import Error")

                        End If

                    End If
                Else
                    ImportChapters(s(0))

                End If

            End If

            TopMost = True
            Application.DoEvents()
            TopMost = False

        End If

    End Sub

    ''' <summary>
    ''' Only file drops are accepted, and they are shown with the copy cursor. All other drag data
    ''' is refused.
    ''' </summary>
    Private Sub ChaptersGridView_DragEnter(sender As Object, e As DragEventArgs) Handles ChaptersGridView.DragEnter

        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If

    End Sub

    ''' <summary>
    ''' A double-click on a row header is handed to ChaptersGridView_RowHeaderMouseDoubleClick. Mono
    ''' never raises RowHeaderMouseDoubleClick; both .NET and Mono raise MouseDoubleClick there.
    ''' </summary>
    Private Sub ChaptersGridView_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ChaptersGridView.MouseDoubleClick
        Dim Hit As DataGridView.HitTestInfo = ChaptersGridView.HitTest(e.X, e.Y)
        If Hit.Type = DataGridViewHitTestType.RowHeader Then
            ChaptersGridView_RowHeaderMouseDoubleClick(sender, New DataGridViewCellMouseEventArgs(-1, Hit.RowIndex, e.X, e.Y, e))
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking a row header jumps playback to that chapter and resumes play. The jump is
    ''' skipped while any chapter cell has error text or no movie is loaded.
    ''' </summary>
    Private Sub ChaptersGridView_RowHeaderMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)

        If AutoBuildInProcess = True Then
            Exit Sub
        End If

        Try

            'If project does not have Chapter Errors and a movie is loaded, allow Jump to Chapter
            If ChapterGridErrorTextExists() = False Then

                If Not AxQTControl2.Movie Is Nothing Then

                    'Only run when Chapters exist
                    If AxQTControl2.Movie.Duration > 0 Then
                        ' QuickTime chapters are numbered from 1, so grid row n maps to chapter n
                        ' + 1. The row must fall inside the movie's chapter count.
                        If AxQTControl2.Movie.Chapters.Count > 0 And (e.RowIndex + 1 <= AxQTControl2.Movie.Chapters.Count) And (e.RowIndex >= 0) Then
                            AxQTControl2.Movie.Pause()
                            'Move player (and thus chapter mark track) to appropriate time
                            AxQTControl2.Movie.GoToChapter(e.RowIndex + 1)
                            ' The label is refreshed from the movie's actual time after the jump,
                            ' converted with the movie's own timescale.
                            TimeLabel.Text = GetTimeCodeFromLength(AxQTControl2.Movie.Time, AxQTControl2.Movie.TimeScale).Substring(0, 8)
                            AxQTControl2.Movie.Play()
                            ' Playback has resumed, so the play/pause button switches to its pause
                            ' images.
                            PlayerPlayPauseControlsButton.ImageList = PauseImageList
                        End If
                    End If

                End If

            End If

        Catch COMex As COMException
            'Some kind of error from Apple Quicktime object occured
        End Try

    End Sub

    ''' <summary>
    ''' Compares two cells as timecodes when both are valid timecodes, and as strings otherwise.
    ''' Ties are broken by chapter name, so two chapters at the same time sort alphabetically.
    ''' Handled must be True for the grid to use this result instead of its own comparison.
    ''' </summary>
    Private Sub ChaptersGridView_SortCompare(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewSortCompareEventArgs) Handles ChaptersGridView.SortCompare

        If ValidateTimeString(e.CellValue1) And ValidateTimeString(e.CellValue2) Then
            e.SortResult = CompareTimeCodes(e.CellValue1.ToString, e.CellValue2.ToString)

        Else
            e.SortResult = String.Compare(e.CellValue1.ToString, e.CellValue2.ToString)

        End If

        If e.SortResult = 0 Then
            e.SortResult = String.Compare(ChaptersGridView.Rows(e.RowIndex1).Cells(CDGVChapterNameIndex).Value.ToString, ChaptersGridView.Rows(e.RowIndex2).Cells(CDGVChapterNameIndex).Value.ToString)
        End If

        e.Handled = True

    End Sub

    ''' <summary>
    ''' After each sort, the serial column is renumbered and each row's sequence is reset to a
    ''' running count within its own type. For example, types F, V, F, U get sequences 1, 1, 2, 1. A
    ''' row with any other type is changed to "U" and counted with the user rows.
    ''' </summary>
    Private Sub ChaptersGridView_Sorted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChaptersGridView.Sorted

        Dim FileKeyCounter As Integer = 0
        Dim UserKeyCounter As Integer = 0
        Dim ImportKeyCounter As Integer = 0
        Dim VarKeyCounter As Integer = 0
        Dim gridRow As DataGridViewRow

        'Reset the row serial number column
        If InputFilesGridView.RowCount > 0 Then
            For Each gridRow In ChaptersGridView.Rows

                'Repair Row Number
                gridRow.Cells(CDGVNumberIndex).Value = gridRow.Index + 1

                Select Case CStr(gridRow.Cells(CDGVChapterTypeIndex).Value)

                    Case "F"
                        FileKeyCounter = FileKeyCounter + 1
                        gridRow.Cells(CDGVSequenceIndex).Value = FileKeyCounter

                    Case "U"
                        UserKeyCounter = UserKeyCounter + 1
                        gridRow.Cells(CDGVSequenceIndex).Value = UserKeyCounter

                    Case "I"
                        ImportKeyCounter = ImportKeyCounter + 1
                        gridRow.Cells(CDGVSequenceIndex).Value = ImportKeyCounter

                    Case "V"
                        VarKeyCounter = VarKeyCounter + 1
                        gridRow.Cells(CDGVSequenceIndex).Value = VarKeyCounter

                    Case Else
                        gridRow.Cells(CDGVChapterTypeIndex).Value = "U"
                        UserKeyCounter = UserKeyCounter + 1
                        gridRow.Cells(CDGVSequenceIndex).Value = UserKeyCounter

                End Select

            Next

        End If

    End Sub


    ''' <summary>
    ''' Splits the dotted outline and adds one at the requested level. Deeper levels are dropped,
    ''' and a new level starts at 1. A level of 0, or one deeper than the existing parts plus one,
    ''' returns "#LEVEL!".
    ''' </summary>
    Private Function NextOutline(ByVal iLevel As Integer, ByVal sLastOutline As String) As String
        ' ****************************************************************************
        ' Use  : Return the next outline value
        ' Input: iLevel      : outline level to increment
        '        sLastOutline: string containing the previous outline value
        ' Return: sLastOutline: string containing the incremented outline
        ' ****************************************************************************
        Dim iCounters() As Integer
        Dim sCounters() As String

        iCounters = New Integer() {1, 1, 2, 2, 1, 1}
        ' The leading "." makes element 0 empty, so sCounters(n) holds outline level n. For
        ' example, "1.3" becomes {"", "1", "3"}.
        sCounters = Split("." & sLastOutline, ".")

        If iLevel = 0 Or iLevel > UBound(sCounters) + 1 Then ' did we exceed the limit
            NextOutline = "#LEVEL!"
        Else 'the outline level number is OK
            ' For "1.3" at level 1, the array is cut to {"", "1"}, so the result is "2" and the
            ' ".3" is gone.
            ReDim Preserve sCounters(iLevel) ' drop off any higher levels

            ' A level one deeper than the input is new and empty. For "1.3" at level 3, it is set
            ' to 0 and then bumped, giving "1.3.1".
            If Len(sCounters(iLevel)) = 0 Then ' if the next level is empty
                sCounters(iLevel) = "0" ' make it a 0
            End If

            ' The integer sum goes back into the string array by implicit conversion. For "1.3" at
            ' level 2, "3" becomes "4".
            sCounters(iLevel) = CInt(sCounters(iLevel)) + 1 ' bump our desired level
            ' Join puts back the leading "." from element 0, and Mid from position 2 removes it,
            ' so "1.3" at level 2 returns "1.4".
            NextOutline = Mid(Join(sCounters, "."), 2)
        End If
    End Function


End Class
