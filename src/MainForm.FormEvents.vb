Imports System.IO
Imports System.ComponentModel
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports System.Text.RegularExpressions
Imports System.Windows.Forms.VisualStyles
Imports QTOLibrary

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once before the form is first shown. It restores the last session's choices from
    ''' My.Settings into the controls and writes back a default wherever a stored value matches no
    ''' known option. It then sets colours, temp files and the autobuild state, hooks the timers and
    ''' checks that QuickTime 7.3.0 or later, QTMLClient.dll and libmp4v2.dll are present. Last, it
    ''' checks for updates if enabled. The splash screen is closed and the form shown on every path,
    ''' so whichever branch runs, the user ends on the visible main form.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Shows the splash screen if indicated in settings
        If My.Settings.ShowSplashScreen = True Then
            SplashScreen1.Show()
            'We need to wait here a bit so that the splash screen have time to draw itself
            'before the main form has a chance to be drawn. 
            Delay(0.5)
        End If

        'Load the application interface without the user noticing
        TabControlEX1.SelectTab(ChapterTab)
        ' Each SelectTab raises SelectedIndexChanged, so the menu items get the chapters-tab
        ' enable states first; StartTab matches none of the three names tested there, so those
        ' states stay in force while the start tab is the one displayed.
        TabControlEX1.SelectTab(StartTab)

        'Enable picture box file drop support
        ArtworkPictureBox.AllowDrop = True

        'Get the file prefix saved from last time from the settings file
        'and load it into the top combobox.
        InputFilePrefixComboBox.Text = My.Settings.FileChapterNamePrefix

        'Get the interval prefix and put it in the bottom combobox
        IntervalsPrefixComboBox.Text = My.Settings.IntervalChapterNamePrefix

        'Get the chapter naming style from the last run
        '(Independent, Combined, Outline, ...)
        If My.Settings.ChapterNamingStyle = "Combined" Then
            ' Outline style is the only one that disables LeadingZerosCheckBox; Independent and
            ' Combined both leave it enabled, so the checkbox's saved value is restored below
            ' regardless of style.
            IndependentRadioButton.Checked = False
            CombinedRadioButton.Checked = True
            OutlineRadioButton.Checked = False
            LeadingZerosCheckBox.Enabled = True
        ElseIf My.Settings.ChapterNamingStyle = "Outline" Then
            IndependentRadioButton.Checked = False
            CombinedRadioButton.Checked = False
            OutlineRadioButton.Checked = True
            LeadingZerosCheckBox.Enabled = False
        Else
            ' Any stored style other than "Combined" or "Outline" lands here, including an empty
            ' or corrupted value, and the setting is rewritten to "Independent" so the controls
            ' and settings agree from this point on.
            IndependentRadioButton.Checked = True
            CombinedRadioButton.Checked = False
            OutlineRadioButton.Checked = False
            LeadingZerosCheckBox.Enabled = True
            If Not My.Settings.ChapterNamingStyle = "Independent" Then
                'There was some invalid style loaded in settings,
                'so default it to independent.
                My.Settings.ChapterNamingStyle = "Independent"
            End If
        End If

        'Check the settings to see if we should use leading
        'zeros or not and set the control accordingly
        LeadingZerosCheckBox.Checked = My.Settings.UseLeadingZeros

        'Check the settings to see if we should extract fom files
        'and set the control accordingly
        ExtractFromFilesCheckBox.Checked = My.Settings.ExtractChaptersFromFiles

        'Check for a default sorting order in settings and set
        'the radio buttons if needed to match it
        If My.Settings.DefaultSort = SortOrder.Ascending Then
            ' Exactly one of the three sort radio buttons is checked in every branch, so the
            ' displayed sort always matches the setting after normalization below.
            AscendingRadioButton.Checked = True
            DescendingRadioButton.Checked = False
            DoNotSortRadioButton.Checked = False
        ElseIf My.Settings.DefaultSort = SortOrder.Descending Then
            AscendingRadioButton.Checked = False
            DescendingRadioButton.Checked = True
            DoNotSortRadioButton.Checked = False
        Else
            'If My.Settings.DefaultSort = SortOrder.None (Do Not Sort)
            'this is also where we will wind up if something has corrupted
            'the value in My.Settings.DefaultSort to something invalid.
            AscendingRadioButton.Checked = False
            DescendingRadioButton.Checked = False
            DoNotSortRadioButton.Checked = True
            'If we didn't match any then My.Settings.DefaultSort has
            'something invalid in it. Default it to SortOrder.None (Do Not Sort)
            If Not My.Settings.DefaultSort = SortOrder.None Then
                ' Writing SortOrder.None back means a corrupted value is repaired once here rather
                ' than falling into this branch on every launch.
                My.Settings.DefaultSort = SortOrder.None
            End If

        End If

        'Move the focus to the Add button and away from the file prefix
        'combobox so that the user has to click on it to edit it.
        'This prevents keeping a file prefix that is too long from
        'inadvertently being entered as you step through the fields
        'pressing tab.
        AddButton.Select()

        'Hide the QT control
        AxQTControl1.Hide()

        'Initialize a few common colors
        FileColor = InputFilePrefixComboBox.BackColor
        ' Interval, import and user colours are fixed light tints, while FileColor and
        ' DefaultColor are read from existing controls so they follow whatever the designer or
        ' theme gave them.
        IntervalColor = Color.FromArgb(232, 240, 255)
        IntervalsPrefixComboBox.BackColor = IntervalColor
        ImportColor = Color.FromArgb(255, 255, 230)
        UserColor = Color.FromArgb(244, 255, 244)
        ' DefaultColor is taken from the chapter type column's own default style, so it reflects
        ' that column before SetFixedCellColors changes any fixed-column colours.
        DefaultColor = ChaptersGridView.Columns(CDGVChapterTypeIndex).DefaultCellStyle.BackColor

        'Add temp files to the list of files that will be deleted when
        'the main form closes. 
        MyTempDir = Path.GetTempPath()
        ' GetTempPath returns a path that ends with a directory separator, so plain concatenation
        ' yields valid file paths; CleanupFilesOnExit deletes every entry in TempFiles when the
        ' form closes.
        TempFiles.Add(MyTempDir & "chaptertext.txt")
        TempFiles.Add(MyTempDir & "chaptertext.chap")
        TempFiles.Add(MyTempDir & My.Settings.ExtractedArtworkFilename)
        TempFiles.Add(MyTempDir & "Version.XML")

        'Initialize these to false - this should not
        'be necessary because the module level object
        'is initialized to false before this form launches,
        'but if the module level object is later changed
        'this will prevent problems.
        AutoBuildInProcess = False
        ' Both flags must start False because MainForm_Closing cancels the close while either one
        ' is True, and AddButton_Click refuses to add files while AutoBuildInProcess is True.
        SaveInProcess = False

        ' The two branches set the same controls to opposite states: ImageIndex 1 with
        ' AutoBuildOnText for on and ImageIndex 0 with AutoBuildOffText for off, so the toggle
        ' button's look always matches AutoBuild.
        If My.Settings.AutobuildOnStartup = True Then
            'Autobuild is on: enable the add now, move now
            'and save controls.
            AutoBuild = True
            ToggleButton.ImageIndex = 1
            ToggleButton.Text = AutoBuildOnText
            AddNowButton.Enabled = True
            AddChapterNowToolStripMenuItem.Enabled = True
            SaveAudiobookButton.Enabled = True
            SaveToolStripMenuItem.Enabled = True
            MoveChapterToNowToolStripMenuItem.Enabled = True
            MoveChapterToNowButton.Enabled = True
        Else
            AutoBuild = False
            ToggleButton.ImageIndex = 0
            ToggleButton.Text = AutoBuildOffText
            AddNowButton.Enabled = False
            AddChapterNowToolStripMenuItem.Enabled = False
            SaveAudiobookButton.Enabled = False
            MoveChapterToNowToolStripMenuItem.Enabled = False
            MoveChapterToNowButton.Enabled = False
            SaveToolStripMenuItem.Enabled = False
        End If

        'Load the recently used file list from My.Settings
        'and into the menu
        theMRUList = New MyMRUList(MRUToolStripMenuItem, My.Settings.NumRecentFiles)

        'Let the form see key presses before its controls
        KeyPreview = True
        AddChapterNowToolStripMenuItem.ShortcutKeys = My.Settings.AddChapterNowHotKey

        'Set the default value on the interval control
        'from the setting
        IntervalNumericUpDown.Value = My.Settings.DefaultChapterInterval

        'Hook up the timers: the player timer, the optimize timer,
        'the autobuild timer and the drop timer.
        AddHandler MyTimer.Tick, AddressOf MyTimerEventProcessor
        ' Each timer is given its handler here, once per load; adding a handler a second time
        ' would make a Tick run it twice.
        AddHandler MyOptimizeTimer.Tick, AddressOf MyOptimizeTimerEventProcessor
        AddHandler AutobuildTimer.Tick, AddressOf AutobuildTimerEventProcessor
        AddHandler MyDropTimer.Tick, AddressOf DropTimerEventProcessor

        AxQTControl1.ErrorHandling = 2 'don't allow QT error messages to popup

        AxQTControl2.ErrorHandling = 2 'don't allow QT error messages to popup
        ' AxQTControl2 is the player control whose movie drives the QTEvent handler and
        ' MyTimerEventProcessor below, and it gets a movie here before any project is opened.
        AxQTControl2.CreateNewMovie(True)


        'Show summary information on the main form status buttons
        SummaryToolStripStatusLabel.Text = "Files: " & InputFilesGridView.RowCount.ToString
        ' These counts reflect the grids at load time, before any files or chapters are added.
        SummaryToolStripStatusLabel.Text &= "    Chapters: " & ChaptersGridView.RowCount.ToString

        'Check for the required components
        QTMLFound = DLLStatus.IsDLLAvailable("QTMLClient.dll")
        ' libmp4v2.dll is looked for only in the directory given by App_Path(), not on the system
        ' search path.
        Dim libmp4v2Found As Boolean = File.Exists(App_Path() & "libmp4v2.dll")

        Dim MySystemMessage As String = ""
        Dim QuickTimeIsCompatible As Boolean = True
        Dim CurrentQuickTimeVersionString As String

        ' The version string is read from the QuickTime control before any of the component checks
        ' below are acted on.
        CurrentQuickTimeVersionString = AxQTControl1.QuickTime.VersionAsString
        Dim SplitArraySegments() As String = Nothing
        Dim ActualQTVFieldCount As Int32
        Dim CurrentQTVMajorVersion, CurrentQTVMinorVersion, CurrentQTVBuildVersion As Double
        Dim CurrentQTVersion As System.Version
        Dim LoadedQTVMajorVersion, LoadedQTVMinorVersion, LoadedQTVBuildVersion As Double
        Dim LoadedQTVersion As System.Version

        'I consider QuickTime availability to be required to run this program 

        SplitArraySegments = CurrentQuickTimeVersionString.Split(".")
        ActualQTVFieldCount = SplitArraySegments.Count()

        ' The comparison only runs when the version string splits into exactly three fields; any
        ' other count leaves QuickTimeIsCompatible True, so no version error is shown for it.
        If ActualQTVFieldCount = 3 Then
            CurrentQTVMajorVersion = 7
            CurrentQTVMinorVersion = 3
            CurrentQTVBuildVersion = 0
            ' The required minimum is built as a System.Version so the check compares numerically
            ' field by field rather than as text: "7.2.1" gives 7.2.1 < 7.3.0 and fails, while
            ' "7.10.0" passes because 10 > 3, even though "7.10.0" sorts before "7.3.0" as a
            ' string.
            CurrentQTVersion = New System.Version(CurrentQTVMajorVersion, CurrentQTVMinorVersion, CurrentQTVBuildVersion)
            LoadedQTVMajorVersion = SplitArraySegments(0)
            LoadedQTVMinorVersion = SplitArraySegments(1)
            LoadedQTVBuildVersion = SplitArraySegments(2)
            LoadedQTVersion = New System.Version(LoadedQTVMajorVersion, LoadedQTVMinorVersion, LoadedQTVBuildVersion)
            If LoadedQTVersion < CurrentQTVersion Then
                'Loaded QuickTime version is lower than the version we want, 
                'The QuickTime version loaded does not support MP4 AAC Audio
                'Create an error message to that effect
                QuickTimeIsCompatible = False
            End If
        End If

        ' One dialog reports every missing requirement at once; the fragments are added in a fixed
        ' order (QuickTime version, QTMLClient.dll, libmp4v2.dll) and separated by a blank line,
        ' so with QTML and libmp4v2 both missing the message is mbMsgFrag1, a blank line, then
        ' mbMsgFrag2.
        If Not (QuickTimeIsCompatible And QTMLFound = True And libmp4v2Found = True) Then
            'QuickTime Version Mismatch Error
            Dim mbMessageIcon As MsgBoxStyle = MsgBoxStyle.Critical
            Dim mbTitle As String = "Chapter and Verse Runtime Error"
            Dim mbMessage As String = ""

            Dim mbMsgFrag As String
            mbMsgFrag = "Your version of QuickTime is " & CurrentQuickTimeVersionString & vbCrLf
            mbMsgFrag &= "Version 7.3.0 or higher is required." & vbCrLf
            mbMsgFrag &= "Please upgrade Quicktime."
            Dim mbMsgFrag1 As String = "A required component is unavailable." & vbCrLf
            mbMsgFrag1 &= "The QTMLClient.dll is not registered." & vbCrLf
            mbMsgFrag1 &= "Please re-install Quicktime."
            Dim mbMsgFrag2 As String = "A required component cannot be found." & vbCrLf
            mbMsgFrag2 &= "Please make sure libmp4v2.dll is located" & vbCrLf
            mbMsgFrag2 &= "in the same directory as this program or" & vbCrLf
            mbMsgFrag2 &= "re-install Chapter and Verse."

            ' The first fragment to apply starts the message and each later one is appended after
            ' vbCrLf & vbCrLf, so the message never opens with blank lines.
            If Not QuickTimeIsCompatible Then
                If mbMessage = "" Then
                    mbMessage = mbMsgFrag
                Else
                    mbMessage &= vbCrLf & vbCrLf & mbMsgFrag
                End If
            End If
            If Not QTMLFound Then
                If mbMessage = "" Then
                    mbMessage = mbMsgFrag1
                Else
                    mbMessage &= vbCrLf & vbCrLf & mbMsgFrag1
                End If
            End If
            If Not libmp4v2Found Then
                If mbMessage = "" Then
                    mbMessage = mbMsgFrag2
                Else
                    mbMessage &= vbCrLf & vbCrLf & mbMsgFrag2
                End If
            End If

            ' The splash screen is closed and the form shown before the modal message box, so the
            ' message appears over the main form rather than alongside the splash. Startup then
            ' continues; nothing here stops the load.
            Delay(1)
            'Since we are going to wait in the next step...
            'close the splash screen, and show the main form
            SplashScreen1.Close()
            Show()

            'Show the dialog box

            MessageBoxEx.MyMsgBox(mbMessage, mbMessageIcon, mbTitle)
        End If

        'Initialize QTML only if QTMLClient.dll is available
        If QTMLFound = True Then
            ' QTML is initialized only when QTMLClient.dll was found; MainForm_Closing calls
            ' TerminateQTML under the same QTMLFound test.
            QTMLClient.InitializeQTML(0)
        End If

        'Test to see if a valid release of iTunes is present
        iTunesFound = iTunesAvailable()

        'Check to see if a suitable version of iTunes appears
        'to be installed
        Dim itObj As New iTEncoder

        ' Two separate results are kept: iTunesFound says whether iTunes is available at all and
        ' iTunesGoodVersionFound says whether the encoder object judges its version suitable.
        iTunesGoodVersionFound = itObj.iTunesGoodVersionFound()

        'Prepare the player controls
        PrepPlayerControls()

        'Look for updates if desired
        If My.Settings.CheckForUpdates Then
            ' The label text is set and Delay(0.1) follows so the new text can be drawn before
            ' UpdateAvailable is called.
            SplashScreen1.Label1.Text = "   Checking For Updates" & " " & "Please Wait..."
            Dim URLMessage As String = ""
            Delay(0.1)
            ' Only a status of 1 is treated as a newer version; any other value takes the else
            ' branch that simply shows the form.
            Dim UpdateStatus As Int32 = UpdateAvailable(URLMessage)

            If UpdateStatus = 1 Then
                'Newer version is available
                'Close the Splashscreen and show the main form
                Show()
                SplashScreen1.Close()

                'and prompt to download the newer version
                Dim mbMessage As String = ""
                mbMessage = "A newer version of Chapter and Verse" & vbCrLf
                mbMessage &= "is available." & vbCrLf & vbCrLf
                mbMessage &= "Please go www.updates-site.example" & vbCrLf
                mbMessage &= "to download the updated version." & vbCrLf
                ' URLMessage starts empty and is appended to the prompt only when UpdateAvailable
                ' leaves it non-empty.
                If Not URLMessage = String.Empty Then
                    mbMessage &= vbCrLf & URLMessage
                End If
                Dim mbDoNotCheck As Boolean = False
                MessageBoxEx.MyMsgBoxEx(mbMessage, MsgBoxStyle.Information, _
                    "Chapter and Verse Version Check", "Do not check for updates at startup?", mbDoNotCheck)
                ' Ticking the box in the dialog turns CheckForUpdates off, so this whole branch is
                ' skipped on later launches.
                If mbDoNotCheck Then
                    My.Settings.CheckForUpdates = False
                End If
            Else
                'either they are up to date or the check failed
                Show()
                If My.Settings.ShowSplashScreen Then
                    SplashScreen1.Close()
                End If
            End If
        Else
            Show()
            If My.Settings.ShowSplashScreen Then
                SplashScreen1.Close()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs after the form first appears. If the program was started with arguments, for example
    ''' through a file association, it opens the first argument as a project after a short delay.
    ''' </summary>
    Private Sub MainForm_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown

        'Give the form a moment to settle before processing
        'the command line.
        Delay(0.6)

        'Look for a project passed on the command line
        'and if this form was opened as a result
        'of a file association, open the command line
        'files. Place the command line arguments
        'in the command line array.


        If My.Application.CommandLineArgs.Count > 0 Then
            ' The array is sized to the argument count, so i stays within bounds; only args(0) is
            ' used, so with several arguments every one after the first is ignored.
            Dim args(My.Application.CommandLineArgs.Count - 1) As String
            Dim i As Integer = 0
            Dim currentFile As String
            For Each currentFile In My.Application.CommandLineArgs
                Try
                    args(i) = currentFile
                Catch ex As Exception
                    ' If copying an argument fails, a placeholder string is stored instead, and
                    ' OpenProject would receive it when it is the first argument.
                    args(i) = "Could not write argument."
                End Try
                i = i + 1
            Next
            OpenProject(args(0))
        End If

    End Sub

    ''' <summary>
    ''' Switches menu items to match the selected tab: file items on the input files tab, chapter
    ''' and image items on the chapters tab, and everything off on the metadata tab. A tab whose
    ''' name matches none of the three leaves the menu as it was.
    ''' </summary>
    Private Sub TabControlEX1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControlEX1.SelectedIndexChanged

        If TabControlEX1.TabPages(TabControlEX1.SelectedIndex).Name = InputFilesTab Then
            'Input Files Menu

            AddFilesToolStripMenuItem.Enabled = True
            DeleteFileToolStripMenuItem.Enabled = True
            ClearAllFilesToolStripMenuItem.Enabled = True
            MoveFileUpToolStripMenuItem.Enabled = True
            MoveFileDownToolStripMenuItem.Enabled = True
            MetaDataToolStripMenuItem.Enabled = True
            GetFileInfoToolStripMenuItem.Enabled = True
            AddChapterToolStripMenuItem.Enabled = False
            DeleteChapterToolStripMenuItem.Enabled = False
            ClearAllChaptersToolStripMenuItem.Enabled = False
            AddAtIntervalsToolStripMenuItem.Enabled = False
            AddImageToolStripMenuItem.Enabled = False
            RemoveImageToolStripMenuItem.Enabled = False
            ClearAllImagesToolStripMenuItem.Enabled = False
        ElseIf TabControlEX1.TabPages(TabControlEX1.SelectedIndex).Name = ChapterTab Then
            'Chapters Tab Selected
            AddFilesToolStripMenuItem.Enabled = False
            DeleteFileToolStripMenuItem.Enabled = False
            ClearAllFilesToolStripMenuItem.Enabled = False
            MoveFileUpToolStripMenuItem.Enabled = False
            MoveFileDownToolStripMenuItem.Enabled = False
            MetaDataToolStripMenuItem.Enabled = False
            GetFileInfoToolStripMenuItem.Enabled = False
            AddChapterToolStripMenuItem.Enabled = True
            DeleteChapterToolStripMenuItem.Enabled = True
            ClearAllChaptersToolStripMenuItem.Enabled = True
            AddAtIntervalsToolStripMenuItem.Enabled = True
            AddImageToolStripMenuItem.Enabled = True
            RemoveImageToolStripMenuItem.Enabled = True
            ClearAllImagesToolStripMenuItem.Enabled = True
        ElseIf TabControlEX1.TabPages(TabControlEX1.SelectedIndex).Name = MetadataTab Then
            AddFilesToolStripMenuItem.Enabled = False
            DeleteFileToolStripMenuItem.Enabled = False
            ClearAllFilesToolStripMenuItem.Enabled = False
            MoveFileUpToolStripMenuItem.Enabled = False
            MoveFileDownToolStripMenuItem.Enabled = False
            MetaDataToolStripMenuItem.Enabled = False
            GetFileInfoToolStripMenuItem.Enabled = False
            AddChapterToolStripMenuItem.Enabled = False
            DeleteChapterToolStripMenuItem.Enabled = False
            ClearAllChaptersToolStripMenuItem.Enabled = False
            AddAtIntervalsToolStripMenuItem.Enabled = False
            AddImageToolStripMenuItem.Enabled = False
            RemoveImageToolStripMenuItem.Enabled = False
            ClearAllImagesToolStripMenuItem.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' WndProc sees every window message, so a theme change is caught even though Windows Forms
    ''' raises no event for it; the colours are refreshed before the base class handles the message.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)

        ' Overrides WndProc from base class.
        ' Refreshes the fixed cell colors when the theme changes.

        If m.Msg = WM_THEMECHANGED Then
            SetFixedCellColors()
        End If

        MyBase.WndProc(m)

    End Sub


    ''' <summary>
    ''' Sets the fixed columns (InputFilesGridView columns 0 and 1, ChaptersGridView column 0) to
    ''' look like column headers. With visual styles active it draws a themed header item into a 20
    ''' by 20 bitmap and samples the centre pixel (10, 10) as the colour; otherwise it copies the
    ''' grids' ColumnHeadersDefaultCellStyle.BackColor.
    ''' </summary>
    Private Sub SetFixedCellColors()

        If Application.RenderWithVisualStyles Then
            If VisualStyleRenderer.IsElementDefined(VisualStyleElement.Header.Item.Normal) Then
                ' The renderer can only be built for an element the current theme defines, which
                ' is why IsElementDefined is tested first and the else branch supplies a fallback.
                Dim NewVisualStyleRenderer = New VisualStyleRenderer(VisualStyleElement.Header.Item.Normal)

                Dim sourceRectangle = New Rectangle(0, 0, 20, 20)
                Dim targetBitmap = New Bitmap(20, 20)
                Dim graphicsObj As Graphics = Graphics.FromImage(targetBitmap)
                Dim NewDefaultColor As Color

                NewVisualStyleRenderer.DrawBackground(graphicsObj, sourceRectangle)
                ' The centre pixel is sampled rather than an edge, so any border the theme draws
                ' around the header item does not set the colour.
                NewDefaultColor = targetBitmap.GetPixel(10, 10)

                ' The bitmap and graphics object are disposed as soon as the pixel is read,
                ' because this runs again on every theme change and on every Add.
                targetBitmap.Dispose()
                graphicsObj.Dispose()

                InputFilesGridView.Columns(IFDGVFileNumIndex).DefaultCellStyle.BackColor = NewDefaultColor
                InputFilesGridView.Columns(IFDGVFileNameIndex).DefaultCellStyle.BackColor = NewDefaultColor

                ChaptersGridView.Columns(CDGVNumberIndex).DefaultCellStyle.BackColor = NewDefaultColor
            Else
                InputFilesGridView.Columns(IFDGVFileNumIndex).DefaultCellStyle.BackColor = InputFilesGridView.ColumnHeadersDefaultCellStyle.BackColor
                InputFilesGridView.Columns(IFDGVFileNameIndex).DefaultCellStyle.BackColor = InputFilesGridView.ColumnHeadersDefaultCellStyle.BackColor
                ChaptersGridView.Columns(CDGVNumberIndex).DefaultCellStyle.BackColor = ChaptersGridView.ColumnHeadersDefaultCellStyle.BackColor
            End If
        Else
            InputFilesGridView.Columns(IFDGVFileNumIndex).DefaultCellStyle.BackColor = InputFilesGridView.ColumnHeadersDefaultCellStyle.BackColor
            InputFilesGridView.Columns(IFDGVFileNameIndex).DefaultCellStyle.BackColor = InputFilesGridView.ColumnHeadersDefaultCellStyle.BackColor
            ChaptersGridView.Columns(CDGVNumberIndex).DefaultCellStyle.BackColor = ChaptersGridView.ColumnHeadersDefaultCellStyle.BackColor
        End If

        ' DoEvents is called twice so pending messages, including the repaints caused by the
        ' colour changes, are processed before the caller continues.
        Application.DoEvents()
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Handles QuickTime events from the player control: export progress drives the progress bar,
    ''' chapter changes move the chapter list, and time or rate changes update the time label and
    ''' track bar and start or stop MyTimer.
    ''' </summary>
    Private Sub AxQTControl2_QTEvent(ByVal sender As Object, ByVal e As AxQTOControlLib._IQTControlEvents_QTEventEvent) Handles AxQTControl2.QTEvent

        'Handles events fired by QuickTime for MainForm. 

        '(QuickTime Events)

        Select Case e.eventID

            Case QTEventIDsEnum.qtEventExportProgress
                Dim myPercent As Double
                Dim myBufETA As Double
                Dim bufferData As Double

                Dim myBufferingMultiplier As Double = 1
                ' The export amount is read as a Double and scaled onto the progress bar below.
                bufferData = CDbl(CType(e.eventObject, IQTEventObject).GetParam(QTEventObjectParametersEnum.qtEventParamAmount))

                ' The multiplier is 100 only when the amount is exactly 1 and the bar already
                ' shows more than 1; otherwise the amount is used as it is.
                If bufferData = 1 And bufferData < ProgressBar.Value Then
                    myBufferingMultiplier = 100
                Else
                    myBufferingMultiplier = 1
                End If

                myBufETA = myBufferingMultiplier * bufferData
                ' Values at or below 79.5 map to 0 and the range 79.5 to 100 is stretched to 0 to
                ' 100: an amount of 90 gives Round(100 * 10.5 / 20.5) = 51, and an amount of 1
                ' with the 100 multiplier gives 100.
                myPercent = 100 * 0.795
                If myBufETA > myPercent Then
                    myBufETA = Decimal.Round(CType(CType(100, Double) * (myBufETA - myPercent) / (100 - myPercent), Decimal))
                Else
                    myBufETA = 0
                End If

                ProgressBar.Visible = True
                ProgressBarStatusLabel.Text = "Creating Compliant MP4 Audio File"
                ProgressBarStatusLabel.Visible = True
                ProgressBar.Value = CInt(myBufETA)
                Application.DoEvents()
            ' QuickTime's CurrentChapterIndex is offset by one from the combo box's zero-based
            ' index, so chapter 1 selects item 0; the Count test avoids setting an index on an
            ' empty list.
            Case QTEventIDsEnum.qtEventCurrentChapterDidChange
                ' Keep the chapter list in step with the current chapter
                If PlayerChapterListComboBox.Items.Count > 0 Then
                    PlayerChapterListComboBox.SelectedIndex = AxQTControl2.Movie.CurrentChapterIndex - 1
                End If

            Case QTEventIDsEnum.qtEventTimeWillChange
                Dim lTime As Integer = 0
                lTime = CType(e.eventObject, IQTEventObject).GetParam(QTEventObjectParametersEnum.qtEventParamMovieTime)
                ' Only the first eight characters of the time code are shown.
                TimeLabel.Text = GetTimeCodeFromLength(lTime, AxQTControl2.Movie.TimeScale).Substring(0, 8)
                If AxQTControl2.Movie.Duration > 0 Then
                    ' The track bar runs over a 0 to 1000 scale: time 30000 in a movie of duration
                    ' 120000 gives Floor(0.25 * 1000) = 250. The Duration > 0 test avoids dividing
                    ' by a zero duration.
                    PlayerTrackBar.Value = CInt(Math.Floor(CDbl(lTime) / CDbl(AxQTControl2.Movie.Duration) * 1000))
                End If

            Case QTEventIDsEnum.qtEventRateWillChange
                ' occurs when playback starts or stops 
                ' Get the current time and display; update trackbar position 
                Dim lTime As Single = 0.0
                ' Despite its name, lTime here holds the new playback rate, which is 0 when
                ' playback stops and nonzero when it starts.
                lTime = CType(e.eventObject, IQTEventObject).GetParam(QTEventObjectParametersEnum.qtEventParamMovieRate)
                TimeLabel.Text = GetTimeCodeFromLength(CLng(AxQTControl2.Movie.Time), AxQTControl2.Movie.TimeScale).Substring(0, 8)
                If AxQTControl2.Movie.Duration > 0 Then
                    PlayerTrackBar.Value = CInt(Math.Floor(CDbl(AxQTControl2.Movie.Time) / CDbl(AxQTControl2.Movie.Duration) * 1000))
                End If
                If Not AxQTControl2.Movie Is Nothing Then
                    ' Starting playback sets the flag and resets alarmCounter that
                    ' MyTimerEventProcessor uses after the rate falls back to zero, runs the timer
                    ' once a second and shows the pause images; stopping halts the timer and shows
                    ' the play images.
                    If lTime <> 0 Then
                        RateChangeFromZeroWasTriggered = True
                        alarmCounter = 0
                        MyTimer.Interval = 1000
                        MyTimer.Start()
                        PlayerPlayPauseControlsButton.ImageList = PauseImageList
                    Else
                        MyTimer.Stop()
                        PlayerPlayPauseControlsButton.ImageList = PlayImageList
                    End If
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Tick handler for MyTimer, started by the rate-change event. While the movie plays it
    ''' refreshes the time label and track bar each second. When the rate is zero it keeps
    ''' refreshing for a few ticks if a rate change was flagged or audio is being scrubbed, then
    ''' stops itself.
    ''' </summary>
    Private Sub MyTimerEventProcessor(ByVal myObject As Object, ByVal myEventArgs As EventArgs)

        ' This procedure will be executed every time the timer 
        ' raises the "Tick" event. 
        ' The movie transport controls are updated each timer tick. 

        If Not AxQTControl2.Movie Is Nothing Then
            ' Refresh movie time and transport controls
            If AxQTControl2.Movie.Rate <> 0 Then
                TimeLabel.Text = GetTimeCodeFromLength(CLng(AxQTControl2.Movie.Time), AxQTControl2.Movie.TimeScale).Substring(0, 8)
                If AxQTControl2.Movie.Duration > 0 Then
                    PlayerTrackBar.Value = CInt(Math.Floor(CDbl(AxQTControl2.Movie.Time) / CDbl(AxQTControl2.Movie.Duration) * 1000))
                End If
            Else
                'Rate is zero. QuickTime events are asynchronous and delayed,
                'so after the rate changes the display is refreshed for a few
                'more ticks. While scrubbing the rate stays zero, so that is
                'checked too.

                If RateChangeFromZeroWasTriggered Or ScrubbingAudio Then
                    ' With alarmCounter reset to 0, ticks at counts 0 and 1 just refresh, the tick
                    ' at count 2 clears the flag, and the following tick takes the else branch and
                    ' stops the timer unless ScrubbingAudio is still True, in which case the
                    ' counter keeps rising and refreshing continues.
                    If alarmCounter > 1 Then
                        'Coming back to here the second time....turn off the flag now
                        RateChangeFromZeroWasTriggered = False
                    End If
                    alarmCounter += 1
                    TimeLabel.Text = GetTimeCodeFromLength(CLng(AxQTControl2.Movie.Time), AxQTControl2.Movie.TimeScale).Substring(0, 8)
                    If AxQTControl2.Movie.Duration > 0 Then
                        PlayerTrackBar.Value = CInt(Math.Floor(CDbl(AxQTControl2.Movie.Time) / CDbl(AxQTControl2.Movie.Duration) * 1000))
                    End If
                Else
                    TimeLabel.Text = GetTimeCodeFromLength(CLng(AxQTControl2.Movie.Time), AxQTControl2.Movie.TimeScale).Substring(0, 8)
                    If AxQTControl2.Movie.Duration > 0 Then
                        PlayerTrackBar.Value = CInt(Math.Floor(CDbl(AxQTControl2.Movie.Time) / CDbl(AxQTControl2.Movie.Duration) * 1000))
                    End If
                    MyTimer.Stop()
                End If
            End If

        Else
            ' With no movie loaded there is nothing to refresh, so the timer stops rather than
            ' ticking uselessly.
            MyTimer.Stop()
        End If

    End Sub


    ''' <summary>
    ''' Refuses to close while an MP4 write thread is alive or a save or autobuild is in progress.
    ''' For a dirty project it closes only if HandleDirtyProject returns True. When closing goes
    ''' ahead, the form is hidden before the temp files are deleted.
    ''' </summary>
    Private Sub MainForm_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.FormClosing

        'Test to see if an MP4 thread is running. 
        Dim PendingMP4Write As Boolean = False
        If Not MP4Thread Is Nothing Then
            If MP4Thread.IsAlive Then
                PendingMP4Write = True
            End If
        End If

        ' MP4Thread is checked for Nothing before IsAlive, since no thread may ever have been
        ' started.
        If PendingMP4Write = True Or SaveInProcess = True Or AutoBuildInProcess Then
            e.Cancel = True
        ElseIf ProjectDirty = True Then
            If HandleDirtyProject() = True Then
                Me.Hide()
                CleanupFilesOnExit()
                e.Cancel = False
            Else
                e.Cancel = True
            End If
        Else
            Me.Hide()
            CleanupFilesOnExit()
            e.Cancel = False
        End If

        If QTMLFound = True AndAlso Not e.Cancel Then
            ' Pairs with the InitializeQTML call made in MainForm_Load under the same QTMLFound
            ' condition.
            QTMLClient.TerminateQTML(0)
        End If

    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        ' Closing through Close routes the menu exit through MainForm_Closing, so the busy and
        ' unsaved-project checks apply to it as well.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Deletes every path registered in TempFiles through DeleteFile, one at a time, and ignores
    ''' each result, so one file that cannot be deleted does not stop the rest.
    ''' </summary>
    Private Sub CleanupFilesOnExit()
        'This subroutine is called when the main form is exited.
        'It deletes all temp files

        'Initialize temporary file variables
        Dim ChapterTextFromProjectFile As String = MyTempDir & "chaptertext.txt"
        Dim ChapterTextFromWizardChapterFile As String = MyTempDir & "chaptertext.chap"
        Dim ChapterArtworkFromProjectFile As String = MyTempDir & My.Settings.ExtractedArtworkFilename

        'Delete all temp files

        Dim MyFile As String
        Dim Success As Boolean
        For Each MyFile In TempFiles
            Success = DeleteFile(MyFile)
        Next

    End Sub


    ''' <summary>
    ''' Shared by the Add button and the Add Files menu item. It opens a multi-select file dialog
    ''' and passes every chosen path to AddFiles, then records the folder of the first selected file
    ''' as the last used input directory.
    ''' </summary>
    Private Sub AddButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddButton.Click, _
        AddFilesToolStripMenuItem.Click
        'Lets the user pick audio files in a file browser and
        'adds the chosen files to the input files list.

        'Quit if Autobuild is running - do not let the user
        'add files to the input files list while it runs.
        If AutoBuildInProcess = True Then
            Exit Sub
        End If

        Dim fs As String
        Dim lvi As New ListViewItem
        Dim SelectedFiles As New ArrayList

        ' Make cover art column use correct color
        SetFixedCellColors()

        'Set the Initial Directory
        ' Lets open the dialog and force it to the last used			
        If My.Settings.TrackLastUsedInputDirectory = True Then
            ' Which folder the dialog opens in depends on TrackLastUsedInputDirectory, but
            ' LastUsedInputDirectory is updated after every successful pick either way.
            OpenFileDialog1.InitialDirectory = My.Settings.LastUsedInputDirectory
        Else
            OpenFileDialog1.InitialDirectory = My.Settings.InitialInputDirectory
        End If


        'Configure the file search filters
        fs = "" 'Set up filters
        fs = "MP4 audio files (*.m4a, *.m4b)|*.m4a;*.m4b|"
        fs &= "MP3 files (*.mp3)|*.mp3|"
        fs &= "WAV files (*.wav)|*.wav|"
        fs &= "WMA files (*.wma)|*.wma|"
        fs &= "All files (*.*)|*.*"
        OpenFileDialog1.Filter = fs 'Apply the filter

        'Filters
        OpenFileDialog1.FilterIndex = 1 ' (m4a, m4b) files selected initially by default

        'Initialize things for Select Files Dialog
        OpenFileDialog1.RestoreDirectory = True
        OpenFileDialog1.Multiselect = True 'Allow selection of many files at once
        OpenFileDialog1.FileName = "" 'Initialize the file name
        OpenFileDialog1.Title = "Select Files to Add to Audiobook" 'Set the title

        'Launch the dialog and test the result
        Dim ChapterResult As DialogResult = OpenFileDialog1.ShowDialog(Me)
        If ChapterResult = System.Windows.Forms.DialogResult.OK Then

            'Add the files to the input files grid in a
            'separate routine
            AddFiles(OpenFileDialog1.FileNames)

            'Save the initial directory to settings
            My.Settings.LastUsedInputDirectory = My.Computer.FileSystem.GetParentPath(OpenFileDialog1.FileName)

        End If

    End Sub

    ''' <summary>
    ''' Sets AutoBuildInProcess and disables the metadata fields, artwork box and both grids so
    ''' nothing can be edited during an autobuild. While the flag is True, adding files is refused
    ''' and the form will not close. UnlockInterface reverses every step.
    ''' </summary>
    Private Sub LockInterface()

        'Allow locking of parts of the form when autobuilding
        'is pre-empted
        AutoBuildInProcess = True
        NameTextBox.Enabled = False
        ArtistTextBox.Enabled = False
        ComposerTextBox.Enabled = False
        AlbumTextBox.Enabled = False
        CommentsTextBox.Enabled = False
        AlbumArtistTextBox.Enabled = False
        GroupingTextBox.Enabled = False
        CopyrightTextBox.Enabled = False
        GenreComboBox.Enabled = False
        YearTextBox.Enabled = False
        TrackMTextBox.Enabled = False
        TrackNTextBox.Enabled = False
        DiscMTextBox.Enabled = False
        DiscNTextBox.Enabled = False
        ArtworkPictureBox.Enabled = False
        InputFilesGridView.Enabled = False
        ChaptersGridView.Enabled = False


    End Sub

    ''' <summary>
    ''' Re-enables every control that LockInterface disabled and refreshes row heights. It clears
    ''' AutoBuildInProcess only as its last step, so file adding and closing stay blocked until the
    ''' interface is fully restored.
    ''' </summary>
    Private Sub UnlockInterface()

        'Restore the interface

        NameTextBox.Enabled = True
        ArtistTextBox.Enabled = True
        ComposerTextBox.Enabled = True
        AlbumTextBox.Enabled = True
        CommentsTextBox.Enabled = True
        AlbumArtistTextBox.Enabled = True
        GroupingTextBox.Enabled = True
        CopyrightTextBox.Enabled = True
        GenreComboBox.Enabled = True
        YearTextBox.Enabled = True
        TrackMTextBox.Enabled = True
        TrackNTextBox.Enabled = True
        DiscMTextBox.Enabled = True
        DiscNTextBox.Enabled = True
        ArtworkPictureBox.Enabled = True
        InputFilesGridView.Enabled = True
        ChaptersGridView.Enabled = True

        'Update row heights to use unlocked font metrics
        'Updates first visible row so remaining rows will display
        'correctly
        Try
            ' The RowCount tests skip grids with no rows, since UpdateRowHeightInfo(0, …) needs
            ' row 0 to exist; any other exception from the refresh is swallowed so the flag below
            ' is still cleared.
            If Not InputFilesGridView.RowCount = 0 Then
                InputFilesGridView.UpdateRowHeightInfo(0, True)
                InputFilesGridView.Refresh()
            End If
            If Not ChaptersGridView.RowCount = 0 Then
                ChaptersGridView.UpdateRowHeightInfo(0, True)
                ChaptersGridView.Refresh()
            End If
        Catch
            'do nothing
        End Try

        AutoBuildInProcess = False

    End Sub

End Class
