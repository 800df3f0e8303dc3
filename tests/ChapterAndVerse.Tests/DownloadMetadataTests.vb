' Tests the metadata download dialog and the update check against a local web server that
' WebSitesServer starts. xUnit makes one WebSitesServer for the class and passes it to the
' constructor. The server points the default web proxy at itself, and the update test rewrites its
' releases file to change the answer. The tests act on the dialog through Helper and Act on the
' window thread and wait with Until. OpenDialog, Search and CloseDialog hold the steps the tests
' repeat.
Imports System.Net
Imports System.Reflection
Imports Xunit

''' <summary>
''' Starts the web stand-in (stubs/WebSites) on a free port with a releases list of its own, and
''' sends the program's web requests to it, as http_proxy does for the program.
''' </summary>
Public Class WebSitesServer
    Implements IDisposable

    Public ReadOnly Port As Integer
    Public ReadOnly Releases As String = IO.Path.Combine(IO.Path.GetTempPath(), "cv-tests-releases.txt")
    Private ReadOnly Server As Process

    Public Sub New()
        ' Binding to port 0 lets the system choose a free port. The listener is then stopped so
        ' the server can bind the same number.
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        IO.File.WriteAllText(Releases, "1.0.0.0|First.")
        Dim bin = IO.Path.GetDirectoryName(GetType(WebSitesServer).Assembly.Location)
        ' The path goes four folders up from the test assembly, then into the server's bin folder
        ' under the same configuration folder name as the tests, such as Debug.
        Dim exe = IO.Path.GetFullPath(IO.Path.Combine(bin, "..", "..", "..", "..", "stubs", "WebSites", "bin", IO.Path.GetFileName(bin), "net48", "WebSites.exe"))
        Server = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" {1} --versions ""{2}""", exe, Port, Releases)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' Blocks until the server prints its first line, so no request goes out before it listens.
        Server.StandardOutput.ReadLine() ' "listening on ..."
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & Port)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Waiting for exit ensures the process is gone before the fixture is dropped.
        Server.Kill()
        Server.WaitForExit()
    End Sub
End Class

