Imports System.Text
Imports System.IO
Imports iTunesLib

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Metadata Writing Code "

    ''' <summary>
    ''' Opens the output file once and writes each tag in turn, then the cover art, the encoding
    ''' parameters and the bitrate, and closes the file. Every step appends one Success or Failure
    ''' line to OutputLines, but this method never saves the log itself. A failed open logs one line
    ''' and returns before anything is written.
    ''' </summary>
    Private Sub WriteMP4MetadataAndBitrateData()
        Dim MediaType As Byte
        Dim FileInfoPtr As Integer

        ' open the file
        FileInfoPtr = libmp4v2.MP4Modify(MyOutputFileName, 0, 0)

        ' MP4Modify yields 0 when the file cannot be opened. Returning here means there is no
        ' handle to close.
        If FileInfoPtr = 0 Then
            OutputLines = OutputLines & "Save Failure:  unable to open destination file for modification" & vbCrLf
            Return
        End If

        Try
            ' set metadata

            If MyMetadata.Genre <> String.Empty Then
                If libmp4v2.MP4SetMetadataGenre(FileInfoPtr, StrToUTF8ByteArray(MyMetadata.Genre)) = True Then
                    OutputLines = OutputLines & "Metadata Success:  Genre set to """ & MyMetadata.Genre & """" & vbCrLf
                Else
                    OutputLines = OutputLines & "Metadata Failure:  Genre not set to """ & MyMetadata.Genre & """" & vbCrLf
                End If
            Else
                ' When no genre was given, "Audiobook" is written instead, so the genre tag is set on
                ' every save that gets past the open.
                Dim MediaGenre As String = "Audiobook"
                If libmp4v2.MP4SetMetadataGenre(FileInfoPtr, StrToUTF8ByteArray(MediaGenre)) = True Then
                    OutputLines = OutputLines & "Metadata Success:  Genre set to """ & MediaGenre & """" & vbCrLf
                Else
                    OutputLines = OutputLines & "Metadata Failure:  Genre not set to """ & MediaGenre & """" & vbCrLf
                End If
            End If

            ' A fixed media type of 2 is written on every save, independent of MyMetadata.
            MediaType = 2
            If libmp4v2.MP4SetMetadataMediaType(FileInfoPtr, MediaType) = True Then
                OutputLines = OutputLines & "Metadata Success:  Media type set to """ & MediaType & """" & vbCrLf
            Else
                OutputLines = OutputLines & "Metadata Failure:  Media type not set to """ & MediaType & """" & vbCrLf
            End If

            ' Unlike the other text tags, Tool has no empty check, so it is always passed to
            ' MP4SetMetadataTool.
            If libmp4v2.MP4SetMetadataTool(FileInfoPtr, StrToUTF8ByteArray(MyMetadata.Tool)) = True Then
                OutputLines = OutputLines & "Metadata Success:  Tool set to """ & MyMetadata.Tool & """" & vbCrLf
            Else
                OutputLines = OutputLines & "Metadata Failure:  Tool not set to """ & MyMetadata.Tool & """" & vbCrLf
            End If

            ' Each optional text tag below follows the same pattern: an empty value skips the library
            ' call and is still logged as a Success "not specified" line. A Failure line appears only
            ' when the library call returned False.
            If MyMetadata.Name <> String.Empty Then
                If libmp4v2.MP4SetMetadataName(FileInfoPtr, StrToUTF8ByteArray(MyMetadata.Name)) = True Then OutputLines = OutputLines & "Metadata Success:  Name set to """ & MyMetadata.Name & """" & vbCrLf Else OutputLines = OutputLines & "Metadata Failure:  Name not set to """ & MyMetadata.Name & """" & vbCrLf
            Else
                OutputLines = OutputLines & "Metadata Success:  Name was not specified" & vbCrLf
            End If

            If MyMetadata.Artist <> String.Empty Then
                If libmp4v2.MP4SetMetadataArtist(FileInfoPtr, StrToUTF8ByteArray(MyMetadata.Artist)) = True Then OutputLines = OutputLines & "Metadata Success:  Artist set to """ & MyMetadata.Artist & """" & vbCrLf Else OutputLines = OutputLines & "Metadata Failure:  Artist not set to """ & MyMetadata.Artist & """" & vbCrLf
            Else
                OutputLines = OutputLines & "Metadata Success:  Artist was not specified" & vbCrLf
            End If

            If MyMetadata.Album <> String.Empty Then
                If libmp4v2.MP4SetMetadataAlbum(FileInfoPtr, StrToUTF8ByteArray(MyMetadata.Album)) = True Then OutputLines = OutputLines & "Metadata Success:  Album set to """ & MyMetadata.Album & """" & vbCrLf Else OutputLines = OutputLines & "Metadata Failure:  Album not set to """ & MyMetadata.Album & """" & vbCrLf
            Else
                OutputLines = OutputLines & "Metadata Success:  Album was not specified" & vbCrLf
            End If

            If MyMetadata.Composer <> String.Empty Then
                If libmp4v2.MP4SetMetadataComposer(FileInfoPtr, StrToUTF8ByteArray(MyMetadata.Composer)) = True Then OutputLines = OutputLines & "Metadata Success:  Composer set to """ & MyMetadata.Composer & """" & vbCrLf Else OutputLines = OutputLines & "Metadata Failure:  Composer not set to """ & MyMetadata.Composer & """" & vbCrLf
            Else
                OutputLines = OutputLines & "Metadata Success:  Composer was not specified" & vbCrLf
            End If

            If MyMetadata.Comments <> String.Empty Then
                If libmp4v2.MP4SetMetadataComment(FileInfoPtr, StrToUTF8ByteArray(MyMetadata.Comments)) = True Then OutputLines = OutputLines & "Metadata Success:  Comments set to """ & MyMetadata.Comments & """" & vbCrLf Else OutputLines = OutputLines & "Metadata Failure:  Comments not set to """ & MyMetadata.Comments & """" & vbCrLf
            Else
                OutputLines = OutputLines & "Metadata Success:  Comments were not specified" & vbCrLf
            End If

            If MyMetadata.AlbumArtist <> String.Empty Then
                If libmp4v2.MP4SetMetadataAlbumArtist(FileInfoPtr, StrToUTF8ByteArray(MyMetadata.AlbumArtist)) = True Then OutputLines = OutputLines & "Metadata Success:  Album Artist set to """ & MyMetadata.AlbumArtist & """" & vbCrLf Else OutputLines = OutputLines & "Metadata Failure:  Album Artist not set to """ & MyMetadata.AlbumArtist & """" & vbCrLf
            Else
                OutputLines = OutputLines & "Metadata Success:  Album Artist was not specified" & vbCrLf
            End If

            If MyMetadata.Grouping <> String.Empty Then
                If libmp4v2.MP4SetMetadataGrouping(FileInfoPtr, StrToUTF8ByteArray(MyMetadata.Grouping)) = True Then OutputLines = OutputLines & "Metadata Success:  Grouping set to """ & MyMetadata.Grouping & """" & vbCrLf Else OutputLines = OutputLines & "Metadata Failure:  Grouping not set to """ & MyMetadata.Grouping & """" & vbCrLf
            Else
                OutputLines = OutputLines & "Metadata Success:  Grouping was not specified" & vbCrLf
            End If

            If MyMetadata.Copyright <> String.Empty Then
                If libmp4v2.MP4SetMetadataCopyright(FileInfoPtr, StrToUTF8ByteArray(MyMetadata.Copyright)) = True Then OutputLines = OutputLines & "Metadata Success:  Copyright set to """ & MyMetadata.Copyright & """" & vbCrLf Else OutputLines = OutputLines & "Metadata Failure:  Copyright not set to """ & MyMetadata.Copyright & """" & vbCrLf
            Else
                OutputLines = OutputLines & "Metadata Success:  Copyright was not specified" & vbCrLf
            End If

            If MyMetadata.Year <> String.Empty Then
                ' The Year field goes to MP4SetMetadataReleaseDate as text, so whatever string was
                ' entered is stored as the release date.
                If libmp4v2.MP4SetMetadataReleaseDate(FileInfoPtr, StrToUTF8ByteArray(MyMetadata.Year)) = True Then OutputLines = OutputLines & "Metadata Success:  Year set to """ & MyMetadata.Year & """" & vbCrLf Else OutputLines = OutputLines & "Metadata Failure:  Year not set to """ & MyMetadata.Year & """" & vbCrLf
            Else
                OutputLines = OutputLines & "Metadata Success:  Year was not specified" & vbCrLf
            End If

            ' Track number and count are written together: if either is given, both go to the library,
            ' with a missing side sent as 0. For TrackN "3" and TrackM "", the call gets 3 and 0 and
            ' the log shows "3 of ".
            If MyMetadata.TrackN <> String.Empty Or MyMetadata.TrackM <> String.Empty Then
                Dim TrackNumber, TrackCount As Integer

                ' Text that is not numeric is sent as 0, like a missing side.
                If MyMetadata.TrackN <> String.Empty Then TrackNumber = MetadataNumber(MyMetadata.TrackN) Else TrackNumber = 0
                If MyMetadata.TrackM <> String.Empty Then TrackCount = MetadataNumber(MyMetadata.TrackM) Else TrackCount = 0

                If libmp4v2.MP4SetMetadataTrack(FileInfoPtr, TrackNumber, TrackCount) = True Then OutputLines = OutputLines & "Metadata Success:  Tracks set to """ & MyMetadata.TrackN & " of " & MyMetadata.TrackM & """" & vbCrLf Else OutputLines = OutputLines & "Metadata Failure:  Tracks not set to """ & MyMetadata.TrackN & " of " & MyMetadata.TrackM & """" & vbCrLf
            Else
                OutputLines = OutputLines & "Metadata Success:  Tracks were not specified" & vbCrLf
            End If

            ' Disc number and count follow the same rule as the track pair, with an empty side sent as
            ' 0.
            If MyMetadata.DiscN <> String.Empty Or MyMetadata.DiscM <> String.Empty Then
                Dim DiscNumber, DiscCount As Integer

                If MyMetadata.DiscN <> String.Empty Then DiscNumber = MetadataNumber(MyMetadata.DiscN) Else DiscNumber = 0
                If MyMetadata.DiscM <> String.Empty Then DiscCount = MetadataNumber(MyMetadata.DiscM) Else DiscCount = 0

                If libmp4v2.MP4SetMetadataDisk(FileInfoPtr, DiscNumber, DiscCount) = True Then OutputLines = OutputLines & "Metadata Success:  Discs set to """ & MyMetadata.DiscN & " of " & MyMetadata.DiscM & """" & vbCrLf Else OutputLines = OutputLines & "Metadata Failure:  Discs not set to """ & MyMetadata.DiscN & " of " & MyMetadata.DiscM & """" & vbCrLf
            Else
                OutputLines = OutputLines & "Metadata Success:  Discs were not specified" & vbCrLf
            End If

            ' The library reads the cover art straight from the file at MyImageFileName. Only an empty
            ' name skips this step.
            If MyImageFileName <> "" Then
                If libmp4v2.MP4SetMetadataCoverArtWithFile(FileInfoPtr, MyImageFileName) = True Then
                    OutputLines = OutputLines & "Metadata Success:  Artwork set to """ & MyImageFileName & """" & vbCrLf
                Else
                    OutputLines = OutputLines & "Metadata Failure:  Artwort not set to """ & MyImageFileName & """" & vbCrLf
                End If
            Else
                OutputLines = OutputLines & "Metadata Success:  Artwork was not specified" & vbCrLf
            End If

            ' The encoding parameters are written only when the flag says they were found. Otherwise
            ' the step is logged as not specified.
            If EncodingParamsFound = True Then
                If libmp4v2.MP4SetEncodingParams(FileInfoPtr, MyEncodingParams) = True Then
                    OutputLines = OutputLines & "Metadata Success:  Encoding Params were set" & vbCrLf
                Else
                    OutputLines = OutputLines & "Metadata Failure:  Encoding Params were not set" & vbCrLf
                End If
            Else
                OutputLines = OutputLines & "Metadata Success:  Encoding Params were not specified" & vbCrLf
            End If

            ' write avg bitrate to file
            Dim AudioTrackId As UInt32
            ' Looks up the first track of type "soun". A result of 0 means there is no audio track,
            ' and then the bitrate step is skipped without a log line.
            AudioTrackId = libmp4v2.MP4FindTrackId(FileInfoPtr, 0, "soun", 0)

            ' The wildcard in the property path stands for the audio track's sample entry name, so
            ' this path reaches the esds descriptor's avgBitrate field whatever that entry is called.
            ' The call's result is not logged.
            If AudioTrackId <> 0 Then libmp4v2.MP4SetTrackIntegerProperty(FileInfoPtr, AudioTrackId, StrToUTF8ByteArray("mdia.minf.stbl.stsd.*.esds.decConfigDescr.avgBitrate"), CInt(AudioAverageBitRate))

        Finally
            ' close the file
            libmp4v2.MP4BasicClose(FileInfoPtr)
        End Try
    End Sub

#End Region

#Region " Chapter Image Code "

    ''' <summary>
    ''' Builds the chapter picture track on the UI thread. It resets OutputLines with a header,
    ''' checks that input files, chapters and the output file exist, then adds one picture per
    ''' chapter row and saves the log. It returns True only when an audio track was found and every
    ''' chapter row was processed; an early exit, a missing file or a failed open leaves it False.
    ''' </summary>
    Private Function WriteMP4ChapterImageTrack() As Boolean

        Dim DummyString As String = ""
        Dim FileInfoPtr As Integer

        Try
            ' The function result starts as False so that every Exit Try path reports failure.
            WriteMP4ChapterImageTrack = False

            ' This is an assignment, not an append, so any log text left from earlier steps is
            ' dropped here.
            OutputLines = vbCrLf & "Writing MP4 Chapter Image Track" & vbCrLf
            OutputLines = OutputLines & Date.Now.ToLongDateString & vbCrLf
            OutputLines = OutputLines & Date.Now.ToLongTimeString & vbCrLf
            OutputLines = OutputLines & "============================================================" & vbCrLf
            OutputLines = OutputLines & "Beginning of WriteMP4ChapterImageTrack Output" & vbCrLf

            ' Both early exits save the log and leave through Exit Try. That skips the closing log
            ' lines and the QuickTime control reset further down.
            If InputFilesGridView.Rows.Count = 0 Then
                OutputLines = OutputLines & "Chapter Image Success:  No Input files were specificed" & vbCrLf
                OutputLines = OutputLines & "End of WriteMP4ChapterImageTrack Output" & vbCrLf
                OutputLines = OutputLines & "============================================================" & vbCrLf
                SaveTextToFile(OutputLines, MyTempDir & "CandV.log", True, DummyString)
                Exit Try
            End If

            If ChaptersGridView.Rows.Count = 0 Then
                OutputLines = OutputLines & "Chapter Image Success:  No Chapters were specificed" & vbCrLf
                OutputLines = OutputLines & "End of WriteMP4ChapterImageTrack Output" & vbCrLf
                OutputLines = OutputLines & "============================================================" & vbCrLf
                SaveTextToFile(OutputLines, MyTempDir & "CandV.log", True, DummyString)
                Exit Try
            End If

            If File.Exists(MyOutputFileName) = True Then

                StatusBarLabel.Text = "Status:  Writing MP4 Chapter Image Track"
                Application.DoEvents()

                ' open the file
                FileInfoPtr = libmp4v2.MP4Modify(MyOutputFileName, 0, 0)

                ' A failed open adds no log line; control falls through to the closing lines and
                ' the log save.
                If FileInfoPtr <> 0 Then
                    Try

                        Dim AudioTrackId As UInt32
                        AudioTrackId = libmp4v2.MP4FindTrackId(FileInfoPtr, 0, "soun", 0)

                        If AudioTrackId = 0 Then
                            OutputLines = OutputLines & "Chapter Image Failure: Could not find audio track in file """ & MyOutputFileName & """" & vbCrLf
                        Else

                            Dim ChapterImageTrackTimeScale As UInt32
                            Dim ImageDuration As UInt64
                            Dim ChapterImageTrackId As UInt32
                            Dim AudioDuration As UInt64 = libmp4v2.MP4GetTrackDuration(FileInfoPtr, AudioTrackId)
                            Dim AudioTimeScale As UInt32 = libmp4v2.MP4GetTrackTimeScale(FileInfoPtr, AudioTrackId)

                            ' A user setting chooses the chapter track's timescale: either the audio
                            ' track's own or 1000 units per second. All durations below are expressed
                            ' in this timescale.
                            If My.Settings.UseAudioTimescaleForChapters Then
                                ChapterImageTrackTimeScale = AudioTimeScale
                            Else
                                ChapterImageTrackTimeScale = 1000UI
                            End If

                            ' The display size setting is passed as both width and height. The
                            ' returned track ID receives every picture added in the loop.
                            ChapterImageTrackId = libmp4v2.MP4AddChapterImageTrack(FileInfoPtr, AudioTrackId, ChapterImageTrackTimeScale, 0, My.Settings.ChapterDisplaySize, My.Settings.ChapterDisplaySize, 108)

                            ' Converts the audio length into the chapter timescale so that the last
                            ' chapter's duration is computed in the same units. For example, an audio
                            ' duration of 441000 at timescale 44100 is 10 seconds, which becomes 10000
                            ' at timescale 1000.
                            Dim UIntAudioDuration As UInt64 = libmp4v2.MP4ConvertTime(AudioDuration, AudioTimeScale, ChapterImageTrackTimeScale)

                            'Set height and width for chapter iamges
                            Dim Success As Boolean

                            ' The width and height stored in the jpeg sample entry come from the image
                            ' size setting. The same setting is passed to PrepChapterImage as the
                            ' width and height of each picture.
                            Success = libmp4v2.MP4SetTrackIntegerProperty(FileInfoPtr, ChapterImageTrackId, StrToUTF8ByteArray("mdia.minf.stbl.stsd.jpeg.width"), My.Settings.ChapterImageSize)

                            Success = libmp4v2.MP4SetTrackIntegerProperty(FileInfoPtr, ChapterImageTrackId, StrToUTF8ByteArray("mdia.minf.stbl.stsd.jpeg.height"), My.Settings.ChapterImageSize)

                            ' convert the chapter times into numbers and store
                            ' them into ImageDuration

                            Dim ImageFile As String = ""

                            ' Each chapter's duration is the gap to the next chapter's start, and the
                            ' last chapter runs to the end of the audio. With starts that resolve to 0
                            ' and 90000 at timescale 1000 and an audio length of 150000, the two
                            ' pictures last 90000 and 60000.
                            For i As Integer = 0 To ChaptersGridView.RowCount - 1

                                ' The local StartTime hides the form's StartTime column field for the
                                ' rest of the loop body.
                                Dim PreviousStartTime, StartTime As Long

                                If i < (ChaptersGridView.RowCount - 1) Then
                                    PreviousStartTime = GetLengthFromTimeCode(CStr(ChaptersGridView.Rows(i).Cells(CDGVStartTimeIndex).Value), ChapterImageTrackTimeScale)
                                    StartTime = GetLengthFromTimeCode(CStr(ChaptersGridView.Rows(i + 1).Cells(CDGVStartTimeIndex).Value), ChapterImageTrackTimeScale)
                                    ' Chapters must be in ascending start order. A later row with an
                                    ' earlier start makes the difference negative, and CULng then
                                    ' raises an OverflowException, which the COMException handler
                                    ' below does not catch.
                                    ImageDuration = CULng(StartTime - PreviousStartTime)
                                Else
                                    PreviousStartTime = GetLengthFromTimeCode(CStr(ChaptersGridView.Rows(i).Cells(CDGVStartTimeIndex).Value), ChapterImageTrackTimeScale)
                                    ' Subtracting a Long from a UInt64 is done in Decimal. A last
                                    ' start beyond the end of the audio gives a negative value, which
                                    ' Convert.ToUInt64 rejects with an OverflowException.
                                    ImageDuration = Convert.ToUInt64(UIntAudioDuration - PreviousStartTime)
                                End If

                                ImageFile = CStr(ChaptersGridView.Rows(i).Cells(CDGVImageFileNameIndex).Value)

                                ' convert the ImageFile into bytes and store
                                ' them into the ImageData array

                                Dim WasImageDefaulted As Boolean = False
                                ' PrepChapterImage receives the file name, the image size twice and
                                ' the background color setting, and reports back through
                                ' WasImageDefaulted. The returned bitmap is turned into bytes and
                                ' added to the track whatever the flag says.
                                Dim bmpchapterImage As System.Drawing.Bitmap = PrepChapterImage(ImageFile, My.Settings.ChapterImageSize, My.Settings.ChapterImageSize, My.Settings.ChapterImageBackColor, WasImageDefaulted)

                                Dim imageData() As Byte
                                imageData = BmpToBytes_MemStream(bmpchapterImage)

                                ' write imagedata using mp4v2.dll into the chapterimage track
                                libmp4v2.MP4AddChapterImage(FileInfoPtr, ChapterImageTrackId, ImageDuration, 0, imageData)
                                If bmpchapterImage IsNot Nothing Then bmpchapterImage.Dispose()

                                ' build a message showing what image files were inputted
                                If WasImageDefaulted Then
                                    ' Only the log line differs by case: Success with the file name
                                    ' when WasImageDefaulted is True, Success with NOT SPECIFIED when
                                    ' the name is empty, and Failure otherwise. In every case the
                                    ' picture has already been added above.
                                    OutputLines = OutputLines & "Chapter Image Success: Image = " & ImageFile & ", Duration = " & ImageDuration & vbCrLf
                                ElseIf ImageFile = String.Empty Then
                                    OutputLines = OutputLines & "Chapter Image Success: Image = NOT SPECIFIED, Duration = " & ImageDuration & vbCrLf
                                Else
                                    OutputLines = OutputLines & "Chapter Image Failure: Image = " & ImageFile & ", Duration = " & ImageDuration & vbCrLf
                                End If

                            Next

                            ' Reached only after every row was added. A COMException thrown during a
                            ' row stops the loop and leaves the result False.
                            WriteMP4ChapterImageTrack = True

                        End If

                    Finally
                        ' close the file
                        libmp4v2.MP4Close(FileInfoPtr)
                    End Try

                End If

            Else
                OutputLines = OutputLines & "Chapter Failure:  Destination file does not exist" & vbCrLf
                StatusBarLabel.Text = "Status:  MP4 Chapter Image Track Not Created"
                Application.DoEvents()
            End If

            OutputLines = OutputLines & "End of WriteMP4ChapterImageTrack Output" & vbCrLf
            OutputLines = OutputLines & "============================================================" & vbCrLf

            SaveTextToFile(OutputLines, MyTempDir & "CandV.log", True, DummyString)
            ' The URL is cleared only on this normal path, after the log is saved. The early exits
            ' and the error handler leave it as it was.
            AxQTControl1.URL = ""

        Catch ex As System.Runtime.InteropServices.COMException
            ' Only COM errors are handled here. The status bar shows the error code in hex, and
            ' the log is not saved on this path.
            StatusBarLabel.Text = "MP4 Chapter Image Creation Error : " & Hex(ex.ErrorCode)
            Delay(1)
        End Try

    End Function
    ''' <summary>
    ''' Does the same checks and logging as WriteMP4ChapterImageTrack but moves the file work to a
    ''' worker thread. It copies the chapter rows into MyChapters first, runs the worker and waits
    ''' for it, then saves the log so that the worker's lines are in the saved file. It returns True
    ''' whenever the output file existed, even if the worker could not open the file or find an
    ''' audio track; those outcomes appear only in the log.
    ''' </summary>
    Private Function WriteMP4ChapterImageTrackBackground() As Boolean

        Dim DummyString As String = ""

        Try
            WriteMP4ChapterImageTrackBackground = False

            OutputLines = vbCrLf & "Writing MP4 Chapter Image Track" & vbCrLf
            OutputLines = OutputLines & Date.Now.ToLongDateString & vbCrLf
            OutputLines = OutputLines & Date.Now.ToLongTimeString & vbCrLf
            OutputLines = OutputLines & "============================================================" & vbCrLf
            OutputLines = OutputLines & "Beginning of WriteMP4ChapterImageTrack Output" & vbCrLf

            If InputFilesGridView.Rows.Count = 0 Then
                OutputLines = OutputLines & "Chapter Image Success:  No Input files were specificed" & vbCrLf
                OutputLines = OutputLines & "End of WriteMP4ChapterImageTrack Output" & vbCrLf
                OutputLines = OutputLines & "============================================================" & vbCrLf
                SaveTextToFile(OutputLines, MyTempDir & "CandV.log", True, DummyString)
                Exit Try
            End If

            If ChaptersGridView.Rows.Count = 0 Then
                OutputLines = OutputLines & "Chapter Image Success:  No Chapters were specificed" & vbCrLf
                OutputLines = OutputLines & "End of WriteMP4ChapterImageTrack Output" & vbCrLf
                OutputLines = OutputLines & "============================================================" & vbCrLf
                SaveTextToFile(OutputLines, MyTempDir & "CandV.log", True, DummyString)
                Exit Try
            End If

            If File.Exists(MyOutputFileName) = True Then

                StatusBarLabel.Text = "Status:  Writing MP4 Chapter Image Track"
                Application.DoEvents()

                ' ReDim sizes the array to one element per grid row and discards earlier contents.
                ' Because the row count was already checked to be non-zero, the upper bound is at
                ' least 0.
                ReDim MyChapters(ChaptersGridView.RowCount - 1)

                For i As Integer = 0 To ChaptersGridView.RowCount - 1
                    MyChapters(i).StartTime = CStr(ChaptersGridView.Rows(i).Cells(CDGVStartTimeIndex).Value)
                    MyChapters(i).ChapterName = CStr(ChaptersGridView.Rows(i).Cells(CDGVChapterNameIndex).Value)
                    MyChapters(i).ImageFileName = CStr(ChaptersGridView.Rows(i).Cells(CDGVImageFileNameIndex).Value)
                Next

                ' Blocks until the worker finishes, so OutputLines is complete before it is saved
                ' below.
                WriteMP4ChapterImageTrackDataInThread()

                WriteMP4ChapterImageTrackBackground = True

            Else
                OutputLines = OutputLines & "Chapter Failure:  Destination file does not exist" & vbCrLf
                StatusBarLabel.Text = "Status:  MP4 Chapter Image Track Not Created"
                Application.DoEvents()
            End If

            OutputLines = OutputLines & "End of WriteMP4ChapterImageTrack Output" & vbCrLf
            OutputLines = OutputLines & "============================================================" & vbCrLf

            SaveTextToFile(OutputLines, MyTempDir & "CandV.log", True, DummyString)
            AxQTControl1.URL = ""

        Catch ex As System.Runtime.InteropServices.COMException
            StatusBarLabel.Text = "MP4 Chapter Image Creation Error : " & Hex(ex.ErrorCode)
            Delay(1)
        End Try

    End Function
    ''' <summary>
    ''' Starts WriteMP4ChapterImageTrackData on a new thread and returns only after that thread
    ''' ends. IsBackground keeps the thread from holding the process open on exit.
    ''' </summary>
    Private Sub WriteMP4ChapterImageTrackDataInThread()

        MP4Thread = New System.Threading.Thread(AddressOf WriteMP4ChapterImageTrackData)
        MP4Thread.IsBackground = True
        MP4Thread.Start()

        ' The wait spins on IsAlive and pumps UI messages with DoEvents, so the form keeps
        ' repainting while the caller does not proceed. An exception raised in the worker is not
        ' seen by the caller's Try.
        While MP4Thread.IsAlive
            Application.DoEvents()
        End While

    End Sub
    ''' <summary>
    ''' Runs on the worker thread and repeats the file work of WriteMP4ChapterImageTrack. It reads
    ''' chapter data from MyChapters instead of the grid and writes its log lines into the shared
    ''' OutputLines. It holds the file handle from open to close, and if MP4Modify fails it returns
    ''' without adding any log line.
    ''' </summary>
    Private Sub WriteMP4ChapterImageTrackData()

        Dim MP4FileInfoPtr As Integer = libmp4v2.MP4Modify(MyOutputFileName, 0, 0)

        If MP4FileInfoPtr <> 0 Then
            Try

                Dim AudioTrackId As UInt32
                AudioTrackId = libmp4v2.MP4FindTrackId(MP4FileInfoPtr, 0, "soun", 0)

                If AudioTrackId = 0 Then
                    OutputLines = OutputLines & "Chapter Image Failure: Could not find audio track in file """ & MyOutputFileName & """" & vbCrLf
                Else

                    Dim ChapterImageTrackTimeScale As UInt32
                    Dim ImageDuration As UInt64
                    Dim ChapterImageTrackId As UInt32
                    Dim AudioDuration As UInt64 = libmp4v2.MP4GetTrackDuration(MP4FileInfoPtr, AudioTrackId)
                    Dim AudioTimeScale As UInt32 = libmp4v2.MP4GetTrackTimeScale(MP4FileInfoPtr, AudioTrackId)

                    If My.Settings.UseAudioTimescaleForChapters Then
                        ChapterImageTrackTimeScale = AudioTimeScale
                    Else
                        ChapterImageTrackTimeScale = 1000UI
                    End If

                    ChapterImageTrackId = libmp4v2.MP4AddChapterImageTrack(MP4FileInfoPtr, AudioTrackId, ChapterImageTrackTimeScale, 0, My.Settings.ChapterDisplaySize, My.Settings.ChapterDisplaySize, 108)

                    Dim UIntAudioDuration As UInt64 = libmp4v2.MP4ConvertTime(AudioDuration, AudioTimeScale, ChapterImageTrackTimeScale)

                    'Set height and width for chapter iamges
                    Dim Success As Boolean

                    Success = libmp4v2.MP4SetTrackIntegerProperty(MP4FileInfoPtr, ChapterImageTrackId, StrToUTF8ByteArray("mdia.minf.stbl.stsd.jpeg.width"), My.Settings.ChapterImageSize)

                    Success = libmp4v2.MP4SetTrackIntegerProperty(MP4FileInfoPtr, ChapterImageTrackId, StrToUTF8ByteArray("mdia.minf.stbl.stsd.jpeg.height"), My.Settings.ChapterImageSize)

                    ' convert the chapter times into numbers and store
                    ' them into ImageDuration

                    Dim ImageFile As String = ""

                    ' Uses the same duration rule as the UI-thread version: the next start minus this
                    ' start, and the audio end minus the last start, in the chapter track timescale.
                    For i As Integer = 0 To MyChapters.Count - 1

                        Dim PreviousStartTime, StartTime As Long

                        If i < (MyChapters.Count - 1) Then
                            PreviousStartTime = GetLengthFromTimeCode(MyChapters(i).StartTime, ChapterImageTrackTimeScale)
                            StartTime = GetLengthFromTimeCode(MyChapters(i + 1).StartTime, ChapterImageTrackTimeScale)
                            ' A negative difference here raises OverflowException on the worker
                            ' thread, which ends the chapter loop and is logged as a failure.
                            ImageDuration = CULng(StartTime - PreviousStartTime)
                        Else
                            PreviousStartTime = GetLengthFromTimeCode(MyChapters(i).StartTime, ChapterImageTrackTimeScale)
                            ImageDuration = Convert.ToUInt64(UIntAudioDuration - PreviousStartTime)
                        End If

                        ImageFile = MyChapters(i).ImageFileName

                        ' convert the ImageFile into bytes and store
                        ' them into the ImageData array

                        Dim WasImageDefaulted As Boolean = False
                        Dim bmpchapterImage As System.Drawing.Bitmap = PrepChapterImage(ImageFile, My.Settings.ChapterImageSize, My.Settings.ChapterImageSize, My.Settings.ChapterImageBackColor, WasImageDefaulted)

                        Dim imageData() As Byte
                        imageData = BmpToBytes_MemStream(bmpchapterImage)

                        ' write imagedata using mp4v2.dll into the chapterimage track
                        libmp4v2.MP4AddChapterImage(MP4FileInfoPtr, ChapterImageTrackId, ImageDuration, 0, imageData)
                        If bmpchapterImage IsNot Nothing Then bmpchapterImage.Dispose()

                        ' build a message showing what image files were inputted
                        If WasImageDefaulted Then
                            ' Logging follows the same three cases as in WriteMP4ChapterImageTrack,
                            ' and the picture was added in each case.
                            OutputLines = OutputLines & "Chapter Image Success: Image = " & ImageFile & ", Duration = " & ImageDuration & vbCrLf
                        ElseIf ImageFile = String.Empty Then
                            OutputLines = OutputLines & "Chapter Image Success: Image = NOT SPECIFIED, Duration = " & ImageDuration & vbCrLf
                        Else
                            OutputLines = OutputLines & "Chapter Image Failure: Image = " & ImageFile & ", Duration = " & ImageDuration & vbCrLf
                        End If

                    Next

                End If

            Catch ex As Exception
                OutputLines = OutputLines & "Chapter Image Failure: " & ex.Message & vbCrLf
            Finally
                ' close the file
                libmp4v2.MP4Close(MP4FileInfoPtr)
            End Try

        End If

    End Sub

#End Region

End Class
