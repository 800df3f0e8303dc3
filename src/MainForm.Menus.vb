Option Strict On
Option Explicit On

Imports System
Imports iTunesLib
Imports System.IO
Imports System.Drawing
Imports System.Diagnostics
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WM_SYSCOMMAND with SC_CONTEXTHELP, sent through SendMessage, switches the window into the
    ''' Windows "What's This?" help mode, the same as pressing the caption help button.
    ''' </summary>
    Const WM_SYSCOMMAND As Integer = &H112
    Const SC_CONTEXTHELP As Integer = &HF180

    ''' <summary>
    ''' Rebuilds the player's chapter list from the grid, one combo item per grid row in row order,
    ''' so combo index N matches grid row N. Every cell in column CDGVChapterNameIndex must hold a
    ''' value, since ToString is called on it directly. When the list is not empty, selecting index
    ''' 0 raises the combo box's SelectedIndexChanged event.
    ''' </summary>
    Private Sub UpdatePlayerChapterList()
        PlayerChapterListComboBox.Items.Clear()
        PlayerChapterListButton.Text = ""
        For Each MyRow As DataGridViewRow In ChaptersGridView.Rows
            PlayerChapterListComboBox.Items.Add(MyRow.Cells(CDGVChapterNameIndex).Value.ToString)
        Next MyRow
        If PlayerChapterListComboBox.Items.Count > 0 Then
            PlayerChapterListComboBox.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' The bar's Value is treated as thousandths of the duration. For a Duration of 60000 and a
    ''' Value of 250, Time becomes Floor(60000 * 0.25) = 15000 in movie time units.
    ''' </summary>
    Private Sub PlayerTrackBar_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlayerTrackBar.Scroll
        If AutoBuildInProcess Then Exit Sub
        ' Skipped when no movie is loaded or its duration is zero, so nothing is seeked in that
        ' case.
        If Not AxQTControl2.Movie Is Nothing AndAlso AxQTControl2.Movie.Duration > 0 Then
            AxQTControl2.Movie.Time = CType(Math.Floor(AxQTControl2.Movie.Duration * (PlayerTrackBar.Value / 1000)), Integer)
            ' Substring keeps only the first eight characters, "HH:MM:SS", dropping the
            ' milliseconds; the Integer-scale overload is the one called here when TimeScale is an
            ' Integer.
            TimeLabel.Text = GetTimeCodeFromLength(AxQTControl2.Movie.Time, AxQTControl2.Movie.TimeScale).Substring(0, 8)
        End If
    End Sub

    ''' <summary>
    ''' Sets DropDownWidth to the widest item text plus 3 pixels, never narrower than the combo box
    ''' itself. Unlike RecalculateDropDownBoxWidth, it adds no room for a scroll bar and does not
    ''' clamp to the screen.
    ''' </summary>
    Private Sub FindWidthForDropDown(ByVal ComboBox As ComboBox)
        Dim nCurrentItemWidth As Integer
        Dim g As Graphics = ComboBox.CreateGraphics

        ' Determine whether we have a DataSource or not
        Dim bDataSource As Boolean = If((ComboBox.DataSource IsNot Nothing) AndAlso (ComboBox.DisplayMember <> ""), True, False)

        Dim sCurrentItemText As String
        Dim nMaxWidth As Integer = ComboBox.Width

        Dim i As Integer = 0
        For i = 0 To ComboBox.Items.Count - 1
            sCurrentItemText = ComboBox.GetItemText(ComboBox.Items(i))

            nCurrentItemWidth = CInt(g.MeasureString(sCurrentItemText, ComboBox.Font).Width) + 3
            If nCurrentItemWidth > nMaxWidth Then
                nMaxWidth = nCurrentItemWidth
            End If
        Next i

        ComboBox.DropDownWidth = nMaxWidth
        g.Dispose()
    End Sub

    ''' <summary>
    ''' The drop-down width is recomputed before every toggle, so chapters added since the list was
    ''' last opened are measured; a second click closes the open list.
    ''' </summary>
    Private Sub PlayerChapterListButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlayerChapterListButton.Click
        RecalculateDropDownBoxWidth(PlayerChapterListComboBox)
        PlayerChapterListComboBox.DroppedDown = Not PlayerChapterListComboBox.DroppedDown
    End Sub

    ''' <summary>
    ''' Takes the widest item text plus 3 pixels, adds the scroll bar width when the list is longer
    ''' than MaxDropDownItems, clips the result so the list does not run past the right edge of the
    ''' primary screen's working area, and finally raises it to at least the combo's own width. An
    ''' empty list just takes the combo's width.
    ''' </summary>
    Public Sub RecalculateDropDownBoxWidth(ByVal ComboBox As ComboBox)
        If ComboBox.Items.Count = 0 Then
            ComboBox.DropDownWidth = ComboBox.Width
            Exit Sub
        End If

        Dim nCurrentItemWidth As Integer
        Dim g As Graphics = ComboBox.CreateGraphics

        Dim sCurrentItemText As String
        Dim nMaxWidth As Integer = 0

        Dim i As Integer
        For i = 0 To ComboBox.Items.Count - 1
            sCurrentItemText = ComboBox.GetItemText(ComboBox.Items(i))

            nCurrentItemWidth = CInt(g.MeasureString(sCurrentItemText, ComboBox.Font).Width) + 3
            nMaxWidth = Math.Max(nCurrentItemWidth, nMaxWidth)
        Next i

        If ComboBox.Items.Count > ComboBox.MaxDropDownItems Then ' Add in the vertical scroll bar width
            nMaxWidth += SystemInformation.VerticalScrollBarWidth
        End If

        ' Only X is used: client point 0 converted to screen coordinates gives the combo's left
        ' edge on screen, and the Y passed has no effect on it.
        Dim ComboBoxLocationOnScreen As Integer = ComboBox.PointToScreen(New Point(0, ComboBox.Left)).X
        ' Example: text measuring 250 pixels, 12 items with MaxDropDownItems 8 and a 17-pixel
        ' scroll bar give 267. With the combo at screen X 1800 on a 1920-wide working area, the
        ' width is cut to 120, then raised to the combo width if that is larger.
        nMaxWidth = Math.Min(Screen.PrimaryScreen.WorkingArea.Width - ComboBoxLocationOnScreen, nMaxWidth)

        ComboBox.DropDownWidth = Math.Max(nMaxWidth, ComboBox.Width)
        g.Dispose()
    End Sub

    ''' <summary>
    ''' Reparents the time labels, title, logo, chapter and transport buttons and the track bar onto
    ''' PlayerPictureBox, so their Transparent back colors show the picture box image behind them. A
    ''' child's Location is relative to its parent, so each control's old position has the picture
    ''' box's position subtracted. This holds only when the control and the picture box began with
    ''' the same parent, and a second run would shift everything again. It ends with the player
    ''' hidden through DisablePlayer.
    ''' </summary>
    Public Sub PrepPlayerControls()
        'Set Time Labels
        ZeroTimeLabel.Parent = PlayerPictureBox
        ZeroTimeLabel.BackColor = Color.Transparent
        Dim Xsan As Integer = ZeroTimeLabel.Location.X
        ' Example: a label at X 120 over a picture box at X 20 ends up at X 100 inside the picture
        ' box.
        Dim x As Integer = Xsan - PlayerPictureBox.Location.X
        Dim Y As Integer = ZeroTimeLabel.Location.Y - PlayerPictureBox.Location.Y
        ZeroTimeLabel.Location = New Point(x, Y)

        TimeLabel.Parent = PlayerPictureBox
        TimeLabel.BackColor = Color.Transparent
        x = TimeLabel.Location.X - PlayerPictureBox.Location.X
        Y = TimeLabel.Location.Y - PlayerPictureBox.Location.Y
        TimeLabel.Location = New Point(x, Y)

        TotalTimeLabel.Parent = PlayerPictureBox
        TotalTimeLabel.BackColor = Color.Transparent
        x = TotalTimeLabel.Location.X - PlayerPictureBox.Location.X
        Y = TotalTimeLabel.Location.Y - PlayerPictureBox.Location.Y
        TotalTimeLabel.Location = New Point(x, Y)

        'Set Title Label
        PlayerTitleLabel.Parent = PlayerPictureBox
        PlayerTitleLabel.BackColor = Color.Transparent
        x = PlayerTitleLabel.Location.X - PlayerPictureBox.Location.X
        Y = PlayerTitleLabel.Location.Y - PlayerPictureBox.Location.Y
        PlayerTitleLabel.Location = New Point(x, Y)
        PlayerTitleLabel.Text = ""

        'Set Logo Pic
        PlayerLogoPictureBox.Parent = PlayerPictureBox
        PlayerLogoPictureBox.BackColor = Color.Transparent
        x = PlayerLogoPictureBox.Location.X - PlayerPictureBox.Location.X
        Y = PlayerLogoPictureBox.Location.Y - PlayerPictureBox.Location.Y
        PlayerLogoPictureBox.Location = New Point(x, Y)
        PlayerLogoPictureBox.Text = ""

        'Set Chapter Buttons
        PrevChapButton.Parent = PlayerPictureBox
        PrevChapButton.BackColor = Color.Transparent
        x = PrevChapButton.Location.X - PlayerPictureBox.Location.X
        Y = PrevChapButton.Location.Y - PlayerPictureBox.Location.Y
        PrevChapButton.Location = New Point(x, Y)
        ' The custom buttons are also handed the picture box's Image through ParentImage, set
        ' after the move; the labels and track bar are not.
        PrevChapButton.ParentImage = PlayerPictureBox.Image

        'Set Skip Forward - Back Buttons
        RevPlayerControlsButton.Parent = PlayerPictureBox
        RevPlayerControlsButton.BackColor = Color.Transparent
        x = RevPlayerControlsButton.Location.X - PlayerPictureBox.Location.X
        Y = RevPlayerControlsButton.Location.Y - PlayerPictureBox.Location.Y
        RevPlayerControlsButton.Location = New Point(x, Y)
        RevPlayerControlsButton.ParentImage = PlayerPictureBox.Image

        PlayerPlayPauseControlsButton.Parent = PlayerPictureBox
        PlayerPlayPauseControlsButton.BackColor = Color.Transparent
        x = PlayerPlayPauseControlsButton.Location.X - PlayerPictureBox.Location.X
        Y = PlayerPlayPauseControlsButton.Location.Y - PlayerPictureBox.Location.Y
        PlayerPlayPauseControlsButton.Location = New Point(x, Y)
        PlayerPlayPauseControlsButton.ParentImage = PlayerPictureBox.Image

        FFPlayerControlsButton.Parent = PlayerPictureBox
        FFPlayerControlsButton.BackColor = Color.Transparent
        x = FFPlayerControlsButton.Location.X - PlayerPictureBox.Location.X
        Y = FFPlayerControlsButton.Location.Y - PlayerPictureBox.Location.Y
        FFPlayerControlsButton.Location = New Point(x, Y)
        FFPlayerControlsButton.ParentImage = PlayerPictureBox.Image

        NextChapButton.Parent = PlayerPictureBox
        NextChapButton.BackColor = Color.Transparent
        x = NextChapButton.Location.X - PlayerPictureBox.Location.X
        Y = NextChapButton.Location.Y - PlayerPictureBox.Location.Y
        NextChapButton.Location = New Point(x, Y)
        NextChapButton.ParentImage = PlayerPictureBox.Image

        PlayerTrackBar.Parent = PlayerPictureBox
        PlayerTrackBar.BackColor = Color.Transparent
        x = PlayerTrackBar.Location.X - PlayerPictureBox.Location.X
        Y = PlayerTrackBar.Location.Y - PlayerPictureBox.Location.Y
        PlayerTrackBar.Location = New Point(x, Y)
        ' The track bar is disabled here, and neither EnablePlayer nor DisablePlayer changes
        ' Enabled; they only toggle visibility.
        PlayerTrackBar.Enabled = False
        DisablePlayer()
    End Sub

    ''' <summary>
    ''' Shows the player overlay and hides the logo, the mirror of DisablePlayer; the chapter list
    ''' it shows is filled by UpdatePlayerChapterList, not here. DoEvents lets the visibility
    ''' changes paint before the caller goes on.
    ''' </summary>
    Public Sub EnablePlayer()
        PlayerChapterListComboBox.Visible = True
        PlayerChapterListButton.Visible = True
        PlayerTrackBar.Visible = True
        PlayerTitleLabel.Visible = True
        ZeroTimeLabel.Visible = True
        TimeLabel.Visible = True
        TotalTimeLabel.Visible = True
        PlayerLogoPictureBox.Visible = False
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Hides the overlay, shows the logo and empties the chapter combo box and the list button
    ''' caption, so old chapters do not remain until the next UpdatePlayerChapterList.
    ''' </summary>
    Public Sub DisablePlayer()
        PlayerChapterListComboBox.Visible = False
        PlayerChapterListButton.Visible = False
        PlayerTrackBar.Visible = False
        ZeroTimeLabel.Visible = False
        TimeLabel.Visible = False
        TotalTimeLabel.Visible = False
        PlayerTitleLabel.Visible = False
        PlayerChapterListComboBox.Items.Clear()
        PlayerChapterListButton.Text = ""
        PlayerLogoPictureBox.Visible = True
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Returns True only when the iTunes detector COM object can be created and reports iTunes as
    ''' available. A failure to create the detector is swallowed, and control then reaches End
    ''' Function, which returns the Boolean default False.
    ''' </summary>
    Private Function iTunesAvailable() As Boolean
        Dim IntunesAvail As ITDETECTORLib.iTunesDetector = Nothing

        Try
            IntunesAvail = New ITDETECTORLib.iTunesDetector
        Catch ex As Exception

        End Try

        If Not (IntunesAvail Is Nothing) Then
            If IntunesAvail.IsiTunesAvailable Then
                Return True
            Else
                Return False
            End If
        End If


    End Function

    ''' <summary>
    ''' Adds one file to the iTunes library through the COM SDK and returns True only when the add
    ''' finishes with exactly one track. It returns False at once when iTunesFound is False, and
    ''' also when creating the iTunes application object throws, after showing the error message.
    ''' </summary>
    Private Function AddFileToiTunesCV(ByVal MyFilename As String) As Boolean
        Dim Success As Boolean = False
        Dim TurnOffBrowser As Boolean = True
        If iTunesFound Then
            Dim iTunesApp1 As iTunesLib.iTunesApp = Nothing
            Try
                TopMost = True 'Need to Force iTunes to start if not setup to start quicker.
                Me.Focus()
                Me.BringToFront()
                Windows.Forms.Application.DoEvents()
                TopMost = False
                ' The check for a running iTunes process comes before the COM object is created,
                ' since creating it can start iTunes; only a copy started here has its browser
                ' window minimized.
                Dim iTProcesses() As Process = Process.GetProcessesByName("iTunes")
                If iTProcesses.Length > 0 Then TurnOffBrowser = False

                iTunesApp1 = New iTunesLib.iTunesApp
                TopMost = False
            Catch ex As Exception
                TopMost = False
                MessageBoxEx.MyMsgBox("Problem with iTunes" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "iTunes Error")
            End Try


            If Not (iTunesApp1 Is Nothing) Then
                If TurnOffBrowser Then iTunesApp1.BrowserWindow.Minimized = True
                iTunesApp1.SoundVolume = 80
                ' AddFile returns a status object at once. The loop pumps window messages until
                ' InProgress turns False, so the form keeps repainting, but the call does not
                ' return until iTunes has finished the add.
                Dim myrefs As iTunesLib.IITOperationStatus = iTunesApp1.LibraryPlaylist.AddFile(MyFilename)
                Do While myrefs.InProgress
                    Windows.Forms.Application.DoEvents()
                Loop
                ' Any other count, including zero, leaves Success False.
                If myrefs.Tracks.Count = 1 Then Success = True
                iTunesApp1 = Nothing
            End If
            Return Success
        Else
            Return Success
        End If

    End Function

