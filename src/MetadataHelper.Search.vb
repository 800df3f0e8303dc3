#Region " Imports "

Imports System.ComponentModel
Imports System.Xml.XPath

Imports HtmlAgilityPack
Imports ChapterAndVerse.Procedures


#End Region

Partial Public Class MetadataHelper
    Inherits System.Windows.Forms.Form

#Region " Form Events"

    ''' <summary>
    ''' Resets the dialog to its pre-search state: the change flags are cleared, and every button
    ''' that needs a search result stays disabled until RunWorkerCompleted enables it.
    ''' </summary>
    Private Sub MetadataHelper_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        PopulateGenreCollections()

        ArtWorkChanged = False
        MetadataChanged = False
        SaveButton.Enabled = False
        ShowFullTextButton.Enabled = False
        UpdateButton.Enabled = False
        NextButton.Enabled = False
        PreviousButton.Enabled = False
        SearchButton.Select()
        CancelSearchButton.Enabled = False

        ' Unchecking first makes the second assignment a real change, so CheckedChanged is raised
        ' and its handler runs even if the box was already checked.
        AllCheckBox.Checked = False
        AllCheckBox.Checked = True

        ClearResults()

        MetadataSearchResultsLabel.Text = "Metadata Search Results"
        SearchResultsLabel.Text = "Search Not Started"
        ToolStripStatusLabel1.Text = "Ready"

        CenterMe()

    End Sub

    ''' <summary>
    ''' Blanks every current-value field and its artwork, matching field for field what ClearResults
    ''' does on the result side.
    ''' </summary>
    Private Sub ClearCurrentMetadata()

        NameTextBox.Text = ""
        AlbumTextBox.Text = ""
        ArtistTextBox.Text = ""
        ComposerTextBox.Text = ""
        AlbumArtistTextBox.Text = ""
        CommentsTextBox.Text = ""
        GroupingTextBox.Text = ""
        GenreComboBox.Text = ""
        CopyrightTextBox.Text = ""
        YearTextBox.Text = ""
        TrackMTextBox.Text = ""
        TrackNTextBox.Text = ""
        DiscMTextBox.Text = ""
        DiscNTextBox.Text = ""
        ArtworkPictureBox.Image = Nothing
        ArtLabel.Text = ""

    End Sub

    ''' <summary>
    ''' Blanks the result side. It is called whenever a search is cancelled, finds nothing or cannot
    ''' start, so values from an earlier search never stay on screen.
    ''' </summary>
    Private Sub ClearResults()

        TitleResultTextBox.Text = ""
        AlbumResultTextBox.Text = ""
        ArtistResultTextBox.Text = ""
        ComposerResultTextBox.Text = ""
        AlbumArtistResultTextBox.Text = ""
        CommentsResultTextBox.Text = ""
        GroupingResultTextBox.Text = ""
        GenreResultTextBox.Text = ""
        CopyrightResultTextBox.Text = ""
        YearResultTextBox.Text = ""
        TrackMResultTextBox.Text = ""
        TrackNResultTextBox.Text = ""
        DiscMResultTextBox.Text = ""
        DiscNResultTextBox.Text = ""
        ArtworkResultPictureBox.Image = Nothing
        ArtResultLabel.Text = ""

    End Sub

    ''' <summary>
    ''' Centres the dialog over MainForm, then pulls it back inside the working area of the screen
    ''' it lands on.
    ''' </summary>
    Public Sub CenterMe()

        ' Can't center on Main form if minimized so set to normal
        If MainForm.WindowState = FormWindowState.Minimized Then
            MainForm.WindowState = FormWindowState.Normal
        End If

        Dim p As Point
        Dim w, h As Integer
        p = MainForm.Location
        w = MainForm.Width
        h = MainForm.Height

        ' Calculate and set p as required
        p.X += w / 2 - Me.Width / 2
        p.Y += h / 2 - Me.Height / 2

        Me.Location = p
        Me.TopLevel = True
        ' make sure we are not offscreen
        Dim myScreen As Screen = Screen.FromControl(Me)
        ' These clamps compare against the working area's right and bottom edges. A dialog whose right
        ' or bottom edge reaches those values is moved so that edge sits on them, and the last two
        ' lines stop it going past the working area's left or top edge.
        If Left + Me.Width >= myScreen.WorkingArea.Right Then
            Me.Left = myScreen.WorkingArea.Right - Me.Width
        End If
        If Top + Me.Height >= myScreen.WorkingArea.Bottom Then
            Me.Top = myScreen.WorkingArea.Bottom - Me.Height
        End If
        If Left < myScreen.WorkingArea.Left Then Left = myScreen.WorkingArea.Left
        If Top < myScreen.WorkingArea.Top Then Top = myScreen.WorkingArea.Top

    End Sub

