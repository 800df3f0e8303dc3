Partial Public Class MetadataHelper
    Inherits System.Windows.Forms.Form

#Region "Display Records"

    ''' <summary>
    ''' Fills the result boxes from one OverDrive-style record keyed by field labels. A key missing
    ''' from the NameValueCollection comes back as Nothing, and VB string comparison treats Nothing
    ''' as equal to "", so an absent key takes the same path as an empty one.
    ''' </summary>
    Private Sub DisplayOverDriveRecord(ByVal Record As Specialized.NameValueCollection)
        ' The record's Duration goes only into the group label, never into a result box, so it is
        ' never copied to the editor.
        MetadataSearchResultsLabel.Text = "Metadata Search Results (" & Record("Duration") & ")"

        'Fill Track Name Tab
        If Record("Edition") <> "" Then
            ' Edition is appended in parentheses, e.g. Title "Dune" with Edition "Unabridged"
            ' gives "Dune (Unabridged)"; the album box below always takes the bare title.
            TitleResultTextBox.Text = Record("Title") & " (" & Record("Edition") & ")"
        Else
            TitleResultTextBox.Text = Record("Title")
        End If

        'Fill Album Tab
        AlbumResultTextBox.Text = Record("Title")

        If Record("Creators") <> "" Then
            ' The comma-separated Creators list is divided: the last entry goes to the composer
            ' box and all earlier ones to the artist box. For example "A, B, C" gives artist "A,
            ' B" and composer "C", and "A, B" gives artist "A" and composer "B".
            Dim Creator() As String = Record("Creators").Split(","c)
            If Creator.Count > 2 Then
                Dim CreatorString As String = ""
                ' Joins every entry except the last two, each followed by ", ", then appends the
                ' second-to-last with no trailing separator; each piece is trimmed.
                For i As Integer = 0 To Creator.Count - 3
                    CreatorString &= Creator(i).Trim & ", "
                Next
                CreatorString &= Creator(Creator.Count - 2).Trim()
                ArtistResultTextBox.Text = CreatorString
                ComposerResultTextBox.Text = Creator(Creator.Count - 1).Trim
            ElseIf Creator.Count = 2 Then
                ArtistResultTextBox.Text = Creator(0).Trim
                ComposerResultTextBox.Text = Creator(1).Trim
            Else
                ' A single creator is copied as given, untrimmed, and the composer box is cleared.
                ArtistResultTextBox.Text = Record("Creators")
                ComposerResultTextBox.Text = ""
            End If
        Else
            ArtistResultTextBox.Text = ""
            ComposerResultTextBox.Text = ""
        End If
        ' Neither record type supplies an album artist, so this box is always emptied.
        AlbumArtistResultTextBox.Text = ""

        'Fill Summary/Comments Tab
        If Record("Short Description") <> "" Then
            Dim WorkingString() As String = {}
            Dim CombinedString As String = ""
            Dim IsLastLineEmpty As Boolean

            ' Splits on CRLF only, so text with bare LF line endings stays one line and is trimmed
            ' only at its ends.
            WorkingString = Split(Record("Short Description"), vbCrLf)
            For Each Line As String In WorkingString
                ' Non-empty lines are trimmed and kept, and a run of blank lines is reduced to one
                ' empty line, tracked by IsLastLineEmpty.
                If Line.Trim.Length > 0 Then
                    CombinedString &= Line.Trim & vbCrLf
                    IsLastLineEmpty = False
                ElseIf Not IsLastLineEmpty Then
                    CombinedString &= Line.Trim & vbCrLf
                    IsLastLineEmpty = True
                Else
                    'Dump line we already have a blank line
                End If
            Next
            ' Removes every remaining blank line, so each non-empty source line ends up as one
            ' CRLF-terminated line. For example, lines "A", "", "", "B" become A CRLF CRLF B CRLF
            ' after the For loop and A CRLF B CRLF here.
            Do While CombinedString.Contains(vbCrLf & vbCrLf)
                CombinedString = CombinedString.Replace(vbCrLf & vbCrLf, vbCrLf)
            Loop
            ' Caps the text at 255 characters, cut back to the last space and ended with an
            ' ellipsis (see LimitWithElipsesOnWordBoundary).
            CommentsResultTextBox.Text = LimitWithElipsesOnWordBoundary(CombinedString, 255)
        Else
            CommentsResultTextBox.Text = ""
        End If

        'Fill Grouping Tab
        GroupingResultTextBox.Text = Record("Series")

        'Fill Genre Tab
        GenreResultTextBox.Text = ""
        If Record("Subjects") <> "" Then
            ' Each comma-separated subject is trimmed and mapped through GenreTranslator, and only
            ' subjects that yield a non-empty genre take part.
            Dim Subjects() As String = Record("Subjects").Split(","c)
            Dim Genre As String = ""
            Dim CurrentSubject As String
            For SubjectCounter As Integer = 0 To Subjects.Count - 1
                CurrentSubject = Subjects(SubjectCounter).Trim
                If GenreTranslator(CurrentSubject) <> "" Then
                    If Genre <> "" Then
                        ' The lower priority number wins, and because of <= a later subject with
                        ' an equal number replaces an earlier one. For example "Fiction, Mystery,
                        ' Audiobook" gives Fiction (4), then Mysteries & Thrillers (1) replaces
                        ' it, then Audiobook (6) does not. Every translated genre is looked up in
                        ' GenrePriorityOrder here.
                        If Convert.ToInt32(GenrePriorityOrder(GenreTranslator(CurrentSubject))) <= Convert.ToInt32(GenrePriorityOrder(Genre)) Then
                            Genre = GenreTranslator(CurrentSubject)
                        End If
                    Else
                        Genre = GenreTranslator(CurrentSubject)
                    End If
                End If
            Next
            GenreResultTextBox.Text = Genre
        End If
        ' When no subject maps, the genre falls back to Audiobook.
        If GenreResultTextBox.Text = "" Then
            GenreResultTextBox.Text = "Audiobook"
        End If

        ' Fill Copyright Tab
        CopyrightResultTextBox.Text = Record("Publisher")

        'Fill Year Tab
        If Record("Pub. date") <> "" Then
            ' A four-character value is taken as the year only if IsNumeric accepts it, e.g.
            ' "2011"; any other four-character value gives an empty year.
            If Record("Pub. date").Length = 4 Then
                If IsNumeric(Record("Pub. date")) Then
                    YearResultTextBox.Text = Record("Pub. date")
                Else
                    YearResultTextBox.Text = ""
                End If
            Else
                Dim OdDate As Date
                Try
                    ' Longer values are parsed by Date.Parse under the current culture, e.g.
                    ' "March 3, 2011" gives 2011; a value that cannot be parsed is caught and
                    ' leaves the year empty.
                    OdDate = Date.Parse(Record("Pub. date"))
                    YearResultTextBox.Text = OdDate.Year.ToString
                Catch ex As Exception
                    YearResultTextBox.Text = ""
                End Try
            End If
        Else
            YearResultTextBox.Text = ""
        End If

        ' Catalog records carry no track or disc numbers, so these are blanked, and copying
        ' Track/Disc afterwards clears the editor's numbers.
        TrackMResultTextBox.Text = ""
        TrackNResultTextBox.Text = ""
        DiscMResultTextBox.Text = ""
        DiscNResultTextBox.Text = ""
    End Sub

    ''' <summary>
    ''' Fills the same result boxes from an Audible-style record. It differs from
    ''' DisplayOverDriveRecord in its key names, copies Author and Narrator directly instead of
    ''' splitting a creator list, and reads genres from Categories.
    ''' </summary>
    Private Sub DisplayAudibleRecord(ByVal Record As Specialized.NameValueCollection)
        ' Length here plays the role that Duration plays for OverDrive records.
        MetadataSearchResultsLabel.Text = "Metadata Search Results (" & Record("Length") & ")"

        'Fill Track Name Tab
        If Record("Version") <> "" Then
            TitleResultTextBox.Text = Record("Title") & " (" & Record("Version") & ")"
        Else
            TitleResultTextBox.Text = Record("Title")
        End If

        'Fill Album Tab
        AlbumResultTextBox.Text = Record("Title")
        ' Author and Narrator are copied as given, with no splitting or trimming.
        ArtistResultTextBox.Text = Record("Author")
        ComposerResultTextBox.Text = Record("Narrator")
        AlbumArtistResultTextBox.Text = ""

        'Fill Summary/Comments Tab
        If Record("Description") <> "" Then
            Dim WorkingString() As String = {}
            Dim CombinedString As String = ""
            Dim IsLastLineEmpty As Boolean

            ' Same line cleanup as the OverDrive description: lines are trimmed and all blank
            ' lines end up removed.
            WorkingString = Split(Record("Description"), vbCrLf)
            For Each Line As String In WorkingString
                If Line.Trim.Length > 0 Then
                    CombinedString &= Line.Trim & vbCrLf
                    IsLastLineEmpty = False
                ElseIf Not IsLastLineEmpty Then
                    CombinedString &= Line.Trim & vbCrLf
                    IsLastLineEmpty = True
                Else
                    'Dump line we already have a blank line
                End If
            Next
            Do While CombinedString.Contains(vbCrLf & vbCrLf)
                CombinedString = CombinedString.Replace(vbCrLf & vbCrLf, vbCrLf)
            Loop
            CommentsResultTextBox.Text = LimitWithElipsesOnWordBoundary(CombinedString, 255)
        Else
            CommentsResultTextBox.Text = ""
        End If

        'Fill Grouping Tab
        GroupingResultTextBox.Text = Record("Series")

        'Fill Genre Tab
        GenreResultTextBox.Text = ""
        If Record("Categories") <> "" Then
            ' Same lowest-number-wins genre pick as for OverDrive subjects; change the two loops
            ' together to keep both catalogs ranked alike.
            Dim Categories() As String = Record("Categories").Split(","c)
            Dim Genre As String = ""
            Dim CurrentSubject As String
            For SubjectCounter As Integer = 0 To Categories.Count - 1
                CurrentSubject = Categories(SubjectCounter).Trim
                If GenreTranslator(CurrentSubject) <> "" Then
                    If Genre <> "" Then
                        If Convert.ToInt32(GenrePriorityOrder(GenreTranslator(CurrentSubject))) <= Convert.ToInt32(GenrePriorityOrder(Genre)) Then
                            Genre = GenreTranslator(CurrentSubject)
                        End If
                    Else
                        Genre = GenreTranslator(CurrentSubject)
                    End If
                End If
            Next
            GenreResultTextBox.Text = Genre
        End If
        If GenreResultTextBox.Text = "" Then
            GenreResultTextBox.Text = "Audiobook"
        End If

        ' Fill Copyright Tab
        CopyrightResultTextBox.Text = Record("Publisher")

        'Fill Year Tab
        If Record("Release Date") <> "" Then
            ' Year rules match the OverDrive branch: four numeric characters verbatim, otherwise
            ' Date.Parse, otherwise empty.
            If Record("Release Date").Length = 4 Then
                If IsNumeric(Record("Release Date")) Then
                    YearResultTextBox.Text = Record("Release Date")
                Else
                    YearResultTextBox.Text = ""
                End If
            Else
                Dim OdDate As Date
                Try
                    OdDate = Date.Parse(Record("Release Date"))
                    YearResultTextBox.Text = OdDate.Year.ToString
                Catch ex As Exception
                    YearResultTextBox.Text = ""
                End Try
            End If
        Else
            YearResultTextBox.Text = ""
        End If

        ' No track or disc data here either, so these boxes are always blanked.
        TrackMResultTextBox.Text = ""
        TrackNResultTextBox.Text = ""
        DiscMResultTextBox.Text = ""
        DiscNResultTextBox.Text = ""
    End Sub