<Collection("MainForm")>
Public Class DownloadMetadataTests
    Implements IClassFixture(Of WebSitesServer)

    Private ReadOnly Web As WebSitesServer

    Public Sub New(ByVal web As WebSitesServer)
        Me.Web = web
        ' The window starts, with its start-up update check, before a test changes the releases.
        Assert.NotNull(Form)
    End Sub

    ''' <summary>Acts on the Download Metadata dialog (the window thread's default instance).</summary>
    Private Shared Function Helper(Of T)(ByVal action As Func(Of ChapterAndVerse.MetadataHelper, T)) As T
        ' The dialog's default instance belongs to the window thread, so the action runs there
        ' through Run, and its value is handed back.
        Return Run(Function(f) action(ChapterAndVerse.My.MyProject.Forms.MetadataHelper))
    End Function

    Private Shared Sub Act(ByVal action As Action(Of ChapterAndVerse.MetadataHelper))
        Run(Sub(f) action(ChapterAndVerse.My.MyProject.Forms.MetadataHelper))
    End Sub

    Private Shared Sub Until(ByVal condition As Func(Of ChapterAndVerse.MetadataHelper, Boolean))
        ' Polls every 20 ms and throws TimeoutException after 60 seconds.
        Dim limit = Date.Now.AddSeconds(60)
        Do Until Helper(condition)
            If Date.Now > limit Then Throw New TimeoutException()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>Opens the dialog from the Metadata menu over one input file.</summary>
    Private Shared Sub OpenDialog()
        If Helper(Function(h) h.Visible) Then CloseDialog()
        Dim audio = MakeAudio("download.m4a", 5)
        Run(Sub(f) f.InputFilesGridView.Rows.Clear())
        Answering("OK", Sub() CallMember("AddFiles", New Object() {New String() {audio}}))
        Run(Sub(f) f.ClearMetadata())
        ' Queued with BeginInvoke so that Run returns at once instead of waiting inside the click
        ' while the dialog shows. Until then waits for the dialog to appear.
        Run(Sub(f) f.BeginInvoke(Sub() f.DownloadMetadataToolStripMenuItem.PerformClick()))
        Until(Function(h) h.Visible)
    End Sub

    Private Shared Sub CloseDialog()
        Act(Sub(h) h.DownloadCancelButton.PerformClick())
        Until(Function(h) Not h.Visible)
    End Sub

    ''' <summary>
    ''' Types title and author, clicks Search and waits until the dialog says Ready again; returns
    ''' how many positions of the busy mark were seen while it was shown and turning.
    ''' </summary>
    Private Shared Function Search(ByVal title As String, ByVal author As String, Optional ByVal andThen As Action(Of ChapterAndVerse.MetadataHelper) = Nothing) As Integer
        ' The private LeadSpoke field is read by reflection; each distinct value seen counts as
        ' one position of the mark.
        Dim spoke = GetType(ChapterAndVerse.ProgressCircle).GetField("LeadSpoke", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim seen As New HashSet(Of Object)
        ' Typing, the click and andThen run in one window-thread call, so an andThen such as
        ' Cancel acts right after the search starts.
        Act(Sub(h)
                h.SearchTitleTextBox.Text = title
                h.SearchAuthorTextBox.Text = author
                h.SearchButton.PerformClick()
                If andThen IsNot Nothing Then andThen(h)
            End Sub)
        Until(Function(h)
                  ' Positions count only while the mark is active and visible. The HashSet drops
                  ' repeats, so a mark that never moves gives at most 1.
                  If h.SearchProgressCircle.Active AndAlso h.SearchProgressCircle.Visible Then seen.Add(spoke.GetValue(h.SearchProgressCircle))
                  Return h.SearchButton.Enabled AndAlso h.ToolStripStatusLabel1.Text = "Ready"
              End Function)
        Return seen.Count
    End Function

    <Fact>
    Public Sub SearchFillsTheDialogFromBothSitesAndSavePutsItOnTheMetadataTab()
        OpenDialog()
        ' The busy mark turns while the search runs (a step a millisecond: the local search is quick).
        Act(Sub(h) h.SearchProgressCircle.RotationSpeed = 1)
        Assert.True(Search("The Hound of the Baskervilles", "Doyle") > 1)
        Assert.False(Helper(Function(h) h.SearchProgressCircle.Active OrElse h.SearchProgressCircle.Visible))

        Assert.Equal({"OverDrive", "Audible"}, Helper(Function(h) h.AllMetadataRecords.Select(Function(r) r("Provider")).ToArray()))
        Assert.Equal("Showing Record 1 of 2|The Hound of the Baskervilles|Arthur Conan Doyle|300 W x 450 H",
                     Helper(Function(h) String.Join("|", h.SearchResultsLabel.Text, h.AlbumResultTextBox.Text, h.ArtistResultTextBox.Text, h.ArtResultLabel.Text)))
        Act(Sub(h) h.NextButton.PerformClick())
        Assert.Equal("Showing Record 2 of 2|Miles Thornbury|500 W x 500 H|False|True",
                     Helper(Function(h) String.Join("|", h.SearchResultsLabel.Text, h.ComposerResultTextBox.Text, h.ArtResultLabel.Text, h.NextButton.Enabled, h.PreviousButton.Enabled)))

        ' Unticked fields stay as they were; a double-click on a field's label takes that one.
        Act(Sub(h) h.GroupingCheckBox.Checked = False)
        Act(Sub(h) h.UpdateButton.PerformClick())
        ' Grouping stays empty because its box was unticked, while record 2's composer was copied.
        Assert.Equal("|Miles Thornbury", Helper(Function(h) h.GroupingTextBox.Text & "|" & h.ComposerTextBox.Text))
        ' The private handler is invoked by reflection with the label as sender, as a double-click
        ' would.
        Act(Sub(h) h.GetType().InvokeMember("GroupingLabel_DoubleClick", BindingFlags.InvokeMethod Or BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, h, {h.GroupingLabel, EventArgs.Empty}))
        Assert.Equal("Sherlock Holmes", Helper(Function(h) h.GroupingTextBox.Text))

        Act(Sub(h) h.SaveButton.PerformClick())
        Until(Function(h) Not h.Visible)
        Assert.Equal("The Hound of the Baskervilles (Unabridged)|The Hound of the Baskervilles|Arthur Conan Doyle|Sherlock Holmes|2011",
                     Run(Function(f) String.Join("|", f.NameTextBox.Text, f.AlbumTextBox.Text, f.ArtistTextBox.Text, f.GroupingTextBox.Text, f.YearTextBox.Text)))
        ' The square Audible cover (the OverDrive one is 2:3), at whatever size the options resize it to.
        Dim art = Run(Function(f) f.ArtworkPictureBox.Image.Width & " W x " & f.ArtworkPictureBox.Image.Width & " H")
        Assert.Equal(art, Run(Function(f) f.ArtworkPictureBox.Image.Width & " W x " & f.ArtworkPictureBox.Image.Height & " H"))
        Assert.Equal(art, Run(Function(f) f.ArtLabel.Text))
    End Sub

    <Fact>
    Public Sub SearchFindsNothingRunsTheChosenSitesAndCancels()
        OpenDialog()
        Search("A Title Not In The Catalog", "")
        Assert.Equal("Audiobook not found.||False", Helper(Function(h) String.Join("|", h.SearchResultsLabel.Text, h.TitleResultTextBox.Text, h.UpdateButton.Enabled)))

        ' The setting is switched off for one search and restored in Finally.
        Dim overDrive = ChapterAndVerse.My.MySettings.Default.UseOverdrive
        ChapterAndVerse.My.MySettings.Default.UseOverdrive = False
        Try
            Search("Pride and Prejudice", "Austen")
            Assert.Equal({"Audible"}, Helper(Function(h) h.AllMetadataRecords.Select(Function(r) r("Provider")).ToArray()))
        Finally
            ChapterAndVerse.My.MySettings.Default.UseOverdrive = overDrive
        End Try

        ' Cancel is clicked in the same window-thread call that starts the search.
        Search("Pride and Prejudice", "Austen", Sub(h) h.CancelSearchButton.PerformClick())
        Assert.Equal("|0|", Helper(Function(h) String.Join("|", h.SearchResultsLabel.Text, h.AllMetadataRecords.Count, h.TitleResultTextBox.Text)))
        CloseDialog()
    End Sub

    <Fact>
    Public Sub CheckForUpdatesComparesTheSiteVersionWithTheProgram()
        Dim own = GetType(ChapterAndVerse.MainForm).Assembly.GetName().Version
        ' Each call writes the given version into the releases file, clicks Check for Updates
        ' answering OK, and joins the dialog texts.
        Dim check = Function(latest As Version)
                        IO.File.WriteAllText(Web.Releases, latest.ToString() & "|Latest release.")
                        Return String.Join(" ", Answering("OK", Sub() Run(Sub(f) f.CheckForUpdatesToolStripMenuItem.PerformClick())))
                    End Function
        Dim newer = check(New Version(own.Major, own.Minor + 1, 0, 0))
        Assert.Contains("A newer version", newer)
        Assert.Contains("Latest release.", newer)
        Assert.Contains("is up to date", check(own))
        Assert.Contains("is up to date", check(New Version(own.Major, own.Minor - 1, 9, 9)))

        ' With the proxy at port 1, which nothing is expected to serve, the request fails. Finally
        ' restores the server's port.
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:1")
        Try
            Assert.Contains("Unable to retrieve update information", check(own))
        Finally
            WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & Web.Port)
        End Try
    End Sub

End Class