#End Region

#Region " Search and Display Metadata Routines"

    ''' <summary>
    ''' Starts a search only after GotInternet succeeds. GotInternet runs synchronously here, so the
    ''' click waits for the probe before anything else changes.
    ''' </summary>
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click

        SearchProgressCircle.Active = True
        SearchProgressCircle.Visible = True

        If GotInternet() Then

            ' Disable Controls during processing
            PreviousButton.Enabled = False
            NextButton.Enabled = False
            OptionsButton.Enabled = False
            ShowFullTextButton.Enabled = False
            UpdateButton.Enabled = False
            SearchButton.Enabled = False
            ' Everything except Cancel is locked, so the search fields and record list cannot
            ' change while the worker runs and RunWorkerCompleted later refills
            ' AllMetadataRecords.
            CancelSearchButton.Enabled = True
            SaveButton.Enabled = False
            DownloadCancelButton.Enabled = False
            EnableCheckBoxes(False)

            ' Set background worker function arguments in an instance of MyThreadArguments class
            ' Then activate background worker to do the searching

            Dim Args As MyThreadArguments = New MyThreadArguments

            ' The worker must not read controls from its own thread, so the search values are
            ' copied into Args here and reach DoWork through RunWorkerAsync.
            Args.SearchTitle = SearchTitleTextBox.Text
            Args.SearchAuthor = SearchAuthorTextBox.Text
            Args.CurrentDuration = CurrentAudiobookDuration

            Args.Unique_ID = ""
            Args.ImageURL = ""
            Args.FoundMetaData = False
            Args.MetadataFullText = ""

            ' Cleared before the run so that the list holds only this search's records once
            ' RunWorkerCompleted appends them.
            AllMetadataRecords.Clear()

            ' Update results label
            SearchResultsLabel.Text = "Searching please wait..."
            ToolStripStatusLabel1.Text = "Searching please wait..."

            ' Both flags must be set before RunWorkerAsync; without them ReportProgress and
            ' CancelAsync throw InvalidOperationException.
            MetadataBackgroundWorker.WorkerSupportsCancellation = True
            MetadataBackgroundWorker.WorkerReportsProgress = True

            MetadataBackgroundWorker.RunWorkerAsync(Args)

        Else ' no internet connection

            MetadataSearchResultsLabel.Text = "Metadata Search Results"

            ClearResults()

            SearchProgressCircle.Active = False
            SearchProgressCircle.Visible = False

            ToolStripStatusLabel1.Text = "Unable to Connect to Internet. Verify connectivity and try again."
            SearchResultsLabel.Text = "Unable to Connect to Internet."
            ' The failure message stays up through MainForm.Delay(2) before the status reverts to
            ' Ready.
            My.Computer.Audio.PlaySystemSound(Media.SystemSounds.Exclamation)
            MainForm.Delay(2)
            ToolStripStatusLabel1.Text = "Ready"

        End If

    End Sub

    Private Sub CancelSearchButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CancelSearchButton.Click

        ' CancelAsync only raises CancellationPending. DoWork checks it before and after
        ' PerformQuery, so a query already under way runs to its end before the worker reports
        ' cancellation. Progress 100 puts the cancelling message in the status bar meanwhile.
        If MetadataBackgroundWorker.WorkerSupportsCancellation And MetadataBackgroundWorker.IsBusy Then

            MetadataBackgroundWorker.ReportProgress(100)
            MetadataBackgroundWorker.CancelAsync()

        End If

    End Sub

    ''' <summary>
    ''' Returns True only when a GET to the fixed address completes with status 200. Any exception,
    ''' including a timeout or an error status that GetResponse raises as WebException, yields
    ''' False.
    ''' </summary>
    Public Function GotInternet() As Boolean

        ' Checks if there's an internet connection  It accesses www.google.com to test the connection
        ' If www.google.com goes down then we have bigger problems than getting metadata...

        Dim objRequest As Net.HttpWebRequest
        Dim objResponse As Net.HttpWebResponse

        Dim gotConnection As Boolean = False

        Try

            objRequest = DirectCast(System.Net.WebRequest.Create("http://www.google.com"), Net.HttpWebRequest)

            objResponse = DirectCast(objRequest.GetResponse, System.Net.HttpWebResponse)

            objRequest.Abort()

            If objResponse.StatusCode = Net.HttpStatusCode.OK Then
                gotConnection = True
            End If

        Catch ex As Net.WebException

            gotConnection = False

        Catch ex2 As Exception

            gotConnection = False
        End Try

        Return gotConnection

    End Function

    ''' <summary>
    ''' Runs on a worker thread, so it touches no controls. It reads only the Args it was given,
    ''' reports progress by fixed percentages and hands everything back through e.Result.
    ''' </summary>
    Private Sub MetadataBackgroundWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles MetadataBackgroundWorker.DoWork

        Dim Args As MyThreadArguments = CType(e.Argument, MyThreadArguments)

        Dim MyOverDriveMetadataProvider As New OverDriveMetadataProvider

        Dim MyMetadataProvider As New AudibleMetadataProvider

        If MetadataBackgroundWorker.CancellationPending Then

            ' Setting e.Cancel without e.Result makes RunWorkerCompleted take its Cancelled
            ' branch.
            e.Cancel = True

        Else

            ' Each provider runs only when its Options check box (UseOverdrive, UseAudible) is on.
            If My.Settings.UseOverdrive Then
                MyOverDriveMetadataProvider.AddSearchParameter("Title", Args.SearchTitle)
                MyOverDriveMetadataProvider.AddSearchParameter("Authors", Args.SearchAuthor)
                MyOverDriveMetadataProvider.AddSearchParameter("Duration", Args.CurrentDuration)
                MyOverDriveMetadataProvider.MaxMetadataRecordReturns = 10
                MetadataBackgroundWorker.ReportProgress(0)
                MyOverDriveMetadataProvider.PerformQuery()
            End If

            If My.Settings.UseAudible Then
                MyMetadataProvider.AddSearchParameter("Title", Args.SearchTitle)
                MyMetadataProvider.AddSearchParameter("Authors", Args.SearchAuthor)
                MyMetadataProvider.AddSearchParameter("Duration", Args.CurrentDuration)

                MyMetadataProvider.MaxMetadataRecordReturns = 10

                MetadataBackgroundWorker.ReportProgress(50)

                MyMetadataProvider.PerformQuery()
            End If

            If MetadataBackgroundWorker.CancellationPending Then

                e.Cancel = True

            Else

                ' When neither provider reports metadata, Args goes back with FoundMetaData still
                ' False, which RunWorkerCompleted shows as not found.
                If MyOverDriveMetadataProvider.FoundMetadata Or MyMetadataProvider.FoundMetadata Then

                    MetadataBackgroundWorker.ReportProgress(75)

                    Dim Data As Specialized.NameValueCollection

                    Dim MetadataRecords As New List(Of Specialized.NameValueCollection)

                    If MyOverDriveMetadataProvider.FoundMetadata Then
                        MetadataRecords = MyOverDriveMetadataProvider.GetMetadataRecords
                    End If

                    If MyMetadataProvider.FoundMetadata Then

                        If MetadataRecords.Count = 0 Then

                            MetadataRecords = MyMetadataProvider.GetMetadataRecords

                        Else

                            ' Combine two sets of metadata results into a new list
                            Dim bothRecords As List(Of Specialized.NameValueCollection) = New List(Of Specialized.NameValueCollection)(MetadataRecords.Concat(MyMetadataProvider.GetMetadataRecords))
                            MetadataRecords = bothRecords

                        End If
                    End If

                    Args.MetadataRecords = MetadataRecords

                    ' Sort these records
                    Args.MetadataRecords.Sort(New ResultsSorter)

                    ' Return the first record in an argument and then to the Form
                    Data = Args.MetadataRecords(0)

                    ' After the ResultsSorter sort, the first record is taken as the best match.
                    ' The key holding its identifier depends on Provider: OverDrive records use
                    ' OverDrive ID, and every other record is read as Audible ASIN.
                    If Data.Item("Provider") = "OverDrive" Then
                        Args.Unique_ID = Data.Item("OverDrive ID")
                    Else
                        Args.Unique_ID = Data.Item("Audible ASIN")
                    End If

                    Args.ImageURL = Data.Item("Image URL")
                    Args.FoundMetaData = True
                    Args.MetadataFullText = Data.Item("Full Text")

                End If

                ' Args is returned even when nothing was found, so RunWorkerCompleted can test
                ' FoundMetaData rather than meet a missing result.
                e.Result = Args

            End If

        End If

    End Sub

    ''' <summary>
    ''' Runs on the UI thread. Each percentage maps to one status message: 50 before the Audible
    ''' query, 75 while results are merged and 100 from the cancel button. Any other value leaves
    ''' the text unchanged.
    ''' </summary>
    Private Sub MetadataBackgroundWorker_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles MetadataBackgroundWorker.ProgressChanged

        If e.ProgressPercentage = 0 Then
            ToolStripStatusLabel1.Text = "Searching OverDrive please wait..."
        ElseIf e.ProgressPercentage = 50 Then
            ToolStripStatusLabel1.Text = "Searching Audible please wait..."
        ElseIf e.ProgressPercentage = 75 Then
            ToolStripStatusLabel1.Text = "Processing search results please wait..."
        ElseIf e.ProgressPercentage = 100 Then
            ToolStripStatusLabel1.Text = "Search cancelled please wait..."
        End If

    End Sub

    Private Sub MetadataBackgroundWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles MetadataBackgroundWorker.RunWorkerCompleted

        ' Cancelled must be checked first, because reading e.Result of a cancelled run throws
        ' InvalidOperationException.
        If e.Cancelled = True Then

            My.Computer.Audio.PlaySystemSound(Media.SystemSounds.Exclamation)

            SearchResultsLabel.Text = ""
            ToolStripStatusLabel1.Text = "Search Cancelled by User."
            MetadataSearchResultsLabel.Text = "Metadata Search Results"

            ClearResults()

        ElseIf e.Error IsNot Nothing Then

            My.Computer.Audio.PlaySystemSound(Media.SystemSounds.Exclamation)
            SearchResultsLabel.Text = "Search failed."
            ToolStripStatusLabel1.Text = "Search Error:  " & e.Error.Message
            MetadataSearchResultsLabel.Text = "Metadata Search Results"

            ClearResults()

        Else

            Dim Args As MyThreadArguments = CType(e.Result, MyThreadArguments)

            If Args.FoundMetaData = True Then

                ' Appends to the list that the search click cleared, so record numbers start at 1
                ' with the sorted best match.
                For Each Data As Specialized.NameValueCollection In Args.MetadataRecords

                    AllMetadataRecords.Add(Data)

                Next

                ToolStripStatusLabel1.Text = "Search returned " & AllMetadataRecords.Count.ToString & " records"

                DisplaySelectedRecord(1)

                UpdateButton.Enabled = True
                ShowFullTextButton.Enabled = True

                ' Display starts on record 1, so Previous is always off here and Next is on only
                ' when a second record exists; with three records the label reads Showing Record 1
                ' of 3.
                If AllMetadataRecords.Count <= 1 Then
                    PreviousButton.Enabled = False
                    NextButton.Enabled = False
                Else
                    PreviousButton.Enabled = False
                    NextButton.Enabled = True
                End If

            Else ' not found

                My.Computer.Audio.PlaySystemSound(Media.SystemSounds.Exclamation)
                SearchResultsLabel.Text = "Audiobook not found."
                ToolStripStatusLabel1.Text = "Search Error:  Audiobook not found. Try reducing your search criteria."
                MetadataSearchResultsLabel.Text = "Metadata Search Results"

                ClearResults()

            End If

        End If

        Me.ResumeLayout()

        SearchProgressCircle.Active = False
        SearchProgressCircle.Visible = False
        SearchButton.Enabled = True
        CancelSearchButton.Enabled = False
        OptionsButton.Enabled = True
        ' Save is restored only if the user had already changed metadata; a new search by itself
        ' never enables it.
        If MetadataChanged = True Then
            SaveButton.Enabled = True
        End If
        DownloadCancelButton.Enabled = True
        EnableCheckBoxes(True)

        MainForm.Delay(2)

        ToolStripStatusLabel1.Text = "Ready"

    End Sub

    ''' <summary>
    ''' Takes a 1-based record number and reads AllMetadataRecords at that number minus one, so 1
    ''' selects the first element, and CurrentRecordDisplayed keeps that number. A record whose
    ''' Provider is neither OverDrive nor Audible clears the result fields but still has its artwork
    ''' loaded.
    ''' </summary>
    Private Sub DisplaySelectedRecord(ByVal RecordToDisplay As Integer)

        CurrentRecordDisplayed = RecordToDisplay

        Dim strProvider As String = AllMetadataRecords(RecordToDisplay - 1).Item("Provider")

        If strProvider = "OverDrive" Then
            DisplayOverDriveRecord(AllMetadataRecords(RecordToDisplay - 1))
            SearchResultsLabel.Text = "Showing Record " & RecordToDisplay.ToString & " of " & AllMetadataRecords.Count.ToString
        ElseIf strProvider = "Audible" Then
            DisplayAudibleRecord(AllMetadataRecords(RecordToDisplay - 1))
            SearchResultsLabel.Text = "Showing Record " & RecordToDisplay.ToString & " of " & AllMetadataRecords.Count.ToString
        Else
            ClearResults()
        End If

        LoadResultsArtwork(RecordToDisplay)

    End Sub

    ''' <summary>
    ''' Downloads the record's Image URL and shows a copy in the result picture box, with its size
    ''' written as, for example, 500 W x 500 H.
    ''' </summary>
    Private Sub LoadResultsArtwork(ByVal RecordToDisplay As Integer)

        Try

            Dim img As Image
            Dim imgx As Image = webDownloadImage(AllMetadataRecords(RecordToDisplay - 1).Item("Image URL"), False, "C:\")
            ' New Bitmap draws an independent copy, so the downloaded image can be disposed at
            ' once while the copy stays on screen.
            img = New Bitmap(imgx)
            imgx.Dispose()
            Dim artInfo As String = img.Width & " W x " & img.Height & " H"
            ArtResultLabel.Text = artInfo
            ArtworkResultPictureBox.Image = img

        Catch out_of_memory_ex As OutOfMemoryException

            ' GDI+ reports undecodable image data as OutOfMemoryException, the only failure caught
            ' here. It shows a message and leaves the previous picture and size text in place.
            MessageBoxEx.MyMsgBox("Invalid Image", MsgBoxStyle.Exclamation, "Image Error")

        End Try

    End Sub

#End Region

End Class
