Imports System.IO
Imports System.Xml
Imports QTOLibrary
Imports File = System.IO.File


Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Clears the form, then streams the project XML one node at a time into the grids, chapter
    ''' combo and metadata boxes. Element nodes set the current element name, and text or CDATA
    ''' nodes are routed by the last section element seen. After the read it shows warnings, reloads
    ''' the player from the first input file and records the file as the opened project. The
    ''' returned string is a trace of every value read, or only an error message if an exception
    ''' escaped.
    ''' </summary>
    Public Function ReadProjectXML(ByVal sFileName As String) As String

        ' Purpose:    This Function reads all XML Project data under a specific file node
        '             And puts values into form/UI variables.

        ' Accepts: Project File to be opened as sFileName String

        ' Returns:  Any Error data if there was a problem.

        Dim myError As String
        Dim xmlnode As XmlTextReader = Nothing

        ' Any exception thrown inside this block, including a failed string-to-number conversion
        ' of a value, skips the rest of the read and reaches the Catch at the end.
        Try
            Cursor = Cursors.WaitCursor

            ' Clearing first leaves the grids empty, so rows added below follow the order of the
            ' file and chapter Number n can address grid row n-1.
            ClearAll()

            ' The trace starts as the file name, and each value read adds a line. For example,
            ' "C:\P\a.cvp" becomes "C:\P\a.cvp" & vbCrLf & "FileNum = 1" after the first input
            ' file number.
            myError = sFileName

            ' This folder is the fallback location for input files and chapter images whose stored
            ' paths no longer exist.
            Dim ProjectPath As String = My.Computer.FileSystem.GetParentPath(sFileName)  ' Get the project file's folder.

            xmlnode = New XmlTextReader(sFileName)
            ' With no resolver, external DTDs and entities referenced by the project file are not
            ' fetched.
            xmlnode.XmlResolver = Nothing
            Dim sElement As String = ""
            Dim sParentElement As String = ""
            ' Holds the five fields of the current input file record (number, name, length, audio
            ' length, MD5). It is reused for every record, so a field missing from a record keeps
            ' the previous record's value.
            Dim sInputFileRow(4) As String
            ' Holds the eight fields of the current chapter record. It is reused across chapters
            ' in the same way as the input file row.
            Dim sChapterDataRow(7) As String
            ' Running sum of every input file's Length, later converted to a timecode with the
            ' movie timescale.
            Dim movieduration As Long = 0
            ' Stays 1.0 when the file has no version element, which turns off the count checks
            ' after the loop.
            Dim myversion As Double = 1.0
            Dim nInputFileCount As Integer = 0
            Dim nChaptersCount As Integer = 0
            Dim ChapImageMissingList As String = ""
            ' Collects the names of input files whose current MD5 differs from the stored value.
            ' These are reported after the read rather than stopping it.
            Dim sInputFilesMD5Failed As New ArrayList

            ' Loop through the document.

            While (xmlnode.Read())
                ' Get element header
                If (xmlnode.NodeType = XmlNodeType.Element) Then
                    ' Every element updates sElement, but sParentElement only changes at the four
                    ' section elements. Child names are therefore read in the context of the last
                    ' section that was opened.
                    sElement = xmlnode.Name
                    ' Check for the version.
                    If sElement = "Chapter_and_Verse_Version" Then
                        sParentElement = sElement

                    ElseIf sElement = "Chapter_and_Verse_InputFiles" Then
                        sParentElement = sElement

                    ElseIf sElement = "Chapter_and_Verse_Chapters" Then
                        sParentElement = sElement

                    ElseIf sElement = "Chapter_and_Verse_Metadata" Then
                        sParentElement = sElement

                    End If
                    ' Get other readings.
                Else
                    ' Whitespace between elements is a different node type, so only real values
                    ' reach the section handlers.
                    If (xmlnode.NodeType = XmlNodeType.Text) Or (xmlnode.NodeType = XmlNodeType.CDATA) Then
                        Dim elementValue As String = xmlnode.Value
                        myError = myError & vbCrLf & sElement & " = " & elementValue
                        If sParentElement = "Chapter_and_Verse_Version" Then
                            ' The text is converted implicitly to Double, and a non-numeric
                            ' version throws and ends the read.
                            myversion = elementValue

                        ElseIf sParentElement = "Chapter_and_Verse_InputFiles" Then
                            Select Case sElement

                                Case "InputFilesCount"
                                    ' The declared count is compared with the rows actually added,
                                    ' but only for version 1.4 and later.
                                    nInputFileCount = elementValue

                                Case "FileNum"
                                    sInputFileRow(0) = elementValue

                                Case "FileName"
                                    sInputFileRow(1) = elementValue

                                Case "Length"
                                    sInputFileRow(2) = elementValue
                                    ' For example, inputs with Length 600 and 1200 give
                                    ' movieduration = 1800. CInt throws on non-integer text.
                                    movieduration = movieduration + CInt(elementValue)

                                Case "AudioLength"
                                    sInputFileRow(3) = elementValue

                                Case "MD5"

                                    ' MD5 closes an input file record, so it must follow FileNum,
                                    ' FileName, Length and AudioLength in the file. The row is
                                    ' built from whatever those fields hold at this point.
                                    sInputFileRow(4) = elementValue
                                    ' Test to be sure Movie file exists.
                                    ' If Not, check for existence of the file in the
                                    ' Project directory and point to it there.
                                    If Not File.Exists(sInputFileRow(1)) Then
                                        Dim myPath As String = ""
                                        ' Example: project "D:\Proj\b.cvp" and stored name
                                        ' "C:\Old\clip.m4v" give "D:\Proj" joined with "clip.m4v" =
                                        ' "D:\Proj\clip.m4v". The stored path is replaced only if
                                        ' this file exists.
                                        myPath = Path.Combine(ProjectPath, Path.GetFileName(sInputFileRow(1)))
                                        If File.Exists(myPath) Then
                                            sInputFileRow(1) = myPath
                                        End If
                                    End If
                                    If File.Exists(sInputFileRow(1)) Then
                                        ' Only the first four fields become grid cells, in column
                                        ' order. The MD5 is used for the check below and is not
                                        ' shown.
                                        Dim sAddInputFileRow(3) As String
                                        sAddInputFileRow(0) = sInputFileRow(0)
                                        sAddInputFileRow(1) = sInputFileRow(1)
                                        sAddInputFileRow(2) = sInputFileRow(2)
                                        sAddInputFileRow(3) = sInputFileRow(3)
                                        Dim sFullFileRow() As String = sAddInputFileRow
                                        ' Rows.Add takes the string array as its cell values, one
                                        ' element per column.
                                        InputFilesGridView.Rows.Add(sFullFileRow)
                                        ' Testing MD5
                                        If MD5CalcFile(sInputFileRow(1)) <> sInputFileRow(4) Then
                                            sInputFilesMD5Failed.Add(Path.GetFileName(sInputFileRow(1)))
                                        End If

                                    Else
                                        ' This should never happen.
                                        StatusBarLabel.Text = "Error: Input File Not Found"
                                        ' Lets the status text repaint before the modal message
                                        ' box blocks the UI thread.
                                        Application.DoEvents()
                                        Dim sMessage As String = "An input file in the project list was not found." & vbCrLf & vbCrLf
                                        sMessage = sMessage & sInputFileRow(1) & vbCrLf & vbCrLf
                                        sMessage = sMessage & "Reading of project data will be aborted."
                                        MessageBoxEx.MyMsgBox(sMessage, MsgBoxStyle.Critical, "Project File Error")
                                        ' Stops the read at the first input file that cannot be
                                        ' found in either place. The reader is closed, everything
                                        ' loaded so far is cleared, and the trace is returned.
                                        ' OpenedProjectFile is not set on this path.
                                        xmlnode.Close()
                                        ClearAll()
                                        Cursor = Cursors.Default
                                        StatusBarLabel.Text = "Ready"
                                        Application.DoEvents()
                                        Return myError
                                    End If
                            End Select
                        ElseIf sParentElement = "Chapter_and_Verse_Chapters" Then
                            Select Case sElement
                                Case "ChaptersCount"
                                    ' Used only by the version 1.4 count check after the loop.
                                    nChaptersCount = elementValue

                                Case "Number"
                                    sChapterDataRow(0) = elementValue

                                Case "StartTime"
                                    sChapterDataRow(1) = elementValue

                                Case "ChapterName"
                                    sChapterDataRow(2) = elementValue

                                Case "ChapterType"
                                    sChapterDataRow(3) = elementValue

                                Case "Sequence"
                                    sChapterDataRow(4) = elementValue

                                    ' Sequence closes the core chapter fields, so the grid row is
                                    ' added here from StartTime, ChapterName, ChapterType and
                                    ' Sequence. Number is not passed and only serves to address
                                    ' the row later.
                                    AddChapterToGridView(sChapterDataRow(1), sChapterDataRow(2), sChapterDataRow(3), sChapterDataRow(4), True, "", "")

                                    ' The combo gets one entry per chapter in file order, so its
                                    ' first entry is the first chapter.
                                    PlayerChapterListComboBox.Items.Add(sChapterDataRow(2))

                                Case "SetValue"

                                    ' Chapter grid includes Set Value and Special
                                    ' Prefix, but these are specified AFTER the Sequence is selected.
                                    sChapterDataRow(5) = elementValue

                                    ' SetValue, SpecialPrefix and ImageFileName arrive after
                                    ' Sequence and patch the row that already exists. Number is
                                    ' 1-based, so Number "3" gives "3" - 1 = 2 and updates row
                                    ' index 2.
                                    ChaptersGridView.Rows(CInt(sChapterDataRow(0) - 1)).Cells(CDGVSetValueIndex).Value = sChapterDataRow(5)

                                Case "SpecialPrefix"

                                    sChapterDataRow(6) = elementValue

                                    ChaptersGridView.Rows(CInt(sChapterDataRow(0) - 1)).Cells(CDGVSpecialPrefixIndex).Value = sChapterDataRow(6)

                                Case "ImageFileName"
                                    ' Note that the file name of the image is stored here in the CVP file.
                                    sChapterDataRow(7) = elementValue

                                    ' Image problems are handled here so one bad image does not
                                    ' end the rest of the read.
                                    Try
                                        If Not File.Exists(sChapterDataRow(7)) Then
                                            Dim myFilename As String = ""
                                            ' Same project-folder fallback as for input files.
                                            ' Example: "C:\Old\ch1.png" in a project at "D:\Proj"
                                            ' becomes "D:\Proj\ch1.png" if that file exists.
                                            myFilename = Path.Combine(ProjectPath, Path.GetFileName(sChapterDataRow(7)))
                                            If File.Exists(myFilename) Then
                                                sChapterDataRow(7) = myFilename
                                            End If
                                        End If

                                        If File.Exists(sChapterDataRow(7)) Then
                                            Dim myimagethumbnail As Bitmap
                                            Dim myisValid As Boolean = False
                                            ' Builds a 50 by 50 thumbnail on the configured
                                            ' background colour. The grid cells are filled only
                                            ' when myisValid comes back True from this call.
                                            myimagethumbnail = PrepChapterImage(sChapterDataRow(7), 50, 50, My.Settings.ChapterImageBackColor, myisValid)
                                            If myisValid Then
                                                ' The full image path is stored in its own column
                                                ' next to the thumbnail.
                                                ChaptersGridView.Rows(CInt(sChapterDataRow(0) - 1)).Cells(CDGVImageFileNameIndex).Value = sChapterDataRow(7)

                                                ' Set the column and row size.
                                                ChaptersGridView.Columns(CDGVChapterImageIndex).Width = 50
                                                ' The row height matches the 50-pixel thumbnail so
                                                ' the image is not clipped.
                                                ChaptersGridView.Rows(CInt(sChapterDataRow(0) - 1)).Height = 50

                                                ChaptersGridView.Rows(CInt(sChapterDataRow(0) - 1)).Cells(CDGVChapterImageIndex).Value = myimagethumbnail
                                            Else
                                                ' Files that exist but do not give a valid image are
                                                ' listed together with missing files, one name per
                                                ' line.
                                                ChapImageMissingList = ChapImageMissingList & Path.GetFileName(sChapterDataRow(7)) & vbCrLf
                                            End If
                                        Else
                                            ChapImageMissingList = ChapImageMissingList & Path.GetFileName(sChapterDataRow(7)) & vbCrLf
                                        End If
                                    Catch excep As OutOfMemoryException
                                        Dim sMessage As String = "Invalid Image"
                                        MessageBoxEx.MyMsgBox(sMessage, MsgBoxStyle.Exclamation, "Chapter Image Error")
                                        Cursor = Cursors.Default
                                    End Try
                            End Select
                        ElseIf sParentElement = "Chapter_and_Verse_Metadata" Then
                            Select Case sElement
                                Case "Name"
                                    NameTextBox.Text = elementValue

                                Case "Artist"
                                    ArtistTextBox.Text = elementValue

                                Case "Album"
                                    AlbumTextBox.Text = elementValue

                                Case "Composer"
                                    ComposerTextBox.Text = elementValue

                                Case "Comments"
                                    CommentsTextBox.Text = elementValue

                                Case "AlbumArtist"

                                    AlbumArtistTextBox.Text = elementValue

                                Case "Grouping"
                                    GroupingTextBox.Text = elementValue

                                Case "Copyright"
                                    CopyrightTextBox.Text = elementValue

                                Case "Genre"
                                    GenreComboBox.Text = elementValue

                                Case "Year"
                                    YearTextBox.Text = elementValue

                                Case "TrackN"
                                    TrackNTextBox.Text = elementValue

                                Case "TrackM"
                                    TrackMTextBox.Text = elementValue

                                Case "DiscN"
                                    DiscNTextBox.Text = elementValue

                                Case "DiscM"
                                    DiscMTextBox.Text = elementValue

                                Case "CoverArt"

                                    ' COVER ART
                                    ' Retrieve image from XML (Base 64 text string)
                                    ' Perform only If there's an image In the base 64 text string.
                                    If elementValue <> String.Empty Then
                                        Dim MyCoverArtFilename As String = ""
                                        ' Write the Base64 text String back to a file in the temporary folder.
                                        MyCoverArtFilename = CStr(MyTempDir & My.Settings.ExtractedArtworkFilename)

                                        ' The file is written in the temporary folder, and
                                        ' LoadArtwork then displays it from there. Invalid Base64
                                        ' makes FromBase64String throw a FormatException, which
                                        ' ends the whole read through the outer Catch.
                                        Dim myimagetxt = Convert.FromBase64String(elementValue)
                                        Dim mycstream As New FileStream(MyCoverArtFilename, FileMode.Create, FileAccess.ReadWrite, FileShare.Read)
                                        Dim myoutwriter As New BinaryWriter(mycstream)
                                        myoutwriter.Write(myimagetxt)
                                        myoutwriter.Flush()
                                        ' Closing the writer also closes the FileStream, so the
                                        ' bytes are on disk and the file is released before
                                        ' LoadArtwork opens it.
                                        myoutwriter.Close()

                                        ' Display the extracted image.
                                        LoadArtwork(MyCoverArtFilename)

                                    End If

                            End Select

                            ' Reset the sElement.
                            sElement = ""
                        End If
                    End If
                End If
            End While
            ' Close the source file.
            xmlnode.Close()
            ' One combined message covers all chapter images that were skipped. The chapters
            ' themselves stay loaded.
            If ChapImageMissingList <> String.Empty Then
                Dim sMessage As String = "The following chapter image files were not found" & vbCrLf
                sMessage = sMessage & "or were invalid." & vbCrLf
                sMessage = sMessage & vbCrLf
                sMessage = sMessage & ChapImageMissingList
                sMessage = sMessage & vbCrLf
                sMessage = sMessage & "All other valid project data has been read."
                MessageBoxEx.MyMsgBox(sMessage, MsgBoxStyle.Exclamation, "Chapter Image Error")
            End If

            ' Files older than 1.4 carry no counts, and comparing against zero would always raise
            ' these errors.
            If myversion >= 1.4 Then
                ' Rows are added only for input files found on disk, so a count mismatch here
                ' means the file's records disagree with its own count.
                If InputFilesGridView.RowCount <> nInputFileCount Then
                    Dim sMessage As String = "The total number of input files specified in the" & vbCrLf
                    sMessage = sMessage & "project file does not agree with the data read." & vbCrLf & vbCrLf
                    sMessage = sMessage & "Files specified = " & nInputFileCount.ToString & vbCrLf
                    sMessage = sMessage & "Files read = " & InputFilesGridView.RowCount.ToString & vbCrLf & vbCrLf
                    sMessage = sMessage & "The project data may have been edited manually"
                    sMessage = sMessage & "or it may be corrupt"
                    MessageBoxEx.MyMsgBox(sMessage, MsgBoxStyle.Critical, "Project File Error")
                End If
                If ChaptersGridView.RowCount <> nChaptersCount Then
                    Dim sMessage As String = "The total number of chapters specified in the" & vbCrLf
                    sMessage = sMessage & "project file does not agree with the data read." & vbCrLf & vbCrLf
                    sMessage = sMessage & "Chapters specified = " & nChaptersCount.ToString & vbCrLf
                    sMessage = sMessage & "Chapters read = " & ChaptersGridView.RowCount.ToString & vbCrLf & vbCrLf
                    sMessage = sMessage & "The project data may have been edited manually"
                    sMessage = sMessage & "or it may be corrupt"
                    MessageBoxEx.MyMsgBox(sMessage, MsgBoxStyle.Critical, "Project File Error")
                End If
            End If

            ' Warn if any input files changed since project file was created.
            If sInputFilesMD5Failed.Count > 0 Then
                ' Lists each changed file on its own line. Opening continues.
                Dim sMessage As String = "The following Input files in the project list have been" & vbCrLf
                sMessage = sMessage & "modified, since the project file was created." & vbCrLf
                sMessage = sMessage & vbCrLf
                For Each myFile As String In sInputFilesMD5Failed
                    sMessage = sMessage & myFile & vbCrLf
                Next
                sMessage = sMessage & vbCrLf
                sMessage = sMessage & "Stability of the project cannot be guaranteed." & vbCrLf
                MessageBoxEx.MyMsgBox(sMessage, MsgBoxStyle.Exclamation, "Project File Warning")
            End If

            ' The first input file sets the movie and audio variables, including MoviesTimescale.
            ' This call has to come before the conversion below, which uses that timescale.
            If InputFilesGridView.RowCount > 0 Then
                SetMovieAudioPublicVariables(CStr(InputFilesGridView.Rows(0).Cells(IFDGVFileNameIndex).Value))
            End If
            TotalMovieLength = movieduration
            ' The summed input lengths are converted to a timecode with the timescale just read
            ' from the first file.
            TotalMovieDuration = GetTimeCodeFromLength(movieduration, MoviesTimescale)
            ' Only the first eight characters of the timecode are shown on the label.
            TotalTimeLabel.Text = TotalMovieDuration.Substring(0, 8)

            ' Shows the first chapter in the player's chapter list.
            If PlayerChapterListComboBox.Items.Count > 0 Then
                PlayerChapterListComboBox.SelectedIndex = 0
            End If
            EnablePlayer()
            PlayerTrackBar.Enabled = True

            ' The inputFilesGridView Selects a single row as soon as it gets rows
            ' inserted to initialize the movie with the first item in the list.  However,
            ' When a Project is opened, We need to re-initialize the movie player
            ' based on the first item in the opened project.  And then, we need to
            ' view the project from the beginning of the list, not the end.
            If InputFilesGridView.RowCount > 0 Then
                ' Row insertion leaves the grid scrolled to the end, so scrolling to row 0 shows
                ' the project from its first file.
                InputFilesGridView.FirstDisplayedScrollingRowIndex = 0
                ' Turning MultiSelect off and back on drops any selection left over from adding
                ' rows, so only row 0 ends up selected.
                InputFilesGridView.MultiSelect = False
                InputFilesGridView.MultiSelect = True
                InputFilesGridView.CurrentCell = InputFilesGridView.Rows(0).Cells(IFDGVFileNameIndex)
                InputFilesGridView.Rows(0).Selected = True
            End If

            ' Likewise, the ChaptersGridView is left scrolled to the end of the list which is
            ' fine for making additions to the list, but for viewing, we want to see the entire
            ' list at once.
            If ChaptersGridView.RowCount > 0 Then
                ChaptersGridView.FirstDisplayedScrollingRowIndex = 0
                ChaptersGridView.MultiSelect = False
                ChaptersGridView.MultiSelect = True
                ' Makes the first chapter's start time the current cell, with the view at the top
                ' of the list.
                ChaptersGridView.CurrentCell = ChaptersGridView.Rows(0).Cells(CDGVStartTimeIndex)
                ChaptersGridView.Rows(0).Selected = True
            End If

            ResizeInputFileColumns()
            ResizeChapterColumns()

            ' Recorded only on the successful path. A later Save writes back to this path without
            ' showing a dialog.
            OpenedProjectFile = sFileName

            ' The window title shows the project file name without its extension.
            Me.Text = "Chapter and Verse - " & Path.GetFileNameWithoutExtension(sFileName)

            ' Rebuild the Quicktime Chapter List module.
            BuildQuickTimeBook()

            Cursor = Cursors.Default

        Catch ex As Exception
            ' The trace is replaced, so on failure the caller gets only this message.
            myError = "The following error occurred: " & ex.Message
            If xmlnode IsNot Nothing Then xmlnode.Close()
            Cursor = Cursors.Default
        End Try

        ' Return errors, if any.
        Return myError

    End Function


    ''' <summary>
    ''' Returns True when any metadata box has text, either grid has rows, or artwork is set. Save,
    ''' Save As and the unsaved-changes prompt all use it to decide whether there is anything to
    ''' save.
    ''' </summary>
    Private Function ProjectDataExists() As Boolean

        ' This procedure checks for the existence of 
        ' values in all data sets.  This can be used to ensure data is present.
        ProjectDataExists = False
        ' Uses Or, so every condition is evaluated. One non-empty field is enough to return True.
        If (NameTextBox.Text <> String.Empty) Or (ArtistTextBox.Text <> String.Empty) Or
                (AlbumTextBox.Text <> String.Empty) Or (ComposerTextBox.Text <> String.Empty) Or
                (CommentsTextBox.Text <> String.Empty) Or (AlbumArtistTextBox.Text <> String.Empty) Or
                (GroupingTextBox.Text <> String.Empty) Or (CopyrightTextBox.Text <> String.Empty) Or
                (GenreComboBox.Text <> String.Empty) Or (YearTextBox.Text <> String.Empty) Or
                (TrackMTextBox.Text <> String.Empty) Or (TrackNTextBox.Text <> String.Empty) Or
                (DiscMTextBox.Text <> String.Empty) Or (DiscNTextBox.Text <> String.Empty) Or
                (InputFilesGridView.RowCount > 0) Or (ChaptersGridView.RowCount > 0) Or
                (MyImageFileName <> String.Empty) Then ProjectDataExists = True

        ' //////////////////////////////////////////////////////////////////////////////////////////
        ' 
        ' GENERAL PROJECT DATA WRITE - XML
        ' 
        ' //////////////////////////////////////////////////////////////////////////////////////////

    End Function

    ''' <summary>
    ''' The menu item and the toolbar button share one save path.
    ''' </summary>
    Private Sub SaveProjectFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles SaveProjectFileToolStripMenuItem.Click, SaveProjectToolStripButton.Click
        ' The Boolean result is not used by this handler.
        SaveProjectFile()
    End Sub

    ' Saves the current project file. If opened project, uses that filename,
    ' if project not already opened, then prompts for filename/path usually
    ' a default filename or provided filename.
    Private Function SaveProjectFile() As Boolean

        ' Stays False unless a project file is actually written, and callers such as
        ' HandleDirtyProject rely on this to tell a save from a cancelled dialog.
        SaveProjectFile = False

        ' With nothing to save, no dialog appears, and the user gets an information message
        ' instead.
        If ProjectDataExists() Then
            ' User has never opened or saved this project before, so ask for location.
            If OpenedProjectFile = String.Empty Then
                ' The start folder for the dialog depends on the setting: either the last folder
                ' used or a fixed initial folder.
                If My.Settings.TrackLastUsedInputDirectory = True Then
                    SaveFileDialog1.InitialDirectory = My.Settings.LastUsedInputDirectory
                Else
                    SaveFileDialog1.InitialDirectory = My.Settings.InitialInputDirectory
                End If

                ' The pattern *.cvp* matches any extension that starts with cvp.
                SaveFileDialog1.Filter = "Project files (*.cvp*)|*.cvp*|All files (*.*)|*.*"
                SaveFileDialog1.FilterIndex = 1
                SaveFileDialog1.RestoreDirectory = True
                ' The default file name comes from the project Name box. For example, a Name that
                ' cleans to "MyBook" gives "MyBook.cvp", and an empty cleaned name gives
                ' "MyProject.cvp".
                Dim myCleanFilename As String = CleanFilename(NameTextBox.Text)
                If myCleanFilename <> "" Then
                    SaveFileDialog1.FileName = myCleanFilename & ".cvp"
                Else
                    SaveFileDialog1.FileName = "MyProject.cvp"
                End If

                SaveFileDialog1.Title = "Save Project"
                SaveFileDialog1.DefaultExt = "cvp"

                Dim myresult As DialogResult = SaveFileDialog1.ShowDialog(Me)
                If myresult = Windows.Forms.DialogResult.OK Then
                    ' WriteProjectXML returns "" once the file is written, and otherwise the
                    ' error it has shown; the project then stays unsaved.
                    Dim mystring As String = WriteProjectXML(SaveFileDialog1.FileName)
                    If mystring = "" Then
                        SaveProjectFile = True
                        ProjectDirty = False
                    End If
                End If

            Else

                ' Saves the project at the same location as opened.
                ' User has opened or saved his project before,
                ' so save it to the filename and path used before.
                StatusBarLabel.Text = "Status:  Saving Project"
                Application.DoEvents()
                ' Writes straight to the opened path, with no dialog.
                Dim myString As String = WriteProjectXML(OpenedProjectFile)
                Delay(0.2)
                StatusBarLabel.Text = "Ready"
                Application.DoEvents()
                If myString = "" Then
                    SaveProjectFile = True
                    ' Clearing the flag means the next open or close does not ask about unsaved
                    ' changes.
                    ProjectDirty = False
                End If

            End If

        Else

            ' Shown when ProjectDataExists finds nothing.
            Dim sMessage As String = "No Project Data to Save." & vbCrLf

            MessageBoxEx.MyMsgBox(sMessage, MsgBoxStyle.Information + MsgBoxStyle.OkOnly,
                                        "Project Save Error")

        End If

    End Function

    ''' <summary>
    ''' The Save As menu item and toolbar button share this handler.
    ''' </summary>
    Private Sub SaveProjectAsFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles SaveProjectAsToolStripMenuItem.Click, SaveProjectAsToolStripButton.Click
        SaveProjectAsFile()
    End Sub

    ''' <summary>
    ''' Always shows the dialog and returns True only when the user confirms and the file is
    ''' written. Unlike SaveProjectFile, it also adds the file to the recent list and marks a
    ''' project as open.
    ''' </summary>
    Private Function SaveProjectAsFile() As Boolean

        ' This procedure saves the current project file. If opened project, uses 
        ' that filename,	If project not already opened, then prompts for filename/path usually
        ' a default filename.

        SaveProjectAsFile = False

        If ProjectDataExists() = True Then
            ' Both conditions are evaluated, so File.Exists also runs on an empty path and returns
            ' False there.
            If (OpenedProjectFile <> String.Empty) And (File.Exists(OpenedProjectFile) = True) Then
                ' A project has opened or was been saved, so start the
                ' save as dialog box located at previously used project path.
                SaveFileDialog1.InitialDirectory = Path.GetDirectoryName(OpenedProjectFile)
                ' Starts the dialog at the current project's folder and name, so accepting the
                ' defaults overwrites the same file.
                SaveFileDialog1.FileName = Path.GetFileName(OpenedProjectFile)
            Else


                If My.Settings.TrackLastUsedInputDirectory = True Then
                    SaveFileDialog1.InitialDirectory = My.Settings.LastUsedInputDirectory
                Else
                    SaveFileDialog1.InitialDirectory = My.Settings.InitialInputDirectory
                End If
                ' Same default name rule as in SaveProjectFile, such as "MyProject.cvp" when the
                ' Name box cleans to empty.
                Dim myCleanFilename As String = CleanFilename(NameTextBox.Text)
                If myCleanFilename <> "" Then
                    SaveFileDialog1.FileName = myCleanFilename & ".cvp"
                Else
                    SaveFileDialog1.FileName = "MyProject.cvp"
                End If
            End If
            SaveFileDialog1.Filter = "Project files (*.cvp*)|*.cvp*|All files (*.*)|*.*"
            SaveFileDialog1.FilterIndex = 1
            SaveFileDialog1.RestoreDirectory = True
            SaveFileDialog1.Title = "Save Project As"
            SaveFileDialog1.DefaultExt = "cvp"

            Dim myresult As DialogResult = SaveFileDialog1.ShowDialog(Me)
            If myresult = Windows.Forms.DialogResult.OK Then
                ' Added to the recent list before it is written.
                theMRUList.Add(SaveFileDialog1.FileName)
                Dim mystring As String = WriteProjectXML(SaveFileDialog1.FileName)
                If mystring = "" Then
                    SaveProjectAsFile = True
                    ' Marks a project as open, so a later unsaved-changes prompt saves through
                    ' SaveProjectFile instead of asking for a location again.
                    ExistingProjectOpen = True
                    ' Used in the save prompt. For example, "Book.cvp" gives: the "Book" project.
                    CurrentProjectName = "the """ & Path.GetFileNameWithoutExtension(SaveFileDialog1.FileName) & """ project"
                    ProjectDirty = False
                End If
            End If
        Else
            Dim sMessage As String = "No Project Data to Save." & vbCrLf

            MessageBoxEx.MyMsgBox(sMessage, MsgBoxStyle.Information + MsgBoxStyle.OkOnly,
                                        "Project Save Error")
        End If

    End Function

    Private Sub OpenProjectFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles OpenProjectFileToolStripMenuItem.Click, OpenProjectToolStripButton.Click
        ' Opening is ignored while an auto build is running.
        If AutoBuildInProcess = True Then
            Exit Sub
        End If
        ' This procedure opens a project save file.
        ' User is asked if current project needs saving.

        ' Check for unsaved project data.
        Dim Okfordirty As Boolean = True
        If ProjectDirty = True Then
            ' Returns False if the user cancels, and then no open dialog is shown.
            Okfordirty = HandleDirtyProject()
        End If
        If Okfordirty = True Then
            If My.Settings.TrackLastUsedInputDirectory = True Then
                OpenFileDialog1.InitialDirectory = My.Settings.LastUsedInputDirectory
            Else
                OpenFileDialog1.InitialDirectory = My.Settings.InitialInputDirectory
            End If

            ' Multiselect is off, so FileName holds exactly one path after OK.
            OpenFileDialog1.Filter = "Project files (*.cvp)|*.cvp*|All files (*.*)|*.*"
            OpenFileDialog1.FilterIndex = 1
            OpenFileDialog1.RestoreDirectory = True
            OpenFileDialog1.Multiselect = False
            OpenFileDialog1.FileName = ""
            OpenFileDialog1.Title = "Select CVP File to Import Project data From"
            Dim myDlgResult As DialogResult = OpenFileDialog1.ShowDialog(Me)
            If myDlgResult = Windows.Forms.DialogResult.OK Then
                ' The save question was already answered above, so it is not asked again.
                ProjectDirty = False
                ' Opening is passed to OpenProject, the same path a recent-list click takes.
                OpenProject(OpenFileDialog1.FileName)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs both from the open dialog and from a recent-list click. A path that no longer exists is
    ''' dropped from the recent list instead of being opened.
    ''' </summary>
    Public Sub OpenProject(ByVal MyFile As String) Handles theMRUList.mru_click
        ' This procedure actually opens a project savefile.

        If File.Exists(MyFile) Then

            Dim Okfordirty As Boolean = True
            If ProjectDirty = True Then
                ' Answering Cancel to the save prompt leaves the current project untouched.
                Okfordirty = HandleDirtyProject()
            End If
            If Okfordirty = True Then

                Cursor = Cursors.WaitCursor

                ' Any project data is Dirty, so lock the interface until it is
                ' confirmed that project is saved And a new project has been 
                ' opened to restore the interface.
                LockInterface()
                ' The interface is locked and the cell colours reset before ReadProjectXML clears
                ' and refills the grids.
                SetFixedCellColors()

                ' Set MRU List
                theMRUList.Add(MyFile)

                ' ///////////////////////////////////////////////////////////////////////////////////////////////////////////////
                ' 
                ' PROJECT DATA READ - XML
                ' 
                ' ///////////////////////////////////////////////////////////////////////////////////////////////////////////////

                Dim myError As String = ReadProjectXML(MyFile)
                Dim myReadFailed As Boolean = myError.StartsWith("The following error occurred: ")
                If myReadFailed Then
                    MessageBoxEx.MyMsgBox(myError, MsgBoxStyle.Critical, "Project File Error")
                    ClearAll()
                End If

                ' Switch to the input files tab.
                TabControlEX1.SelectTab(InputFilesTab)

                ' The next open or save dialog starts in this project's folder when last-folder
                ' tracking is on.
                My.Settings.LastUsedInputDirectory = My.Computer.FileSystem.GetParentPath(MyFile)

                ' Note that this procedure unlocks all interface elements because 
                ' it assumes a project is opened.
                If Not myReadFailed Then
                    ExistingProjectOpen = True
                    ' For example, "D:\Proj\Book.cvp" gives the "Book" project, which appears in the
                    ' save prompt.
                    CurrentProjectName = "the """ & Path.GetFileNameWithoutExtension(MyFile) & """ project"
                End If

                ' The loaded state counts as saved, even though reading the file added rows and
                ' set values.
                ProjectDirty = False

                ' Unlocked whether or not ReadProjectXML succeeded.
                UnlockInterface()

                Cursor = Cursors.Default
            End If
        Else
            ' File doesn't exist need to remove from MRU and not proceed.
            theMRUList.Remove(MyFile)
        End If
    End Sub

    ' This procedure asks user whether or not project needs to be saved.  Also, handles
    ' the case where a project has never been saved before saving for the first time.
    Private Function HandleDirtyProject() As Boolean

        ' Returns True when the caller may go on (after a save, after No, or when there is no
        ' data) and False on Cancel or when the save dialog is dismissed.
        If ProjectDataExists() = True Then
            Dim sMessage As String = "Do you want to save the changes you made to" & vbCrLf
            sMessage = sMessage & CurrentProjectName & "?"
            ' Yes saves, No discards, and any other answer cancels.
            Dim myresult As MsgBoxResult = MessageBoxEx.MyMsgBoxYNCancel(sMessage, MsgBoxStyle.Question,
                    "Save Modified Project?")
            If myresult = Microsoft.VisualBasic.MsgBoxResult.Yes Then
                HandleDirtyProject = True
                ' An already open project is saved in place, and a new one goes through the Save
                ' As dialog. The result is the save function's result, so dismissing that dialog
                ' also cancels.
                If ExistingProjectOpen = True Then
                    ' project already opened before, so save to existing project file.
                    HandleDirtyProject = SaveProjectFile()
                Else
                    ' project NOT already opened before, so prompt for a SaveAs as if
                    ' the user clicked save as.	Note - up to this point, if a project opened
                    ' and the user started entering data then this block should be entered.
                    HandleDirtyProject = SaveProjectAsFile()
                End If
            ElseIf myresult = Microsoft.VisualBasic.MsgBoxResult.No Then
                HandleDirtyProject = True
            Else
                HandleDirtyProject = False
            End If
        Else
            HandleDirtyProject = True
        End If

    End Function

    ' Loads the given movie into the QuickTime control and sets the public
    ' movie and audio variables from its sound track.
    Private Sub SetMovieAudioPublicVariables(ByVal MyfileName As String)

        ' Any failing statement below is skipped without an error. Values that fail to read keep
        ' their previous contents.
        On Error Resume Next
        AxQTControl1.URL = ""
        AxQTControl1.URL = MyfileName
        ' Stays 0 when no track matches the sound characteristic, and is then passed to libmp4v2
        ' as the track id.
        Dim MyTrackID As Integer
        If AxQTControl1.Movie IsNot Nothing Then
            Dim qtmov As IQTMovie = CType(AxQTControl1.Movie, IQTMovie)
            ' Sets the timescale that ReadProjectXML uses to format the total duration.
            MoviesTimescale = CInt(qtmov.TimeScale)

            'Get quicktime audio values
            For Each qtTrack As QTTrack In qtmov.Tracks
                Dim myTrack As IQTTrack = CType(qtTrack, IQTTrack)

                'Set audio parameters
                'if characteristic sound track
                If myTrack.HasCharacteristic(CType(1700885107, QTTrackCharacteristicsEnum)) _
                        = True Then
                    AudioTrackTimescale = CInt(myTrack.TimeScale)
                    MoviesAudioFormat = myTrack.AudioFormatSummaryString
                    MoviesChannels = CInt(myTrack.AudioChannelCount)
                    ' The QuickTime track id is reused below as the libmp4v2 track id for the same
                    ' file.
                    MyTrackID = myTrack.UniqueID
                    AudioSampleRate = CInt(myTrack.AudioSampleRate)
                    AudioAACFormat = myTrack.Format
                End If
            Next

            ' The movie is unloaded from the control before libmp4v2 opens the same file.
            AxQTControl1.URL = ""
            Dim MP4FileID As Integer = 0
            ' MP4Read returns 0 when the file cannot be read as MP4, and then the bit rate and bit
            ' depth keep their previous values.
            MP4FileID = libmp4v2.MP4Read(MyfileName, 0)
            If MP4FileID <> 0 Then
                AudioAverageBitRate = libmp4v2.MP4GetTrackBitRate(MP4FileID, CUInt(MyTrackID))
                AudioBitDepth = libmp4v2.MP4GetTrackBitDepth(MP4FileID, CUInt(MyTrackID))
            End If
            libmp4v2.MP4Close(MP4FileID)

            ' Sets the global variable used to create the Enc file and pre-load any intended
            ' ratecontrol options based on type of audio in the intended production.
            AudioAverageBitRate = StandardBitrate(CInt(MoviesChannels), AudioAverageBitRate)

            'Get encoding file value
            ReadEncParam(MyfileName)

        End If
        'Clear movie
        AxQTControl1.URL = ""

    End Sub

End Class
