' Drives the program's main window through its own menu items, buttons and private handlers (by
' way of Run, CallMember and Answering) and checks metadata import, XML round trips, artwork
' resizing, project save and reopen, information dialogs, options, recent files and iTunes
' conversion. Input audio comes from ffmpeg and pictures from Picture, all written to a shared
' cv-tests folder in the temp path. The window, its current project and the settings object are
' shared by every test, so most tests begin by starting a new project and answering "No" to
' discard the previous one. Tests that change options set or restore them at the end.
Imports System.IO
Imports Xunit

''' <summary>
''' The main window's jobs on metadata, artwork, projects, information, options and help, run
''' through the program's own handlers on files made with ffmpeg.
''' </summary>
<Collection("MainForm")>
Public Class MetadataAndProjectTests

    ''' <summary>The program's settings; use them on the window's thread only (My.Application is per thread).</summary>
    Private Shared ReadOnly Property Settings As ChapterAndVerse.My.MySettings
        Get
            ' Reads and writes of these settings happen inside Run, so they reach the window
            ' thread's instance.
            Return ChapterAndVerse.My.MySettings.Default
        End Get
    End Property

    ''' <summary>
    ''' Writes a solid blue JPEG of the given size into the shared temp folder, replacing any
    ''' earlier file of that name, and returns its path.
    ''' </summary>
    Private Shared Function Picture(ByVal name As String, ByVal width As Integer, ByVal height As Integer) As String
        Dim file = Path.Combine(Path.GetTempPath(), "cv-tests", name)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        Using image As New Bitmap(width, height)
            Graphics.FromImage(image).Clear(Color.Blue)
            image.Save(file, Imaging.ImageFormat.Jpeg)
        End Using
        Return file
    End Function

    ''' <summary>
    ''' Discards the current project without saving it, then adds the files. Any dialog shown while
    ''' they are added is answered "OK".
    ''' </summary>
    Private Shared Sub NewProjectWith(ByVal ParamArray files() As String)
        Answering("No", Sub() Run(Sub(f) f.NewProjectToolStripMenuItem.PerformClick()))
        ' The array is wrapped so that InvokeMember passes it as the single String() argument of
        ' AddFiles and does not spread it over the ParamArray.
        Answering("OK", Sub() CallMember("AddFiles", New Object() {files}))
    End Sub

    <Fact>
    Public Sub ImportMetadataFromTheSelectedFileFillsTagsAndResizedCover()
        Dim cover = Picture("tag-cover.jpg", 600, 400)
        ' The cover is a second ffmpeg input, copied in as an attached picture. Track 3/9 should
        ' land in the separate track number and track count boxes.
        Dim tagged = MakeAudio("tagged.m4a", 3, "-i """ & cover & """ -map 0 -map 1 -c:a aac -c:v copy -disposition:v attached_pic -metadata title=""My Title"" -metadata artist=""An Artist"" -metadata track=3/9 -metadata date=2019")
        ' A limit of 300 scales the 600x400 cover by 300/600, to 300x200.
        Run(Sub(f) Settings.CoverArtMaxSize = 300)
        NewProjectWith(tagged)
        Run(Sub(f)
                f.TabControlEX1.SelectTab(f.MetadataTab)
                f.ClearAllMetadataButton.PerformClick()
            End Sub)
        ' After clearing, all three boxes are empty, so their joined text is "".
        Assert.Equal("", Run(Function(f) f.NameTextBox.Text & f.ArtistTextBox.Text & f.TrackNTextBox.Text))
        Run(Sub(f) f.ImportMetadataFromFileToolStripMenuItem.PerformClick())
        Assert.Equal("My Title|An Artist|3|9|2019|300 W x 200 H", Run(Function(f) String.Join("|", f.NameTextBox.Text, f.ArtistTextBox.Text, f.TrackNTextBox.Text, f.TrackMTextBox.Text, f.YearTextBox.Text, f.ArtLabel.Text)))
    End Sub

    <Fact>
    Public Sub MetadataExportedToXmlImportsBack()
        ' The name contains angle brackets, so the round trip also covers XML escaping.
        Dim xml = Path.Combine(Path.GetTempPath(), "cv-tests", "metadata.xml")
        Dim cover = Picture("xml-cover.jpg", 100, 100)
        Run(Sub(f)
                f.ClearMetadata()
                f.NameTextBox.Text = "Book <One>"
                f.DiscNTextBox.Text = "2"
                f.LoadArtwork(cover)
            End Sub)
        ' WriteMetadataXML is expected to return an empty string on success.
        Assert.Equal("", CallMember("WriteMetadataXML", xml))
        Run(Sub(f) f.ClearMetadata())
        CallMember("ReadMetadataXML", xml)
        Assert.Equal("Book <One>|2|True", Run(Function(f) String.Join("|", f.NameTextBox.Text, f.DiscNTextBox.Text, f.ArtworkPictureBox.Image IsNot Nothing)))
    End Sub

    <Fact>
    Public Sub ArtworkDroppedOnThePictureIsResizedAsTheOptionsSayAndCleared()
        Dim tall = Picture("drop-tall.jpg", 800, 1200)
        ' With a limit of 200, the 800x1200 picture is scaled by its longer side, 200/1200, which
        ' gives a width of 800/6 = 133.3, shown as 133.
        Run(Sub(f) Settings.CoverArtMaxSize = 200)
        Dim drop As New DataObject(DataFormats.FileDrop, New String() {tall})
        Run(Sub(f) f.ClearMetadata())
        ' The drop handler is called directly with file-drop data holding one path and no sender.
        CallMember("ArtworkPictureBox_DragDrop", Nothing, New DragEventArgs(drop, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
        Assert.Equal("133 W x 200 H", Run(Function(f) f.ArtLabel.Text))
        Run(Sub(f)
                f.TabControlEX1.SelectTab(f.MetadataTab)
                f.ClearArtworkButton.PerformClick()
            End Sub)
        Assert.Null(Run(Function(f) f.ArtworkPictureBox.Image))
        ' Sets the limit back to 300, the value the import test also uses.
        Run(Sub(f) Settings.CoverArtMaxSize = 300)
    End Sub

    <Fact>
    Public Sub ProjectOpensAsSavedWithAMovedInputFileFoundBesideIt()
        Dim first = MakeAudio("proj-a.m4a", 4)
        Dim second = MakeAudio("proj-b.m4a", 3)
        Dim image = Picture("proj-image.jpg", 100, 50)
        Dim folder = Path.Combine(Path.GetTempPath(), "cv-tests", "moved")
        ' Starts from an empty folder so the moves below do not fail on files left by an earlier
        ' run.
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
        Directory.CreateDirectory(folder)
        Dim project = Path.Combine(folder, "book.cvp")
        NewProjectWith(first, second)
        ' The chapter count after adding both files; the last chapter is given the image.
        Dim chapters = Run(Function(f) f.ChaptersGridView.RowCount)
        CallMember("AddChapterImage", chapters - 1, image)
        Run(Sub(f)
                f.NameTextBox.Text = "Saved Book"
                f.LoadArtwork(Picture("proj-cover.jpg", 100, 100))
            End Sub)
        CallMember("WriteProjectXML", project)
        ' Only the second input and the image are moved, beside the project file. The first input
        ' stays where it was saved.
        File.Move(second, Path.Combine(folder, "proj-b.m4a"))
        File.Move(image, Path.Combine(folder, "proj-image.jpg"))
        Answering("No", Sub() Run(Sub(f) f.NewProjectToolStripMenuItem.PerformClick()))
        ' No dialog is expected: the moved files should be found in the project's folder without
        ' asking.
        Dim shown = Answering("OK", Sub() CallMember("OpenProject", project))
        Assert.Empty(shown)
        ' Column 1 of the input grid holds each file's path.
        Dim files = Run(Function(f) f.InputFilesGridView.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(1).Value)).ToList())
        Assert.Contains(Path.Combine(folder, "proj-b.m4a"), files)
        Assert.Equal(chapters, Run(Function(f) f.ChaptersGridView.RowCount))
        Assert.Equal(Path.Combine(folder, "proj-image.jpg"), Run(Function(f) CStr(f.ChaptersGridView.Rows(chapters - 1).Cells(f.CDGVImageFileNameIndex).Value)))
        Assert.Equal("Saved Book|True", Run(Function(f) f.NameTextBox.Text & "|" & (f.ArtworkPictureBox.Image IsNot Nothing)))
    End Sub

    <Fact>
    Public Sub ProjectWithoutInputFilesOpensAsSaved()
        ' This project has metadata only and no input files.
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "cv-tests", "metadata-only")).FullName
        Dim project = Path.Combine(folder, "metadata-only.cvp")
        Answering("No", Sub() Run(Sub(f) f.NewProjectToolStripMenuItem.PerformClick()))
        Run(Sub(f) f.NameTextBox.Text = "Only Metadata")
        CallMember("WriteProjectXML", project)
        Answering("No", Sub() Run(Sub(f) f.NewProjectToolStripMenuItem.PerformClick()))
        Assert.Empty(Answering("OK", Sub() CallMember("OpenProject", project)))
        ' The title should end with the project's file name without its extension.
        Assert.Equal("Only Metadata|Chapter and Verse - metadata-only", Run(Function(f) f.NameTextBox.Text & "|" & f.Text))
        ' A save that cannot be written says so and leaves the project unsaved.
        Directory.Delete(folder, True)
        ' The folder is gone, so this edit marks a project that cannot be saved where it was.
        Run(Sub(f) f.NameTextBox.Text = "Changed")
        ' Exactly one dialog is expected, and the save must report failure.
        Assert.Contains("Project Save Error", Answering("OK", Sub() Assert.False(CBool(CallMember("SaveProjectFile")))).Single())
        ' Cancel on the save prompt keeps the modified project open.
        Assert.Contains("Save Modified Project?", Answering("Cancel", Sub() Run(Sub(f) f.NewProjectToolStripMenuItem.PerformClick())).First())
    End Sub

    <Fact>
    Public Sub InformationLogAndAutoBuildShowTheProjectsRealState()
        ' A 5 second, 48 kHz stereo AAC file, whose channels, rate and length the dialogs should
        ' report.
        NewProjectWith(MakeAudio("info.m4a", 5, "-ar 48000 -ac 2 -c:a aac -b:a 96k"))
        Run(Sub(f) f.TabControlEX1.SelectTab(f.InputFilesTab))
        Dim info = Answering("OK", Sub() Run(Sub(f) f.ViewProjectInfoToolStripMenuItem.PerformClick()))
        Dim props = Answering("OK", Sub() Run(Sub(f) f.GetFilePropToolStripMenuItem.PerformClick()))
        ' [\s\S]* lets each pattern span the line breaks between fields.
        Assert.Matches("Stereo[\s\S]*48000", info.Single())
        Assert.Matches("info\.m4a[\s\S]*00:00:05[\s\S]*Stereo[\s\S]*48000", props.Single())
        ' The log viewer is expected to show this file from the temp path as written.
        File.WriteAllText(Path.Combine(Path.GetTempPath(), "CandV.log"), "Merging MP4 Audio")
        Assert.Contains("Merging MP4 Audio", Answering("Close", Sub() Run(Sub(f) f.ViewLogToolStripMenuItem.PerformClick())).Single())
        ' The toggle should flip whether the audiobook can be saved, and a second click should
        ' restore it.
        Dim before = Run(Function(f) f.SaveAudiobookButton.Enabled)
        Run(Sub(f) f.ToggleButton.PerformClick())
        Assert.NotEqual(before, Run(Function(f) f.SaveAudiobookButton.Enabled))
        Run(Sub(f) f.ToggleButton.PerformClick())
        Assert.Equal(before, Run(Function(f) f.SaveAudiobookButton.Enabled))
    End Sub

    <Fact>
    Public Sub OptionsSavedFromTheDialogTakeEffectAndPersist()
        ' The original options, kept so they can be restored.
        Dim prefix = Run(Function(f) Settings.FileChapterNamePrefix)
        Dim recent = Run(Function(f) Settings.NumRecentFiles)
        Run(Sub(f)
                f.theMRUList.Add("/tmp/one.cvp")
                f.theMRUList.Add("/tmp/two.cvp")
                ' Set on the dialog's default instance before it opens, as if entered by hand. Two
                ' MRU entries with a limit of 1 should leave one menu item.
                ChapterAndVerse.My.MyProject.Forms.OptionsDialog.MRUListNumericUpDown.Value = 1
                ChapterAndVerse.My.MyProject.Forms.OptionsDialog.DefaultInputFilePrefixComboBox.Text = "Part"
            End Sub)
        Answering("Save", Sub() Run(Sub(f) f.OptionsToolStripMenuItem.PerformClick()))
        Assert.Equal("Part|1|1", Run(Function(f) String.Join("|", Settings.FileChapterNamePrefix, Settings.NumRecentFiles, f.MRUToolStripMenuItem.DropDownItems.Count)))
        ' Saved so that later tests and later runs see the original options.
        Run(Sub(f)
                Settings.FileChapterNamePrefix = prefix
                Settings.NumRecentFiles = recent
                Settings.Save()
            End Sub)
    End Sub

    <Fact>
    Public Sub RecentProjectsAreSavedForTheNextStart()
        ' Runs on the window thread, where the settings instance lives.
        Dim shown = Run(Function(f)
                            ' A list on a throwaway menu with room for 4, cleared first so only
                            ' the two paths below are stored.
                            Dim before As New ChapterAndVerse.MyMRUList(New ToolStripMenuItem, 4)
                            before.ClearList()
                            before.Add("/tmp/one.cvp")
                            before.Add("/tmp/two.cvp")
                            Settings.Save()
                            Settings.Reload() ' as the next start reads them
                            Dim menu As New ToolStripMenuItem
                            Dim after As New ChapterAndVerse.MyMRUList(menu, 4)
                            Dim texts = String.Join("|", menu.DropDownItems.Cast(Of ToolStripItem).Select(Function(i) i.Text))
                            after.ClearList() ' and a cleared list stays empty
                            Settings.Save()
                            Settings.Reload()
                            Return texts & "|" & Settings.RecentFileList.Count
                        End Function)
        ' Newest first, each with an accelerator number: two.cvp, added last, is &1. The cleared
        ' list reloads with 0 entries.
        Assert.Equal("&1 /tmp/two.cvp|&2 /tmp/one.cvp|0", shown)
    End Sub

    <Fact>
    Public Sub SettingsSavedByANewUserKeepTheirDefaults()
        ' Mono keeps them as <company>/<assembly>_<evidence>/user.config under the local data folder.
        Dim data = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        ' Removes user.config from every folder named after this assembly plus "_" under each
        ' folder of the local data folder, so Reload finds none and falls back to defaults.
        For Each folder In Directory.GetDirectories(data).SelectMany(Function(d) Directory.GetDirectories(d, GetType(MetadataAndProjectTests).Assembly.GetName().Name & "_*"))
            File.Delete(Path.Combine(folder, "user.config"))
        Next
        Dim shown = Run(Function(f)
                            Settings.Reload() ' a first start: the settings at their defaults
                            Dim read = {Settings.FileChapterNamePrefix, Settings.AddChapterNowHotKey} ' two the window reads at load
                            Settings.Save() ' as at exit
                            Settings.Reload()
                            Return String.Join("|", Settings.FileChapterNamePrefix, Settings.AddToiTunes, Settings.RecentFileList.Count)
                        End Function)
        ' After the save and reload, the defaults are expected to hold: prefix "Chapter",
        ' AddToiTunes "Ask" and one recent-file entry.
        Assert.Equal("Chapter|Ask|1", shown)
    End Sub

    <Fact>
    Public Sub ConversionThroughITunesUsesTheEncoderSettingsOfTheOptions()
        ' A 3 second mono MP3. Its .m4a conversion is deleted first so the probe sees a fresh
        ' result.
        Dim song = MakeAudio("convert.mp3", 3, "-ac 1 -c:a libmp3lame")
        Dim converted = Path.ChangeExtension(song, ".m4a")
        File.Delete(converted)
        Run(Sub(f)
                ' With these encoder options, the probe below expects 2 channels from the mono
                ' source and a bit rate between 56000 and 72000.
                Settings.AACPreset = 3
                Settings.StereoBitRateIndex = 7
                Settings.SampleRateIndex = 0
                Settings.ChannelsIndex = 2
            End Sub)
        Answering("No", Sub() Run(Sub(f) f.NewProjectToolStripMenuItem.PerformClick()))
        ' As with an iTunes never started, a new HOME has no encoder preferences until the first
        ' conversion starts iTunes; the program then asks for the files to be added again.
        For attempt = 1 To 2
            ' The add is retried only if the first attempt left the grid empty.
            If Run(Function(f) f.InputFilesGridView.RowCount) = 0 Then Answering("Yes - Convert", Sub() CallMember("AddFiles", New Object() {New String() {song}}))
        Next
        ' Backslashes become slashes so the comparison holds whichever separator the program
        ' stored.
        Assert.Equal(converted, Run(Function(f) CStr(f.InputFilesGridView.Rows(0).Cells(1).Value).Replace("\"c, "/"c)))
        ' With csv=p=0, ffprobe prints "channels,bit_rate" without labels.
        Dim probe = Process.Start(New ProcessStartInfo("ffprobe", "-v error -show_entries stream=channels,bit_rate -of csv=p=0 """ & converted & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim facts = probe.StandardOutput.ReadToEnd().Trim().Split(","c)
        Assert.Equal("2", facts(0))
        Assert.InRange(CInt(facts(1)), 56000, 72000)
    End Sub

    <Fact>
    Public Sub AboutShowsTheProgramsVersion()
        ' The About box must show the main assembly's version.
        Dim version = GetType(ChapterAndVerse.MainForm).Assembly.GetName().Version.ToString()
        Assert.Contains("Version " & version, Answering("OK", Sub() Run(Sub(f) f.AboutToolStripMenuItem.PerformClick())).Single())
    End Sub

End Class
