Imports System.Runtime.InteropServices
Imports System.Threading
Imports ChapterAndVerse.libmp4v2
Imports System.IO
Imports AxQTOControlLib
Imports System.Math

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only when the destination exists and the chapter worker has run. An empty input
    ''' grid, an empty chapter grid, a missing file or a COMException leaves it False. Failures
    ''' inside the worker show up only in the log, not in this result.
    ''' </summary>
    Private Function WriteMP4ChapterTrackBackground() As Boolean

        Dim DummyString As String = ""

        Try

            WriteMP4ChapterTrackBackground = False

            ' Assigning instead of appending starts a fresh log block for this run.
            OutputLines = vbCr & vbLf & "Writing MP4 Chapter Track" & vbCr & vbLf
            OutputLines = OutputLines & DateTime.Now.ToLongDateString() & vbCr & vbLf
            OutputLines = OutputLines & DateTime.Now.ToLongTimeString() & vbCr & vbLf
            OutputLines = OutputLines & "============================================================" & vbCr & vbLf
            OutputLines = OutputLines & "Beginning of WriteMP4ChapterTrack Output" & vbCr & vbLf

            ' With no input files there is nothing to mark. The block is closed as a success and
            ' the method returns early without touching the file or the player control.
            If InputFilesGridView.Rows.Count = 0 Then
                OutputLines = OutputLines & "Chapter Success:  No Input files were specificed" & vbCr & vbLf
                OutputLines = OutputLines & "End of WriteMP4ChapterTrack Output" & vbCr & vbLf
                OutputLines = OutputLines & "============================================================" & vbCr & vbLf
                ' Each early exit still saves the log, so an empty run is recorded.
                SaveTextToFile(OutputLines, MyTempDir & "CandV.log", True, DummyString)
                Exit Function
            End If

            If ChaptersGridView.Rows.Count = 0 Then
                OutputLines = OutputLines & "Chapter Success:  No Chapters were specificed" & vbCr & vbLf
                OutputLines = OutputLines & "End of WriteMP4ChapterTrack Output" & vbCr & vbLf
                OutputLines = OutputLines & "============================================================" & vbCr & vbLf
                SaveTextToFile(OutputLines, MyTempDir & "CandV.log", True, DummyString)
                Exit Function
            End If

            If File.Exists(MyOutputFileName) Then
                StatusBarLabel.Text = "Status:  Writing MP4 Chapter Track"
                ' DoEvents lets the status text repaint before the grid copy and the worker start.
                Application.DoEvents()

                ' The array is sized to the row count so that index i maps directly to grid row i.
                ' The copy happens here on the UI thread because the worker reads only MyChapters.
                ReDim MyChapters(ChaptersGridView.RowCount - 1)
                For i As Integer = 0 To ChaptersGridView.RowCount - 1
                    MyChapters(i).StartTime = CStr(ChaptersGridView.Rows(i).Cells(CDGVStartTimeIndex).Value)
                    MyChapters(i).ChapterName = CStr(ChaptersGridView.Rows(i).Cells(CDGVChapterNameIndex).Value)
                    MyChapters(i).ImageFileName = CStr(ChaptersGridView.Rows(i).Cells(CDGVImageFileNameIndex).Value)
                Next

                ' Blocks here, pumping messages, until the worker has written every chapter and
                ' closed the file. This makes the footer below always follow the worker's lines in
                ' OutputLines.
                WriteMP4ChapterTrackDataInThread()

                WriteMP4ChapterTrackBackground = True
            Else
                OutputLines = OutputLines & "Chapter Failure:  Destination file does not exist" & vbCr & vbLf
                StatusBarLabel.Text = "Status:  MP4 Chapter Track Not Created"
                Application.DoEvents()
            End If

            OutputLines = OutputLines & "End of WriteMP4ChapterTrack Output" & vbCr & vbLf
            OutputLines = OutputLines & "============================================================" & vbCr & vbLf
            SaveTextToFile(OutputLines, MyTempDir & "CandV.log", True, DummyString)

            ' Reached only after the destination check, so the early exits for empty grids leave
            ' the control's URL untouched.
            AxQTControl1.URL = ""

        Catch ex As COMException
            ' Only COMException is caught. Its HRESULT is shown in hex in the status bar, and if
            ' it is thrown before the save above, the log for this run is not written.
            StatusBarLabel.Text = "MP4 Chapter Creation Error : " & Hex(ex.ErrorCode)
            Delay(1)
        End Try

    End Function

    ''' <summary>
    ''' Starts the chapter writer on a background thread and loops on Application.DoEvents until it
    ''' ends. The form keeps repainting, yet the caller still sees a synchronous call. IsBackground
    ''' lets the process exit without waiting for the thread.
    ''' </summary>
    Private Sub WriteMP4ChapterTrackDataInThread()

        MP4Thread = New Thread(AddressOf WriteMP4ChapterTrackData)
        MP4Thread.IsBackground = True
        MP4Thread.Start()
        While MP4Thread.IsAlive
            Application.DoEvents()
        End While

    End Sub

    ''' <summary>
    ''' Runs on the worker thread and reads only MyChapters, MyOutputFileName and the settings,
    ''' never the controls. It opens the file, removes any existing chapters and adds a text chapter
    ''' track tied to the first audio track. It then appends one chapter per entry, with a duration
    ''' taken from consecutive start times, and closes the file.
    ''' </summary>
    Private Sub WriteMP4ChapterTrackData()

        Dim MP4FileID As Integer = MP4Modify(MyOutputFileName, 0, 0)
        Dim ChapterTrackTimeScale As UInteger
        Dim TimeScaleRound As UInt64

        ' A zero handle means MP4Modify could not open the file. The method returns without any
        ' log line, and the caller's result is still True.
        If MP4FileID = 0 Then
            Exit Sub
        End If

        ' Existing chapters are removed first, so a rerun replaces the markers instead of adding a
        ' second set.
        MP4DeleteChapters(MP4FileID, 1, True)

        ' Get the first audio track in the file
        Dim AudioTracknum As UInteger = MP4FindTrackId(MP4FileID, 0, "soun", 0)
        ' Make sure that we found an audio track
        If AudioTracknum = 0 Then
            OutputLines = OutputLines & "Chapter Failure: Could not find audio track in file """ & MyOutputFileName & """" & vbCr & vbLf
            ' The handle is closed on this early exit too, because the file was opened for
            ' modification above.
            MP4Close(MP4FileID)
            Exit Sub
        End If

        ' TrackDuration is counted in the audio track's own ticks, and TimeScale is that track's
        ' ticks per second.
        Dim TrackDuration As ULong = MP4GetTrackDuration(MP4FileID, AudioTracknum)
        Dim TimeScale As UInteger = MP4GetTrackTimeScale(MP4FileID, AudioTracknum)
        ' The user setting picks the chapter track's ticks per second. It is either the audio
        ' rate, such as 44100, or a fixed 1000, which makes one tick a millisecond.
        If My.Settings.UseAudioTimescaleForChapters Then
            ChapterTrackTimeScale = TimeScale
        Else
            ChapterTrackTimeScale = 1000
        End If

        Dim ChapterTrackId As UInteger = MP4AddChapterTextTrack(MP4FileID, AudioTracknum, ChapterTrackTimeScale)
        ' Converts the track length into chapter-track ticks so the last chapter can run to the
        ' end. For example, a track of 441000 ticks at 44100 per second is 10 seconds, which
        ' becomes 10000 ticks at a chapter scale of 1000.
        TimeScaleRound = MP4ConvertTime(TrackDuration, TimeScale, ChapterTrackTimeScale)

        Dim NextStartTime As Int64
        Dim StartTime As Int64
        Dim Duration As ULong
        Dim TitleString As String
        Dim StartTimeString As String
        ' MP4AddChapter receives only a duration, so each chapter starts where the previous one
        ' ended. The rows must therefore be in ascending start-time order, and the first row's
        ' start time is never used as an offset. With converted starts of 0 and 5000 and a track
        ' of 10000 ticks, each of the two chapters gets 5000 ticks.
        For i As Integer = 0 To MyChapters.Count - 1
            ' The last chapter has no successor, so its end is the converted track length.
            If i = MyChapters.Count - 1 Then
                StartTime = GetLengthFromTimeCode(MyChapters(i).StartTime, ChapterTrackTimeScale)
                Duration = CULng(Max(0D, CDec(TimeScaleRound) - StartTime))
            Else
                StartTime = GetLengthFromTimeCode(MyChapters(i).StartTime, ChapterTrackTimeScale)
                NextStartTime = GetLengthFromTimeCode(MyChapters(i + 1).StartTime, ChapterTrackTimeScale)
                Duration = CULng(Max(0L, NextStartTime - StartTime))
            End If
            TitleString = MyChapters(i).ChapterName
            StartTimeString = MyChapters(i).StartTime
            MP4AddChapter(MP4FileID, ChapterTrackId, Duration, StrToUTF8ByteArray(TitleString))
            ' Every chapter is logged as a success, because the result of MP4AddChapter is not
            ' checked.
            OutputLines = OutputLines & "Chapter Success: Name = " & TitleString & ", Time = " & StartTimeString & ", Duration = " & Duration & vbCr & vbLf
        Next

        MP4Close(MP4FileID)

    End Sub

    ''' <summary>
    ''' Writes every tag directly on the UI thread, reading the controls itself, within one
    ''' MP4Modify session. Each tag is logged as a success or failure according to the Boolean its
    ''' setter returns. Empty text fields are logged as not specified, and no setter is called for
    ''' them.
    ''' </summary>
    Private Sub WriteMP4Metadata()

        Dim DummyString As String

        Try

            StatusBarLabel.Text = "Status:  Writing MP4 MetaData"
            Application.DoEvents()

            OutputLines = vbCr & vbLf & "Writing MP4 Metadata" & vbCr & vbLf
            OutputLines = OutputLines & DateTime.Now.ToLongDateString() & vbCr & vbLf
            OutputLines = OutputLines & DateTime.Now.ToLongTimeString() & vbCr & vbLf
            OutputLines = OutputLines & "============================================================" & vbCr & vbLf
            OutputLines = OutputLines & "Beginning of WriteMP4Metadata Output" & vbCr & vbLf

            If File.Exists(MyOutputFileName) Then

                Dim MP4FileID As Integer = MP4Modify(MyOutputFileName, 0, 0)

                ' A zero handle means the file could not be opened. Only the failure is logged,
                ' and there is no handle to close.
                If MP4FileID = 0 Then
                    OutputLines = OutputLines & "Save Failure:  unable to open destination file for modification" & vbCr & vbLf
                Else

                    ' Genre is never left empty, because an empty combo box falls back to this
                    ' value.
                    Dim MyGenreDefault As String = "Audiobook"
                    If GenreComboBox.Text <> String.Empty Then
                        If MP4SetMetadataGenre(MP4FileID, StrToUTF8ByteArray(GenreComboBox.Text)) = True Then
                            OutputLines = OutputLines & "Metadata Success:  Genre set to """ & GenreComboBox.Text & """" & vbCr & vbLf
                        Else
                            OutputLines = OutputLines & "Metadata Failure:  Genre not set to """ & GenreComboBox.Text & """" & vbCr & vbLf
                        End If
                    Else
                        If MP4SetMetadataGenre(MP4FileID, StrToUTF8ByteArray(MyGenreDefault)) = True Then
                            OutputLines = OutputLines & "Metadata Success:  Genre set to """ & MyGenreDefault & """" & vbCr & vbLf
                        Else
                            OutputLines = OutputLines & "Metadata Failure:  Genre not set to """ & MyGenreDefault & """" & vbCr & vbLf
                        End If
                    End If

                    Dim MediaType As Byte = 2 ' Audio Book
                    If MP4SetMetadataMediaType(MP4FileID, MediaType) = True Then
                        OutputLines = OutputLines & "Metadata Success:  Media type set to """ & MediaType & """" & vbCr & vbLf
                    Else
                        OutputLines = OutputLines & "Metadata Failure:  Media type not set to """ & MediaType & """" & vbCr & vbLf
                    End If

                    ' Builds the tool tag from the product name and the major and minor version
                    ' numbers. Version 2.5 gives the product name followed by " V 2.5", and the
                    ' build and revision numbers are dropped.
                    Dim MetaDataTool As String = My.Application.Info.ProductName & " "
                    MetaDataTool = MetaDataTool & "V " & My.Application.Info.Version.Major.ToString & "."
                    MetaDataTool = MetaDataTool & My.Application.Info.Version.Minor.ToString
                    If MP4SetMetadataTool(MP4FileID, StrToUTF8ByteArray(MetaDataTool)) = True Then
                        OutputLines = OutputLines & "Metadata Success:  Tool set to """ & MetaDataTool & """" & vbCr & vbLf
                    Else
                        OutputLines = OutputLines & "Metadata Failure:  Tool not set to """ & MetaDataTool & """" & vbCr & vbLf
                    End If

                    If NameTextBox.Text <> String.Empty Then
                        If MP4SetMetadataName(MP4FileID, StrToUTF8ByteArray(NameTextBox.Text)) = True Then
                            OutputLines = OutputLines & "Metadata Success:  Name set to """ & NameTextBox.Text & """" & vbCr & vbLf
                        Else
                            OutputLines = OutputLines & "Metadata Failure:  Name not set to """ & NameTextBox.Text & """" & vbCr & vbLf
                        End If
                    Else
                        OutputLines = OutputLines & "Metadata Success:  Name was not specified" & vbCr & vbLf
                    End If

                    If ArtistTextBox.Text <> String.Empty Then
                        If MP4SetMetadataArtist(MP4FileID, StrToUTF8ByteArray(ArtistTextBox.Text)) = True Then
                            OutputLines = OutputLines & "Metadata Success:  Artist set to """ & ArtistTextBox.Text & """" & vbCr & vbLf
                        Else
                            OutputLines = OutputLines & "Metadata Failure:  Artist not set to """ & ArtistTextBox.Text & """" & vbCr & vbLf
                        End If
                    Else
                        OutputLines = OutputLines & "Metadata Success:  Artist was not specified" & vbCr & vbLf
                    End If

                    If AlbumTextBox.Text <> String.Empty Then
                        If MP4SetMetadataAlbum(MP4FileID, StrToUTF8ByteArray(AlbumTextBox.Text)) = True Then
                            OutputLines = OutputLines & "Metadata Success:  Album set to """ & AlbumTextBox.Text & """" & vbCr & vbLf
                        Else
                            OutputLines = OutputLines & "Metadata Failure:  Album not set to """ & AlbumTextBox.Text & """" & vbCr & vbLf
                        End If
                    Else
                        OutputLines = OutputLines & "Metadata Success:  Album was not specified" & vbCr & vbLf
                    End If

                    If ComposerTextBox.Text <> String.Empty Then
                        If MP4SetMetadataComposer(MP4FileID, StrToUTF8ByteArray(ComposerTextBox.Text)) = True Then
                            OutputLines = OutputLines & "Metadata Success:  Composer set to """ & ComposerTextBox.Text & """" & vbCr & vbLf
                        Else
                            OutputLines = OutputLines & "Metadata Failure:  Composer not set to """ & ComposerTextBox.Text & """" & vbCr & vbLf
                        End If
                    Else
                        OutputLines = OutputLines & "Metadata Success:  Composer was not specified" & vbCr & vbLf
                    End If

                    If CommentsTextBox.Text <> String.Empty Then
                        If MP4SetMetadataComment(MP4FileID, StrToUTF8ByteArray(CommentsTextBox.Text)) = True Then
                            OutputLines = OutputLines & "Metadata Success:  Comments set to """ & CommentsTextBox.Text & """" & vbCr & vbLf
                        Else
                            OutputLines = OutputLines & "Metadata Failure:  Comments not set to """ & CommentsTextBox.Text & """" & vbCr & vbLf
                        End If
                    Else
                        OutputLines = OutputLines & "Metadata Success:  Comments were not specified" & vbCr & vbLf
                    End If

                    If AlbumArtistTextBox.Text <> String.Empty Then
                        If MP4SetMetadataAlbumArtist(MP4FileID, StrToUTF8ByteArray(AlbumArtistTextBox.Text)) = True Then
                            OutputLines = OutputLines & "Metadata Success:  Album Artist set to """ & AlbumArtistTextBox.Text & """" & vbCr & vbLf
                        Else
                            OutputLines = OutputLines & "Metadata Failure:  Album Artist not set to """ & AlbumArtistTextBox.Text & """" & vbCr & vbLf
                        End If
                    Else
                        OutputLines = OutputLines & "Metadata Success:  Album Artist was not specified" & vbCr & vbLf
                    End If

                    If GroupingTextBox.Text <> String.Empty Then
                        If MP4SetMetadataGrouping(MP4FileID, StrToUTF8ByteArray(GroupingTextBox.Text)) = True Then
                            OutputLines = OutputLines & "Metadata Success:  Grouping set to """ & GroupingTextBox.Text & """" & vbCr & vbLf
                        Else
                            OutputLines = OutputLines & "Metadata Failure:  Grouping not set to """ & GroupingTextBox.Text & """" & vbCr & vbLf
                        End If
                    Else
                        OutputLines = OutputLines & "Metadata Success:  Grouping was not specified" & vbCr & vbLf
                    End If

                    If CopyrightTextBox.Text <> String.Empty Then
                        If MP4SetMetadataCopyright(MP4FileID, StrToUTF8ByteArray(CopyrightTextBox.Text)) = True Then
                            OutputLines = OutputLines & "Metadata Success:  Copyright set to """ & CopyrightTextBox.Text & """" & vbCr & vbLf
                        Else
                            OutputLines = OutputLines & "Metadata Failure:  Copyright not set to """ & CopyrightTextBox.Text & """" & vbCr & vbLf
                        End If
                    Else
                        OutputLines = OutputLines & "Metadata Success:  Copyright was not specified" & vbCr & vbLf
                    End If

                    If YearTextBox.Text <> String.Empty Then
                        If MP4SetMetadataReleaseDate(MP4FileID, StrToUTF8ByteArray(YearTextBox.Text)) = True Then
                            OutputLines = OutputLines & "Metadata Success:  Year set to """ & YearTextBox.Text & """" & vbCr & vbLf
                        Else
                            OutputLines = OutputLines & "Metadata Failure:  Year not set to """ & YearTextBox.Text & """" & vbCr & vbLf
                        End If
                    Else
                        OutputLines = OutputLines & "Metadata Success:  Year was not specified" & vbCr & vbLf
                    End If

                    ' Track number and count are written as a pair: if either box has text, both
                    ' values are sent, with a blank box sent as 0. Typing only 3 in TrackN calls
                    ' MP4SetMetadataTrack with 3 and 0 and logs "3 of ".
                    If TrackNTextBox.Text <> String.Empty Or TrackMTextBox.Text <> String.Empty Then
                        Dim TrackN As Integer
                        Dim TrackM As Integer
                        If TrackNTextBox.Text <> String.Empty Then
                            ' Text that is not numeric is sent as 0, like a blank box.
                            TrackN = MetadataNumber(TrackNTextBox.Text)
                        Else
                            TrackN = 0
                        End If
                        If TrackMTextBox.Text <> String.Empty Then
                            TrackM = MetadataNumber(TrackMTextBox.Text)
                        Else
                            TrackM = 0
                        End If
                        If MP4SetMetadataTrack(MP4FileID, TrackN, TrackM) = True Then
                            OutputLines = OutputLines & "Metadata Success:  Tracks set to """ & TrackNTextBox.Text & " of " & TrackMTextBox.Text & """" & vbCr & vbLf
                        Else
                            OutputLines = OutputLines & "Metadata Failure:  Tracks not set to """ & TrackNTextBox.Text & " of " & TrackMTextBox.Text & """" & vbCr & vbLf
                        End If
                    Else
                        OutputLines = OutputLines & "Metadata Success:  Tracks were not specified" & vbCr & vbLf
                    End If

                    ' Same pairing rule as for the track numbers, with a blank box sent as 0.
                    If DiscNTextBox.Text <> String.Empty Or DiscMTextBox.Text <> String.Empty Then
                        Dim DiscN As Integer
                        Dim DiscM As Integer
                        If DiscNTextBox.Text <> String.Empty Then
                            DiscN = MetadataNumber(DiscNTextBox.Text)
                        Else
                            DiscN = 0
                        End If
                        If DiscMTextBox.Text <> String.Empty Then
                            DiscM = MetadataNumber(DiscMTextBox.Text)
                        Else
                            DiscM = 0
                        End If
                        If MP4SetMetadataDisk(MP4FileID, DiscN, DiscM) = True Then
                            OutputLines = OutputLines & "Metadata Success:  Discs set to """ & DiscNTextBox.Text & " of " & DiscMTextBox.Text & """" & vbCr & vbLf
                        Else
                            OutputLines = OutputLines & "Metadata Failure:  Discs not set to """ & DiscNTextBox.Text & " of " & DiscMTextBox.Text & """" & vbCr & vbLf
                        End If
                    Else
                        OutputLines = OutputLines & "Metadata Success:  Discs were not specified" & vbCr & vbLf
                    End If

                    If MyImageFileName <> "" Then
                        If MP4SetMetadataCoverArtWithFile(MP4FileID, MyImageFileName) = True Then
                            OutputLines = OutputLines & "Metadata Success:  Artwork set to """ & MyImageFileName & """" & vbCr & vbLf
                        Else
                            OutputLines = OutputLines & "Metadata Failure:  Artwort not set to """ & MyImageFileName & """" & vbCr & vbLf
                        End If
                    Else
                        OutputLines = OutputLines & "Metadata Success:  Artwork was not specified" & vbCr & vbLf
                    End If

                    ' MP4Close ends the modify session. It is reached only when the handle is
                    ' nonzero.
                    MP4Close(MP4FileID)
                End If
            Else
                OutputLines = OutputLines & "Save Failure:  destination file does not exist" & vbCr & vbLf
            End If

            OutputLines = OutputLines & "End of WriteMP4Metadata Output" & vbCr & vbLf
            OutputLines = OutputLines & "============================================================" & vbCr & vbLf
            DummyString = ""
            ' The log is written on every path that does not throw, including the missing-file and
            ' unopened-file cases.
            SaveTextToFile(OutputLines, MyTempDir & "CandV.log", True, DummyString)

        Catch ex As COMException
            StatusBarLabel.Text = "Saving MP4 Annotations Error : " & Hex(ex.ErrorCode)
            Delay(1)
        End Try


    End Sub

    Private Function MetadataNumber(ByVal Text As String) As Integer
        Try
            Return CInt(Text)
        Catch ex As InvalidCastException
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Entry point for the threaded metadata write. It copies every tag field and the tool string
    ''' into MyMetadata on the UI thread, then runs WriteMP4MetadataAndBitrateData on a worker and
    ''' waits for it to finish before adding the footer and saving the log. It returns True once the
    ''' worker has run, and False if the file is missing or a COMException occurs.
    ''' </summary>
    Private Function WriteMP4MetadataAndBitRateBackground() As Boolean

        WriteMP4MetadataAndBitRateBackground = False

        Try

            StatusBarLabel.Text = "Status:  Writing MP4 MetaData"
            Application.DoEvents()

            OutputLines = vbCr & vbLf & "Writing MP4 Metadata" & vbCr & vbLf
            OutputLines = OutputLines & DateTime.Now.ToLongDateString() & vbCr & vbLf
            OutputLines = OutputLines & DateTime.Now.ToLongTimeString() & vbCr & vbLf
            OutputLines = OutputLines & "============================================================" & vbCr & vbLf
            OutputLines = OutputLines & "Beginning of WriteMP4Metadata Output" & vbCr & vbLf

            If File.Exists(MyOutputFileName) Then
                ' Text is copied exactly as typed, empty strings included. Unlike
                ' WriteMP4Metadata, no genre default or numeric parsing happens here.
                MyMetadata.Name = NameTextBox.Text
                MyMetadata.Album = AlbumTextBox.Text
                MyMetadata.Artist = ArtistTextBox.Text
                MyMetadata.Composer = ComposerTextBox.Text
                MyMetadata.Comments = CommentsTextBox.Text
                MyMetadata.AlbumArtist = AlbumArtistTextBox.Text
                MyMetadata.Grouping = GroupingTextBox.Text
                MyMetadata.Copyright = CopyrightTextBox.Text
                MyMetadata.Genre = GenreComboBox.Text
                MyMetadata.Year = YearTextBox.Text
                MyMetadata.TrackM = TrackMTextBox.Text
                MyMetadata.TrackN = TrackNTextBox.Text
                MyMetadata.DiscM = DiscMTextBox.Text
                MyMetadata.DiscN = DiscNTextBox.Text
                MyMetadata.ImageFileName = MyImageFileName

                ' Builds the same tool string as WriteMP4Metadata: the product name, then " V ",
                ' then major.minor.
                Dim MetaDataTool As String = My.Application.Info.ProductName & " "
                MetaDataTool = MetaDataTool & "V " & My.Application.Info.Version.Major.ToString & "."
                MetaDataTool = MetaDataTool & My.Application.Info.Version.Minor.ToString
                MyMetadata.Tool = MetaDataTool

                WriteMP4MetadataAndBitRateDataInThread()

                WriteMP4MetadataAndBitRateBackground = True

            Else
                OutputLines = OutputLines & "Save Failure:  destination file does not exist" & vbCr & vbLf
            End If
            OutputLines = OutputLines & "End of WriteMP4Metadata Output" & vbCr & vbLf
            OutputLines = OutputLines & "============================================================" & vbCr & vbLf
            Dim DummyString As String = ""
            SaveTextToFile(OutputLines, MyTempDir & "CandV.log", True, DummyString)

        Catch ex As COMException
            StatusBarLabel.Text = "Saving MP4 Annotations Error : " & Hex(ex.ErrorCode)
            Delay(1)
        End Try

    End Function

    ''' <summary>
    ''' Same start-and-pump pattern as WriteMP4ChapterTrackDataInThread, and it reuses the MP4Thread
    ''' field. The two workers never overlap as long as each caller waits here.
    ''' </summary>
    Private Sub WriteMP4MetadataAndBitRateDataInThread()

        MP4Thread = New Thread(AddressOf WriteMP4MetadataAndBitrateData)
        MP4Thread.IsBackground = True
        MP4Thread.Start()
        While MP4Thread.IsAlive
            Application.DoEvents()
        End While

    End Sub

End Class