#Region "Menuing"

#Region "Options"
    ''' <summary>
    ''' The cover-art resize setting is read before the dialog opens, so the artwork is reloaded
    ''' only on an off-to-on change and only when an image has been loaded; other setting changes
    ''' reload nothing.
    ''' </summary>
    Private Sub OptionsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionsToolStripMenuItem.Click, OptionsToolStripButton.Click

        If AutoBuildInProcess Then Exit Sub
        Dim AutoResizeSetting As Boolean = My.Settings.AutoResizeCoverArt
        OptionsDialog.ShowDialogCentered()
        If AutoResizeSetting = False And My.Settings.AutoResizeCoverArt = True Then
            If MyImageFileName <> String.Empty Then
                LoadArtwork(MyImageFileName)
            End If
        End If
        ' Disposing the default form instance means the next use of OptionsDialog gets a newly
        ' created dialog.
        OptionsDialog.Dispose()
    End Sub

#End Region

#Region "View Log"

    ''' <summary>
    ''' A missing log file and a read failure each get their own message. Success is judged by
    ''' GetFileContents leaving MyErr empty, so an empty log still opens the viewer with no text.
    ''' </summary>
    Private Sub ViewLogToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewLogToolStripMenuItem.Click, ViewLogToolStripButton.Click
        Dim LogFilename As String = MyTempDir & "CandV.log"
        If IO.File.Exists(LogFilename) Then
            Dim MyErr As String = ""
            Dim MyData As String = GetFileContents(LogFilename, MyErr)
            If MyErr = "" Then
                TextViewer.Text = "Chapter and Verse Log - " & LogFilename
                TextViewer.RichTextBox1.Text = MyData
                TextViewer.ShowDialogCentered()
            Else
                Dim ErrorMessage As String = "Unable to read Log file." & vbCrLf
                ErrorMessage &= "Rerun build process and try again."
                MessageBoxEx.MyMsgBox(ErrorMessage, MsgBoxStyle.Exclamation, "Log File Error")
            End If
        Else
            Dim ErrorMessage As String = "Unable to locate Log file." & vbCrLf
            ErrorMessage &= "Rerun build process and try again."
            MessageBoxEx.MyMsgBox(ErrorMessage, MsgBoxStyle.Exclamation, "Log File Error")
        End If

    End Sub
#End Region

#Region "Help"
    ''' <summary>
    ''' HelpNamespace of chmHelpProvider names the help file shared by the Contents, Index and
    ''' Search handlers.
    ''' </summary>
    Private Sub ContentsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContentsToolStripMenuItem.Click, ContentsToolStripButton.Click
        Help.ShowHelp(Me, Me.chmHelpProvider.HelpNamespace)
    End Sub

    Private Sub IndexToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IndexToolStripMenuItem.Click
        Help.ShowHelpIndex(Me, Me.chmHelpProvider.HelpNamespace)
    End Sub

    Private Sub SearchToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchToolStripMenuItem.Click
        ' HelpNavigator.Find with an empty keyword opens the help viewer's search page without a
        ' search term.
        Help.ShowHelp(Me, Me.chmHelpProvider.HelpNamespace, HelpNavigator.Find, "")
    End Sub

    Private Sub WhatsThisToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WhatsThisToolStripMenuItem.Click
        ' wParam carries SC_CONTEXTHELP and lParam is 0.
        SendMessage(Me.Handle, WM_SYSCOMMAND, SC_CONTEXTHELP, CInt(IntPtr.Zero))
    End Sub
    Private Sub AboutQuicktimeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutQuicktimeToolStripMenuItem.Click
        AxQTControl2.ShowAboutBox()
    End Sub
    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        AboutBox1.ShowDialog(Me)
    End Sub
#End Region
#End Region

    ''' <summary>
    ''' Formats a time t given in mov's units as "HH:MM:SS.mmm", with the fractional part rescaled
    ''' to DefaultTimeScale units. Example: with TimeScale 600 and t 37230, 62.05 seconds floor to
    ''' 62, giving 0 h, 1 min and 2 s, and Round(1000 * 30 / 600) = 50, so the result is
    ''' "00:01:02.050".
    ''' </summary>
    Private Function GetTimeCode(ByVal mov As QTOLibrary.QTMovie, ByVal t As Long, ByVal DefaultTimeScale As Integer) As String
        Dim Result As String
        Dim TotalSeconds As Double
        TotalSeconds = t / mov.TimeScale
        Dim TotalSecondsAsLong As Long = CLng(Math.Floor(TotalSeconds))

        Dim Seconds As Long, Minutes As Long, Hours As Long
        Seconds = TotalSecondsAsLong Mod 60
        Minutes = TotalSecondsAsLong \ 60
        Hours = Minutes \ 60
        Minutes = Minutes Mod 60
        Dim Milliseconds As Long
        Milliseconds = CLng(Math.Round(DefaultTimeScale * ((t - TotalSecondsAsLong * mov.TimeScale) / mov.TimeScale)))
        ' Rounding the fraction can reach DefaultTimeScale itself: with a scale of 2000, 1999
        ' leftover ticks give 999.5, which rounds to 1000. The value is therefore capped at
        ' DefaultTimeScale - 1 rather than carried into the seconds.
        If Milliseconds > DefaultTimeScale - 1 Then Milliseconds = DefaultTimeScale - 1 '999
        ' "00:" pads each field to at least two digits. Hours of 100 or more give a wider string,
        ' and the fixed-position parsers below expect exactly "HH:MM:SS.mmm".
        Result = Format(Hours, "00:") & Format(Minutes, "00:") & Format(Seconds, "00") & "." & Format(Milliseconds, "000")
        Return Result
    End Function

    ''' <summary>
    ''' Rescales a length between time scales with rounding: 1200 units at 600 per second become
    ''' Round(1200 * 1000 / 600) = 2000 at 1000 per second. A source scale of 0 returns the length
    ''' unchanged, so no division by zero takes place, and an unchanged scale also returns it as is.
    ''' </summary>
    Private Function ConvertTimescaleLength(ByVal MyDuration As Long, ByVal MyTimescale As Long, ByVal MyNewTimescale As Long) As Long
        If MyTimescale = 0 Then
            Return MyDuration
        ElseIf MyTimescale = MyNewTimescale Then
            Return MyDuration
        End If
        Return CLng(Math.Round((MyDuration * MyNewTimescale) / MyTimescale)) '19-04-09
    End Function

    ''' <summary>
    ''' Same layout as GetTimeCode but for a bare scale, with a scale of 0 treated as 1000. The
    ''' fraction is always given in thousandths whatever the movie scale, and is capped at 999.
    ''' Called with an Integer scale, this overload is chosen over the Long one below, which prints
    ''' raw ticks instead.
    ''' </summary>
    Private Function GetTimeCodeFromLength(ByVal t As Long, ByVal MyMovieTimeScale As Integer) As String
        Dim Result As String
        Dim TotalSeconds As Double
        Dim DefaultTimeScale As Long = 1000
        If MyMovieTimeScale = 0 Then MyMovieTimeScale = CInt(DefaultTimeScale)
        TotalSeconds = t / MyMovieTimeScale

        Dim TotalSecondsAsLong As Long = CLng(Math.Floor(TotalSeconds))

        Dim Seconds As Long, Minutes As Long, Hours As Long
        Seconds = TotalSecondsAsLong Mod 60
        Minutes = TotalSecondsAsLong \ 60
        Hours = Minutes \ 60
        Minutes = Minutes Mod 60
        Dim Milliseconds As Long
        Milliseconds = CLng(Math.Round(DefaultTimeScale * ((t - TotalSecondsAsLong * MyMovieTimeScale) / MyMovieTimeScale))) '17-03-09 was 1000
        If Milliseconds > DefaultTimeScale - 1 Then Milliseconds = DefaultTimeScale - 1 '999 'Only milliseconds
        Result = Format(Hours, "00:") & Format(Minutes, "00:") & Format(Seconds, "00") & "." & Format(Milliseconds, "000")
        Return Result
    End Function

    ''' <summary>
    ''' Parses fixed positions of "HH:MM:SS.mmm" into milliseconds: "01:02:03.456" gives 3600000 +
    ''' 120000 + 3000 + 456 = 3723456. Integer.Parse throws on a short string or a non-digit field,
    ''' so the text must match the layout exactly.
    ''' </summary>
    Private Function GetDefaultLengthFromTimeCode(ByVal MyTimeCode As String) As Long
        Dim DefaultTimeScale As Long = 1000

        Dim HourPart As Long = Integer.Parse(Mid(MyTimeCode, 1, 2)) * 3600 * DefaultTimeScale
        Dim MinutePart As Long = Integer.Parse(Mid(MyTimeCode, 4, 2)) * 60 * DefaultTimeScale
        Dim SecondsPart As Long = Integer.Parse(Mid(MyTimeCode, 7, 2)) * DefaultTimeScale
        Dim MillisecondPart As Long = Integer.Parse(Mid(MyTimeCode, 10, 3))
        Return HourPart + MinutePart + SecondsPart + MillisecondPart
    End Function

    ''' <summary>
    ''' Hours, minutes and seconds are multiplied by DefaultTimeScale and the last three digits,
    ''' thousandths of a second, are scaled to it too, so with a scale of 1000 this gives the same
    ''' result as GetDefaultLengthFromTimeCode.
    ''' </summary>
    Private Function GetLengthFromTimeCode(ByVal MyTimeCode As String, ByVal DefaultTimeScale As Long) As Long
        Dim HourPart As Long = Integer.Parse(Mid(MyTimeCode, 1, 2)) * 3600 * DefaultTimeScale
        Dim MinutePart As Long = Integer.Parse(Mid(MyTimeCode, 4, 2)) * 60 * DefaultTimeScale
        Dim SecondsPart As Long = Integer.Parse(Mid(MyTimeCode, 7, 2)) * DefaultTimeScale
        Dim MillisecondPart As Long = Integer.Parse(Mid(MyTimeCode, 10, 3)) * DefaultTimeScale \ 1000
        Return HourPart + MinutePart + SecondsPart + MillisecondPart
    End Function

    ''' <summary>
    ''' Inverse of GetDefaultLengthFromTimeCode. 3723456 gives 3723 whole seconds, which is 1 h, 2
    ''' min and 3 s, and 3723456 - 3723000 = 456 ms, so the result is "01:02:03.456". No rounding is
    ''' involved, so no cap is needed.
    ''' </summary>
    Private Function GetTimeCodeFromDefaultLength(ByVal t As Long) As String
        Dim Result As String
        Dim TotalSeconds As Double
        Dim DefaultTimeScale As Long = 1000
        TotalSeconds = t / DefaultTimeScale
        Dim TotalSecondsAsLong As Long = CLng(Math.Floor(TotalSeconds))

        Dim Seconds As Long, Minutes As Long, Hours As Long
        Seconds = TotalSecondsAsLong Mod 60
        Minutes = TotalSecondsAsLong \ 60
        Hours = Minutes \ 60
        Minutes = Minutes Mod 60
        Dim Milliseconds As Long
        Milliseconds = t - (TotalSecondsAsLong * DefaultTimeScale) 'millisecond part
        Result = Format(Hours, "00:") & Format(Minutes, "00:") & Format(Seconds, "00") & "." & Format(Milliseconds, "000")
        Return Result
    End Function

    ''' <summary>
    ''' Splits t by DefaultTimeScale and prints the leftover ticks unconverted in the last field, so
    ''' that field reads as milliseconds only for a scale of 1000; with scale 600, t 700 gives
    ''' "00:00:01.100".
    ''' </summary>
    Private Function GetTimeCodeFromLength(ByVal t As Long, ByVal DefaultTimeScale As Long) As String
        Dim Result As String
        Dim TotalSeconds As Double
        TotalSeconds = t / DefaultTimeScale
        Dim TotalSecondsAsLong As Long = CLng(Math.Floor(TotalSeconds))

        Dim Seconds As Long, Minutes As Long, Hours As Long
        Seconds = TotalSecondsAsLong Mod 60
        Minutes = TotalSecondsAsLong \ 60
        Hours = Minutes \ 60
        Minutes = Minutes Mod 60
        Dim Milliseconds As Long
        Milliseconds = t - (TotalSecondsAsLong * DefaultTimeScale)
        Result = Format(Hours, "00:") & Format(Minutes, "00:") & Format(Seconds, "00") & "." & Format(Milliseconds, "000")
        Return Result
    End Function

    Private Function CompareTimeCodes(ByVal TimeCode1 As String, ByVal TimeCode2 As String) As Integer
        Dim Time1 As Double = 0
        Dim Time2 As Double = 0
        Time1 = Convert.ToDouble(Microsoft.VisualBasic.Left(TimeCode1, 2)) * 3600
        Time1 += (Convert.ToDouble(Mid(TimeCode1, 4, 2)) * 60)
        Time1 += Convert.ToDouble(Mid(TimeCode1, 7, 2))
        Time1 += (Convert.ToDouble(Microsoft.VisualBasic.Right(TimeCode1, 3)) / 1000)

        Time2 = Convert.ToDouble(Microsoft.VisualBasic.Left(TimeCode2, 2)) * 3600
        Time2 += (Convert.ToDouble(Mid(TimeCode2, 4, 2)) * 60)
        Time2 += Convert.ToDouble(Mid(TimeCode2, 7, 2))
        Time2 += (Convert.ToDouble(Microsoft.VisualBasic.Right(TimeCode2, 3)) / 1000)

        If Time1 < Time2 Then
            Return -1
        ElseIf Time1 > Time2 Then
            Return 1
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Waits about dblSecs seconds while pumping window messages, so the UI keeps updating and
    ''' other event handlers of this form can run during the wait. OneSec equals 1/86400, and
    ''' AddSeconds takes it as that many seconds, so it adds almost nothing to the deadline.
    ''' </summary>
    Public Sub Delay(ByVal dblSecs As Double)
        Const OneSec As Double = 1 / (1440 * 60)
        Dim StartTime As Date

        Now.AddSeconds(OneSec)
        StartTime = Now.AddSeconds(OneSec).AddSeconds(dblSecs)

        Do While Now <= StartTime
            Windows.Forms.Application.DoEvents()
        Loop
    End Sub

    ''' <summary>
    ''' Reads the whole file as text. On any exception it returns "" and puts the message in
    ''' ErrInfo; on success ErrInfo keeps the value passed in, so callers pass "" and test for it
    ''' afterwards.
    ''' </summary>
    Public Function GetFileContents(ByVal FullPath As String, _
        Optional ByRef ErrInfo As String = "") As String

        Dim strContents As String
        Dim objReader As StreamReader
        Try
            objReader = New StreamReader(FullPath)
            strContents = objReader.ReadToEnd()
            objReader.Close()
            Return strContents
        Catch Ex As Exception
            ErrInfo = Ex.Message
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Creates the file when it is missing, otherwise appends to it or overwrites it according to
    ''' Append. It returns True only when both the write and the close complete; any exception gives
    ''' False.
    ''' </summary>
    Public Function SaveTextToFile(ByVal strData As String, _
    ByVal FullPath As String, _
   ByVal Append As Boolean, Optional ByRef ErrInfo As String = "") As Boolean

        Dim bAns As Boolean = False
        Dim objReader As StreamWriter
        Try
            If Not IO.File.Exists(FullPath) Then
                objReader = IO.File.CreateText(FullPath)
            Else
                If Append Then
                    objReader = IO.File.AppendText(FullPath)
                Else
                    objReader = IO.File.CreateText(FullPath)
                End If
            End If

            objReader.Write(strData)
            objReader.Close()
            bAns = True
        Catch Ex As Exception
            ErrInfo = Ex.Message

        End Try
        Return bAns
    End Function

    ''' <summary>
    ''' Folder the running application was loaded from, as reported by the application domain.
    ''' </summary>
    Public Function App_Path() As String
        Return AppDomain.CurrentDomain.BaseDirectory
    End Function

    ''' <summary>
    ''' Drops every character that Path.GetInvalidFileNameChars lists, so "a:b?.m4b" becomes
    ''' "ab.m4b". Path separators are removed too, so pass a bare name, not a path. An input made
    ''' only of invalid characters returns "".
    ''' </summary>
    Public Function CleanFilename(ByVal InputStr As String) As String
        Dim ReturnStr As String = ""

        For Each MyChar As Char In InputStr
            If Not IO.Path.GetInvalidFileNameChars().Contains(MyChar) Then
                ReturnStr &= MyChar
            End If
        Next

        Return ReturnStr
    End Function

    Private Function FindInByteArray(ByVal Haystack() As Byte, ByVal Needle() As Byte) As Long
        Dim FoundAt As Long = -1
        Dim Pointer As Long = -1
        Dim CurrID As Long = 0
        For I As Integer = 0 To Haystack.Length - 1
            If Haystack(I) = Needle(CInt(CurrID)) Then
                If CurrID = 0 Then
                    Pointer = I
                End If
                If CurrID = Needle.Length - 1 Then
                    Return Pointer
                End If
                CurrID += 1
            Else
                If CurrID > 0 Then I = CInt(Pointer)
                Pointer = -1
                CurrID = 0
            End If
        Next
        Return FoundAt
    End Function

    ''' <summary>
    ''' Joins, in order, every single character that IsNumeric accepts and parses the result: "Track
    ''' 12b3" gives 123, and a string with no such characters gives -1. Ten or more digits can
    ''' exceed Integer, and CInt then throws OverflowException.
    ''' </summary>
    Private Function GetNumbersOutOfString(ByVal AlphaNumStr As String) As Integer
        Dim ReturnNum As String = ""

        For i As Integer = 0 To AlphaNumStr.Length - 1
            If IsNumeric(AlphaNumStr.Substring(i, 1)) Then ReturnNum &= AlphaNumStr.Substring(i, 1)
        Next i
        If ReturnNum = String.Empty Then
            Return -1
        Else
            Return CInt(ReturnNum)
        End If
    End Function

    ''' <summary>
    ''' Returns True when the file was deleted or never existed, and False only when the existence
    ''' check or the delete throws. After a successful delete or a missing file it also waits about
    ''' a second through Delay, pumping messages.
    ''' </summary>
    Private Function DeleteFile(ByVal MyFile As String) As Boolean
        Try

            If System.IO.File.Exists(MyFile) Then
                IO.File.Delete(MyFile)
            End If
            Delay(1)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns MyFile when no such file exists. Otherwise it inserts " (2)", " (3)" and so on
    ''' before the extension until a free name is found, so with "Book.m4b" and "Book (2).m4b"
    ''' present the result is "Book (3).m4b" in the same folder. Any exception returns the original
    ''' name.
    ''' </summary>
    Private Function IfExistsReturnNewFilename(ByVal MyFile As String) As String
        Try
            If System.IO.File.Exists(MyFile) Then
                Dim StartDir As String = System.IO.Path.GetDirectoryName(MyFile)
                Dim FileNoExt As String = System.IO.Path.GetFileNameWithoutExtension(MyFile)
                Dim Ext As String = System.IO.Path.GetExtension(MyFile)
                Dim NewFilename As String = MyFile
                Dim Count As Integer = 2
                Do While System.IO.File.Exists(NewFilename)
                    NewFilename = StartDir.TrimEnd(CType("\", Char)) & "\" & FileNoExt & " " & "(" & CType(Count, String) & ")" & Ext
                    Count += 1
                Loop
                Return NewFilename
            End If
            Return MyFile
        Catch ex As Exception
            Return MyFile
        End Try
    End Function

    ''' <summary>
    ''' Treats a file as locked when it cannot be opened for read and write with no sharing, so any
    ''' open failure, including denied access, returns True; a missing file returns False. The test
    ''' handle is closed straight away.
    ''' </summary>
    Private Function FileIsLocked(ByVal fileFullPathName As String) As Boolean
        Dim objFileStream As FileStream
        Dim bIsLocked As Boolean = False
        Try
            If System.IO.File.Exists(fileFullPathName) Then
                objFileStream = New FileStream(fileFullPathName, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
                If Not (objFileStream Is Nothing) Then
                    objFileStream.Close()
                End If
                Return False
            Else
                Return False
            End If
        Catch ex As Exception
            Return True
        End Try
        Return bIsLocked
    End Function

End Class
