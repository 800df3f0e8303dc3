Imports System.IO
Imports Microsoft.Win32
Imports System.Runtime.InteropServices 'needed to make calls for QuickTime dll
Imports QTOLibrary
Imports QTOControlLib

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Private Members"

#End Region

#Region "Textrack"

    ''' <summary>
    ''' Writes a QuickTime text-descriptor file with one timed sample per loadable input file and
    ''' returns its path. It returns an empty string when there are no rows, when the first file
    ''' will not open, or when QuickTime raises a COM error.
    ''' </summary>
    Private Function BuildTextTrack() As String

        Dim chapterTime As Long = 0
        Dim sMovieURL As String
        Dim lFrameRate As Integer
        Dim qtutils As New QTUtilsClass
        Dim TextTrackSpec As String
        Dim TextTrackFile As String

        ' Matches the timeScale:1000 in the header, so every stamp that GetTimeCode produces is
        ' read on the scale the file declares.
        lFrameRate = 1000

        Try

            If InputFilesGridView.Rows.Count = 0 Then

                BuildTextTrack = ""
                Exit Function

            End If

            ' Opening the first file up front makes an unreadable first file abort before anything
            ' is written.
            AxQTControl1.URL = CStr(InputFilesGridView.Rows(0).Cells(IFDGVFileNameIndex).Value())

            If AxQTControl1.Movie Is Nothing Then

                BuildTextTrack = ""
                Exit Function

            End If

            ' Header for white centred text on black with automatic width. Absolute time stamps
            ' mean each bracketed stamp below marks a point from the start of the book, not a gap.
            TextTrackSpec = ""
            TextTrackSpec = TextTrackSpec & "{QTtext}"
            TextTrackSpec = TextTrackSpec & "{timeScale:1000}"
            TextTrackSpec = TextTrackSpec & "{width:0}"
            TextTrackSpec = TextTrackSpec & "{height:0}" & vbCrLf 'this makes width automatic
            TextTrackSpec = TextTrackSpec & "{timeStamps:absolute}{language:1}{textEncoding:0}" & vbCrLf
            TextTrackSpec = TextTrackSpec & "{font:Verdana}{size:12}{bold}{justify:center}{dropShadow:off}" & vbCrLf
            TextTrackSpec = TextTrackSpec & "{textColor: 65535, 65535, 65535}{backColor: 0, 0, 0}" & vbCrLf

            ' A row whose file fails to load adds no stamp and no time, so the chapter count can
            ' be smaller than the row count.
            For Each row As Object In Me.InputFilesGridView.Rows

                sMovieURL = CStr(row.Cells(IFDGVFileNameIndex).Value)
                AxQTControl1.URL = sMovieURL

                If AxQTControl1.Movie IsNot Nothing Then
                    ' Each stamp is the running total before this file is added. Files of 90000
                    ' and 60000 units give stamps at 0 and 90000, and the closing stamp after the
                    ' loop, at 150000, gives the last chapter its end.
                    TextTrackSpec = TextTrackSpec & "[" & GetTimeCode(AxQTControl1.Movie, chapterTime, lFrameRate) & "]" & vbCrLf
                    TextTrackSpec = TextTrackSpec + row.Cells(IFDGVLengthIndex).Value
                    TextTrackSpec = TextTrackSpec & vbCrLf

                    ' A selection in the source counts instead of the whole file. This matches
                    ' what BuildAudiobook inserts for the same file, so the stamps line up with
                    ' the merged audio.
                    If AxQTControl1.Movie.SelectionDuration = 0 Then
                        chapterTime = chapterTime + AxQTControl1.Movie.Duration
                    Else
                        chapterTime = chapterTime + AxQTControl1.Movie.SelectionDuration
                    End If
                End If

            Next

            '*** need this or list does not end ***'
            TextTrackSpec = TextTrackSpec & "[" & GetTimeCode(AxQTControl1.Movie, chapterTime, lFrameRate) & "]" & vbCrLf

            sMovieURL = CStr(InputFilesGridView.Rows(0).Cells(IFDGVFileNameIndex).Value)
            Dim finfo As IO.FileInfo = My.Computer.FileSystem.GetFileInfo(sMovieURL)

            ' The name is fixed, so each build overwrites the previous chapter text in the temp
            ' folder.
            TextTrackFile = MyTempDir & "chaptertext.txt"
            Dim objWriter As StreamWriter
            objWriter = File.CreateText(TextTrackFile)
            objWriter.Write(TextTrackSpec)
            objWriter.Close()
            BuildTextTrack = TextTrackFile

        Catch ex As COMException
            ' Only COM errors are caught here; a file-system error while writing the text file
            ' propagates to the caller.
            StatusStrip1.Text = "Error : " & Hex(ex.ErrorCode)
            BuildTextTrack = ""

        End Try

    End Function

    ''' <summary>
    ''' Writes the same chapter list as numbered CHAPTERnnnn= and CHAPTERnnnnNAME= line pairs into a
    ''' .chap file and returns its path. It returns an empty string in the same cases as
    ''' BuildTextTrack.
    ''' </summary>
    Private Function BuildMP4TextTrack() As String

        Dim chapterTime As Long = 0
        Dim sMovieURL As String
        Dim lFrameRate As Integer
        Dim qtutils As New QTUtilsClass
        Dim TextTrackSpec As String
        Dim TextTrackFile As String
        Dim i As Integer

        lFrameRate = 1000

        Try

            If InputFilesGridView.Rows.Count = 0 Then

                BuildMP4TextTrack = ""
                Exit Function

            End If

            AxQTControl1.URL = CStr(InputFilesGridView.Rows(0).Cells(IFDGVFileNameIndex).Value())

            If AxQTControl1.Movie Is Nothing Then

                BuildMP4TextTrack = ""
                Exit Function

            End If

            TextTrackSpec = ""
            i = 0
            For Each row As Object In Me.InputFilesGridView.Rows

                ' The counter advances for every row, including files that fail to load, so the
                ' third row is always CHAPTER0003 even if the second row was skipped.
                ' ToString("0000") pads the number to four digits.
                i = i + 1
                sMovieURL = CStr(row.Cells(IFDGVFileNameIndex).Value)
                AxQTControl1.URL = sMovieURL
                If AxQTControl1.Movie IsNot Nothing Then

                    ' Unlike the text track, this format has no closing entry; each chapter is
                    ' only a start time.
                    TextTrackSpec = TextTrackSpec & "CHAPTER" & i.ToString("0000") & "="
                    TextTrackSpec = TextTrackSpec & GetTimeCode(AxQTControl1.Movie, chapterTime, lFrameRate) & vbCrLf
                    TextTrackSpec = TextTrackSpec & "CHAPTER" & i.ToString("0000") & "NAME="

                    TextTrackSpec = TextTrackSpec + row.Cells(IFDGVLengthIndex).Value
                    TextTrackSpec = TextTrackSpec & vbCrLf

                    ' Uses the same selection-or-whole-duration rule as BuildTextTrack, so both
                    ' formats carry identical times.
                    If AxQTControl1.Movie.SelectionDuration = 0 Then
                        chapterTime = chapterTime + AxQTControl1.Movie.Duration
                    Else
                        chapterTime = chapterTime + AxQTControl1.Movie.SelectionDuration
                    End If

                End If

            Next

            sMovieURL = CStr(InputFilesGridView.Rows(0).Cells(IFDGVFileNameIndex).Value)
            Dim finfo As IO.FileInfo = My.Computer.FileSystem.GetFileInfo(sMovieURL)

            TextTrackFile = MyTempDir & "chaptertext.chap"
            Dim objWriter As StreamWriter
            objWriter = File.CreateText(TextTrackFile)
            objWriter.Write(TextTrackSpec)
            objWriter.Close()
            BuildMP4TextTrack = TextTrackFile

        Catch ex As COMException
            StatusStrip1.Text = "Error : " & Hex(ex.ErrorCode)
            BuildMP4TextTrack = ""

        End Try

    End Function

