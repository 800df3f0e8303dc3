Imports System.IO
Imports System.Xml
Imports System.Text
Imports System.Security.Cryptography

Partial Public Class MainForm
	Inherits System.Windows.Forms.Form


	''' <summary>
	''' Splits candidate files into accepted rows and rejected ones against the 32-bit duration
	''' limit. The existing rows' AudioLength values are summed and, when the first file's sample
	''' rate is known and differs from AudioTrackTimescale, converted into that rate. Each
	''' candidate's MediaDuration is then added in turn, and a file is accepted only while the
	''' running total stays strictly below Int32.MaxValue (2147483647). ValidFilesToAdd is replaced
	''' only when FileListToAdd has entries; otherwise the caller's list is left as passed.
	''' </summary>
	Private Sub PrepareFileListOnAdd(ByRef FileListToAdd As ArrayList, ByRef ValidFilesToAdd As ArrayList)
		Dim MyResponse As String
		Dim MyFileValidationInfo As FileValidationInfo
		Dim MyFileValidationInfoArray As String()
		Dim TooLongFilesArray As New ArrayList
		Dim ValidFilesArray As New ArrayList
		Dim SampleRate As Integer
		Dim InputFileNumber As Integer
		Dim PreviousAudioFilesLength As Long
		Dim MyRow As Object

		StatusBarLabel.Text = "Status:  Adding files to input file list"

		If FileListToAdd.Count > 0 Then
			' Find out how many files are already in the input file grid view
			InputFileNumber = 1 + InputFilesGridView.RowCount

			' Add up the length of existing files to determine our starting audio length
			PreviousAudioFilesLength = 0
			If InputFilesGridView.RowCount > 0 Then
				For Each MyRow In Me.InputFilesGridView.Rows
					PreviousAudioFilesLength += MyRow.Cells(IFDGVAudioLengthIndex).Value
				Next

				' If necessary convert the length to the sample rate of the first file
				SampleRate = GetFileAudioSampleRate(CStr(InputFilesGridView.Rows(0).Cells(IFDGVFileNameIndex).Value))
				' A rate of zero or less counts as unknown and leaves the total in
				' AudioTrackTimescale units.
				If SampleRate > 0 And SampleRate <> AudioTrackTimescale Then
					PreviousAudioFilesLength = ConvertTimescaleLength(PreviousAudioFilesLength, AudioTrackTimescale, SampleRate)
				End If
			End If

			' Compute the totals
			For Each MyFileValidationInfo In FileListToAdd
				' The duration is added before the test and stays in the total even when the file
				' is rejected, so every later candidate is judged against a total that includes
				' it. Example: an existing total of 2,000,000,000 and candidates of 100,000,000
				' and 50,000,000 give 2,100,000,000 (accepted) and then 2,150,000,000 (rejected).
				PreviousAudioFilesLength = PreviousAudioFilesLength + MyFileValidationInfo.MediaDuration
				If PreviousAudioFilesLength < Int32.MaxValue Then
					' Each accepted entry is four strings: file number, full path, MovieDuration
					' and AudioDuration. The number advances only for accepted files, so the
					' numbering has no gaps.
					MyFileValidationInfoArray = New String(3) {}
					MyFileValidationInfoArray(0) = CStr(InputFileNumber)
					MyFileValidationInfoArray(1) = MyFileValidationInfo.FileFullPath
					MyFileValidationInfoArray(2) = CStr(MyFileValidationInfo.MovieDuration)
					MyFileValidationInfoArray(3) = CStr(MyFileValidationInfo.AudioDuration)
					ValidFilesArray.Add(MyFileValidationInfoArray)
					InputFileNumber += 1
				Else
					TooLongFilesArray.Add(MyFileValidationInfo)
				End If
			Next

			If TooLongFilesArray.Count <> 0 Then
				' Pending messages are processed so the window is redrawn before the modal message
				' box appears.
				Application.DoEvents()
				MyResponse = "The total length and sample rate of the" & ControlChars.CrLf
				MyResponse &= "audio files you selected exceeds the" & ControlChars.CrLf
				MyResponse &= "MP4 32-bit duration supported by the" & ControlChars.CrLf
				MyResponse &= "iPod, iTunes and Quicktime." & ControlChars.CrLf & ControlChars.CrLf
				MyResponse &= "The file created would not have played" & ControlChars.CrLf
				MyResponse &= "correctly." & ControlChars.CrLf & ControlChars.CrLf
				MyResponse &= "To prevent this from happening, the" & ControlChars.CrLf
				MyResponse &= "following files that caused the 32-bit" & ControlChars.CrLf
				MyResponse &= "limit to be exceeded will not be added" & ControlChars.CrLf
				MyResponse &= "to the list." & ControlChars.CrLf
				MyResponse &= ControlChars.CrLf
				' Only each rejected file's FileName is listed, not its full path.
				For Each MyFileValidationInfo In TooLongFilesArray
					MyResponse &= MyFileValidationInfo.FileName & ControlChars.CrLf
				Next
				MyResponse &= ControlChars.CrLf
				MyResponse &= "You must split audiobooks that exceed" & ControlChars.CrLf
				MyResponse &= "the 32-bit limit into multiple parts or" & ControlChars.CrLf
				MyResponse &= "re-encode the files at a lower sample rate. " & ControlChars.CrLf & ControlChars.CrLf
				MessageBoxEx.MyMsgBox(MyResponse, MsgBoxStyle.Critical, "Maximum Audio Duration Exceeded")
			End If

			' Rejected files are not returned; the message box above is the only report of them.
			ValidFilesToAdd = ValidFilesArray
		End If
	End Sub

	''' <summary>
	''' A right-click on a data row selects that row and opens the context menu at the cursor.
	''' </summary>
	Private Sub InputFilesGridView_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles InputFilesGridView.CellMouseClick

		If AutoBuildInProcess = True Then
			Exit Sub
		End If

		If e.Button = Windows.Forms.MouseButtons.Right Then
			' A RowIndex of -1 is the header row, which gets no context menu.
			If InputFilesGridView.RowCount > 0 And e.RowIndex >= 0 Then
				InputFilesGridView.Rows(e.RowIndex).Cells(IFDGVFileNumIndex).Selected = True
				InputFilesGridView.Rows(e.RowIndex).Selected = True
				' Cursor.Position is in screen coordinates, so it is converted to grid client
				' coordinates before the menu is shown relative to the grid.
				Dim pos As Point = InputFilesGridView.PointToClient(Cursor.Position)
				Me.InputFilesContextMenuStrip.Show(InputFilesGridView, pos)
			End If
		End If
	End Sub

	''' <summary>
	''' A left-click on the header of column 1 re-sorts the list by file name, cycling from None to
	''' Ascending, Ascending to Descending, and Descending back to Ascending. Both .NET and Mono raise
	''' this event for a header click (Mono raises no CellMouseClick there).
	''' </summary>
	Private Sub InputFilesGridView_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles InputFilesGridView.ColumnHeaderMouseClick

		If AutoBuildInProcess = True Then
			Exit Sub
		End If

		If e.Button = Windows.Forms.MouseButtons.Left Then
			If InputFilesGridView.RowCount > 0 And e.RowIndex = -1 And e.ColumnIndex = 1 Then
				Dim MyColumnToSort As DataGridViewColumn
				Dim MySortDirection as System.ComponentModel.ListSortDirection

				MyColumnToSort = InputFilesGridView.Columns(IFDGVFileNameIndex)
				
				' By default, the sort order will be ascending.
				MySortDirection = ComponentModel.ListSortDirection.Ascending

				' The direction comes from LastInputFilesSortOrder rather than from the header
				' glyph, which is reset to None after every sort.
				If LastInputFilesSortOrder = SortOrder.Ascending Then
					' Change the sort order and update the sort glyph.
					MySortDirection = ComponentModel.ListSortDirection.Descending
					MyColumnToSort.HeaderCell.SortGlyphDirection = SortOrder.Descending
					LastInputFilesSortOrder = SortOrder.Descending
				ElseIf LastInputFilesSortOrder = SortOrder.Descending Then
					MySortDirection = ComponentModel.ListSortDirection.Ascending
					MyColumnToSort.HeaderCell.SortGlyphDirection = SortOrder.Ascending
					LastInputFilesSortOrder = SortOrder.Ascending
				Else
					MySortDirection = ComponentModel.ListSortDirection.Ascending
					MyColumnToSort.HeaderCell.SortGlyphDirection = SortOrder.Ascending
					LastInputFilesSortOrder = SortOrder.Ascending
				End If

				' Sort the selected column and remove the sort glyph.
				InputFilesGridView.Sort(MyColumnToSort, MySortDirection)

				' The Sort call raises Sorted, which renumbers the rows and marks the project
				' dirty. The chapters and the book are then rebuilt from the new order.
				RebuildAfterInputFilesChange()

				MyColumnToSort.HeaderCell.SortGlyphDirection = SortOrder.None
			End If
		End If
	End Sub

	Public DroppedFilesWaitingToBeAdded() As String

	''' <summary>
	''' Expands the drop into a list of file paths and hands it to AddFiles through MyDropTimer, so
	''' the add runs after this handler has returned.
	''' </summary>
	Private Sub InputFilesGridView_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles InputFilesGridView.DragDrop
		If e.Data.GetDataPresent(DataFormats.FileDrop) Then
			Dim MyDroppedFileArray() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())
			Dim MyDroppedFileArrayList As New ArrayList
			Dim DroppedFileFromArray As String
			Dim MyDirectoryInfo As DirectoryInfo
			Dim MyFileInfoArray() As FileInfo
			Dim MyFileInfo As FileInfo
			Dim counter1 As Integer
			Dim DroppedFileArrayNoDirectoriesErrors() As String

			' Toggling TopMost with a DoEvents in between brings the window to the front without
			' leaving it above other windows.
			TopMost = True
			Application.DoEvents()
			TopMost = False

			For Each DroppedFileFromArray In MyDroppedFileArray
				If File.Exists(DroppedFileFromArray) Then
					MyDroppedFileArrayList.Add(DroppedFileFromArray)
				ElseIf Directory.Exists(DroppedFileFromArray) Then
					MyDirectoryInfo = New DirectoryInfo(DroppedFileFromArray)
					MyFileInfoArray = MyDirectoryInfo.GetFiles("*.*")
					For Each MyFileInfo In MyFileInfoArray
						If File.Exists(MyFileInfo.FullName) Then
							MyDroppedFileArrayList.Add(MyFileInfo.FullName)
						End If
					Next
				End If
			Next

			' Copy items from our list to the final list
			ReDim DroppedFileArrayNoDirectoriesErrors(MyDroppedFileArrayList.Count - 1)
			' When nothing usable was dropped, the array is sized to -1, which gives an empty
			' array, and this loop runs zero times.
			For counter1 = 0 To MyDroppedFileArrayList.Count - 1
				DroppedFileArrayNoDirectoriesErrors(counter1) = CStr(MyDroppedFileArrayList.Item(counter1))
			Next

			' The path list and the flag are handed over to DropTimerEventProcessor. The flag is
			' set before the DoEvents below, which may dispatch a tick that has already come due.
			DroppedFilesWaitingToBeAdded = DroppedFileArrayNoDirectoriesErrors
			MyDropTimer.Interval = 100
			MyDropTimer.Start()
			FilesWaitingToBeAdded = True
			TopMost = True
			Application.DoEvents()
			TopMost = False
		End If
	End Sub

	''' <summary>
	''' Stops the timer first so it fires once per drop. The flag check keeps a stray tick from
	''' adding the same files twice.
	''' </summary>
	Private Sub DropTimerEventProcessor(ByVal myObject As Object, ByVal myEventArgs As System.EventArgs)
		MyDropTimer.Stop()
		If FilesWaitingToBeAdded = True Then
			FilesWaitingToBeAdded = False
			AddFiles(DroppedFilesWaitingToBeAdded)
		End If
	End Sub

	''' <summary>
	''' Only file drops get the Copy effect. Anything else gets None, so DragDrop is not raised for
	''' it.
	''' </summary>
	Private Sub InputFilesGridView_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles InputFilesGridView.DragEnter
		If e.Data.GetDataPresent(DataFormats.FileDrop) Then
			e.Effect = DragDropEffects.Copy
		Else
			e.Effect = DragDropEffects.None
		End If
	End Sub

	''' <summary>
	''' Keeps the full-row selection in step with the cell the user moves into, by mouse or
	''' keyboard.
	''' </summary>
	Private Sub InputFilesGridView_RowEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles InputFilesGridView.RowEnter
		InputFilesGridView.Rows(e.RowIndex).Selected = True
	End Sub

	''' <summary>
	''' Rewrites FileNum as the 1-based display position after any sort, so the numbers shown and
	''' saved follow the new order. Selecting Rows(0) requires at least one row to be present.
	''' </summary>
	Private Sub InputFilesGridView_Sorted(ByVal sender As Object, ByVal e As System.EventArgs) Handles InputFilesGridView.Sorted
		Dim MyRow As DataGridViewRow
		For Each MyRow In InputFilesGridView.Rows
			MyRow.Cells(IFDGVFileNumIndex).Value = (MyRow.Index + 1)
		Next
		ProjectDirty = True
		InputFilesGridView.Rows(0).Cells(IFDGVFileNumIndex).Selected = True
		InputFilesGridView.Rows(0).Selected = True
	End Sub

	''' <summary>
	''' Repopulates the chapters from the grid, builds the book, returns to the input tab and
	''' restores the cursor and status, then clears the three update flags last.
	''' </summary>
	Private Sub RebuildAfterInputFilesChange()
		PopulateChaptersFromGridView()

		BuildQuickTimeBook()

		TabControlEX1.SelectTab(InputFilesTab)
		Me.Cursor = Cursors.Default
		StatusBarLabel.Text = "Ready"
		Application.DoEvents()

		ChapterTrackUpdateNeeded = False
		ChaptersGridViewSortNeeded = False
		UpdatingInputFiles = False
	End Sub

	''' <summary>
	''' Adds the header height plus 2 to each row's height and divider, and reports whether the sum
	''' exceeds the grid's height. Example: a header of 23 and eight rows of 22 give 25 + 176 = 201,
	''' which exceeds a 200-pixel grid; seven rows give 179, which does not.
	''' </summary>
	Private Function InputFilesVerticalScrollBarNeeded() As Boolean
		Dim TotalHeight As Integer = 0
		Dim MyRow As DataGridViewRow

		TotalHeight = InputFilesGridView.ColumnHeadersHeight + 2

		' Rows
		For Each MyRow In InputFilesGridView.Rows
			TotalHeight += MyRow.Height + MyRow.DividerHeight
		Next

		If TotalHeight > InputFilesGridView.Height Then
			InputFilesVerticalScrollBarNeeded = True
		Else
			InputFilesVerticalScrollBarNeeded = False
		End If
	End Function

	''' <summary>
	''' Widens the file-name column to fill the grid. The target is 565 minus the FileNum width when
	''' a vertical scroll bar is needed, and 583 minus it otherwise. The content width is measured
	''' by switching AutoSizeMode to AllCells, then AutoSizeMode is set back to None so Width can be
	''' assigned, and the larger of the measured and target widths wins. Example: a FileNum column
	''' 50 wide with a scroll bar gives a target of 515, so a measured 400 becomes 515 and a
	''' measured 700 stays 700.
	''' </summary>
	Private Sub ResizeInputFileColumns()
		Dim ColumnWidthWithScrollbar As Integer
		Dim DefaultColumnWidth As Integer
		Dim ExistingColumnWidth As Integer

		If InputFilesVerticalScrollBarNeeded() = True Then
			' With scrollbar
			ColumnWidthWithScrollbar = 565 - InputFilesGridView.Columns(IFDGVFileNumIndex).Width
			InputFilesGridView.Columns(IFDGVFileNameIndex).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
			ExistingColumnWidth = InputFilesGridView.Columns(IFDGVFileNameIndex).Width
			InputFilesGridView.Columns(IFDGVFileNameIndex).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
			If ExistingColumnWidth < ColumnWidthWithScrollbar Then
				InputFilesGridView.Columns(IFDGVFileNameIndex).Width = ColumnWidthWithScrollbar
			Else
				InputFilesGridView.Columns(IFDGVFileNameIndex).Width = ExistingColumnWidth
			End If
		Else
			' No scrollbar
			DefaultColumnWidth = 583 - InputFilesGridView.Columns(IFDGVFileNumIndex).Width
			InputFilesGridView.Columns(IFDGVFileNameIndex).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
			ExistingColumnWidth = InputFilesGridView.Columns(IFDGVFileNameIndex).Width
			InputFilesGridView.Columns(IFDGVFileNameIndex).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
			If ExistingColumnWidth < DefaultColumnWidth Then
				InputFilesGridView.Columns(IFDGVFileNameIndex).Width = DefaultColumnWidth
			Else
				InputFilesGridView.Columns(IFDGVFileNameIndex).Width = ExistingColumnWidth
			End If
		End If
	End Sub

	''' <summary>
	''' Suspends layout on InputFilesGridView and on every child control of ChaptersGridView.
	''' InputFilesGridView_ResumeLayout resumes the same set in reverse order and is meant to follow
	''' each call.
	''' </summary>
	Private Sub InputFilesGridView_SuspendLayout()
		Dim ChildControl As Control

		InputFilesGridView.SuspendLayout()
		For Each ChildControl In ChaptersGridView.Controls
			ChildControl.SuspendLayout()
		Next
	End Sub

	Private Sub InputFilesGridView_ResumeLayout()
		Dim ChildControl As Control

		For Each ChildControl In ChaptersGridView.Controls
			ChildControl.ResumeLayout()
		Next
		InputFilesGridView.ResumeLayout()
	End Sub

	''' <summary>
	''' Hashes the file as a stream and returns the 16-byte MD5 as 32 uppercase hex digits, two per
	''' byte. Errors opening or reading the file propagate to the caller.
	''' </summary>
	Public Function MD5CalcFile(ByVal filepath As String) As String
		Using reader As New System.IO.FileStream(filepath, FileMode.Open, FileAccess.Read)
			Using md5 As New MD5CryptoServiceProvider
				Dim Hashvalue As Byte()
				Dim hash As StringBuilder
				Hashvalue = md5.ComputeHash(reader)
				reader.Close()
				hash = New StringBuilder

				For Each b As Byte In Hashvalue
					hash.Append(String.Format("{0:X2}", b))
				Next
				Return hash.ToString
			End Using
		End Using
	End Function

	''' <summary>
	''' Saves the project to sFileName. Chapter errors are checked before the writer is created, so
	''' a refused save leaves any existing file untouched. A successful save returns ""; a save
	''' refused for chapter errors or stopped by an exception returns the message it has shown.
	''' </summary>
	Private Function WriteProjectXML(ByVal sFileName As String) As String
		Dim MyXmlTextWriter As XmlTextWriter = Nothing
		Dim MyRow As DataGridViewRow
		Dim MyResponse As String

		Try
			WriteProjectXML = ""
			If ChapterGridErrorTextExists() = True Then
				TabControlEX1.SelectTab(ChapterTab)
				GotoFirstChapterGridError()
				StatusBarLabel.Text = "Error: Chapter Definitions Failed Validation"
				Application.DoEvents()
				MyResponse = "Chapter errors exist." & ControlChars.CrLf & ControlChars.CrLf
				MyResponse &= "Correct all chapter errors" & ControlChars.CrLf
				MyResponse &= "before saving project data." & ControlChars.CrLf
				MessageBoxEx.MyMsgBox(MyResponse, MsgBoxStyle.Critical, "Project Save Error")
				WriteProjectXML = MyResponse
				StatusBarLabel.Text = "Ready"
				Application.DoEvents()
				Exit Function
			End If

			' Creating the writer creates or overwrites the file, so everything after this point
			' writes straight into the target.
			MyXmlTextWriter = New XmlTextWriter(sFileName, UTF8Encoding.UTF8)
			MyXmlTextWriter.Formatting = Formatting.Indented
			MyXmlTextWriter.Indentation = 4
			MyXmlTextWriter.WriteStartDocument()
			MyXmlTextWriter.WriteStartElement("Chapter_and_Verse_Project")

			' Version
			MyXmlTextWriter.WriteStartElement("Chapter_and_Verse_Version")
			MyXmlTextWriter.WriteString("1.4")
			MyXmlTextWriter.WriteEndElement()

			' Input Files
			If InputFilesGridView.RowCount > 0 Then
				MyXmlTextWriter.WriteStartElement("Chapter_and_Verse_InputFiles")
				MyXmlTextWriter.WriteStartElement("InputFilesCount")
				MyXmlTextWriter.WriteString(CStr(InputFilesGridView.RowCount))
				MyXmlTextWriter.WriteEndElement()

				For Each MyRow In InputFilesGridView.Rows
					MyXmlTextWriter.WriteStartElement("InputFile")

					MyXmlTextWriter.WriteStartElement("FileNum")
					MyXmlTextWriter.WriteString(CStr(MyRow.Cells(IFDGVFileNumIndex).Value))
					MyXmlTextWriter.WriteEndElement()

					MyXmlTextWriter.WriteStartElement("FileName")
					MyXmlTextWriter.WriteString(CStr(MyRow.Cells(IFDGVFileNameIndex).Value))
					MyXmlTextWriter.WriteEndElement()

					MyXmlTextWriter.WriteStartElement("Length")
					MyXmlTextWriter.WriteString(CStr(MyRow.Cells(IFDGVLengthIndex).Value))
					MyXmlTextWriter.WriteEndElement()

					MyXmlTextWriter.WriteStartElement("AudioLength")
					MyXmlTextWriter.WriteString(CStr(MyRow.Cells(IFDGVAudioLengthIndex).Value))
					MyXmlTextWriter.WriteEndElement()

					' Checksums come from the files on disk at save time. A file that no longer
					' exists is recorded as Error instead of failing the save.
					MyXmlTextWriter.WriteStartElement("MD5")
					If File.Exists(CStr(MyRow.Cells(IFDGVFileNameIndex).Value)) Then
						MyXmlTextWriter.WriteString(MD5CalcFile(CStr(MyRow.Cells(IFDGVFileNameIndex).Value)))
					Else
						MyXmlTextWriter.WriteString("Error")
					End If
					MyXmlTextWriter.WriteEndElement()

					MyXmlTextWriter.WriteEndElement()
				Next

				MyXmlTextWriter.WriteEndElement()
			End If

			' Chapters
			If ChaptersGridView.RowCount > 0 Then
				MyXmlTextWriter.WriteStartElement("Chapter_and_Verse_Chapters")
				MyXmlTextWriter.WriteStartElement("ChaptersCount")
				MyXmlTextWriter.WriteString(CStr(ChaptersGridView.RowCount))
				MyXmlTextWriter.WriteEndElement()

				For Each MyRow In ChaptersGridView.Rows
					MyXmlTextWriter.WriteStartElement("Chapter")

					MyXmlTextWriter.WriteStartElement("Number")
					MyXmlTextWriter.WriteString(CStr(MyRow.Cells(CDGVNumberIndex).Value))
					MyXmlTextWriter.WriteEndElement()

					MyXmlTextWriter.WriteStartElement("StartTime")
					MyXmlTextWriter.WriteString(CStr(MyRow.Cells(CDGVStartTimeIndex).Value))
					MyXmlTextWriter.WriteEndElement()

					MyXmlTextWriter.WriteStartElement("ChapterName")
					MyXmlTextWriter.WriteString(CStr(MyRow.Cells(CDGVChapterNameIndex).Value))
					MyXmlTextWriter.WriteEndElement()

					MyXmlTextWriter.WriteStartElement("ChapterType")
					MyXmlTextWriter.WriteString(CStr(MyRow.Cells(CDGVChapterTypeIndex).Value))
					MyXmlTextWriter.WriteEndElement()

					MyXmlTextWriter.WriteStartElement("Sequence")
					MyXmlTextWriter.WriteString(CStr(MyRow.Cells(CDGVSequenceIndex).Value))
					MyXmlTextWriter.WriteEndElement()

					MyXmlTextWriter.WriteStartElement("SetValue")
					MyXmlTextWriter.WriteString(CStr(MyRow.Cells(CDGVSetValueIndex).Value))
					MyXmlTextWriter.WriteEndElement()

					MyXmlTextWriter.WriteStartElement("SpecialPrefix")
					MyXmlTextWriter.WriteString(CStr(MyRow.Cells(CDGVSpecialPrefixIndex).Value))
					MyXmlTextWriter.WriteEndElement()

					MyXmlTextWriter.WriteStartElement("ImageFileName")
					MyXmlTextWriter.WriteString(CStr(MyRow.Cells(CDGVImageFileNameIndex).Value))
					MyXmlTextWriter.WriteEndElement()

					MyXmlTextWriter.WriteEndElement()
				Next

				MyXmlTextWriter.WriteEndElement()
			End If

			' Metadata
			MyXmlTextWriter.WriteStartElement("Chapter_and_Verse_Metadata")
			MyXmlTextWriter.WriteStartElement("Name")
			MyXmlTextWriter.WriteString(NameTextBox.Text)
			MyXmlTextWriter.WriteEndElement()
			MyXmlTextWriter.WriteStartElement("Artist")
			MyXmlTextWriter.WriteString(ArtistTextBox.Text)
			MyXmlTextWriter.WriteEndElement()
			MyXmlTextWriter.WriteStartElement("Album")
			MyXmlTextWriter.WriteString(AlbumTextBox.Text)
			MyXmlTextWriter.WriteEndElement()
			MyXmlTextWriter.WriteStartElement("Composer")
			MyXmlTextWriter.WriteString(ComposerTextBox.Text)
			MyXmlTextWriter.WriteEndElement()
			MyXmlTextWriter.WriteStartElement("Comments")
			MyXmlTextWriter.WriteString(CommentsTextBox.Text)
			MyXmlTextWriter.WriteEndElement()
			MyXmlTextWriter.WriteStartElement("AlbumArtist")
			MyXmlTextWriter.WriteString(AlbumArtistTextBox.Text)
			MyXmlTextWriter.WriteEndElement()
			MyXmlTextWriter.WriteStartElement("Grouping")
			MyXmlTextWriter.WriteString(GroupingTextBox.Text)
			MyXmlTextWriter.WriteEndElement()
			MyXmlTextWriter.WriteStartElement("Copyright")
			MyXmlTextWriter.WriteString(CopyrightTextBox.Text)
			MyXmlTextWriter.WriteEndElement()
			MyXmlTextWriter.WriteStartElement("Genre")
			MyXmlTextWriter.WriteString(GenreComboBox.Text)
			MyXmlTextWriter.WriteEndElement()
			MyXmlTextWriter.WriteStartElement("Year")
			MyXmlTextWriter.WriteString(YearTextBox.Text)
			MyXmlTextWriter.WriteEndElement()
			MyXmlTextWriter.WriteStartElement("TrackN")
			MyXmlTextWriter.WriteString(TrackNTextBox.Text)
			MyXmlTextWriter.WriteEndElement()
			MyXmlTextWriter.WriteStartElement("TrackM")
			MyXmlTextWriter.WriteString(TrackMTextBox.Text)
			MyXmlTextWriter.WriteEndElement()
			MyXmlTextWriter.WriteStartElement("DiscN")
			MyXmlTextWriter.WriteString(DiscNTextBox.Text)
			MyXmlTextWriter.WriteEndElement()
			MyXmlTextWriter.WriteStartElement("DiscM")
			MyXmlTextWriter.WriteString(DiscMTextBox.Text)
			MyXmlTextWriter.WriteEndElement()

			' The cover is read in 1000-byte chunks, each written as base64 into the same CoverArt
			' element, stopping after the first read shorter than a full chunk. Example: a
			' 2500-byte image is read as 1000, 1000 and 500 bytes, while a 2000-byte image takes a
			' third read that returns 0.
			Dim BufferSize As Integer = 1000
			Dim MyBinaryBuffer(BufferSize) As Byte
			Dim ByteCount As Integer = 0
			If MyImageFileName <> "" Then
				Dim MyCoverFilestream As FileStream
				Dim MyCoverBinaryReader As BinaryReader
				MyCoverFilestream = New FileStream(MyImageFileName, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)
				Try
					' CoverArt is opened before the metadata element is closed, so it is nested inside
					' Chapter_and_Verse_Metadata.
					MyXmlTextWriter.WriteStartElement("CoverArt")
					MyCoverBinaryReader = New BinaryReader(MyCoverFilestream)
					Do
						ByteCount = MyCoverBinaryReader.Read(MyBinaryBuffer, 0, BufferSize)
						MyXmlTextWriter.WriteBase64(MyBinaryBuffer, 0, ByteCount)
					Loop Until BufferSize > ByteCount
					MyCoverBinaryReader.Close()
				Finally
					MyCoverFilestream.Close()
				End Try
				MyXmlTextWriter.WriteEndElement()
			End If

			' Closes Chapter_and_Verse_Metadata; the next WriteEndElement closes the root.
			MyXmlTextWriter.WriteEndElement()

			' Close the document
			MyXmlTextWriter.WriteEndElement()
			MyXmlTextWriter.WriteEndDocument()
			MyXmlTextWriter.Flush()
			MyXmlTextWriter.Close()

			' The project path and window title are updated only after the writer is closed, so a
			' save that throws keeps the previous ones.
			OpenedProjectFile = sFileName
			Me.Text = "Chapter and Verse - " & System.IO.Path.GetFileNameWithoutExtension(sFileName)
		Catch ex As Exception
			' Any exception, including MD5 or cover-file errors, is shown and becomes the returned
			' message instead of propagating.
			WriteProjectXML = "The following error occurred: " & ex.Message
			If MyXmlTextWriter IsNot Nothing Then
				MyXmlTextWriter.Close()
			End If
			MessageBoxEx.MyMsgBox(WriteProjectXML, MsgBoxStyle.Critical, "Project Save Error")
		End Try
	End Function

End Class
