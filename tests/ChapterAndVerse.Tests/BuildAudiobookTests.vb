' Builds audiobooks through the main window and checks the written file with ffprobe and by
' reading its raw bytes. MakeAudio makes the test media, Run acts on the window on its own thread,
' and Answering presses the given buttons on each dialog a step raises and returns the dialogs
' seen. Probe, Chapters and Seconds turn the ffprobe report and the chapter grid into the same
' "seconds|title" strings, so the two compare directly. After reads bytes that follow a name in
' the file.
Imports Xunit

''' <summary>
''' The shared "MainForm" collection makes xUnit run these tests one after another with the other
''' window tests, never in parallel, since they share one window and its settings.
''' </summary>
<Collection("MainForm")>
Public Class BuildAudiobookTests

    ''' <summary>Runs ffprobe on a file and returns its report of chapters, format and streams.</summary>
    Private Shared Function Probe(ByVal path As String) As String
        ' The path is quoted so a name with spaces such as "My Book.m4b" reaches ffprobe as one
        ' argument. Output is read to the end before WaitForExit, so a long report cannot fill the
        ' pipe and stall the process.
        Dim p = Process.Start(New ProcessStartInfo("ffprobe", "-v error -show_chapters -show_format -show_streams """ & path & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim text = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return text
    End Function

    ''' <summary>Start time (to the millisecond the grid holds) and title of each chapter in an ffprobe report.</summary>
    Private Shared Function Chapters(ByVal report As String) As List(Of String)
        ' Each match skips lazily from a [CHAPTER] header to its start_time, then to its title
        ' tag. For example, start_time=6.000000 with TAG:title=Storm gives "6.000|Storm". The
        ' invariant culture keeps the decimal point a dot on any locale.
        Return Text.RegularExpressions.Regex.Matches(report, "\[CHAPTER\]\n(?:.*\n)*?start_time=(\S+)\n(?:.*\n)*?TAG:title=(.*)\n").Cast(Of Text.RegularExpressions.Match).Select(Function(m) Double.Parse(m.Groups(1).Value, Globalization.CultureInfo.InvariantCulture).ToString("0.000", Globalization.CultureInfo.InvariantCulture) & "|" & m.Groups(2).Value).ToList()
    End Function

    Private Shared Function Seconds(ByVal timeCode As Object) As String
        Return TimeSpan.Parse(CStr(timeCode), Globalization.CultureInfo.InvariantCulture).TotalSeconds.ToString("0.000", Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>The count bytes that lie offset bytes after the first place the name is written.</summary>
    Private Shared Function After(ByVal bytes As Byte(), ByVal name As String, ByVal offset As Integer, ByVal count As Integer) As Byte()
        ' ASCII decoding gives one character per byte, so the character index found here is also
        ' the name's byte offset in the file.
        Dim at = Text.Encoding.ASCII.GetString(bytes).IndexOf(name, StringComparison.Ordinal)
        ' Example: with "covr" at index 100 and offset 0, this returns bytes 104 to 107.
        Return bytes.Skip(at + name.Length + offset).Take(count).ToArray()
    End Function

    ''' <summary>Builds the book with the Build button, answering the save dialog with Save.</summary>
    Private Shared Function Build() As List(Of String)
        Return Answering("Save", Sub() Run(Sub(f) f.SaveAudiobookButton.PerformClick()))
    End Function

    <Fact>
    Public Sub BuildWritesChaptersImagesAndTags()
        Dim out = IO.Path.Combine(IO.Path.GetTempPath(), "cv-tests", "out")
        IO.Directory.CreateDirectory(out)
        Dim meta = IO.Path.Combine(IO.Path.GetTempPath(), "cv-tests", "chapters.txt")
        IO.File.WriteAllText(meta, ";FFMETADATA1" & vbLf & "[CHAPTER]" & vbLf & "TIMEBASE=1/1000" & vbLf & "START=0" & vbLf & "END=6000" & vbLf & "title=Prologue" & vbLf &
                             "[CHAPTER]" & vbLf & "TIMEBASE=1/1000" & vbLf & "START=6000" & vbLf & "END=20000" & vbLf & "title=Storm" & vbLf)
        Dim first = MakeAudio("a-book.m4a", 20, "-f ffmetadata -i """ & meta & """ -map 0 -map_chapters 1 -c:a aac -b:a 64k")
        ' An opaque block set as the first input's encoding parameters; the built book must carry
        ' the same bytes.
        Dim params As Byte() = {&H76, &H65, &H72, &H73, 0, 0, 0, 1, &H61, &H63, &H62, &H66, 0, 0, 0, 1, &H62, &H72, &H61, &H74, 0, 0, &HFA, 0}
        Dim h = ChapterAndVerse.libmp4v2.MP4Modify(first, 0, 0)
        ChapterAndVerse.libmp4v2.MP4SetEncodingParams(h, params)
        ChapterAndVerse.libmp4v2.MP4Close(h)
        Dim second = MakeAudio("b-book.m4a", 15)
        Dim third = MakeAudio("c-book.m4a", 12.5)
        Dim cover = MakeAudio("cover.jpg", 1, "-f lavfi -i testsrc=s=320x240 -map 1 -frames:v 1")
        Dim picture = MakeAudio("picture.png", 1, "-f lavfi -i testsrc=s=400x200 -map 1 -frames:v 1")
        Dim book = IO.Path.Combine(out, "My Book.m4b")
        ' Deleted so the first build raises no overwrite question; only one dialog is expected.
        IO.File.Delete(book)
        Run(Sub(f)
                ' The output folder is fixed to out, so Save alone writes out/My Book.m4b. Adding
                ' to the library is switched off.
                ChapterAndVerse.My.Settings.TrackLastUsedOutputDirectory = False
                ChapterAndVerse.My.Settings.InitialOutputDirectory = out
                ChapterAndVerse.My.Settings.AddToiTunes = "False"
                f.InputFilesGridView.Rows.Clear()
                f.ChaptersGridView.Rows.Clear()
                f.ExtractFromFilesCheckBox.Checked = True
            End Sub)
        Answering("OK", Sub() CallMember("AddFiles", New Object() {New String() {first, second, third}}))
        Run(Sub(f)
                f.TabControlEX1.SelectTab(f.ChapterTab)
                f.IntervalNumericUpDown.Value = 0.5D
                f.AddChapAtIntervalsButton.PerformClick()
                f.AddChapButton.PerformClick()
                Dim row = f.ChaptersGridView.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(1).Value) = "")
                ' Each cell is edited through BeginEdit and the editing control, so the grid's own
                ' end-of-edit handling runs. The blank row is put at 41.250 seconds, inside the
                ' 47.5-second book.
                For Each cell In {New With {.Column = 1, .Text = "00:00:41.250"}, New With {.Column = 2, .Text = "By Hand"}}
                    f.ChaptersGridView.CurrentCell = row.Cells(cell.Column)
                    f.ChaptersGridView.BeginEdit(True)
                    f.ChaptersGridView.EditingControl.Text = cell.Text
                    f.ChaptersGridView.EndEdit()
                Next
                f.NameTextBox.Text = "My Book" : f.ArtistTextBox.Text = "An Artist" : f.AlbumTextBox.Text = "An Album"
                f.ComposerTextBox.Text = "A Composer" : f.CommentsTextBox.Text = "Some comments – ünïcödé" : f.AlbumArtistTextBox.Text = "Album Artist"
                ' Genre is left empty, yet the report must show genre=Audiobook.
                f.GroupingTextBox.Text = "A Group" : f.CopyrightTextBox.Text = "(c) 2026" : f.GenreComboBox.Text = ""
                f.YearTextBox.Text = "2026" : f.TrackNTextBox.Text = "2" : f.TrackMTextBox.Text = "5" : f.DiscNTextBox.Text = "1" : f.DiscMTextBox.Text = "3"
                f.LoadArtwork(cover)
            End Sub)
        CallMember("AddChapterImage", 1, picture)
        ' The grid before the build, as "seconds|title" strings, is the chapter list every later
        ' comparison expects.
        Dim grid = Run(Function(f) f.ChaptersGridView.Rows.Cast(Of DataGridViewRow).Select(Function(r) Seconds(r.Cells(1).Value) & "|" & CStr(r.Cells(2).Value)).ToList())
        ' Column 3 must hold exactly these four distinct values, in first-seen order.
        Assert.Equal({"I", "F", "V", "U"}, Run(Function(f) f.ChaptersGridView.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(3).Value)).Distinct().ToArray()))
        Dim dialogs = Build()
        Assert.Equal(1, dialogs.Count)
        Assert.StartsWith("Choose Output File And Location", dialogs(0))
        Dim report = Probe(book)
        Assert.Equal(grid, Chapters(report))
        ' Chapter times here are in 1/44100 units; the second build expects 1/1000.
        Assert.Contains("[CHAPTER]" & vbLf & "id=0" & vbLf & "time_base=1/44100" & vbLf, report)
        For Each tag In {"title=My Book", "artist=An Artist", "album=An Album", "composer=A Composer", "comment=Some comments – ünïcödé", "album_artist=Album Artist",
                         "grouping=A Group", "copyright=(c) 2026", "genre=Audiobook", "date=2026", "track=2/5", "disc=1/3", "media_type=2", "encoder=Chapter and Verse V 1.5"}
            Assert.Contains("TAG:" & tag & vbLf, report)
        Next
        Assert.Contains("DISPOSITION:attached_pic=1", report)
        ' The jpeg stream must report 300x300, not the 320x240 that cover.jpg was made at,
        ' followed later by nb_frames=6.
        Assert.Matches("codec_tag_string=jpeg\n(.*\n)*width=300\nheight=300\n(.*\n)*nb_frames=6\n", report)
        Dim bytes = IO.File.ReadAllBytes(book)
        ' The expected value is the length of the window's image file plus 16. BitConverter gives
        ' little-endian bytes on a little-endian machine, so they are reversed to compare with the
        ' big-endian field after "covr".
        Dim coverLength = 16 + CInt(New IO.FileInfo(Run(Function(f) f.MyImageFileName)).Length)
        Assert.Equal(BitConverter.GetBytes(coverLength).Reverse(), After(bytes, "covr", 0, 4))
        Assert.Equal(params, After(bytes, "Encoding Params", 16, params.Length))
        ' The four bytes 26 bytes after "esds" must equal the last four bytes of the block set
        ' above.
        Assert.Equal(New Byte() {0, 0, &HFA, 0}, After(bytes, "esds", 26, 4))
        ' Again onto the same name, with chapters in milliseconds: the same chapter times.
        Run(Sub(f) ChapterAndVerse.My.Settings("UseAudioTimescaleForChapters") = False)
        ' Finally turns the setting back on even if the build throws, so later tests see it on.
        Try
            Build()
        Finally
            Run(Sub(f) ChapterAndVerse.My.Settings("UseAudioTimescaleForChapters") = True)
        End Try
        report = Probe(book)
        Assert.Equal(grid, Chapters(report))
        Assert.Contains("[CHAPTER]" & vbLf & "id=0" & vbLf & "time_base=1/1000" & vbLf, report)
        ' The book as an input shows its chapters again.
        Run(Sub(f) f.InputFilesGridView.Rows.Clear())
        ' The extract box is still ticked, so adding the built book fills the grid from its own
        ' chapters.
        Answering("OK", Sub() CallMember("AddFiles", New Object() {New String() {book}}))
        Assert.Equal(grid, Run(Function(f) f.ChaptersGridView.Rows.Cast(Of DataGridViewRow).Select(Function(r) Seconds(r.Cells(1).Value) & "|" & CStr(r.Cells(2).Value)).ToList()))
    End Sub

    <Fact>
    Public Sub BuildOntoAnInputAsksForiTunesAndRefusesALockedOutput()
        Dim first = MakeAudio("onto.m4b", 3)
        Dim second = MakeAudio("onto-2.m4a", 2)
        ' Each call makes a new application object through COM and counts the library's tracks,
        ' for before-and-after comparison.
        Dim library = Function() New iTunesLib.iTunesApp().LibraryPlaylist.Tracks.Count
        Dim added = library()
        Run(Sub(f)
                ChapterAndVerse.My.Settings.TrackLastUsedOutputDirectory = False
                ChapterAndVerse.My.Settings.InitialOutputDirectory = IO.Path.GetDirectoryName(first)
                ChapterAndVerse.My.Settings.AddToiTunes = "Ask"
                f.InputFilesGridView.Rows.Clear()
                f.ChaptersGridView.Rows.Clear()
            End Sub)
        Answering("OK", Sub() CallMember("AddFiles", New Object() {New String() {first, second}}))
        Run(Sub(f) f.NameTextBox.Text = "onto")
        ' Onto the first input (answering the overwrite question too), then No to iTunes.
        Dim dialogs = Answering("Save|OK|No", Sub() Run(Sub(f) f.SaveAudiobookButton.PerformClick()))
        Assert.Contains(dialogs, Function(d) d.StartsWith("Add to iTunes?: Do you want to add the"))
        Assert.Equal(added, library())
        ' The output replaced the first input with both inputs' 3 + 2 = 5 seconds.
        Assert.Contains("duration=5.0", Probe(first))
        ' The inputs are now the 5-second onto.m4b and the 2-second second file, so duration over
        ' timescale is about 7 seconds.
        Assert.InRange(Run(Function(f) f.AxQTControl2.Movie.Duration / f.AxQTControl2.Movie.TimeScale), 7.0, 7.2) ' the virtual book rebuilt
        ' Yes adds it.
        Answering("Save|OK|Yes", Sub() Run(Sub(f) f.SaveAudiobookButton.PerformClick()))
        Assert.Equal(added + 1, library())
        ' A locked output is refused with the code's message and left as it was.
        Dim locked = IO.Path.ChangeExtension(second, ".m4b")
        IO.File.Copy(second, locked, True)
        Run(Sub(f) f.NameTextBox.Text = "onto-2")
        Dim before = IO.File.ReadAllBytes(locked)
        ' FileShare.None makes every other open of the file fail until the Using block ends, so
        ' the build meets a locked output.
        Using lock As New IO.FileStream(locked, IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None)
            dialogs = Answering("Save|OK", Sub() Run(Sub(f) f.SaveAudiobookButton.PerformClick()))
        End Using
        Assert.Contains(dialogs, Function(d) d.StartsWith("Save Audiobook Error: Unable to overwrite the existing output file."))
        Assert.Equal(before, IO.File.ReadAllBytes(locked))
        Assert.Equal("Ready", Run(Function(f) f.StatusBarLabel.Text))
    End Sub

End Class