#End Region 'textrack

#Region "Virtual Audiobook"

    ''' <summary>
    ''' Rebuilds the playable book from the input grid. It checks the total length, merges the
    ''' audio, attaches the chapter track from the chapter grid and refreshes the player's chapter
    ''' list, or it empties the player when the book is too long.
    ''' </summary>
    Private Sub BuildQuickTimeBook()

        ' Set before any work begins and cleared at the end of the method.
        AutoBuildInProcess = True
        If Not AxQTControl2.Movie Is Nothing Then
            ' Playback is paused and the play image list restored before the movie underneath is
            ' replaced.
            AxQTControl2.Movie.Pause()
        End If
        Me.PlayerPlayPauseControlsButton.ImageList = Me.PlayImageList

        Dim textTrackFile As String
        textTrackFile = ""

        If (InputFilesGridView.RowCount > 0) And AutoBuild Then

            ' Sum of the audio-length column in AudioTrackTimescale units. It is used only for the
            ' size check.
            Dim MovieTime As Long = 0
            For Each row As Object In Me.InputFilesGridView.Rows
                MovieTime = MovieTime + row.Cells(IFDGVAudioLengthIndex).Value
            Next

            'check movie time to see if greater than int32 max

            If InputFilesGridView.RowCount > 0 Then
                Dim fileTimeScale As Integer
                ' The first file's sample rate stands for the whole book. A rate of 0, or one
                ' equal to AudioTrackTimescale, leaves the sum unchanged.
                fileTimeScale = GetFileAudioSampleRate(CStr(InputFilesGridView.Rows(0).Cells(IFDGVFileNameIndex).Value))
                If (fileTimeScale > 0) And (fileTimeScale <> AudioTrackTimescale) Then
                    MovieTime = ConvertTimescaleLength(MovieTime, AudioTrackTimescale, fileTimeScale)
                End If
            End If


            ' Keeps the merged length within a 32-bit signed value. Above that limit the book is
            ' not built, and the player is emptied instead.
            If MovieTime > Int32.MaxValue Then

                AxQTControl1.URL = ""

                ' Event listeners are removed before the URL is cleared and a fresh empty movie is
                ' created.
                If Not AxQTControl2.Movie Is Nothing Then
                    Dim ae As QTEventListeners = CType(AxQTControl2.Movie, QTOLibrary.QTMovie).EventListeners

                    ae.RemoveAll()
                End If

                AxQTControl2.URL = ""
                AxQTControl2.CreateNewMovie(True)

                TotalMovieLength = 0
                TotalMovieDuration = "00:00:00.000"
                TotalTimeLabel.Text = "00:00:00"
                TimeLabel.Text = "00:00:00"

                PlayerChapterListComboBox.Items.Clear()
                PlayerChapterListButton.Text = ""

            Else

                '*** Add chapter track ***'

                Me.Cursor = Cursors.WaitCursor

                ' Chapter columns are locked so the grid cannot be edited while the chapter file
                ' is read and the book is rebuilt.
                Me.ChaptersGridView.Columns(CDGVStartTimeIndex).ReadOnly = True
                Me.ChaptersGridView.Columns(CDGVChapterNameIndex).ReadOnly = True

                ' The order matters. The chapter text is taken from the grid first, BuildAudiobook
                ' then creates the new movie, and only after that can AddChapters paste into it;
                ' UpdatePlayerChapterList reads the finished chapters.
                textTrackFile = BuildTextTrackFromChapGrid()
                BuildAudiobook(True)
                AddChapters(textTrackFile)

                UpdatePlayerChapterList()

                StatusBarLabel.Text = "Status:  Virtual Audiobook Build Complete"
                ' Shows the completion message for one second before returning to Ready.
                Delay(1)
                StatusBarLabel.Text = "Ready"

                System.Windows.Forms.Application.DoEvents()

                '*** enable chapter grid editing
                Me.ChaptersGridView.Columns(CDGVStartTimeIndex).ReadOnly = False
                Me.ChaptersGridView.Columns(CDGVChapterNameIndex).ReadOnly = False

                Me.Cursor = Cursors.Default

            End If

        End If

        AutoBuildInProcess = False

    End Sub

    ''' <summary>
    ''' Creates a new movie in AxQTControl2 and appends each input file's selected span, or the
    ''' whole file, in grid order. VirtualBuild changes only the status text.
    ''' </summary>
    Private Sub BuildAudiobook(ByVal VirtualBuild As Boolean)

        Dim sMovieURL As String
        Dim g As Integer
        Dim qtMovie As QTMovie

        Try

            If Me.InputFilesGridView.RowCount > 0 Then

                ' Replaces whatever movie AxQTControl2 held. A null result ends the method with
                ' nothing built.
                AxQTControl2.CreateNewMovie(True)

                'Check for error (NULL return value)
                If AxQTControl2.Movie Is Nothing Then
                    Exit Sub
                End If

                qtMovie = AxQTControl2.Movie

                'Catch any errors
                qtMovie.EventListeners.Add(1953066341, 1668573549)
                qtMovie.EventListeners.Add(1937006964, 1918989413)
                qtMovie.EventListeners.Add(1937006964, 1668183405)

                If InputFilesGridView.Rows.Count = 0 Then
                    Exit Sub
                End If

                If (VirtualBuild) Then
                    StatusBarLabel.Text = "Status:  Merging Audio For Virtual Audiobook"
                Else
                    StatusBarLabel.Text = "Status:  Merging Audio For Export"
                End If
                Application.DoEvents()

                Me.Cursor = Cursors.WaitCursor

                ' g counts every row, including rows whose file will not open, so the bar still
                ' reaches 100.
                g = 0

                ProgressBarStatusLabel.Visible = True
                ProgressBar.Visible = True
                ProgressBar.Value = 0
                Dim SegmentDuration As Integer = 0

                ' Loop through each item in InputFilesGridView and add the moviefile  
                ' contents to the movie object  
                For Each row As Object In Me.InputFilesGridView.Rows

                    g = g + 1
                    ProgressBarStatusLabel.Text = "Merging File " & g

                    sMovieURL = CStr(row.Cells(IFDGVFileNameIndex).Value)
                    AxQTControl1.URL = sMovieURL

                    If Not AxQTControl1.Movie Is Nothing Then

                        'check if a portion of movie is selected, if so, gets the selection
                        If AxQTControl1.Movie.SelectionDuration = 0 Then
                            ' With no selection the whole file is selected, so SelectionStart and
                            ' SelectionDuration always describe the span to copy.
                            AxQTControl1.Movie.SelectAll()
                        End If

                        ' Inserting at the destination's current Duration appends the span, so
                        ' files follow grid order with no gaps.
                        AxQTControl2.Movie.InsertSegment(AxQTControl1.Movie, AxQTControl1.Movie.SelectionStart, _
                        AxQTControl1.Movie.SelectionDuration, AxQTControl2.Movie.Duration)


                    End If

                    System.Windows.Forms.Application.DoEvents()

                    ' The "/" operator divides as Double: row 3 of 4 gives 75, and row 1 of 8
                    ' gives 12.5, which Decimal.Round rounds to even, giving 12.
                    ProgressBar.Value = Convert.ToInt32(Decimal.Round(CDec((100 * (g / InputFilesGridView.RowCount)))))

                    System.Windows.Forms.Application.DoEvents()

                Next

                ProgressBarStatusLabel.Visible = False
                ProgressBar.Visible = False


                ProgressBar.Value = 0
                ProgressBarStatusLabel.Text = ""

                '*** set movie play positon to beginning'
                AxQTControl2.Movie.Time = 0
                ' Leaves the book at its start with no selection. AddChapters also relies on this
                ' state before it pastes at time 0.
                AxQTControl2.Movie.SelectionDuration = 0

            End If

            ' Releases the last source file from the scratch control.
            AxQTControl1.URL = ""

        Catch ex As COMException
            StatusBarLabel.Text = "Error : " & Hex(ex.ErrorCode)
        End Try

    End Sub

    ''' <summary>
    ''' Replaces the book's chapter track. It clears the old track, imports the given text file into
    ''' AxQTControl1, copies it and adds it to AxQTControl2 at time 0, then hides the text track and
    ''' links it from the sound track by a track reference.
    ''' </summary>
    Private Sub AddChapters(ByVal TextTrackFile As String)

        Dim chapterTime As Long = 0
        Dim newTrackID As Integer
        Dim qtutils As New QTUtilsClass
        Dim ErrString As String
        ErrString = ""

        Try

            '*** remove old chapter track'
            RemoveChapterTrack()

            ' An empty path, such as BuildTextTrack returns on failure, leaves the book with its
            ' old chapter track already removed and no new one added.
            If TextTrackFile <> String.Empty Then

                '*** add the new chapter track text to the movie ***'
                AxQTControl1.URL = TextTrackFile

                If Not AxQTControl1.Movie Is Nothing Then

                    StatusBarLabel.Text = "Status:  Creating Chapter Track"
                    Application.DoEvents()
                    ' The whole imported text movie is copied, so the added track covers every
                    ' chapter sample.
                    AxQTControl1.Movie.SelectAll()
                    AxQTControl1.Movie.Copy()

                    With AxQTControl2.Movie
                        ' The selection is cleared and the time set to 0 so that Add places the
                        ' copied track alongside the audio from its start.
                        .SelectionDuration = 0
                        .Time = 0
                        .Add()
                    End With


                    'now search the tracks and find the text, sound and video tracks'
                    Dim texttrackid As Integer
                    Dim soundTrackID As Integer
                    Dim videoTrackID As Integer
                    Dim track As QTTrack
                    With AxQTControl2.Movie
                        ' Keeps the last track found of each type. A type that is missing leaves
                        ' its ID at 0.
                        For Each track In .Tracks
                            If qtutils.FourCharCodeToString(track.Type) = "text" Then
                                texttrackid = track.UniqueID
                            End If
                            If qtutils.FourCharCodeToString(track.Type) = "soun" Then
                                soundTrackID = track.UniqueID
                            End If
                            If qtutils.FourCharCodeToString(track.Type) = "vide" Then
                                videoTrackID = track.UniqueID
                            End If
                        Next track

                        Dim quicktracktext As QTTrack = .Tracks.Item(texttrackid)
                        Dim quicktracksound As QTTrack = .Tracks.Item(soundTrackID)
                        Dim quicktrackvideo As QTTrack = .Tracks.Item(videoTrackID)

                        'get quicktime pointers to current movie tracks, not the movie pointered used earlier
                        'because they were previously closed
                        Dim mtext As System.IntPtr
                        Dim msound As System.IntPtr
                        Dim mvideo As System.IntPtr

                        ' Native track handles are fetched from the current movie handle for the
                        ' QTMLClient calls below.
                        mtext = QTMLClient.GetMovieTrack(AxQTControl2._MovieHandle, texttrackid)
                        mvideo = QTMLClient.GetMovieTrack(AxQTControl2._MovieHandle, videoTrackID)
                        msound = QTMLClient.GetMovieTrack(AxQTControl2._MovieHandle, soundTrackID)

                        If (Not (quicktracktext Is Nothing)) Then

                            ' Places the text track along the bottom edge of the movie box.
                            quicktracktext.top = .Height - quicktracktext.Height
                            'show the text track
                            quicktracktext.TransferMode = QTTransferModesEnum.qtTransferModeBlend
                            quicktracktext.OperationColor = "32768, 32768, 32768"
                            quicktracktext.HighQualityMode = True

                            'apply the soundtrack as a chapter dependency
                            'hide the add the text track as a chapter track
                            If Not (quicktracksound Is Nothing) Then
                                ' The track is disabled so the chapter text is not drawn, but it
                                ' is still preloaded. This happens only when a sound track exists
                                ' to link it from.
                                quicktracktext.Enabled = False
                                quicktracktext.Preload = True
                                Dim resultCode As Integer

                                ' Adds a reference from the sound track to the text track with a
                                ' fixed reference type code. RemoveChapterTrack counts and deletes
                                ' references of the same code.
                                resultCode = QTMLClient.AddTrackReference(msound, mtext, 1667785072, newTrackID)
                                ErrString = "QT Error code : " & qtutils.QTErrorFromErrorCode(resultCode).ToString
                                ' Flags the movie as modified after the reference change.
                                AxQTControl2.Movie.HasChanged = True
                            End If
                        End If
                        '*** end chapter track sections

                        .Time = 0
                        .Time = 0
                        .SelectionDuration = 0
                    End With

                End If

            Else

                StatusBarLabel.Text = "Status:  Chapter Track Not Created"
                Delay(1)

            End If

            AxQTControl1.URL = ""

        Catch ex As COMException
            StatusBarLabel.Text = "Error : " & Hex(ex.ErrorCode)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the chapters from the edited grid onto the existing book without merging the audio
    ''' again. It does nothing when no book is loaded.
    ''' </summary>
    Private Sub ReplaceChapters()

        Try
            If Not AxQTControl2.Movie Is Nothing Then

                StatusBarLabel.Text = "Status:  Updating Chapter Track"
                Application.DoEvents()
                AddChapters(BuildTextTrackFromChapGrid())
                UpdatePlayerChapterList()
                StatusBarLabel.Text = "Ready"
                Application.DoEvents()

            End If

        Catch ex As COMException
            StatusBarLabel.Text = "Error : " & Hex(ex.ErrorCode)
        End Try

    End Sub

    ''' <summary>
    ''' Works in two passes. First it deletes every sound track's references of the chapter code;
    ''' then it disposes text tracks, but only when the movie reports the characteristic code.
    ''' </summary>
    Private Sub RemoveChapterTrack()

        Dim qtutils As New QTUtilsClass
        Dim ErrString As String
        ErrString = ""

        Try

            If Not AxQTControl2.Movie Is Nothing Then

                '*** remove old chapter track'

                'first locate and delete the one or more qt chapter track reference from the existing output file
                '*** delete references
                With AxQTControl2.Movie
                    For Each track As QTTrack In .Tracks
                        If qtutils.FourCharCodeToString(track.Type) = "soun" Then
                            'get quicktime pointers to current movie tracks, not the movie pointered used earlier
                            'because they were previously closed
                            Dim mtext As IntPtr = QTMLClient.GetMovieTrack(AxQTControl2._MovieHandle, track.UniqueID)
                            Dim qtrackTextCount As Integer = QTMLClient.GetTrackReferenceCount(mtext, 1667785072)
                            ' Stays at 1, so each step deletes the first reference, once for each
                            ' reference counted before the loop.
                            Dim qtrackcount As Integer = 1

                            For qtrackindex As Integer = 1 To qtrackTextCount
                                Dim resultCode As Integer

                                resultCode = QTMLClient.DeleteTrackReference(mtext, 1667785072, qtrackcount)
                                ErrString = "QT Error code : " & qtutils.QTErrorFromErrorCode(resultCode).ToString

                            Next

                        End If


                    Next track
                    '*** end remove references

                    '*** remove text track
                    ' Loop through the tracks in the movie
                    For Each track As QTTrack In .Tracks

                        'only remove the text track if the
                        'movie has the characteristic of being an audiobook
                        If .HasCharacteristic(1954051135) AndAlso qtutils.FourCharCodeToString(track.Type) = "text" Then
                            ' A movie without that characteristic keeps its text tracks, so only
                            ' the references are cleared.
                            Dim texttrackid As Integer = track.UniqueID
                            Dim quicktracktext As QTTrack = .Tracks.Item(texttrackid)
                            'get quicktime pointers to current movie tracks, not the movie pointered used earlier
                            'because they were previously closed
                            Dim mtext As IntPtr = QTMLClient.GetMovieTrack(AxQTControl2._MovieHandle, texttrackid)
                            ' Disposes the track through its native handle on the current movie.
                            QTMLClient.DisposeMovieTrack(mtext)

                        End If

                    Next track
                End With

            End If

        Catch ex As COMException
            StatusBarLabel.Text = "Error : " & Hex(ex.ErrorCode)
        End Try

    End Sub

#End Region 'Virtual Audiobook

End Class
