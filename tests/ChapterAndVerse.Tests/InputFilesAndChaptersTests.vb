' Tests the main window's input list, chapter grid and player as a user drives them, through
' clicks, cell edits, drops and key presses, then reads the grids and player back. Each test
' begins with Start, which clears the project, sets naming, numbering and sort options to known
' values, and adds the given files. Files and Chapters read columns of the two grids, and Time
' reads the player's position. Steps the window finishes later are followed by a sleep before
' checking.
Imports System.Reflection
Imports Xunit

''' <summary>The main window's jobs on input files, chapters and the player, run as a user runs them.</summary>
<Collection("MainForm")>
Public Class InputFilesAndChaptersTests

    Private Shared ReadOnly Dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "cv-tests")

    ''' <summary>A new project with the given files added.</summary>
    Private Shared Sub Start(ByVal ParamArray files() As String)
        ' ClearAll runs before the options are set, so every test starts from the same prefix,
        ' numbering and ascending sort.
        CallMember("ClearAll")
        Run(Sub(f)
                f.ExtractFromFilesCheckBox.Checked = False
                f.IndependentRadioButton.Checked = True
                f.InputFilePrefixComboBox.Text = "Chapter"
                f.AscendingRadioButton.Checked = True
            End Sub)
        If files.Length > 0 Then Answering("OK", Sub() CallMember("AddFiles", New Object() {files}))
    End Sub

    Private Shared Function Files(ByVal index As Integer) As List(Of String)
        Return Run(Function(f) f.InputFilesGridView.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(index).Value)).ToList())
    End Function

    Private Shared Function Chapters(Optional ByVal index As Integer = -1) As List(Of String)
        ' The default of -1 gives "start name" per row, such as "00:00:04.000 Chapter 2"; any
        ' other index returns that column alone.
        Return Run(Function(f) f.ChaptersGridView.Rows.Cast(Of DataGridViewRow).Select(Function(r) If(index >= 0, CStr(r.Cells(index).Value), CStr(r.Cells(1).Value) & " " & CStr(r.Cells(2).Value))).ToList())
    End Function

    ''' <summary>Shows the chapters tab, whose buttons act only while it shows.</summary>
    Private Shared Sub OnChapters()
        Run(Sub(f) f.TabControlEX1.SelectedIndex = 1)
    End Sub

    Private Shared Function Time() As Integer
        ' Read in milliseconds by these tests, for example 5000 for 00:00:05.
        Return Run(Function(f) f.AxQTControl2.Movie.Time)
    End Function

    <Fact>
    Public Sub AddFilesSortsListsLengthsAndMakesOneChapterPerFile()
        Start(MakeAudio("b.m4a", 7), MakeAudio("a.m4a", 4))
        Assert.Equal({"a.m4a", "b.m4a"}, Files(1).Select(AddressOf IO.Path.GetFileName))
        Assert.Equal({"4000", "7000"}, Files(2))
        Assert.Equal({"00:00:00.000 Chapter 1", "00:00:04.000 Chapter 2"}, Chapters())
        Assert.Equal("00:00:11", Run(Function(f) f.TotalTimeLabel.Text))
        Assert.Equal(11000, Run(Function(f) f.AxQTControl2.Movie.Duration))
    End Sub

    <Fact>
    Public Sub DroppedFolderIsAddedInDescendingOrderAfterTheDropTimer()
        IO.Directory.CreateDirectory(IO.Path.Combine(Dir, "drop"))
        Dim a = MakeAudio("drop/a.m4a", 2), b = MakeAudio("drop/b.m4a", 3)
        Start()
        Run(Sub(f) f.DescendingRadioButton.Checked = True)
        Dim data As New DataObject(DataFormats.FileDrop, New String() {IO.Path.GetDirectoryName(a)})
        CallMember("InputFilesGridView_DragDrop", Nothing, New DragEventArgs(data, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
        ' Files from a drop are added after a timer, so the test waits before checking the
        ' descending order.
        Threading.Thread.Sleep(1500)
        Assert.Equal({b, a}, Files(1))
    End Sub

    <Fact>
    Public Sub WavIsConvertedListedInTheSummaryAndAddedAsM4a()
        Dim wav = MakeAudio("conv.wav", 3, "")
        ' Removes any m4a left by an earlier run so the wav is converted again.
        IO.File.Delete(IO.Path.ChangeExtension(wav, ".m4a"))
        Start()
        Dim shown = Answering("Yes - Convert", Sub() CallMember("AddFiles", New Object() {New String() {wav}}))
        ' The iTunes stand-in writes its preferences at its first start only: the program asks to add again.
        If shown.Any(Function(s) s.StartsWith("Settings Update Error")) Then Answering("Yes - Convert", Sub() CallMember("AddFiles", New Object() {New String() {wav}}))
        Assert.StartsWith("Audio Encoding Error Summary", shown(0))
        Assert.Equal("conv.wav", Run(Function(f) CStr(ChapterAndVerse.My.MyProject.Forms.SummaryForm.MyDataGridView1.Rows(0).Cells(1).Value)))
        ' Backslashes become slashes so that GetFileName splits the path where the separator is
        ' '/'.
        Assert.Equal("conv.m4a", IO.Path.GetFileName(Files(1).Single().Replace("\", "/")))
        Assert.Equal("3000", Files(2).Single())
    End Sub

    <Fact>
    Public Sub LongBookShowsTheSizeWarning()
        Start()
        Dim a = MakeAudio("long.m4a", 2)
        Dim old = ChapterAndVerse.My.Settings.MaxSamplesWarningLength
        ' A limit of 1000 is low enough that the 2-second file exceeds it. Finally restores the
        ' old limit.
        ChapterAndVerse.My.Settings("MaxSamplesWarningLength") = 1000
        Try
            Dim shown = Answering("OK", Sub() CallMember("AddFiles", New Object() {New String() {a}}))
            Assert.Contains(shown, Function(s) s.StartsWith("Audio Duration Warning"))
        Finally
            ChapterAndVerse.My.Settings("MaxSamplesWarningLength") = old
        End Try
    End Sub

    <Fact>
    Public Sub RemoveFileRebuildsChaptersAndNewProjectAsksToSave()
        Start(MakeAudio("a.m4a", 4), MakeAudio("b.m4a", 7))
        Run(Sub(f)
                f.InputFilesGridView.ClearSelection()
                f.InputFilesGridView.Rows(0).Selected = True
                f.DeleteButton.PerformClick()
            End Sub)
        Assert.Equal({"7000"}, Files(2))
        Assert.Equal("00:00:07", Run(Function(f) f.TotalTimeLabel.Text))
        ' New Project raises exactly one question; answering No leaves both grids empty.
        Assert.Single(Answering("No", Sub() Run(Sub(f) f.NewProjectToolStripMenuItem.PerformClick())))
        Assert.Equal(0, Run(Function(f) f.InputFilesGridView.RowCount + f.ChaptersGridView.RowCount))
    End Sub

    <Fact>
    Public Sub MoveDownAndHeaderSortRebuildChaptersAndBook()
        Start(MakeAudio("a.m4a", 4), MakeAudio("b.m4a", 7))
        Run(Sub(f)
                f.InputFilePrefixComboBox.Text = "<Filename>"
                f.InputFilesGridView.ClearSelection()
                f.InputFilesGridView.Rows(0).Selected = True
                f.DownButton.PerformClick()
            End Sub)
        ' The rebuild after the move finishes later, hence the wait.
        Threading.Thread.Sleep(2500)
        ' After a moves down, b starts at 0 and a at 7 seconds; the total stays 11 seconds.
        Assert.Equal({"00:00:00.000 b", "00:00:07.000 a"}, Chapters())
        Assert.Equal(11000, Run(Function(f) f.AxQTControl2.Movie.Duration))
        For Each direction In {"b", "a"} ' descending after the ascending add, then ascending
            ' Each call is a left click on column 1's header. The first click reverses the
            ' ascending add, and the second restores it.
            CallMember("InputFilesGridView_ColumnHeaderMouseClick", Nothing, New DataGridViewCellMouseEventArgs(1, -1, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
            Assert.Equal(direction, IO.Path.GetFileNameWithoutExtension(Files(1)(0)))
        Next
        Assert.Equal({"00:00:00.000 a", "00:00:04.000 b"}, Chapters())
    End Sub

    <Fact>
    Public Sub ChaptersAreNamedByPrefixAndNumbering()
        Start(MakeAudio("a.m4a", 4, "-metadata title=Alpha -c:a aac"), MakeAudio("b.m4a", 7, "-metadata title=Beta -c:a aac"))
        Run(Sub(f) f.InputFilePrefixComboBox.SelectedItem = "<Metadata Title #>")
        Assert.Equal("00:00:00.000 Alpha 1", Chapters()(0))
        Run(Sub(f) f.IntervalNumericUpDown.Value = 0.1D)
        OnChapters()
        ' The 0.1 interval adds one chapter, at 6 seconds inside the second file. Outline
        ' numbering then names it 2.1, under Beta 2.
        Run(Sub(f) f.AddChapAtIntervalsButton.PerformClick())
        Run(Sub(f) f.OutlineRadioButton.Checked = True)
        Assert.Equal({"00:00:00.000 Alpha 1", "00:00:04.000 Beta 2", "00:00:06.000 Interval 2.1"}, Chapters())
    End Sub

    <Fact>
    Public Sub ChaptersAndTheirImagesAreExtractedFromFiles()
        Dim meta = IO.Path.Combine(Dir, "chapters.txt")
        IO.File.WriteAllLines(meta, {";FFMETADATA1", "[CHAPTER]", "TIMEBASE=1/1000", "START=0", "END=3000", "title=One", "[CHAPTER]", "TIMEBASE=1/1000", "START=3000", "END=6000", "title=Two"})
        MakeAudio("i_%03d.jpg", 1, "-f lavfi -i color=red:s=64x48 -map 1 -frames:v 2")
        ' At a frame rate of 1/3, each of the two images lasts 3 seconds, one per chapter. They
        ' are copied as a video stream into a mov file with the chapters.
        Dim book = MakeAudio("z.m4b", 6, "-framerate 1/3 -i """ & Dir & "/i_%03d.jpg"" -f ffmetadata -i """ & meta & """ -map 0 -map 1 -map_chapters 2 -c:a aac -c:v copy -f mov")
        Start(MakeAudio("a.m4a", 4), book)
        ChapterAndVerse.My.Settings.SaveExtractedImages = "True"
        Run(Sub(f) f.ExtractFromFilesCheckBox.Checked = True)
        ' Behind a 4-second file, the book's chapters shift by 4: One at 4 and Two at 3 + 4 = 7
        ' seconds.
        Assert.Equal({"00:00:00.000 Chapter 1", "00:00:04.000 One", "00:00:07.000 Two"}, Chapters())
        Start()
        Run(Sub(f) f.ExtractFromFilesCheckBox.Checked = True)
        Answering("OK", Sub() CallMember("AddFiles", New Object() {New String() {book}}))
        Assert.Equal({"00:00:00.000 One", "00:00:03.000 Two"}, Chapters())
        ' With SaveExtractedImages on, each image is saved beside the book and its path goes in
        ' column 8, while column 7 holds the image.
        Assert.Equal({IO.Path.Combine(Dir, "z_Chapter_Image_1.jpg"), IO.Path.Combine(Dir, "z_Chapter_Image_2.jpg")}, Chapters(8))
        Assert.IsAssignableFrom(Of Image)(Run(Function(f) f.ChaptersGridView.Rows(1).Cells(7).Value))
        OnChapters()
        Run(Sub(f) f.ClearAllChapterImagesButton.PerformClick())
        Assert.Equal({"", ""}, Chapters(8))
    End Sub

    <Fact>
    Public Sub EditedStartTimeIsRelativeToTheRowAboveAndChecked()
        Start(MakeAudio("a.m4a", 20))
        OnChapters()
        Run(Sub(f) f.AddChapButton.PerformClick())
        Dim edit = Sub(text As String) Run(Sub(f)
                                               f.ChaptersGridView.CurrentCell = f.ChaptersGridView.Rows(1).Cells(1)
                                               f.ChaptersGridView.BeginEdit(True)
                                               f.ChaptersGridView.EditingControl.Text = text
                                               f.ChaptersGridView.EndEdit()
                                           End Sub)
        ' A leading + counts from the row above: 0 + 5 seconds gives 00:00:05.000.
        edit("+00:00:05")
        Assert.Equal("00:00:05.000", Chapters(1)(1))
        ' One minute is past the 20-second length, so the edit is flagged.
        edit("00:01:00.000")
        Assert.Equal("Start Time must be less than length of audiobook.", Run(Function(f) f.ChaptersGridView.Rows(1).Cells(1).ErrorText))
    End Sub

    <Fact>
    Public Sub ChapterPropertiesSetPrefixAndNumbering()
        Start(MakeAudio("a.m4a", 4), MakeAudio("b.m4a", 7))
        OnChapters()
        Run(Sub(f)
                Dim dialog = ChapterAndVerse.My.MyProject.Forms.ChapterProperties
                ' The timer ticks on the window thread while the menu click opens the dialog. On
                ' its first tick with the dialog visible, it disposes itself, fills the dialog and
                ' presses OK.
                Dim timer As New Timer With {.Interval = 200}
                AddHandler timer.Tick, Sub()
                                           If Not dialog.Visible Then Return
                                           timer.Dispose()
                                           dialog.UseCustomRadioButton.Checked = True
                                           dialog.CustomChapterPrefixComboBox.Text = "Part"
                                           dialog.StartNewListRadioButton.Checked = True
                                           dialog.ChapterNumberingValueNumericUpDown.Value = 5
                                           dialog.OkButton.PerformClick()
                                       End Sub
                timer.Start()
                f.ChaptersGridView.CurrentCell = f.ChaptersGridView.Rows(1).Cells(1)
                f.SetChapterPropertiesToolStripMenuItem.PerformClick()
            End Sub)
        Assert.Equal({"00:00:00.000 Chapter 1", "00:00:04.000 Part 5"}, Chapters())
    End Sub

    <Fact>
    Public Sub ChaptersAddedAndMovedToNowWhilePlaying()
        Start(MakeAudio("a.m4a", 20))
        Run(Sub(f) f.AxQTControl2.Movie.Time = 5000)
        Run(Sub(f) f.AddNowButton.PerformClick())
        Assert.Equal({"00:00:00.000 Start", "00:00:05.000 Time (00:00:05.000)"}, Chapters())
        ChapterAndVerse.My.Settings.AdjustForOvershoot = True
        ChapterAndVerse.My.Settings.OvershootAdjustment = 500
        ' With a 500 overshoot adjustment, moving to 6000 gives 6000 − 500 = 5500, shown as
        ' 00:00:05.500.
        Run(Sub(f) f.AxQTControl2.Movie.Time = 6000)
        Run(Sub(f) f.MoveChapterToNowButton.PerformClick())
        Assert.Equal("00:00:05.500", Chapters(1)(1))
    End Sub

    <Fact>
    Public Sub ChaptersExportedToCsvImportBackByDrop()
        Start(MakeAudio("a.m4a", 20))
        Dim csv = IO.Path.Combine(Dir, "chapters.csv")
        Run(Sub(f) f.IntervalNumericUpDown.Value = 0.1D)
        OnChapters()
        Run(Sub(f) f.AddChapAtIntervalsButton.PerformClick())
        Run(Sub(f)
                ' Quotes in the name test that the CSV round trip keeps them; UpdateChapterTrack
                ' applies the edit.
                f.ChaptersGridView.Rows(1).Cells(f.CDGVChapterNameIndex).Value = "A ""Quoted"" Name"
                f.UpdateChapterTrack()
            End Sub)
        Dim before = Chapters()
        CallMember("WriteCSVFileToChaptersGridView", csv)
        Run(Sub(f) f.ClearChapButton.PerformClick())
        Dim data As New DataObject(DataFormats.FileDrop, New String() {csv})
        ' The drop reads the file back into the cleared grid without raising any dialog.
        Assert.Empty(Answering("OK", Sub() CallMember("ChaptersGridView_DragDrop", Run(Function(f) f.ChaptersGridView), New DragEventArgs(data, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))))
        Assert.Equal(before, Chapters())
    End Sub

    <Fact>
    Public Sub PlayerPlaysAndJumpsBetweenChapters()
        Start(MakeAudio("a.m4a", 4), MakeAudio("b.m4a", 7))
        Run(Sub(f) f.PlayerPlayPauseControlsButton.PerformClick())
        Threading.Thread.Sleep(1500)
        Assert.NotEqual("00:00:00", Run(Function(f) f.TimeLabel.Text))
        Assert.True(Run(Function(f) f.PlayerTrackBar.Value) > 0)
        Run(Sub(f) f.NextChapButton.PerformClick())
        ' Next jumps to the second chapter at 4 seconds; the range allows for playback continuing.
        Assert.InRange(Time(), 4000, 4500)
        Run(Sub(f) f.PrevChapButton.PerformClick())
        Assert.InRange(Time(), 0, 500)
        OnChapters()
        Dim rowHeader = Run(Function(f) f.ChaptersGridView.GetCellDisplayRectangle(-1, 1, False))
        ' A double-click 5 pixels inside row 1's header jumps to that chapter's start.
        CallMember("ChaptersGridView_MouseDoubleClick", Nothing, New MouseEventArgs(MouseButtons.Left, 2, rowHeader.X + 5, rowHeader.Y + 5, 0))
        Assert.InRange(Time(), 4000, 4500)
        Run(Sub(f) f.PlayerPlayPauseControlsButton.PerformClick())
        Assert.Equal(0.0F, Run(Function(f) f.AxQTControl2.Movie.Rate))
    End Sub

    <Fact>
    Public Sub HiddenMenuKeysDriveThePlayer()
        Start(MakeAudio("a.m4a", 4), MakeAudio("b.m4a", 7))
        ' ProcessCmdKey is private, so it is invoked by reflection with a key-down message for the
        ' window and the key combination.
        Dim press = Sub(keys As Keys) Run(Sub(f) f.GetType().GetMethod("ProcessCmdKey", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, New Object() {Message.Create(f.Handle, &H100, IntPtr.Zero, IntPtr.Zero), keys}))
        press(Keys.Control Or Keys.P)
        Assert.Equal(1.0F, Run(Function(f) f.AxQTControl2.Movie.Rate))
        press(Keys.Control Or Keys.Right)
        Assert.InRange(Time(), 4000, 4500)
        press(Keys.Control Or Keys.Left)
        Assert.InRange(Time(), 0, 500)
        ' Only a range is checked, since the step forward is not fixed here.
        press(Keys.Alt Or Keys.Right)
        Assert.InRange(Time(), 1000, 10000)
        press(Keys.Control Or Keys.P)
        Assert.Equal(0.0F, Run(Function(f) f.AxQTControl2.Movie.Rate))
    End Sub

End Class