#End Region


    Private Sub ShowFullTextButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowFullTextButton.Click
        TextViewer.Text = "Showing Full Text of Record " & CurrentRecordDisplayed.ToString
        ' CurrentRecordDisplayed counts from 1 while AllMetadataRecords is indexed from 0, hence
        ' the -1; the same offset is used wherever Image URL is read.
        TextViewer.RichTextBox1.Text = AllMetadataRecords(CurrentRecordDisplayed - 1).Item("Full Text")
        ' Wrapping, clickable links and edit shortcuts are set on every call rather than relying
        ' on the viewer's earlier settings.
        TextViewer.RichTextBox1.WordWrap = True
        TextViewer.RichTextBox1.DetectUrls = True
        TextViewer.RichTextBox1.ShortcutsEnabled = True
        TextViewer.ShowDialogCentered()
    End Sub

#Region "GenreTranslator"

    ''' <summary>
    ''' Builds two lookups. GenreTranslator maps catalog subject or category names many-to-one onto
    ''' the tool's genre names, e.g. Mystery, Thriller and Mysteries &amp; Thrillers all give
    ''' Mysteries &amp; Thrillers. GenrePriorityOrder ranks those genre names, with lower meaning
    ''' more specific. Both lookups are cleared first so a second run does not add entries twice.
    ''' Every value added to GenreTranslator must also be a key in GenrePriorityOrder, because both
    ''' display methods look up the priority of each translated genre.
    ''' </summary>
    Private Sub PopulateGenreCollections()
        GenreTranslator.Clear()
        GenreTranslator.Add("Action", "Action")
        GenreTranslator.Add("Adventure", "Travel & Adventure")
        GenreTranslator.Add("Art", "Arts & Entertainment")
        GenreTranslator.Add("Arts & Entertainment", "Arts & Entertainment")
        GenreTranslator.Add("Audio book", "Audiobook")
        GenreTranslator.Add("Audiobook", "Audiobook")
        GenreTranslator.Add("Biography & Autobiography", "Bios & Memoirs")
        GenreTranslator.Add("Bios & Memoirs", "Bios & Memoirs")
        GenreTranslator.Add("Business", "Business")
        GenreTranslator.Add("Christian", "Christian")
        GenreTranslator.Add("Classic Literature", "Classic Literature")
        GenreTranslator.Add("Classics", "Classics")
        GenreTranslator.Add("Comedy", "Comedy")
        GenreTranslator.Add("Drama", "Drama & Poetry")
        GenreTranslator.Add("Drama & Poetry", "Drama & Poetry")
        GenreTranslator.Add("Fantasy", "Science Fiction & Fantasy")
        GenreTranslator.Add("Fiction", "Fiction")
        GenreTranslator.Add("Health & Fitness", "Health & Fitness")
        GenreTranslator.Add("History", "History")
        GenreTranslator.Add("Historical Fiction", "Fiction")
        GenreTranslator.Add("Horror", "Horror")
        GenreTranslator.Add("Kids & Young Adults", "Kids & Young Adults")
        GenreTranslator.Add("Kids", "Kids & Young Adults")
        GenreTranslator.Add("Teens", "Kids & Young Adults")
        GenreTranslator.Add("Language Instruction", "Language Instruction")
        GenreTranslator.Add("Live Events", "Live Events")
        GenreTranslator.Add("Mysteries & Thrillers", "Mysteries & Thrillers")
        GenreTranslator.Add("Mystery", "Mysteries & Thrillers")
        GenreTranslator.Add("Newspapers & Magazines", "Newspapers & Magazines")
        GenreTranslator.Add("Nonfiction", "Nonfiction")
        GenreTranslator.Add("Non-fiction", "Nonfiction")
        GenreTranslator.Add("Poetry", "Drama & Poetry")
        GenreTranslator.Add("Radio & TV", "Radio & TV")
        GenreTranslator.Add("Nostalgia Radio", "Radio & TV")
        GenreTranslator.Add("Religion & Spirituality", "Religion & Spirituality")
        GenreTranslator.Add("Romance", "Romance")
        GenreTranslator.Add("Science & Technology", "Science & Technology")
        GenreTranslator.Add("Science Fiction & Fantasy", "Science Fiction & Fantasy")
        GenreTranslator.Add("Self Development", "Self Development")
        GenreTranslator.Add("Self-Improvement", "Self Development")
        GenreTranslator.Add("Spoken Word", "Spoken Word")
        GenreTranslator.Add("Sports", "Sports")
        GenreTranslator.Add("Suspense", "Suspense")
        GenreTranslator.Add("Thriller", "Mysteries & Thrillers")
        GenreTranslator.Add("Travel", "Travel & Adventure")
        GenreTranslator.Add("Travel & Adventure", "Travel & Adventure")
        GenreTranslator.Add("Western", "Western")

        ' (1) most specific
        ' (after that 1 then 2 then 3 and 4 and 5)
        GenrePriorityOrder.Clear()
        ' Priorities are stored as strings and converted with Convert.ToInt32 when compared.
        GenrePriorityOrder.Add("Action", "1")
        GenrePriorityOrder.Add("Bios & Memoirs", "1")
        GenrePriorityOrder.Add("Business", "1")
        GenrePriorityOrder.Add("Christian", "1")
        ' skip kids & young adults
        GenrePriorityOrder.Add("Comedy", "1")
        GenrePriorityOrder.Add("Health & Fitness", "1")
        GenrePriorityOrder.Add("History", "1")
        GenrePriorityOrder.Add("Horror", "1")
        GenrePriorityOrder.Add("Language Instruction", "1")
        GenrePriorityOrder.Add("Mysteries & Thrillers", "1")
        GenrePriorityOrder.Add("Religion & Spirituality", "1")
        GenrePriorityOrder.Add("Romance", "1")
        GenrePriorityOrder.Add("Science & Technology", "1")
        GenrePriorityOrder.Add("Science Fiction & Fantasy", "1")
        GenrePriorityOrder.Add("Sports", "1")
        GenrePriorityOrder.Add("Suspense", "1")
        GenrePriorityOrder.Add("Western", "1")

        ' (2) pretty specific
        ' skip fiction, nonfiction
        GenrePriorityOrder.Add("Arts & Entertainment", "2")
        GenrePriorityOrder.Add("Radio & TV", "2")
        GenrePriorityOrder.Add("Drama & Poetry", "2")
        GenrePriorityOrder.Add("Travel & Adventure", "2")
        GenrePriorityOrder.Add("Newspapers & Magazines", "2")
        GenrePriorityOrder.Add("Live Events", "2")
        GenrePriorityOrder.Add("Self Development", "2")

        '(3) somewhat specific, but vague
        GenrePriorityOrder.Add("Kids & Young Adults", "3")
        GenrePriorityOrder.Add("Classic Literature", "3")
        GenrePriorityOrder.Add("Classics", "3")

        ' (4) vague, general scope
        GenrePriorityOrder.Add("Fiction", "4")
        GenrePriorityOrder.Add("Nonfiction", "4")

        ' (5) least specific
        GenrePriorityOrder.Add("Spoken Word", "5")
        ' Audiobook ranks below Spoken Word, so it wins only when no other subject maps, which
        ' matches the fallback used when nothing maps at all.
        GenrePriorityOrder.Add("Audiobook", "6")
    End Sub

