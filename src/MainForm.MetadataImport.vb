Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports QTOLibrary
Imports System.Threading
Imports Dotnetrix.Controls
Imports System.Xml
Imports System.Security.Cryptography
Imports System.Drawing.Drawing2D

Imports System.Runtime.InteropServices.Marshal


Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The artwork file name from settings is appended to this value with no separator, so it must
    ''' already end with a path separator.
    ''' </summary>
    Public MyTempDir As String  'the temp directory to which which the various temp files are being extracted

    ''' <summary>
    ''' Reads one annotation from an already loaded QuickTime movie by its numeric ID. Any
    ''' COMException from the lookup becomes an empty string, so callers can assign the result
    ''' straight to a text box without their own error handling.
    ''' </summary>
    Private Function GetAnnotation(ByVal MyMovie As QTMovie, ByVal AnnoID As Integer) As String

        Try
            If MyMovie Is Nothing = False Then
                GetAnnotation = MyMovie.Annotation(AnnoID)
            Else
                GetAnnotation = ""
            End If
        Catch ex As COMException
            GetAnnotation = ""
        End Try

    End Function

    ''' <summary>
    ''' Fills five tag boxes from one file through the QuickTime control. The other tag boxes and
    ''' the artwork keep their current values.
    ''' </summary>
    Private Sub GetMetadata(ByVal mediaFileName As String)

        ' A COMException ends the method silently. Any boxes already assigned before the failure
        ' keep their new values.
        Try

            Dim InputFile As FileInfo
            Dim OutputFilePath As String

            InputFile = My.Computer.FileSystem.GetFileInfo(mediaFileName)
            OutputFilePath = InputFile.DirectoryName

            ' Assigning URL makes the control open the file, and the movie is then read back from
            ' its Movie property. The Nothing check below skips all tag work when no movie is
            ' available.
            AxQTControl1.URL = mediaFileName
            Dim MyM4AMovie As QTMovie
            MyM4AMovie = AxQTControl1.Movie

            If Not MyM4AMovie Is Nothing Then

                ProjectDirty = True
                NameTextBox.Text = ""
                AlbumTextBox.Text = ""
                ComposerTextBox.Text = ""
                ArtistTextBox.Text = ""
                CommentsTextBox.Text = ""
                ' Each tag is looked up by its numeric annotation ID. A tag the file lacks comes
                ' back as an empty string through GetAnnotation, so the box ends up empty.
                AlbumTextBox.Text = GetAnnotation(MyM4AMovie, 1634493037)
                ArtistTextBox.Text = GetAnnotation(MyM4AMovie, 1634890867)
                ComposerTextBox.Text = GetAnnotation(MyM4AMovie, 1635087464)
                CommentsTextBox.Text = GetAnnotation(MyM4AMovie, 1668115828)
                NameTextBox.Text = GetAnnotation(MyM4AMovie, 1851878757)

            End If

        Catch ex As COMException
        End Try

    End Sub

    ''' <summary>
    ''' Reads the 'artw' annotation bytes, saves them to a fixed file in MyTempDir, then shows that
    ''' file through LoadArtwork. Each call replaces the same file, so only the latest extracted
    ''' artwork is kept.
    ''' </summary>
    Private Sub GetArtwork(ByVal mediaFileName As String)

        'this function extracts an artwork file from a lead m4a file to a temporary directory
        Try

            Dim InputFile As FileInfo
            Dim OutputFilePath As String

            InputFile = My.Computer.FileSystem.GetFileInfo(mediaFileName)
            OutputFilePath = InputFile.DirectoryName

            AxQTControl1.URL = mediaFileName
            Dim MyM4AMovie As QTMovie

            MyM4AMovie = AxQTControl1.Movie

            If Not MyM4AMovie Is Nothing Then

                ProjectDirty = True
                Dim Cover As CFObject
                Dim tempFilePath As String
                Dim fs As FileStream
                Dim w As BinaryWriter

                With MyM4AMovie
                    Cover = .Annotations.ChildItems.ItemByKey("artw") 'artwork data stored in 'artw' field
                    If Not Cover Is Nothing Then
                        'create temporary file
                        tempFilePath = MyTempDir & My.Settings.ExtractedArtworkFilename
                        ' FileMode.Create truncates an existing file. ReadMetadataXML writes to
                        ' this same path, so artwork imported either way replaces the previous
                        ' one.
                        fs = New FileStream(tempFilePath, FileMode.Create)
                        w = New BinaryWriter(fs)
                        w.Write(Cover.Value)
                        ' The writer and stream are closed before LoadArtwork runs, so the file is
                        ' complete on disk when it is read.
                        w.Close()
                        fs.Close()
                        LoadArtwork(tempFilePath)
                    Else
                        ' The same setting governs the message shown in the COMException path. The
                        ' user therefore sees one optional notice whether the item is absent or
                        ' QuickTime throws.
                        If My.Settings.ShowNoArtworkError = True Then
                            MessageBoxEx.MyMsgBox("No Artwork Found", MsgBoxStyle.Information, "Artwork Import Error")
                        End If
                    End If
                End With

            End If

            ' Unloads the movie from the control. A COMException skips this line, which is why
            ' ImportArtworkToolStripMenuItem_Click clears URL again after the call.
            AxQTControl1.URL = ""

        Catch ex As COMException 'there is no artwork found

            If My.Settings.ShowNoArtworkError = True Then
                MessageBoxEx.MyMsgBox("No Artwork Found", MsgBoxStyle.Information, "Artwork Import Error")
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Finds the identifier bytes inside the 'meta' annotation and copies 116 bytes starting 24
    ''' bytes after the match. It decodes them as ASCII and splits them on spaces, then reads the
    ''' third, fourth and fifth pieces as hexadecimal delay, padding and sample count. Returns True
    ''' only when all three were parsed.
    ''' </summary>
    Private Function GetiTunSMPB(ByVal MyMovie As QTMovie, ByRef EncoderDelay As Integer, ByRef Padding As Integer, ByRef Audio As Integer) As Boolean

        'called 1) to correct the encoder delay for a given lead file 
        '2) to get audio properties from a file (audio samples, encoder delay, and padding)

        'information in [aaaaaaaa bbbbbbbb cccccccccccc dddddddd eeeeeeeeeeee ffffffffffffffff gggggggggggggggg gggggggg hhhhhhhhhhhhhhhh].
        'a = iTunSMPB identifier string wrapped in nulls with a leading space --> [iTunSMPB].
        'b = unknown (but generally 00000000)
        'c = encoder delay (adjusted encoder delay) -- generally 00000840 (in hex)
        'd = padding (generally in the 800 to 6FF range) --> 01c8 in this case -- a multiple of 1024  the last multiple of 1024, in this case 1024 * 10 = 10240 -- is the 
        'start of the encoder padding, e.g. the silence at the end originally added by the encoder. Therefore the last 454 samples of the padding in this example are in fact 
        'silence added by the encoder.
        'e = the original uncorrected count of audio samples in the file.
        'f-h = unknown (h is sometimes 000\0)

        Dim iTunSMPBIdentifier As Byte() = {&H69, &H54, &H75, &H6E, &H53, &H4D, &H50, &H42}

        Dim iTunSMPBBlock As String()


        Try

            'clear the variables in case this function fails
            EncoderDelay = 0
            Padding = 0
            Audio = 0

            ' Stays False unless every step below succeeds, so callers must check the result
            ' before using the three ByRef values.
            GetiTunSMPB = False

            If Not MyMovie Is Nothing Then

                Dim iTunSMPB As CFObject
                Dim ByteArray As Byte()
                ' Only the 'meta' child item is searched. When it is absent, the outputs stay zero
                ' and the result stays False.
                iTunSMPB = MyMovie.Annotations.ChildItems.ItemByKey("meta")

                If Not iTunSMPB Is Nothing Then

                    Dim ABC As Integer
                    ABC = FindInByteArray(iTunSMPB.Value, iTunSMPBIdentifier)

                    ByteArray = iTunSMPB.Value
                    ' A Visual Basic upper bound of 115 gives 116 elements, which matches the copy
                    ' length below.
                    Dim MyNewArray(115) As Byte
                    ' ConstrainedCopy throws if fewer than 116 bytes follow the offset. Only
                    ' COMException is caught here, so that exception and hex parse errors reach
                    ' the caller.
                    Array.ConstrainedCopy(ByteArray, ABC + 24, MyNewArray, 0, 116)
                    Dim iTunSMPBstring As String = ""
                    iTunSMPBstring = Encoding.ASCII.GetString(MyNewArray)
                    ' Splitting on single spaces keeps empty pieces, so the indexes below assume
                    ' exactly one space between fields; a doubled space would shift every later
                    ' value.
                    iTunSMPBBlock = iTunSMPBstring.Split(" "c)
                    ' The "&H" prefix makes CLng parse the piece as hexadecimal. For example,
                    ' "00000840" gives 2112.
                    EncoderDelay = CLng("&H" & iTunSMPBBlock(2))
                    Padding = CLng("&H" & iTunSMPBBlock(3))
                    Audio = CLng("&H" & iTunSMPBBlock(4))
                    GetiTunSMPB = True

                End If

            End If

        Catch ex As COMException
            EncoderDelay = 0
            Padding = 0
            Audio = 0
            GetiTunSMPB = False
        End Try

    End Function

    ''' <summary>
    ''' Reads only the name annotation through QuickTime. Clearing URL first unloads any earlier
    ''' movie before the new file opens. The control is left holding the file afterwards.
    ''' </summary>
    Private Function GetMetaNameQT(ByVal mediaFileName As String) As String

        'if GetMetaName fails, then try this function instead (it seems to be less effective)

        Try
            AxQTControl1.URL = ""
            AxQTControl1.URL = mediaFileName
            GetMetaNameQT = ""
            Dim MyQTMovie As QTMovie = AxQTControl1.Movie
            If Not MyQTMovie Is Nothing Then
                ' Uses the same annotation ID that GetMetadata uses to fill NameTextBox.
                GetMetaNameQT = GetAnnotation(MyQTMovie, 1851878757)
            End If

        Catch ex As COMException
            GetMetaNameQT = ""
        End Try

    End Function

    ''' <summary>
    ''' Reads the name tag through libmp4v2 rather than QuickTime. It returns an empty string when
    ''' the file is missing, cannot be opened, or has no name.
    ''' </summary>
    Private Function GetMetaName(ByVal mediaFileName As String) As String

        GetMetaName = ""

        'get metaname field using libmp4v2
        Dim MyPtr As IntPtr

        If File.Exists(mediaFileName) Then
            Dim ErrorMessage As String = ""
            ' MP4Read returns a handle, and 0 means the file could not be opened. In that case the
            ' name lookup is skipped and the result stays empty.
            Dim mp4File As Integer = libmp4v2.MP4Read(mediaFileName, 0)
            If mp4File <> 0 Then
                ' A True result means MyPtr was set by the library. PointerToString turns that
                ' pointer into the returned text.
                If libmp4v2.MP4GetMetadataName(mp4File, MyPtr) = True Then
                    GetMetaName = PointerToString(MyPtr)
                Else
                    GetMetaName = ""
                End If
            End If
            libmp4v2.MP4Close(mp4File)
        End If

    End Function

    ''' <summary>
    ''' Lets the user pick an audio file, wipes every field, then loads tags from the chosen file.
    ''' Cancelling the dialog changes nothing.
    ''' </summary>
    Private Sub ImportMetaDataToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ImportMetaDataToolStripMenuItem.Click


        Dim mydialogresult As New DialogResult
        Dim MyFileName As String

        If AutoBuildInProcess = True Then Exit Sub

        ' The start folder is either the last folder used, which is saved at the end of each
        ' successful import, or a fixed folder from settings.
        If My.Settings.TrackLastUsedInputDirectory Then
            OpenFileDialog1.InitialDirectory = My.Settings.LastUsedInputDirectory
        Else
            OpenFileDialog1.InitialDirectory = My.Settings.InitialInputDirectory
        End If

        OpenFileDialog1.Filter = "mpeg4 files (*.m4a, *.m4b)|*.m4a;*.m4b|All files (*.*)|*.*"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.RestoreDirectory = True
        OpenFileDialog1.Multiselect = False
        ' OpenFileDialog1 is shared by several handlers, so the title, filter and file name are
        ' reset each time to avoid carrying over another handler's choices.
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.Title = "Select Audio File to Import Metadata From"
        mydialogresult = OpenFileDialog1.ShowDialog(Me)
        If mydialogresult = DialogResult.OK Then
            ' Clearing first means any field that GetAnnotations does not set ends up empty
            ' instead of keeping the previous project's value.
            ClearMetadata()
            MyFileName = OpenFileDialog1.FileName
            GetAnnotations(MyFileName)
            ' Unloads the movie from the control once the tags have been read.
            AxQTControl1.URL = ""
            TabControlEX1.SelectTab(MetadataTab)
            My.Settings.LastUsedInputDirectory = My.Computer.FileSystem.GetParentPath(OpenFileDialog1.FileName)
        End If

    End Sub

    ''' <summary>
    ''' Removes only the artwork. The text tags and any extracted temporary image file are left as
    ''' they are.
    ''' </summary>
    Private Sub ClearArtworkToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ClearArtworkButton.Click, ClearArtworkToolStripMenuItem.Click

        If AutoBuildInProcess = True Then Exit Sub
        ProjectDirty = True
        ArtworkPictureBox.Image = Nothing
        ArtLabel.Text = ""
        MyImageFileName = ""
        MyImageFileWidth = 0
        MyImageFileHeight = 0
        TabControlEX1.SelectTab(MetadataTab)

    End Sub

    ''' <summary>
    ''' Copies every tag box, the artwork label and the artwork preview into the MetadataHelper
    ''' form, then shows it modally. Requires at least one input file row.
    ''' </summary>
    Private Sub DownLoadMetadataButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DownLoadMetadataButton.Click, DownloadMetadataToolStripMenuItem.Click, DownloadMetadataToolStripButton.Click

        If AutoBuildInProcess = True Then Exit Sub
        If InputFilesGridView.RowCount = 0 Then Exit Sub
        TabControlEX1.SelectTab(MetadataTab)
        ' For example, a duration text of "01:23:45.678" shows as "Current Audiobook Metadata
        ' (01:23:45)".
        MetadataHelper.CurrentAudiobookMetadataLabel.Text = "Current Audiobook Metadata (" & TotalMovieDuration.Substring(0, 8) & ")"
        MetadataHelper.NameTextBox.Text = NameTextBox.Text
        MetadataHelper.AlbumTextBox.Text = AlbumTextBox.Text
        MetadataHelper.ArtistTextBox.Text = ArtistTextBox.Text
        MetadataHelper.ComposerTextBox.Text = ComposerTextBox.Text
        MetadataHelper.AlbumArtistTextBox.Text = AlbumArtistTextBox.Text
        MetadataHelper.CommentsTextBox.Text = CommentsTextBox.Text
        MetadataHelper.GroupingTextBox.Text = GroupingTextBox.Text
        MetadataHelper.GenreComboBox.Text = GenreComboBox.Text
        MetadataHelper.CopyrightTextBox.Text = CopyrightTextBox.Text
        MetadataHelper.YearTextBox.Text = YearTextBox.Text
        MetadataHelper.TrackMTextBox.Text = TrackMTextBox.Text
        MetadataHelper.TrackNTextBox.Text = TrackNTextBox.Text
        MetadataHelper.DiscMTextBox.Text = DiscMTextBox.Text
        MetadataHelper.DiscNTextBox.Text = DiscNTextBox.Text
        MetadataHelper.ArtLabel.Text = ArtLabel.Text

        ' The search title prefers the album and falls back to the name. For example, an empty
        ' album with name "X" searches for "X".
        If AlbumTextBox.Text <> "" Then
            MetadataHelper.SearchTitleTextBox.Text = AlbumTextBox.Text
        Else
            MetadataHelper.SearchTitleTextBox.Text = NameTextBox.Text
        End If

        ' The search author prefers the artist and falls back to the composer, in the same way as
        ' the title.
        If ArtistTextBox.Text <> "" Then
            MetadataHelper.SearchAuthorTextBox.Text = ArtistTextBox.Text
        Else
            MetadataHelper.SearchAuthorTextBox.Text = ComposerTextBox.Text
        End If

        MetadataHelper.CurrentAudiobookDuration = TotalMovieDuration

        Try
            ' File.Exists returns False for an empty path, so after artwork is cleared the helper
            ' receives no image.
            If IO.File.Exists(MyImageFileName) Then
                Dim tmp As Image
                Dim temp As Image = Image.FromFile(MyImageFileName)
                tmp = New Bitmap(temp)
                temp.Dispose()
                MetadataHelper.ArtworkPictureBox.Image = tmp  'this is the proper way to load a picture box in order not to lock up the file when loading it from a file
            Else
                MetadataHelper.ArtworkPictureBox.Image = Nothing
            End If
        Catch ex As OutOfMemoryException 'file exists but is not an image
            MessageBoxEx.MyMsgBox("Invalid Image", MsgBoxStyle.Exclamation, "Image Error")
        End Try

        Dim MyHelperDialogResult As DialogResult = MetadataHelper.ShowDialog()

        ' Any result other than Cancel marks the project dirty, including results where the dialog
        ' changed nothing.
        If MyHelperDialogResult <> DialogResult.Cancel Then
            ProjectDirty = True
        End If

    End Sub

    Private Sub ClearMetaToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ClearMetaToolStripMenuItem.Click, ClearAllMetadataButton.Click

        If AutoBuildInProcess = True Then Exit Sub
        ClearMetadata()

    End Sub

    ''' <summary>
    ''' Resets all fourteen tag fields and the artwork state, and marks the project dirty. Every
    ''' import path here calls it first. It does not touch the QuickTime control or the temporary
    ''' artwork file.
    ''' </summary>
    Public Sub ClearMetadata()

        ProjectDirty = True
        NameTextBox.Text = ""
        AlbumTextBox.Text = ""
        ArtistTextBox.Text = ""
        ComposerTextBox.Text = ""
        CommentsTextBox.Text = ""
        AlbumArtistTextBox.Text = ""
        GroupingTextBox.Text = ""
        CopyrightTextBox.Text = ""
        GenreComboBox.Text = ""
        YearTextBox.Text = ""
        TrackMTextBox.Text = ""
        TrackNTextBox.Text = ""
        DiscMTextBox.Text = ""
        DiscNTextBox.Text = ""
        ArtworkPictureBox.Image = Nothing
        ArtLabel.Text = ""
        MyImageFileName = ""
        MyImageFileWidth = 0
        MyImageFileHeight = 0
    End Sub

    ''' <summary>
    ''' Reloads tags from the file named in the second cell of the current grid row. All fields are
    ''' cleared first, just as for an import from a chosen file.
    ''' </summary>
    Private Sub MetaDataToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MetaDataToolStripMenuItem.Click, ImportMetadataFromFileToolStripMenuItem.Click

        If AutoBuildInProcess = True Then Exit Sub
        If InputFilesGridView.RowCount > 0 Then
            ClearMetadata()
            GetAnnotations(InputFilesGridView.CurrentRow.Cells(IFDGVFileNameIndex).Value)
            TabControlEX1.SelectTab(MetadataTab)
        Else
            MessageBoxEx.MyMsgBox("No Files Found", MsgBoxStyle.Information, "Import Metadata")
        End If

    End Sub

    ''' <summary>
    ''' Replaces only the artwork from a chosen audio file and keeps the text tags. ProjectDirty is
    ''' set even when no artwork is found.
    ''' </summary>
    Private Sub ImportArtworkToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ImportArtworkToolStripMenuItem.Click

        Dim mydialogresult As New DialogResult
        Dim MyFileName As String

        If AutoBuildInProcess = True Then Exit Sub

        If My.Settings.TrackLastUsedInputDirectory Then
            OpenFileDialog1.InitialDirectory = My.Settings.LastUsedInputDirectory
        Else
            OpenFileDialog1.InitialDirectory = My.Settings.InitialInputDirectory
        End If

        OpenFileDialog1.Filter = "mpeg4 files (*.m4a, *.m4b)|*.m4a;*.m4b|All files (*.*)|*.*"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.RestoreDirectory = True
        OpenFileDialog1.Multiselect = False
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.Title = "Select File to Import Artwork From"
        mydialogresult = OpenFileDialog1.ShowDialog(Me)
        If mydialogresult = DialogResult.OK Then
            ProjectDirty = True
            MyFileName = OpenFileDialog1.FileName
            TabControlEX1.SelectTab(MetadataTab)
            GetArtwork(MyFileName)
            ' Clears the control again, which also covers the COMException path in GetArtwork,
            ' where its own reset is skipped.
            AxQTControl1.URL = ""
            My.Settings.LastUsedInputDirectory = My.Computer.FileSystem.GetParentPath(OpenFileDialog1.FileName)
        End If

    End Sub

    ''' <summary>
    ''' Writes the fourteen tag fields as elements under one root, then the artwork file as base64
    ''' when there is one. Returns an empty string on success or an error message. The element names
    ''' must match the cases in ReadMetadataXML for a round trip to restore every field.
    ''' </summary>
    Private Function WriteMetadataXML(ByVal sFileName As String) As String

        Dim xmlWriter As XmlTextWriter = Nothing
        Dim p As BinaryReader = Nothing
        Dim artwork As FileStream = Nothing

        Try

            WriteMetadataXML = ""

            'generates the metadata xml file 
            xmlWriter = New XmlTextWriter(sFileName, System.Text.Encoding.UTF8)
            xmlWriter.Formatting = Formatting.Indented
            xmlWriter.Indentation = 4
            xmlWriter.WriteStartDocument()
            'write the root element
            xmlWriter.WriteStartElement("Chapter_and_Verse_Metadata")
            'name
            xmlWriter.WriteStartElement("Name")
            xmlWriter.WriteString(NameTextBox.Text)
            xmlWriter.WriteEndElement()
            'artist
            xmlWriter.WriteStartElement("Artist")
            xmlWriter.WriteString(ArtistTextBox.Text)
            xmlWriter.WriteEndElement()
            'album
            xmlWriter.WriteStartElement("Album")
            xmlWriter.WriteString(AlbumTextBox.Text)
            xmlWriter.WriteEndElement()
            'composer
            xmlWriter.WriteStartElement("Composer")
            xmlWriter.WriteString(ComposerTextBox.Text)
            xmlWriter.WriteEndElement()
            'comments
            xmlWriter.WriteStartElement("Comments")
            xmlWriter.WriteString(CommentsTextBox.Text)
            xmlWriter.WriteEndElement()
            'album artist
            xmlWriter.WriteStartElement("AlbumArtist")
            xmlWriter.WriteString(AlbumArtistTextBox.Text)
            xmlWriter.WriteEndElement()
            'grouping
            xmlWriter.WriteStartElement("Grouping")
            xmlWriter.WriteString(GroupingTextBox.Text)
            xmlWriter.WriteEndElement()
            'Copyright
            xmlWriter.WriteStartElement("Copyright")
            xmlWriter.WriteString(CopyrightTextBox.Text)
            xmlWriter.WriteEndElement()
            'genre
            xmlWriter.WriteStartElement("Genre")
            xmlWriter.WriteString(GenreComboBox.Text)
            xmlWriter.WriteEndElement()
            'year
            xmlWriter.WriteStartElement("Year")
            xmlWriter.WriteString(YearTextBox.Text)
            xmlWriter.WriteEndElement()
            'trackN
            xmlWriter.WriteStartElement("TrackN")
            xmlWriter.WriteString(TrackNTextBox.Text)
            xmlWriter.WriteEndElement()
            'trackM
            xmlWriter.WriteStartElement("TrackM")
            xmlWriter.WriteString(TrackMTextBox.Text)
            xmlWriter.WriteEndElement()
            'discN
            xmlWriter.WriteStartElement("DiscN")
            xmlWriter.WriteString(DiscNTextBox.Text)
            xmlWriter.WriteEndElement()
            'discM
            xmlWriter.WriteStartElement("DiscM")
            xmlWriter.WriteString(DiscMTextBox.Text)
            xmlWriter.WriteEndElement()

            Dim BytesRead As Integer
            Dim blockSize As Integer = 1000
            ' A bound of blockSize gives 1001 elements, and each read fills at most the first
            ' 1000.
            Dim MyByteArray(blockSize) As Byte
            BytesRead = 0

            If MyImageFileName <> "" Then
                ' FileShare.Read lets other readers open the image while it is being embedded.
                artwork = New FileStream(MyImageFileName, FileMode.Open, FileAccess.Read, FileShare.Read)
                xmlWriter.WriteStartElement("CoverArt")
                p = New BinaryReader(artwork)
                ' The loop ends after the first read that returns fewer than 1000 bytes. A
                ' 2500-byte file takes reads of 1000, 1000 and 500. A 2000-byte file ends with a
                ' 0-byte read, which adds nothing. Successive WriteBase64 calls continue one
                ' base64 text.
                Do
                    BytesRead = p.Read(MyByteArray, 0, blockSize)
                    xmlWriter.WriteBase64(MyByteArray, 0, BytesRead)
                Loop Until blockSize > BytesRead
                p.Close()
                xmlWriter.WriteEndElement()

            End If
            ' Closes the root element opened before the tag elements.
            xmlWriter.WriteEndElement()
            xmlWriter.WriteEndDocument()
            xmlWriter.Flush()
            xmlWriter.Close()

        Catch ex As Exception
            WriteMetadataXML = "The following error occurred: " & ex.Message
            If p IsNot Nothing Then p.Close()
            If artwork IsNot Nothing Then artwork.Close()
            If xmlWriter IsNot Nothing Then
                Try
                    xmlWriter.Close()
                Catch
                End Try
            End If
        End Try

    End Function

    ''' <summary>
    ''' Streams through the XML, remembering the last element name and sending each text or CDATA
    ''' value to the matching control. Returns the file name followed by one "name = value" line per
    ''' text value, or an error message. Element nesting is ignored, and an empty element has no
    ''' text node, so its field keeps its prior value.
    ''' </summary>
    Public Function ReadMetadataXML(ByVal sFileName As String) As String

        Dim xmlReader As XmlTextReader = Nothing

        Try

            ReadMetadataXML = sFileName
            'imports the metadata xml file 
            xmlReader = New XmlTextReader(sFileName)
            ' With no resolver, the reader fetches no external resources such as DTDs.
            xmlReader.XmlResolver = Nothing
            Dim strElementValue As String = ""
            ProjectDirty = True
            Do While xmlReader.Read
                If xmlReader.NodeType = XmlNodeType.Element Then
                    strElementValue = xmlReader.Name
                ElseIf xmlReader.NodeType = XmlNodeType.Text Or xmlReader.NodeType = XmlNodeType.CDATA Then
                    Dim value As String = xmlReader.Value
                    ' For example, <Name>Foo</Name> appends a new line reading "Name = Foo".
                    ReadMetadataXML = ReadMetadataXML & vbCrLf & strElementValue & " = " & value
                    Select Case strElementValue
                        Case "Name"
                            NameTextBox.Text = value
                        Case "Artist"
                            ArtistTextBox.Text = value
                        Case "Album"
                            AlbumTextBox.Text = value
                        Case "Composer"
                            ComposerTextBox.Text = value
                        Case "Comments"
                            CommentsTextBox.Text = value
                        Case "AlbumArtist"
                            AlbumArtistTextBox.Text = value
                        Case "Grouping"
                            GroupingTextBox.Text = value
                        Case "Copyright"
                            CopyrightTextBox.Text = value
                        Case "Genre"
                            GenreComboBox.Text = value
                        Case "Year"
                            YearTextBox.Text = value
                        Case "TrackN"
                            TrackNTextBox.Text = value
                        Case "TrackM"
                            TrackMTextBox.Text = value
                        Case "DiscN"
                            DiscNTextBox.Text = value
                        Case "DiscM"
                            DiscMTextBox.Text = value
                        Case "CoverArt"
                            If value <> String.Empty Then
                                Dim imageFileName As String
                                Dim artwork As FileStream
                                Dim buffer() As Byte
                                Dim p As BinaryWriter
                                ' This is the same path GetArtwork uses, so either import replaces
                                ' the artwork the other extracted.
                                imageFileName = MyTempDir & My.Settings.ExtractedArtworkFilename
                                ' Malformed base64 throws a FormatException, which the outer
                                ' handler turns into the returned error text. Fields set before
                                ' that point keep their new values.
                                buffer = Convert.FromBase64String(value)
                                artwork = New FileStream(imageFileName, FileMode.Create, FileAccess.ReadWrite, FileShare.Read)
                                p = New BinaryWriter(artwork)
                                p.Write(buffer)
                                p.Flush()
                                ' Closing the writer also closes the stream, so the file is
                                ' complete before LoadArtwork reads it.
                                p.Close()
                                LoadArtwork(imageFileName)
                            End If
                    End Select
                    ' Resetting the name means a later text node that has no new element before it
                    ' matches no field.
                    strElementValue = ""
                End If
            Loop
            xmlReader.Close()

        Catch ex As Exception
            ReadMetadataXML = "The following error occurred: " & ex.Message
            If xmlReader IsNot Nothing Then xmlReader.Close()
        End Try

    End Function

    ''' <summary>
    ''' Imports tags from a chosen XML file, but only when at least one input file is listed;
    ''' otherwise it explains why. Fields are cleared first, so anything the XML omits ends up
    ''' empty.
    ''' </summary>
    Private Sub ImportMetadataFromXMLToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ImportMetadataFromXMLToolStripMenuItem.Click, ImportMetadataFromXMLToolStripButton.Click

        If AutoBuildInProcess = True Then Exit Sub
        If InputFilesGridView.Rows.Count > 0 Then
            Dim mydialogresult As New DialogResult
            Dim MyFileName As String
            If My.Settings.TrackLastUsedInputDirectory Then
                OpenFileDialog1.InitialDirectory = My.Settings.LastUsedInputDirectory
            Else
                OpenFileDialog1.InitialDirectory = My.Settings.InitialInputDirectory
            End If

            OpenFileDialog1.Filter = "XML files (*.xml)|*.xml*|All files (*.*)|*.*"
            OpenFileDialog1.FilterIndex = 1
            OpenFileDialog1.RestoreDirectory = True
            OpenFileDialog1.Multiselect = False
            OpenFileDialog1.FileName = ""
            OpenFileDialog1.Title = "Select XML File to Import Metadata From"
            mydialogresult = OpenFileDialog1.ShowDialog(Me)
            If mydialogresult = DialogResult.OK Then
                ClearMetadata()
                MyFileName = OpenFileDialog1.FileName
                Dim Retcode As String = ReadMetadataXML(MyFileName)
                If Retcode.StartsWith("The following error occurred: ") Then
                    MessageBoxEx.MyMsgBox(Retcode, MsgBoxStyle.Exclamation, "Metadata Import Error")
                End If
                TabControlEX1.SelectTab(MetadataTab)
                My.Settings.LastUsedInputDirectory = My.Computer.FileSystem.GetParentPath(OpenFileDialog1.FileName)
            End If

        Else
            Dim msg As String = "No audio files have been specified." & vbCrLf
            msg += "Specify audio files before importing" & vbCrLf
            msg += "metadata."
            MessageBoxEx.MyMsgBox(msg, MsgBoxStyle.Information, "Metadata Import Error")
        End If


    End Sub

End Class
