Imports System.IO
Imports QTOLibrary
Imports Microsoft.VisualBasic
Imports iTunesLib
Imports System.Xml
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D.GraphicsPath
Imports HtmlAgilityPack

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Public MyMetadata As MetadataStructure

    ''' <summary>
    ''' Runs from both the menu item and the toolbar button. Export goes ahead only when at least
    ''' one metadata field or the artwork path is non-empty.
    ''' </summary>
    Private Sub ExportMetadataToXMLToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExportMetadataToXMLToolStripMenuItem.Click, ExportMetadataToXMLToolStripButton.Click
        Dim ProceedWithExport As Boolean = False

        ' VB compares a Nothing string as equal to String.Empty, so an artwork path that was never
        ' set counts as empty. The non-short-circuit Or evaluates every operand, which has no side
        ' effects here.
        If NameTextBox.Text <> String.Empty _
            Or ArtistTextBox.Text <> String.Empty _
            Or AlbumTextBox.Text <> String.Empty _
            Or ComposerTextBox.Text <> String.Empty _
            Or CommentsTextBox.Text <> String.Empty _
            Or AlbumArtistTextBox.Text <> String.Empty _
            Or GroupingTextBox.Text <> String.Empty _
            Or CopyrightTextBox.Text <> String.Empty _
            Or GenreComboBox.Text <> String.Empty _
            Or YearTextBox.Text <> String.Empty _
            Or TrackMTextBox.Text <> String.Empty _
            Or TrackNTextBox.Text <> String.Empty _
            Or DiscMTextBox.Text <> String.Empty _
            Or DiscNTextBox.Text <> String.Empty _
            Or MyImageFileName <> String.Empty Then
            ProceedWithExport = True
        End If

        If ProceedWithExport Then
            'populate dialog with appropriate parameters
            If My.Settings.TrackLastUsedInputDirectory Then
                ' The XML is a save target, but the dialog starts in the input directory, chosen
                ' by the same TrackLastUsedInputDirectory switch as artwork selection.
                SaveFileDialog1.InitialDirectory = My.Settings.LastUsedInputDirectory
            Else
                SaveFileDialog1.InitialDirectory = My.Settings.InitialInputDirectory
            End If
            SaveFileDialog1.Filter = "XML files (*.xml*)|*.xml*|All files (*.*)|*.*"
            SaveFileDialog1.FilterIndex = 1
            SaveFileDialog1.RestoreDirectory = True
            ' The default name comes from the cleaned title. If cleaning leaves nothing, the
            ' dialog falls back to MyMetadata.xml.
            Dim MyBasename As String = CleanFilename(NameTextBox.Text)
            If MyBasename <> "" Then
                SaveFileDialog1.FileName = MyBasename & "-Metadata.xml" 'initialize Filename
            Else
                SaveFileDialog1.FileName = "MyMetadata.xml"
            End If
            SaveFileDialog1.Title = "Specify XML Metadata File And Location For Export"
            SaveFileDialog1.DefaultExt = "xml"

            'display dialog
            Dim result As DialogResult = SaveFileDialog1.ShowDialog(Me)
            'act on result
            If result = DialogResult.OK Then
                'select metadata tab to display progress
                TabControlEX1.SelectTab(MetadataTab)
                ' The tab is switched before writing so progress shows on the metadata panel. The
                ' returned string is not used here.
                Dim BookMatch As String = WriteMetadataXML(SaveFileDialog1.FileName)
            End If
        Else
            'present error message
            Dim MyMessage = "No metadata to export." & vbCrLf
            MessageBoxEx.MyMsgBox(MyMessage, MsgBoxStyle.Information, "Metadata Export Error")
        End If

    End Sub

    'Start metadata panel events
    Private Sub YearTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles YearTextBox.KeyPress
        ' Character code 8 is backspace and is let through so digits can be deleted. Every code
        ' outside 48 to 57 ('0' to '9') is swallowed, including other control keys such as Enter
        ' (13).
        If Asc(e.KeyChar) = 8 Then ' allow the backspace key
            e.Handled = False
        ElseIf Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then ' allow only numbers 0-9
            e.Handled = True ' if so, it won't display
            Beep()
        End If
    End Sub

    ''' <summary>
    ''' Same digit-only filter as the year box. The four track and disc boxes repeat it exactly, so
    ''' a change to the allowed keys has to be made in all five handlers.
    ''' </summary>
    Private Sub TrackMTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TrackMTextBox.KeyPress
        If Asc(e.KeyChar) = 8 Then ' allow the backspace key
            e.Handled = False
        ElseIf Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then ' allow only numbers 0-9
            e.Handled = True ' if so, it won't display
            Beep()
        End If
    End Sub

    Private Sub TrackNTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TrackNTextBox.KeyPress
        If Asc(e.KeyChar) = 8 Then ' allow the backspace key
            e.Handled = False
        ElseIf Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then ' allow only numbers 0-9
            e.Handled = True ' if so, it won't display
            Beep()
        End If
    End Sub

    Private Sub DiscMTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DiscMTextBox.KeyPress
        If Asc(e.KeyChar) = 8 Then ' allow the backspace key
            e.Handled = False
        ElseIf Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then ' allow only numbers 0-9
            e.Handled = True ' if so, it won't display
            Beep()
        End If
    End Sub

    Private Sub DiscNTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DiscNTextBox.KeyPress
        If Asc(e.KeyChar) = 8 Then ' allow the backspace key
            e.Handled = False
        ElseIf Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then ' allow only numbers 0-9
            e.Handled = True ' if so, it won't display
            Beep()
        End If
    End Sub

    ''' <summary>
    ''' Each metadata field has a TextChanged handler that only raises ProjectDirty. The name
    ''' field's handler also mirrors the title into the player.
    ''' </summary>
    Private Sub AlbumTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AlbumTextBox.TextChanged
        ProjectDirty = True
    End Sub

    Private Sub AlbumArtistTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AlbumArtistTextBox.TextChanged
        ProjectDirty = True
    End Sub

    Private Sub ArtistTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ArtistTextBox.TextChanged
        ProjectDirty = True
    End Sub

    Private Sub CommentsTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommentsTextBox.TextChanged
        ProjectDirty = True
    End Sub

    Private Sub ComposerTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComposerTextBox.TextChanged
        ProjectDirty = True
    End Sub

    Private Sub CopyrightTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CopyrightTextBox.TextChanged
        ProjectDirty = True
    End Sub

    Private Sub DiscMTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DiscMTextBox.TextChanged
        ProjectDirty = True
    End Sub

    Private Sub DiscNTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DiscNTextBox.TextChanged
        ProjectDirty = True
    End Sub
    Private Sub GenreComboBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GenreComboBox.TextChanged
        ProjectDirty = True
    End Sub

    Private Sub GroupingTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupingTextBox.TextChanged
        ProjectDirty = True
    End Sub
    ''' <summary>
    ''' Besides marking the project changed, keeps PlayerTitleLabel identical to the title on every
    ''' edit, including text set from code.
    ''' </summary>
    Private Sub NameTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NameTextBox.TextChanged
        'use this to ensure that the player has a common defined title
        PlayerTitleLabel.Text = NameTextBox.Text
        ProjectDirty = True
    End Sub

    Private Sub TrackMTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackMTextBox.TextChanged
        ProjectDirty = True
    End Sub

    Private Sub TrackNTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackNTextBox.TextChanged
        ProjectDirty = True
    End Sub

    Private Sub YearTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YearTextBox.TextChanged
        ProjectDirty = True
    End Sub

    'Start artwork handling events
    Private Sub SelectArtworkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectArtworkButton.Click, ArtworkToolStripMenuItem.Click
        ' Ignored while an automatic build runs, so the artwork cannot change in the middle of
        ' one.
        If AutoBuildInProcess Then
            Exit Sub
        End If
        'present error message if no tracks yet specified
        If InputFilesGridView.Rows.Count > 0 Then
            'populate dialog with appropriate parameters
            If My.Settings.TrackLastUsedInputDirectory Then
                OpenFileDialog1.InitialDirectory = My.Settings.LastUsedInputDirectory
            Else
                OpenFileDialog1.InitialDirectory = My.Settings.InitialInputDirectory
            End If
            OpenFileDialog1.Filter = "jpg files (*.jpg)|*.jpg|png files (*.png)|*.png|All files (*.*)|*.*"
            OpenFileDialog1.FilterIndex = 1
            OpenFileDialog1.RestoreDirectory = True
            OpenFileDialog1.Multiselect = False
            OpenFileDialog1.FileName = "" 'initialize Filename
            OpenFileDialog1.Title = "Select Cover Artwork For Audiobook"

            'display dialog
            Dim result As DialogResult = OpenFileDialog1.ShowDialog(Me)
            'act on result
            If result = DialogResult.OK Then
                'select artwork tab to display progress
                TabControlEX1.SelectTab(MetadataTab)
                LoadArtwork(OpenFileDialog1.FileName)
                ' Records the folder of the chosen image as the last input directory even when
                ' TrackLastUsedInputDirectory is off. The setting is then simply unused until the
                ' switch is turned on.
                My.Settings.LastUsedInputDirectory = My.Computer.FileSystem.GetParentPath(OpenFileDialog1.FileName)
            End If
        Else
            'present error message
            Dim MyMessage As String
            MyMessage = "No audio files have been specified." & vbCrLf
            MyMessage = MyMessage & "Specify audio files before selecting" & vbCrLf
            MyMessage = MyMessage & "cover artwork."
            MessageBoxEx.MyMsgBox(MyMessage, MsgBoxStyle.Information, "Select Artwork Error")
        End If
    End Sub

    ''' <summary>
    ''' Only the first dropped path is used. Any exception in the copy or load shows one generic
    ''' error box instead of propagating.
    ''' </summary>
    Private Sub ArtworkPictureBox_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ArtworkPictureBox.DragDrop

        Try
            'NOTE: Artwork should be safer than the other DD areas since no COM objects or other java-ish potential hackers
            Dim MyFilename As String
            MyFilename = CStr(e.Data.GetData(DataFormats.FileDrop)(0)) ' just want the 1st file name
            ' Turning TopMost on and off around DoEvents brings the form back in front of the
            ' window the file was dragged from.
            Me.TopMost = True
            Application.DoEvents()
            Me.TopMost = False
            If System.IO.File.Exists(MyFilename) = True Then
                Dim MyNewFilename As String
                ' GetTempFileName gives a unique name. ChangeExtension swaps in the dropped file's
                ' extension, so the copy keeps its image type while LoadArtwork and any resize
                ' work on the copy rather than the user's file.
                MyNewFilename = System.IO.Path.GetTempFileName
                System.IO.File.Delete(MyNewFilename)
                'Don't forget to handle the file extension
                MyNewFilename = System.IO.Path.ChangeExtension(MyNewFilename, System.IO.Path.GetExtension(MyFilename))
                ' File.Copy without overwrite throws if the target already exists, and the Catch
                ' below then reports it.
                System.IO.File.Copy(MyFilename, MyNewFilename)
                LoadArtwork(MyNewFilename)
            End If
            Me.TopMost = True
            Application.DoEvents()
            Me.TopMost = False
        Catch ex As Exception
            MessageBoxEx.MyMsgBox("Artwork Drag/Drop Error", MsgBoxStyle.Exclamation, "Artwork Selection Error")
        End Try
    End Sub

    ''' <summary>
    ''' Only file drops get the Copy effect. Any other data keeps the default effect, so the drop is
    ''' refused and DragDrop never fires for it.
    ''' </summary>
    Private Sub ArtworkPictureBox_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ArtworkPictureBox.DragEnter
        'NOTE: Artwork should be safer than the other DD areas since no COM objects or other java-ish potential hackers
        If (e.Data.GetDataPresent(DataFormats.FileDrop)) Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    ''' <summary>
    ''' Loads an image path into the picture box and the MyImageFile* fields. With
    ''' AutoResizeCoverArt on, it first writes a copy scaled to CoverArtMaxSize into the temp folder
    ''' and uses that copy from then on.
    ''' </summary>
    Sub LoadArtwork(ByVal filename As String)
        Try
            If System.IO.File.Exists(filename) = True Then
                'NOTE: Reset of Artwork tag is handled in the global section of BuildAudio(ByVal MyMode As BuildMode)
                ProjectDirty = True
                If My.Settings.AutoResizeCoverArt Then 'Resize the art if required as part of the loading process
                    Dim NewfileName As String = MyTempDir & My.Settings.ExtractedArtworkFilename
                    ' Width and height 0 act as "unset" in ImageResize, so only the max-dimension
                    ' rule applies. For example, 1200x800 with a maximum of 600 gives 600x400.
                    filename = ImageResize(filename, NewfileName, 0, 0, My.Settings.CoverArtMaxSize)
                End If
                ' Image.FromFile keeps the file locked while the Image lives. Copying it into a
                ' new Bitmap and disposing the original releases the lock, so the file can later
                ' be overwritten or deleted.
                Dim MyTempimage As Image = Image.FromFile(filename)
                Dim myimage As Image = New Bitmap(MyTempimage)
                MyTempimage.Dispose()
                Dim MyCaption As String
                MyCaption = myimage.Width & " W x " & myimage.Height & " H"

                ArtLabel.Text = MyCaption
                Dim OldImage As Image = ArtworkPictureBox.Image
                ArtworkPictureBox.Image = myimage
                If OldImage IsNot Nothing Then OldImage.Dispose()
                MyImageFileName = filename
                MyImageFileWidth = CStr(myimage.Width)
                MyImageFileHeight = CStr(myimage.Height)
            Else
                MyImageFileName = ""
                MyImageFileWidth = ""
                MyImageFileHeight = ""
            End If
        Catch ex As System.OutOfMemoryException
            MessageBoxEx.MyMsgBox("Invalid Image", MsgBoxStyle.Exclamation, "Image Error")
        End Try
    End Sub

    Sub LoadArtworkFromURL(ByVal MyURL As String)
        ' Downloads to the fixed extracted-artwork name in the temp folder, replacing whatever was
        ' there, then loads that file.
        LoadArtwork(DownLoadImageFromURL(MyURL, MyTempDir & My.Settings.ExtractedArtworkFilename))
    End Sub

    ''' <summary>
    ''' Any download exception is turned into an empty return value instead of being raised to the
    ''' caller.
    ''' </summary>
    Function DownLoadImageFromURL(ByVal MyURL As String, ByVal FileLocation As String) As String
        'NOTE: LoadArtwork(filename) is the work horse for saving an image at FileLocation
        'returns FileLocation if download succeeded and ""if download failed
        Dim MyWebClient As New System.Net.WebClient
        Try
            MyWebClient.DownloadFile(MyURL, FileLocation)
            DownLoadImageFromURL = FileLocation
        Catch ex As Exception
            DownLoadImageFromURL = ""
        End Try
    End Function

    ''' <summary>
    ''' Draws an image file scaled to fit a fixed frame, keeping its aspect ratio and centred, with
    ''' background-colour bars filling the rest. ValidImg reports whether drawing succeeded. The
    ''' caller owns the returned bitmap.
    ''' </summary>
    Private Function PrepChapterImage(ByVal ChapImgFilename As String, ByVal ChapImgWidth As Integer, ByVal ChapImgHeight As Integer, ByVal ChapImgBackColor As Color, ByRef ValidImg As Boolean) As Bitmap
        'resizes naturally and keeps image in center of bitmap with bars on either side. 
        'choose correct background color (either black or white) based on target media type
        'can cause memory leaks if called on an opened image
        Dim ChapImg As Bitmap
        ChapImg = New Bitmap(ChapImgWidth, ChapImgHeight)
        Dim flag_graphic1 As Graphics = Graphics.FromImage(ChapImg)
        'the default color is the background color if the image fails to resize
        flag_graphic1.Clear(ChapImgBackColor)
        ValidImg = False

        If System.IO.File.Exists(ChapImgFilename) = True Then
            Try
                Dim MyTempimage As Bitmap = New Bitmap(ChapImgFilename)
                Dim LetterboxImgWidth As Integer = 0
                Dim LetterboxImgHeight As Integer = 0
                Dim LetterboxImgLeft As Integer = 0
                Dim LetterboxImgTop As Integer = 0

                'check here to determine relative large dimension (W/L)
                'return the proportionaly smaller dimension
                'letterbox left or top dimension which is sizable given the above
                If CInt(MyTempimage.Width) / ChapImgWidth > CInt(MyTempimage.Height) / ChapImgHeight Then
                    'width is largest dimension
                    LetterboxImgWidth = ChapImgWidth
                    LetterboxImgHeight = CInt(MyTempimage.Height * ChapImgWidth / MyTempimage.Width)
                    LetterboxImgLeft = 0
                    ' Example: 1600x900 into 640x480 gives ratios 2.5 and 1.875, so width is 640
                    ' and height is 900*640/1600 = 360. The top offset is round((480-360)/2) - 1 =
                    ' 59, never below 0.
                    LetterboxImgTop = Math.Max(CInt(Math.Round((ChapImgHeight - LetterboxImgHeight) / 2, MidpointRounding.AwayFromZero)) - 1, 0)
                Else
                    'height is largest dimension
                    LetterboxImgHeight = ChapImgHeight
                    LetterboxImgWidth = CInt(MyTempimage.Width * ChapImgHeight / MyTempimage.Height)
                    LetterboxImgTop = 0
                    ' Same centring rule on the horizontal axis. For example, 900x1600 into
                    ' 640x480 gives width 270 and left offset round(370/2) - 1 = 184.
                    LetterboxImgLeft = Math.Max(CInt(Math.Round((ChapImgWidth - LetterboxImgWidth) / 2, MidpointRounding.AwayFromZero)) - 1, 0)
                End If
                flag_graphic1.DrawImage(MyTempimage, LetterboxImgLeft, LetterboxImgTop, LetterboxImgWidth, LetterboxImgHeight)
                ValidImg = True
                ' Reached only when drawing succeeded. The empty Catch swallows any load or draw
                ' failure, leaving the background-only bitmap.
                MyTempimage.Dispose()
                MyTempimage = Nothing
            Catch
            End Try
        End If

        flag_graphic1.Dispose()
        PrepChapterImage = CType(ChapImg, System.Drawing.Bitmap)
    End Function

    ''' <summary>
    ''' Encodes the bitmap as JPEG into memory and returns the stream's contents. The bitmap is
    ''' disposed here, so callers hand it over and must not use it afterwards.
    ''' </summary>
    Private Function BmpToBytes_MemStream(ByVal bmp As Bitmap) As Byte()
        Dim MyStream As New MemoryStream
        bmp.Save(MyStream, System.Drawing.Imaging.ImageFormat.Jpeg)
        'ToArray returns only the bytes written, unlike GetBuffer
        Dim MyBuffer As Byte() = MyStream.ToArray()
        bmp.Dispose()
        MyStream.Close()
        BmpToBytes_MemStream = MyBuffer
    End Function

    ''' <summary>
    ''' Writes a resized copy of the source image to the destination path in the source's original
    ''' format and returns that path, or "" if the source does not exist. Zero, the value of Nothing
    ''' for Integer, means "not given" for each size argument.
    ''' </summary>
    Function ImageResize(ByVal strImageSrcPath As String, ByVal strImageDesPath As String, Optional ByVal intWidth As Integer = Nothing, Optional ByVal intHeight As Integer = Nothing, Optional ByVal intMaxDim As Integer = Nothing) As String
        If System.IO.File.Exists(strImageSrcPath) = False Then
            ImageResize = ""
            Exit Function 'Exit.
        End If

        'Variable declaration
        Dim bmSource As Bitmap
        Dim bmDestination As Bitmap
        Dim grPhoto As Graphics
        Dim imageFormat As System.Drawing.Imaging.ImageFormat

        'Provide physical path to method
        Dim imgPhoto As Image = Image.FromFile(strImageSrcPath)

        ' Requested width and height are clamped to the original so they never enlarge. The
        ' max-dimension branch below ignores this clamp and can enlarge.
        If intWidth > imgPhoto.Width Then
            intWidth = imgPhoto.Width 'dont want to enlarge the image so set to current image
        End If

        If intHeight > imgPhoto.Height Then
            intHeight = imgPhoto.Height 'dont want to enlarge the image so set to current image
        End If

        ' A non-zero max dimension overrides any width and height. The longer side becomes
        ' intMaxDim and the other keeps the ratio, e.g. 800x1200 with 600 gives 400x600.
        If intMaxDim <> Nothing Then
            'this overrides all other options and scales the larger original dimension to intMaxDim
            If imgPhoto.Width = imgPhoto.Height Then
                intWidth = intMaxDim
                intHeight = intMaxDim
            ElseIf imgPhoto.Width > imgPhoto.Height Then
                intWidth = intMaxDim
                intHeight = CInt(intMaxDim * imgPhoto.Height / imgPhoto.Width)
            Else
                intHeight = intMaxDim
                intWidth = CInt(intMaxDim * imgPhoto.Width / imgPhoto.Height)
            End If
        Else
            ' With no max, a missing side is derived from the given one. For example, a 1000x500
            ' source with width 300 gives height 150, and with neither given the size is
            ' unchanged.
            If intWidth = Nothing And intHeight = Nothing Then
                'set to current Image dimensions
                intWidth = imgPhoto.Width
                intHeight = imgPhoto.Height
            ElseIf intHeight = Nothing And intWidth <> Nothing Then
                intHeight = CInt(imgPhoto.Height * intWidth / imgPhoto.Width)
            ElseIf intWidth = Nothing And intHeight <> Nothing Then
                intWidth = CInt(imgPhoto.Width * intHeight / imgPhoto.Height)
            End If
        End If

        '****
        'Prepare for new Image object and cleanup
        '****
        'Create new Bitmap object
        bmDestination = New Bitmap(imgPhoto, intWidth, intHeight)

        'Save Original image format
        imageFormat = imgPhoto.RawFormat

        'cleanup to free memory
        imgPhoto.Dispose()
        ' The source must be released before the delete below, because Image.FromFile locks the
        ' file until it is disposed.
        imgPhoto = Nothing

        '******
        ' Delete original file
        '******
        'This step is unessesary as if file exists with same path/filename
        'saving new image will overwrite the original
        '******
        If (strImageSrcPath) = strImageDesPath Then
            ' Resizing in place: the original file is removed, then the new image is saved under
            ' the same name.
            File.Delete(strImageSrcPath)
        End If

        '******
        ' Save new file to disk
        '******
        bmDestination.Save(strImageDesPath, imageFormat)

        'cleanup to free memory
        bmDestination.Dispose()

        ImageResize = strImageDesPath 'return new path
    End Function

    Private Sub ExportArtworkToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExportArtworkToolStripMenuItem.Click, ExportArtworkToolStripButton.Click
        Dim MyImage As Image

        MyImage = ArtworkPictureBox.Image
        If Not MyImage Is Nothing Then
            'populate dialog with appropriate parameters
            If My.Settings.TrackLastUsedInputDirectory Then
                SaveFileDialog1.InitialDirectory = My.Settings.LastUsedOutputDirectory
            Else
                SaveFileDialog1.InitialDirectory = My.Settings.InitialOutputDirectory
            End If
            SaveFileDialog1.Filter = "jpg files (*.jpg)|*.jpg|png files (*.png)|*.png|All files (*.*)|*.*"
            SaveFileDialog1.FilterIndex = 1
            SaveFileDialog1.RestoreDirectory = True
            SaveFileDialog1.FileName = "MyArtwork.jpg"
            SaveFileDialog1.Title = "Save Current Cover Artwork To File"
            SaveFileDialog1.DefaultExt = "jpg"

            'display dialog
            Dim result As DialogResult = SaveFileDialog1.ShowDialog(Me)
            'act on result
            If result = DialogResult.OK Then
                Dim MyExt As String = System.IO.Path.GetExtension(SaveFileDialog1.FileName).ToLower
                If MyExt = ".jpg" Or MyExt = ".jpeg" Then
                    ArtworkPictureBox.Image.Save(SaveFileDialog1.FileName, System.Drawing.Imaging.ImageFormat.Jpeg)
                Else
                    ArtworkPictureBox.Image.Save(SaveFileDialog1.FileName)
                End If
            End If
        Else
            'present error message
            Dim MyMessage As String
            MyMessage = "No artwork to export." & vbCrLf
            MessageBoxEx.MyMsgBox(MyMessage, MsgBoxStyle.Information, "Artwork Export Error")
        End If
    End Sub
    'End artwork handling events
    Private Function BuildTextTrackFromChapGrid() As String
        'creates chaptertext.txt file from entries in the chapter grid for an MP4 file.

        Dim IntTotalMovieTime As Long = 0
        ' Builds a QuickTime text-track file in the temp folder from the chapter grid. It returns
        ' its path, or "" when there are no chapters, no input files, or the first input cannot be
        ' opened as a movie.
        Dim intTEXTTrackDuration As Integer
        Dim strStreamFileName As String
        Dim StrFileItem As String
        Dim MyFileInfo As System.IO.FileInfo
        Dim MyQTUtils As New QTUtils

        intTEXTTrackDuration = 1000

        If ChaptersGridView.Rows.Count = 0 Then
            'there are no chapters - can't build text track
            BuildTextTrackFromChapGrid = ""
            Exit Function
        End If

        If InputFilesGridView.Rows.Count = 0 Then
            'there are no movies to write to - can't build text track
            BuildTextTrackFromChapGrid = ""
            Exit Function
        End If

        'first use a QTOControl to get Sample name and make sure it exists
        On Error Resume Next
        ' From here on, On Error Resume Next makes any runtime error skip to the next statement,
        ' so the Movie check below is what detects a load failure.
        AxQTControl1.URL = CStr(InputFilesGridView.Rows(0).Cells(IFDGVFileNameIndex).Value)
        ' If the control's URL does not match the first input file, ignoring case, it is cleared
        ' and set again so the movie loads fresh.
        If AxQTControl1.URL.ToLower <> InputFilesGridView.Rows(0).Cells(IFDGVFileNameIndex).Value.ToString.ToLower Then
            AxQTControl1.URL = ""
            AxQTControl1.URL = CStr(InputFilesGridView.Rows(0).Cells(IFDGVFileNameIndex).Value)
        End If
        If AxQTControl1.Movie Is Nothing Then
            BuildTextTrackFromChapGrid = ""
            Exit Function
        End If

        Dim StrStreamOutput As String
        'build text track header
        StrStreamOutput = ""
        StrStreamOutput = StrStreamOutput & "{QTtext}"
        ' A time scale of 1000 with absolute timestamps means each bracketed value is read as an
        ' absolute time in the track.
        StrStreamOutput = StrStreamOutput & "{timeScale:1000}"
        StrStreamOutput = StrStreamOutput & "{width:0}"
        StrStreamOutput = StrStreamOutput & "{height:0}" & ControlChars.CrLf
        StrStreamOutput = StrStreamOutput & "{timeStamps:absolute}{language:1}{textEncoding:0}" & ControlChars.CrLf
        StrStreamOutput = StrStreamOutput & "{font:Verdana}{size:12} {bold}{justify:center}{dropShadow:off}" & ControlChars.CrLf
        StrStreamOutput = StrStreamOutput & "{textColor: 65535, 65535, 65535}{backColor: 0, 0, 0}" & ControlChars.CrLf

        For Each MyRow As DataGridViewRow In ChaptersGridView.Rows
            'create strings to write to hidden Chapter File
            StrStreamOutput = StrStreamOutput & "[" & MyRow.Cells(CDGVStartTimeIndex).Value & "]" & ControlChars.CrLf
            StrStreamOutput = StrStreamOutput & MyRow.Cells(CDGVChapterNameIndex).Value
            StrStreamOutput = StrStreamOutput & ControlChars.CrLf
        Next
        ' The final timestamp gives the last chapter its length by closing it at the total
        ' duration.
        StrStreamOutput = StrStreamOutput & "[" & TotalMovieDuration & "]" & ControlChars.CrLf

        StrFileItem = CStr(InputFilesGridView.Rows(0).Cells(IFDGVFileNameIndex).Value)
        MyFileInfo = My.Computer.FileSystem.GetFileInfo(StrFileItem)
        'Constants Edit
        strStreamFileName = MyTempDir & "chaptertext.txt"

        Dim sw As StreamWriter
        sw = File.CreateText(strStreamFileName)
        sw.Write(StrStreamOutput)
        sw.Close()
        ' Clearing the URL unloads the movie from the control once the file has been written.
        AxQTControl1.URL = ""
        BuildTextTrackFromChapGrid = strStreamFileName
    End Function

    ''' <summary>
    ''' Writes chapters in numbered NAME=VALUE form. The parameter hides the form's MyOutputFileName
    ''' field inside this function. An empty argument sends the output to the temp folder as
    ''' chaptertext.chap.
    ''' </summary>
    Private Function BuildMP4TextTrackFromChapGrid(ByVal MyOutputFileName As String) As String

        'This makes the text track for MP4 out of the chapter gridview rather than the way
        'it does it for QT which is a bit more automatic and reconstructs it from the file

        Dim IntTotalMovieTime As Long = 0
        Dim intTEXTTrackDuration As Integer
        Dim strStreamFileName As String
        Dim StrFileItem As String
        Dim MyFileInfo As System.IO.FileInfo
        Dim MyQTUtils As New QTUtils
        Dim ChapCount As Integer

        intTEXTTrackDuration = 1000

        ' Unlike the QTtext builder, there is no check for an empty chapter grid. With zero rows
        ' an empty file is still written and its path returned.
        If InputFilesGridView.Rows.Count = 0 Then
            'there are no movies to write to - can't build text track
            BuildMP4TextTrackFromChapGrid = ""
            Exit Function
        End If

        'first use a QTOControl to get Sample name and make sure it exists
        On Error Resume Next
        AxQTControl1.URL = CStr(InputFilesGridView.Rows(0).Cells(IFDGVFileNameIndex).Value)
        If AxQTControl1.URL.ToLower <> InputFilesGridView.Rows(0).Cells(IFDGVFileNameIndex).Value.ToString.ToLower Then
            AxQTControl1.URL = ""
            AxQTControl1.URL = CStr(InputFilesGridView.Rows(0).Cells(IFDGVFileNameIndex).Value)
        End If
        If AxQTControl1.Movie Is Nothing Then
            BuildMP4TextTrackFromChapGrid = ""
            Exit Function
        End If

        Dim StrStreamOutput As String
        StrStreamOutput = ""
        ChapCount = 0
        For Each MyRow As DataGridViewRow In ChaptersGridView.Rows
            'build chapterdata for this chapter
            'increment cound and index to specify record number
            ChapCount = ChapCount + 1
            ' Keys are zero-padded to four digits, so the 12th chapter becomes CHAPTER0012= with
            ' its start time and CHAPTER0012NAME= with its title.
            StrStreamOutput = StrStreamOutput & "CHAPTER" & ChapCount.ToString("0000") & "="
            StrStreamOutput = StrStreamOutput & MyRow.Cells(CDGVStartTimeIndex).Value & ControlChars.CrLf
            StrStreamOutput = StrStreamOutput & "CHAPTER" & ChapCount.ToString("0000") & "NAME="
            StrStreamOutput = StrStreamOutput & MyRow.Cells(CDGVChapterNameIndex).Value
            StrStreamOutput = StrStreamOutput & ControlChars.CrLf
            If AxQTControl1.Movie.SelectionDuration = 0 Then
                IntTotalMovieTime = IntTotalMovieTime + AxQTControl1.Movie.Duration
            Else
                IntTotalMovieTime = IntTotalMovieTime + AxQTControl1.Movie.SelectionDuration
            End If
        Next

        StrFileItem = CStr(InputFilesGridView.Rows(0).Cells(IFDGVFileNameIndex).Value)
        MyFileInfo = My.Computer.FileSystem.GetFileInfo(StrFileItem)
        'Constants Edit
        If MyOutputFileName = String.Empty Then
            strStreamFileName = MyTempDir & "chaptertext.chap"
        Else
            strStreamFileName = MyOutputFileName
        End If

        Dim sw As StreamWriter
        Err.Clear()
        sw = File.CreateText(strStreamFileName)
        sw.Write(StrStreamOutput)
        sw.Close()
        Dim WriteFailed As Boolean = (Err.Number <> 0)
        ' Unloads the movie after writing, the same as the QTtext builder, so the control is left
        ' empty for its next use.
        AxQTControl1.URL = ""
        If WriteFailed Then
            BuildMP4TextTrackFromChapGrid = ""
            Exit Function
        End If
        BuildMP4TextTrackFromChapGrid = strStreamFileName
    End Function

End Class
