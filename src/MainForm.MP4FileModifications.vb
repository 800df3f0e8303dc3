Imports System
Imports System.IO
Imports System.Runtime.InteropServices
Imports QTOLibrary
Imports WMPLib

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "MP4 File Modifications"
    ''' <summary>
    ''' Adds a URL track tied to the first audio track of the finished output file, with one timed
    ''' entry per chapter row, and appends a section to CandV.log. It returns True only after every
    ''' row has been written. Empty input or chapter grids (logged as success), a missing file, a
    ''' failed open or a missing audio track all leave it False. Only COMException is caught here,
    ''' so other exceptions reach the caller.
    ''' </summary>
    Private Function WriteMP4URLTrack() As Boolean
        Dim DummyString As String = ""
        Dim iRet As Integer
        Dim iCurAudioTrackId As UInt32
        Dim iDuration As UInt64
        Dim iStartIME As Long
        Dim iTimeScale As UInt32
        Dim iCurDuration As UInt64
        Dim iMaxSample As UInt64
        Dim iURLTrackId As UInt32
        Dim iMaxDuration As UInt32
        Dim i As Integer
        Dim sStartTimecode As String
        Dim lPropValue As Boolean
        Dim sChapterText As String
        Dim sChapterURL As String
        Dim iEndTime As Long
        Try
            WriteMP4URLTrack = False

            ' OutputLines is assigned rather than appended here, so each run starts a fresh log
            ' section; OptimizeMP4 reuses the same field.
            OutputLines = vbCrLf & "Writing MP4 URL Track" & vbCrLf
            OutputLines &= Date.Now.ToLongDateString() & vbCrLf
            OutputLines &= Date.Now.ToLongTimeString() & vbCrLf
            OutputLines &= "============================================================" & vbCrLf
            OutputLines &= "Beginning of WriteMP4URLTrack Output" & vbCrLf
            If InputFilesGridView.Rows.Count = 0 Then
                OutputLines &= "URL Success:  No Input files were specificed" & vbCrLf
                OutputLines &= "End of WriteMP4URLTrack Output" & vbCrLf
                OutputLines &= "============================================================" & vbCrLf
                SaveTextToFile(OutputLines, MyTempDir & "CandV.log", True, DummyString)
                Exit Function
            End If
            If ChaptersGridView.Rows.Count = 0 Then
                OutputLines &= "URL Success:  No URLs were specificed" & vbCrLf
                OutputLines &= "End of WriteMP4URLTrack Output" & vbCrLf
                OutputLines &= "============================================================" & vbCrLf
                SaveTextToFile(OutputLines, MyTempDir & "CandV.log", True, DummyString)
                Exit Function
            End If
            If File.Exists(MyOutputFileName) Then

                StatusBarLabel.Text = "Status:  Writing MP4 URL Track"
                ' Lets the status text repaint before the blocking libmp4v2 calls start.
                Application.DoEvents()
                ' Access the output file 
                iRet = libmp4v2.MP4Modify(MyOutputFileName, 0, 0)
                ' A zero handle means the file could not be opened, so nothing is written and the
                ' result stays False.
                If iRet <> 0 Then
                    Try
                        ' Index 0 with type soun picks the first audio track. Its id is both the
                        ' reference for the new track and the source of the duration and timescale.
                        iCurAudioTrackId = libmp4v2.MP4FindTrackId(iRet, 0, "soun", 0)
                        If iCurAudioTrackId = 0 Then
                            OutputLines &= "URL Failure: Could not find audio track in file """ & MyOutputFileName & """" & vbCrLf
                        Else
                            iDuration = libmp4v2.MP4GetTrackDuration(iRet, iCurAudioTrackId)
                            iTimeScale = libmp4v2.MP4GetTrackTimeScale(iRet, iCurAudioTrackId)
                            ' iMaxDuration is the timescale for every chapter time below: either the
                            ' audio track's own timescale or 1000 units per second.
                            If My.MySettings.Default.UseAudioTimescaleForChapters Then
                                iMaxDuration = iTimeScale
                            Else
                                iMaxDuration = 1000
                            End If
                            iURLTrackId = libmp4v2.MP4AddURLTrack(iRet,
                                                                  iCurAudioTrackId,
                                                                  iMaxDuration,
                                                                  CUShort(My.MySettings.Default.ChapterDisplaySize),
                                                                  CUShort(My.MySettings.Default.ChapterDisplaySize))
                            ' Converts the audio length into that timescale. For example, 2,646,000
                            ' units at 44100 is 60 seconds, which becomes 60,000 at a timescale of
                            ' 1000.
                            iMaxSample = libmp4v2.MP4ConvertTime(iDuration, iTimeScale, iMaxDuration)
                            ' Each property is addressed by its atom path inside the new track. The
                            ' returned flag is overwritten by the next call and not examined, so a
                            ' property that fails to set does not stop the write.
                            lPropValue = libmp4v2.MP4SetTrackIntegerProperty(iRet, iURLTrackId, StrToUTF8ByteArray("tkhd.flags"), 1)
                            lPropValue = libmp4v2.MP4SetTrackIntegerProperty(iRet, iURLTrackId, StrToUTF8ByteArray("tkhd.layer"), 65535)
                            lPropValue = libmp4v2.MP4SetTrackIntegerProperty(iRet, iURLTrackId, StrToUTF8ByteArray("mdia.minf.stbl.stsd.tx3g.horizontalJustification"), 1)
                            lPropValue = libmp4v2.MP4SetTrackIntegerProperty(iRet, iURLTrackId, StrToUTF8ByteArray("mdia.minf.stbl.stsd.tx3g.verticalJustification"), -1)

                            ' Each row's entry lasts until the next row's start, so rows are expected
                            ' in ascending start-time order. Both timecodes are converted with the
                            ' same iMaxDuration scale, so their difference is already in track units.
                            For i = 0 To ChaptersGridView.RowCount - 1
                                If i < ChaptersGridView.RowCount - 1 Then
                                    ' End time for the chapter is calculated based on the time of the next chapter
                                    iStartIME = GetLengthFromTimeCode(ChaptersGridView.Rows(i).Cells(CDGVStartTimeIndex).Value, iMaxDuration)
                                    iEndTime = GetLengthFromTimeCode(ChaptersGridView.Rows(i + 1).Cells(CDGVStartTimeIndex).Value, iMaxDuration)
                                    iCurDuration = iEndTime - iStartIME
                                Else
                                    ' Only for the last record, will the end time be calculated relative to the total playing time of the audiobook
                                    iStartIME = GetLengthFromTimeCode(ChaptersGridView.Rows(i).Cells(CDGVStartTimeIndex).Value, iMaxDuration)
                                    ' The last entry runs to the end of the audio: with iMaxSample
                                    ' 60,000 and a start of 45,000, it lasts 15,000 units.
                                    iCurDuration = Convert.ToUInt64(iMaxSample - iStartIME)
                                End If
                                sChapterText = CStr(ChaptersGridView.Rows(i).Cells(CDGVChapterNameIndex).Value)
                                sStartTimecode = CStr(ChaptersGridView.Rows(i).Cells(CDGVStartTimeIndex).Value)
                                sChapterText = "Bratano Software" & CStr(i + 1)
                                sChapterURL = "http://www.lodensoftware.com"
                                ' Only a duration is passed for each entry, so entries are appended in
                                ' grid order and that order must match playing order.
                                libmp4v2.MP4AddURL(iRet,
                                                   iURLTrackId,
                                                   iCurDuration,
                                                   sChapterText,
                                                   sChapterURL)
                                ' The logged name is the text passed to MP4AddURL, shown with the
                                ' grid's start timecode and the computed duration.
                                OutputLines &= "URL Success: Name = " & sChapterText & ", Time = " & sStartTimecode & ", Duration = " &
                                                iCurDuration & vbCrLf
                            Next
                            WriteMP4URLTrack = True
                        End If
                    Finally
                        ' The handle is closed whenever the open succeeded, whether or not an audio
                        ' track was found.
                        libmp4v2.MP4Close(iRet)
                    End Try
                End If

            Else
                OutputLines &= "URL Failure:  Destination file does not exist" & vbCrLf
                StatusBarLabel.Text = "Status:  MP4 URL Track Not Created"
                Application.DoEvents()
            End If
            OutputLines &= "End of WriteMP4URLTrack Output" & vbCrLf
            OutputLines &= "============================================================" & vbCrLf
            SaveTextToFile(OutputLines, MyTempDir & "CandV.log", True, DummyString)
            AxQTControl1.URL = ""
        Catch ex As COMException
            ' A COM failure is reported as its hex error code in the status bar, and the function
            ' keeps whatever result was already set.
            StatusBarLabel.Text = "MP4 URL Track Creation Error : " & Hex(ex.ErrorCode)
            Delay(1)
        End Try
    End Function

    ''' <summary>
    ''' Writes AudioAverageBitRate into the avgBitrate field of the first audio track's decoder
    ''' configuration and returns whether libmp4v2 accepted that property. It returns False when
    ''' there are no input rows, no output file, a failed open or no audio track. COM exceptions are
    ''' swallowed, leaving the result as set so far.
    ''' </summary>
    Private Function UpdateTrackBitRate() As Boolean
        Dim iRet As Integer
        Dim iCurAudioTrackId As UInt32
        Dim lPropValue As Boolean
        Try
            UpdateTrackBitRate = False
            If InputFilesGridView.Rows.Count = 0 Then
                Exit Function
            End If
            If File.Exists(MyOutputFileName) Then
                iRet = 0
                ' Access the output file 
                iRet = libmp4v2.MP4Modify(MyOutputFileName, 0, 0)
                If iRet <> 0 Then
                    iCurAudioTrackId = 0
                    iCurAudioTrackId = libmp4v2.MP4FindTrackId(iRet, 0, "soun", 0)
                    If iCurAudioTrackId <> 0 Then
                        lPropValue = libmp4v2.MP4SetTrackIntegerProperty(iRet, iCurAudioTrackId, StrToUTF8ByteArray("mdia.minf.stbl.stsd.*.esds.decConfigDescr.avgBitrate"), AudioAverageBitRate)
                        UpdateTrackBitRate = lPropValue
                    End If
                End If
                libmp4v2.MP4BasicClose(iRet)
            End If
        Catch ex As COMException
        End Try
    End Function

    ''' <summary>
    ''' Saves the player's current movie as a self-contained QuickTime file named after the output
    ''' file with .mov appended, so book.m4b yields book.m4b.mov. Missing.Value fills the optional
    ''' COM argument. Does nothing when no movie is loaded.
    ''' </summary>
    Private Sub SaveAsMovie()
        If AxQTControl2.Movie Is Nothing Then Exit Sub
        StatusBarLabel.Text = "Status:  Saving Self Contained Movie"
        Application.DoEvents()
        AxQTControl2.Movie.SaveSelfContained(MyOutputFileName & ".mov", System.Reflection.Missing.Value)
    End Sub

#End Region

End Class