#End Region

#Region "Utility Functions"

    ''' <summary>
    ''' Returns str unchanged when it fits in LengthLimit - 3 characters or when the limit is 5 or
    ''' less. Otherwise it cuts at the last space within the first LengthLimit - 3 characters and
    ''' appends a single ellipsis character. For example, with a limit of 255 and a 300-character
    ''' text whose last early space is at index 240, the result is 240 characters plus "…", 241 in
    ''' all.
    ''' </summary>
    Private Function LimitWithElipsesOnWordBoundary(ByVal str As String, ByVal LengthLimit As Integer) As String
        If LengthLimit <= 5 OrElse str.Length <= LengthLimit - 3 Then
            Return str
        End If
        ' The space itself is dropped, because Substring stops just before it.
        Dim LastSpace As Integer = str.Substring(0, LengthLimit - 3).LastIndexOf(" ")
        If LastSpace < 0 Then LastSpace = LengthLimit - 3
        Return str.Substring(0, LastSpace) & "…"
    End Function

#End Region

    Private Sub DownloadCancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DownloadCancelButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Downloads the bytes at Url, optionally writes them to location (overwriting, since append is
    ''' False), and decodes them into a Bitmap. Any failure in download, write or decode returns
    ''' Nothing, so callers must check for it.
    ''' </summary>
    Public Function webDownloadImage(ByVal Url As String, Optional ByVal saveFile As Boolean = False, Optional ByVal location As String = "C:\") As Image
        Dim client As New Net.WebClient
        Try
            Dim bytes As Byte() = client.DownloadData(Url)
            ' The MemoryStream is left open because GDI+ needs a Bitmap's source stream for the
            ' Bitmap's whole lifetime.
            Dim ms As New System.IO.MemoryStream(bytes)
            If saveFile Then My.Computer.FileSystem.WriteAllBytes(location, bytes, False)
            Return New System.Drawing.Bitmap(ms)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Pads the bitmap into a square whose side is its larger dimension and centres the image;
    ''' nothing is scaled. A new Bitmap(w, h) is 32bpp ARGB, so the padding is transparent. For
    ''' example, 300 wide by 500 high draws at x = 100 on a 500x500 canvas, and a square image lands
    ''' at 0,0.
    ''' </summary>
    Private Function AspectedImage(ByVal myBitmap As Bitmap, ByVal HWanted As Integer, ByVal WWanted As Integer) As Image
        Dim sizer As Integer

        If myBitmap.Height >= myBitmap.Width Then
            sizer = myBitmap.Height
        Else
            sizer = myBitmap.Width
        End If

        Dim newBitmap As New Bitmap(sizer, sizer)
        Dim g As Graphics = Graphics.FromImage(newBitmap)

        If myBitmap.Height > myBitmap.Width Then
            Dim drop As Double
            ' For portrait images, negating half of width minus height gives the positive left
            ' offset: (300 - 500) / 2 * -1 = 100.
            drop = ((myBitmap.Width - myBitmap.Height) / 2) * -1
            g.DrawImage(myBitmap, New Rectangle(CInt(drop), 0, myBitmap.Width, myBitmap.Height))
        Else
            Dim drop As Double
            ' The division yields a Double and CInt rounds halves to even, so 501 by 300 gives
            ' 100.5, which becomes 100.
            drop = (myBitmap.Width - myBitmap.Height) / 2
            g.DrawImage(myBitmap, New Rectangle(0, CInt(drop), myBitmap.Width, myBitmap.Height))
        End If

        g.Dispose()
        Return newBitmap
    End Function

#Region "Dialog Controls - Navigation"

    ''' <summary>
    ''' Stepping back always leaves a later record, so Next is re-enabled, and Previous is disabled
    ''' on record 1. The index passed to DisplaySelectedRecord is 1-based.
    ''' </summary>
    Private Sub PreviousButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreviousButton.Click
        If Not NextButton.Enabled Then
            NextButton.Enabled = True
        End If
        If CurrentRecordDisplayed > 1 Then
            CurrentRecordDisplayed -= 1
            DisplaySelectedRecord(CurrentRecordDisplayed)
        End If
        If CurrentRecordDisplayed = 1 Then
            PreviousButton.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Mirror of PreviousButton_Click: Next is disabled once the index reaches
    ''' AllMetadataRecords.Count.
    ''' </summary>
    Private Sub NextButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextButton.Click
        If Not PreviousButton.Enabled Then
            PreviousButton.Enabled = True
        End If
        If CurrentRecordDisplayed < AllMetadataRecords.Count Then
            CurrentRecordDisplayed += 1
            DisplaySelectedRecord(CurrentRecordDisplayed)
        End If
        If CurrentRecordDisplayed = AllMetadataRecords.Count Then
            NextButton.Enabled = False
        End If
    End Sub

#End Region

#Region "Dialog Controls Double - Click"

    ''' <summary>
    ''' Raises ProgramChangedIndividualCheckBoxes around the twelve assignments so
    ''' IndividualCheckBox_CheckedChanged ignores the events they fire, instead of recomputing
    ''' AllCheckBox partway through.
    ''' </summary>
    Private Sub SetCheckBoxes(ByVal [Checked] As Boolean)
        ProgramChangedIndividualCheckBoxes = True
        TitleCheckBox.Checked = [Checked]
        AlbumCheckBox.Checked = [Checked]
        ArtistCheckBox.Checked = [Checked]
        AlbumArtistCheckBox.Checked = [Checked]
        ComposerCheckBox.Checked = [Checked]
        CommentsCheckBox.Checked = [Checked]
        GroupingCheckBox.Checked = [Checked]
        GenreCheckBox.Checked = [Checked]
        CopyrightCheckBox.Checked = [Checked]
        YearCheckBox.Checked = [Checked]
        TrackDiscCheckBox.Checked = [Checked]
        ArtworkCheckBox.Checked = [Checked]
        ' Clearing the flag again is needed, or later user clicks on individual boxes would stop
        ' updating AllCheckBox.
        ProgramChangedIndividualCheckBoxes = False
    End Sub

    ''' <summary>
    ''' Unlike SetCheckBoxes, this also covers AllCheckBox itself.
    ''' </summary>
    Private Sub EnableCheckBoxes(ByVal MyEnable As Boolean)
        AllCheckBox.Enabled = MyEnable
        TitleCheckBox.Enabled = MyEnable
        AlbumCheckBox.Enabled = MyEnable
        ArtistCheckBox.Enabled = MyEnable
        AlbumArtistCheckBox.Enabled = MyEnable
        ComposerCheckBox.Enabled = MyEnable
        CommentsCheckBox.Enabled = MyEnable
        GroupingCheckBox.Enabled = MyEnable
        GenreCheckBox.Enabled = MyEnable
        CopyrightCheckBox.Enabled = MyEnable
        YearCheckBox.Enabled = MyEnable
        TrackDiscCheckBox.Enabled = MyEnable
        ArtworkCheckBox.Enabled = MyEnable
    End Sub

    ''' <summary>
    ''' Double-clicking a field's label copies just that result into the editor box, the same as
    ''' UpdateButton with only that box ticked. It acts only while UpdateButton is enabled, and it
    ''' marks MetadataChanged and enables Save.
    ''' </summary>
    Private Sub TitleLabel_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TitleLabel.DoubleClick
        If UpdateButton.Enabled Then
            NameTextBox.Text = TitleResultTextBox.Text
            MetadataChanged = True
            SaveButton.Enabled = True
        End If
    End Sub

    Private Sub AlbumLabel_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AlbumLabel.DoubleClick
        If UpdateButton.Enabled Then
            AlbumTextBox.Text = AlbumResultTextBox.Text
            MetadataChanged = True
            SaveButton.Enabled = True
        End If
    End Sub

    Private Sub ArtistLabel_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ArtistLabel.DoubleClick
        If UpdateButton.Enabled Then
            ArtistTextBox.Text = ArtistResultTextBox.Text
            MetadataChanged = True
            SaveButton.Enabled = True
        End If
    End Sub

    Private Sub AlbumArtistLabel_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AlbumArtistLabel.DoubleClick
        If UpdateButton.Enabled Then
            AlbumArtistTextBox.Text = AlbumArtistResultTextBox.Text
            MetadataChanged = True
            SaveButton.Enabled = True
        End If
    End Sub

    Private Sub ComposerLabel_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComposerLabel.DoubleClick
        If UpdateButton.Enabled Then
            ComposerTextBox.Text = ComposerResultTextBox.Text
            MetadataChanged = True
            SaveButton.Enabled = True
        End If
    End Sub

    Private Sub GroupingLabel_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupingLabel.DoubleClick
        If UpdateButton.Enabled Then
            GroupingTextBox.Text = GroupingResultTextBox.Text
            MetadataChanged = True
            SaveButton.Enabled = True
        End If
    End Sub

    Private Sub CopyrightLabel_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyrightLabel.DoubleClick
        If UpdateButton.Enabled Then
            CopyrightTextBox.Text = CopyrightResultTextBox.Text
            MetadataChanged = True
            SaveButton.Enabled = True
        End If
    End Sub

    Private Sub YearLabel_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YearLabel.DoubleClick
        If UpdateButton.Enabled Then
            YearTextBox.Text = YearResultTextBox.Text
            MetadataChanged = True
            SaveButton.Enabled = True
        End If
    End Sub

    Private Sub GenreLabel_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GenreLabel.DoubleClick
        If UpdateButton.Enabled Then
            GenreComboBox.Text = GenreResultTextBox.Text
            MetadataChanged = True
            SaveButton.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Stores the image, its label text and the current record's Image URL. ArtWorkChanged makes
    ''' SaveButton_Click have the main form reload from that URL rather than take this picture.
    ''' </summary>
    Private Sub ArtworkLabel_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ArtworkLabel.DoubleClick
        If UpdateButton.Enabled Then
            ArtworkPictureBox.Image = ArtworkResultPictureBox.Image
            ArtLabel.Text = ArtResultLabel.Text
            MyImageURL = AllMetadataRecords(CurrentRecordDisplayed - 1).Item("Image URL")
            MetadataChanged = True
            SaveButton.Enabled = True
            ArtWorkChanged = True
        End If
    End Sub

    Private Sub CommentsLabel_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommentsLabel.DoubleClick
        If UpdateButton.Enabled Then
            CommentsTextBox.Text = CommentsResultTextBox.Text
            MetadataChanged = True
            SaveButton.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' All four numbers are copied together; with catalog records they are empty, so this clears
    ''' them in the editor.
    ''' </summary>
    Private Sub TrackDiscLabel_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackDiscLabel.DoubleClick
        If UpdateButton.Enabled Then
            TrackMTextBox.Text = TrackMResultTextBox.Text
            TrackNTextBox.Text = TrackNResultTextBox.Text
            DiscMTextBox.Text = DiscMResultTextBox.Text
            DiscNTextBox.Text = DiscNResultTextBox.Text
            MetadataChanged = True
            SaveButton.Enabled = True
        End If
    End Sub

#End Region

#Region "Dialog Controls - Update and Save Buttons"

    ''' <summary>
    ''' Copies every ticked result into this dialog's editor boxes only; nothing reaches MainForm
    ''' until SaveButton_Click. Each copied field marks MetadataChanged and enables Save.
    ''' </summary>
    Private Sub UpdateButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpdateButton.Click
        If TitleCheckBox.Checked Then
            NameTextBox.Text = TitleResultTextBox.Text
            MetadataChanged = True
            SaveButton.Enabled = True
        End If
        If AlbumCheckBox.Checked Then
            AlbumTextBox.Text = AlbumResultTextBox.Text
            MetadataChanged = True
            SaveButton.Enabled = True
        End If
        If ArtistCheckBox.Checked Then
            ArtistTextBox.Text = ArtistResultTextBox.Text
            MetadataChanged = True
            SaveButton.Enabled = True
        End If
        If AlbumArtistCheckBox.Checked Then
            AlbumArtistTextBox.Text = AlbumArtistResultTextBox.Text
            MetadataChanged = True
            SaveButton.Enabled = True
        End If
        If ComposerCheckBox.Checked Then
            ComposerTextBox.Text = ComposerResultTextBox.Text
            MetadataChanged = True
            SaveButton.Enabled = True
        End If
        If CommentsCheckBox.Checked Then
            CommentsTextBox.Text = CommentsResultTextBox.Text
            MetadataChanged = True
            SaveButton.Enabled = True
        End If
        If GroupingCheckBox.Checked Then
            GroupingTextBox.Text = GroupingResultTextBox.Text
            MetadataChanged = True
            SaveButton.Enabled = True
        End If
        If GenreCheckBox.Checked Then
            GenreComboBox.Text = GenreResultTextBox.Text
            MetadataChanged = True
            SaveButton.Enabled = True
        End If
        If CopyrightCheckBox.Checked Then
            CopyrightTextBox.Text = CopyrightResultTextBox.Text
            MetadataChanged = True
            SaveButton.Enabled = True
        End If
        If YearCheckBox.Checked Then
            YearTextBox.Text = YearResultTextBox.Text
            MetadataChanged = True
            SaveButton.Enabled = True
        End If
        If TrackDiscCheckBox.Checked Then
            TrackMTextBox.Text = TrackMResultTextBox.Text
            TrackNTextBox.Text = TrackNResultTextBox.Text
            DiscMTextBox.Text = DiscMResultTextBox.Text
            DiscNTextBox.Text = DiscNResultTextBox.Text
            MetadataChanged = True
            SaveButton.Enabled = True
        End If
        If ArtworkCheckBox.Checked Then
            ArtworkPictureBox.Image = ArtworkResultPictureBox.Image
            ArtLabel.Text = ArtResultLabel.Text
            MyImageURL = AllMetadataRecords(CurrentRecordDisplayed - 1).Item("Image URL")
            MetadataChanged = True
            SaveButton.Enabled = True
            ArtWorkChanged = True
        End If
    End Sub

    ''' <summary>
    ''' Pushes every editor box to MainForm, changed or not, so MainForm ends up with exactly this
    ''' dialog's editor values. Artwork travels only by URL through MainForm.LoadArtworkFromURL, and
    ''' only when ArtWorkChanged is set. The dialog stays open.
    ''' </summary>
    Private Sub SaveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveButton.Click
        MainForm.NameTextBox.Text = NameTextBox.Text
        MainForm.AlbumTextBox.Text = AlbumTextBox.Text
        MainForm.ArtistTextBox.Text = ArtistTextBox.Text
        MainForm.ComposerTextBox.Text = ComposerTextBox.Text
        MainForm.AlbumArtistTextBox.Text = AlbumArtistTextBox.Text
        MainForm.CommentsTextBox.Text = CommentsTextBox.Text
        MainForm.GroupingTextBox.Text = GroupingTextBox.Text
        MainForm.GenreComboBox.Text = GenreComboBox.Text
        MainForm.CopyrightTextBox.Text = CopyrightTextBox.Text
        MainForm.YearTextBox.Text = YearTextBox.Text
        MainForm.ArtLabel.Text = ArtLabel.Text
        MainForm.TrackMTextBox.Text = TrackMTextBox.Text
        MainForm.TrackNTextBox.Text = TrackNTextBox.Text
        MainForm.DiscMTextBox.Text = DiscMTextBox.Text
        MainForm.DiscNTextBox.Text = DiscNTextBox.Text
        If ArtWorkChanged Then
            MainForm.LoadArtworkFromURL(MyImageURL)
        End If
    End Sub

#End Region

#Region "Dialog Controls - Check Boxes"

    ''' <summary>
    ''' ProgramChangedAllCheckBox marks a change made by code, and whichever of the two AllCheckBox
    ''' handlers runs first consumes it. That keeps a code-driven change from calling SetCheckBoxes
    ''' and overwriting the individual boxes. A user click with the flag clear ticks or clears all
    ''' twelve boxes.
    ''' </summary>
    Private Sub AllCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AllCheckBox.CheckedChanged
        If ProgramChangedAllCheckBox Then
            ProgramChangedAllCheckBox = False
        Else
            SetCheckBoxes(AllCheckBox.Checked)
        End If
    End Sub

    ''' <summary>
    ''' When AllCheckBox reaches Indeterminate while the individual boxes are not mixed, it is
    ''' forced to Unchecked, which raises CheckedChanged and clears every box through SetCheckBoxes.
    ''' WinForms raises CheckedChanged before CheckStateChanged when a CheckState change also flips
    ''' Checked, and Indeterminate counts as Checked; this decides which handler sees the flag.
    ''' </summary>
    Private Sub AllCheckBox_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AllCheckBox.CheckStateChanged
        If ProgramChangedAllCheckBox Then
            ProgramChangedAllCheckBox = False
        ElseIf AllCheckBox.CheckState = CheckState.Indeterminate Then
            If Not CheckIndividualCheckboxes() = CheckState.Indeterminate Then
                AllCheckBox.CheckState = CheckState.Unchecked
            End If
        End If
    End Sub

    ''' <summary>
    ''' After a user change, re-derives AllCheckBox from the twelve boxes: all ticked gives Checked,
    ''' none gives Unchecked, and a mix gives Indeterminate. The flag is raised before each
    ''' assignment so AllCheckBox's handlers do not push the state back onto the individual boxes.
    ''' Nothing happens while SetCheckBoxes is running.
    ''' </summary>
    Private Sub IndividualCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TitleCheckBox.CheckedChanged, _
    AlbumCheckBox.CheckedChanged, ArtistCheckBox.CheckedChanged, AlbumArtistCheckBox.CheckedChanged, ComposerCheckBox.CheckedChanged, CommentsCheckBox.CheckedChanged, _
    GroupingCheckBox.CheckedChanged, GenreCheckBox.CheckedChanged, CopyrightCheckBox.CheckedChanged, YearCheckBox.CheckedChanged, TrackDiscCheckBox.CheckedChanged, ArtworkCheckBox.CheckedChanged
        If Not ProgramChangedIndividualCheckBoxes Then
            If CheckIndividualCheckboxes() = CheckState.Checked Then
                ProgramChangedAllCheckBox = True
                AllCheckBox.CheckState = CheckState.Checked
            ElseIf CheckIndividualCheckboxes() = CheckState.Unchecked Then
                ProgramChangedAllCheckBox = True
                AllCheckBox.CheckState = CheckState.Unchecked
            Else
                If AllCheckBox.CheckState <> CheckState.Indeterminate Then ProgramChangedAllCheckBox = True
                AllCheckBox.CheckState = CheckState.Indeterminate
            End If
        End If
    End Sub

#End Region

End Class
