Option Strict Off
Option Explicit On

Imports System.Web.HttpUtility
Imports System.IO
Imports Microsoft.Win32

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Re-Build-Chapter-Names"

    ''' <summary>
    ''' Renames every F and V row of ChaptersGridView in one pass, in grid order, using the mode
    ''' picked by the three radio buttons. Each name is a prefix or a looked-up file name or title,
    ''' then a space, then a number, and it is written straight into the chapter name cell. After
    ''' all rows are renamed it calls Colorize and the duplicate and blank checks, then raises
    ''' ChapterTrackUpdateNeeded.
    ''' </summary>
    Public Sub ReBuildChapterNames()
        'rebuild chapter names

        Dim ThisFileNumber As Integer
        ' Larger of the input file count and the V row count; only independent mode reads it, to
        ' choose how many digits to pad to.
        Dim MaxFileNumber As Integer

        ' Running number for V rows in independent mode, kept apart from the F row counter so that
        ' intervals count 1, 2, 3 on their own.
        Dim LastFileOutlineNumberPart As Integer
        ' Current outline string in outline mode, such as "2" or "2.3". It starts empty and is
        ' carried from row to row, because each row's outline number is derived from the previous
        ' one.
        Dim LastFileOutlineNumberString As String = ""
        ' Despite its name this holds the Format pattern for independent mode, one to three zeros.
        Dim OutlineFileNumberString As String
        ' Format pattern for combined mode, chosen from TotalChapters.
        Dim CombinedFileNumberString As String
        ' Formatted number text for F rows; V rows format their number inline when the name is
        ' written.
        Dim ThisFileDigitsDisplay As String

        ' Holds the text part of the name (prefix, file name or title) before the number is
        ' appended. Every branch sets it before reading it, so nothing leaks from one row to the
        ' next.
        Dim LastChapterNumberPart As String

        ' Zero-based row in InputFilesGridView, taken as the chapter row's sequence cell minus
        ' one, so sequence 1 points at the first input file. A sequence outside 1 to the input row
        ' count makes the Rows lookup throw.
        Dim ThisSourceFileGridRow As Integer

        ' Either a literal prefix or one of the angle bracket tokens that asks for a file name or
        ' metadata title instead.
        Dim FilenameString As String

        ' Rows are held as Object and read late-bound, which Option Strict Off allows, so cell
        ' values are compared and converted implicitly.
        Dim OutputChapterRow As Object
        Dim ThisChapterRow As Object

        ' Running number for F rows in independent mode.
        Dim ThisFileNumberMatch As Integer

        ' Count of V rows plus input file rows, used only for combined mode padding. It counts
        ' rows of the input files grid, not F rows of the chapter grid.
        Dim TotalChapters As Integer

        ' An empty chapter grid skips everything here, including the dirty flag, the wait cursor
        ' and the checks.
        If ChaptersGridView.RowCount > 0 Then

            ' The wait cursor covers the whole row loop, including the file name and metadata
            ' lookups.
            Me.Cursor = Cursors.WaitCursor

            ' Marked dirty before any row is touched, since every F and V row is about to be
            ' rewritten.
            ProjectDirty = True

            'get output files count
            Dim OutputFilesCount As Integer
            OutputFilesCount = 0
            TotalChapters = 0

            ' This first pass only counts V rows, so the padding width is known before any name is
            ' written.
            For Each OutputChapterRow In ChaptersGridView.Rows
                If OutputChapterRow.Cells(CDGVChapterTypeIndex).Value = "V" Then
                    OutputFilesCount += 1
                End If
            Next

            'get total files chapters + output files
            TotalChapters = OutputFilesCount + InputFilesGridView.RowCount

            ' All counters start at zero, so the first automatic number in each sequence is 1.
            ThisFileNumber = 0

            ThisFileNumberMatch = 0

            LastFileOutlineNumberPart = 0

            LastChapterNumberPart = ""

            ' Only ever read after Format has set it, so this starting value never reaches a name.
            ThisFileDigitsDisplay = ""

            ThisSourceFileGridRow = 0

            FilenameString = ""

            'parse chapters grid and renumber each chapter name
            For Each ThisChapterRow In ChaptersGridView.Rows

                ' The mode is tested for each row, but nothing in the loop changes the radio
                ' buttons, so one mode applies to every row. If none is checked, no name changes,
                ' yet the checks below still run.
                If IndependentRadioButton.Checked Then

                    'calculate leading zeroes
                    MaxFileNumber = System.Math.Max(InputFilesGridView.RowCount, OutputFilesCount)

                    ' Pattern width follows the larger count: under 10 gives "0", 10 to 99 gives
                    ' "00", 100 to 999 gives "000". For example, 12 input files and 3 V rows give
                    ' MaxFileNumber 12 and pattern "00", so file 5 is shown as "05".
                    OutlineFileNumberString = "0"

                    If LeadingZerosCheckBox.Checked Then

                        ' A count of 1000 or more matches no branch and keeps "0", so numbers are
                        ' then unpadded. A stated number wider than the pattern is printed in
                        ' full, because Format adds zeros but never cuts digits.
                        If (MaxFileNumber < 10) Then
                            OutlineFileNumberString = "0"
                        ElseIf ((MaxFileNumber > 9) And (MaxFileNumber < 100)) Then
                            OutlineFileNumberString = "00"
                        ElseIf ((MaxFileNumber > 99) And (MaxFileNumber < 1000)) Then
                            OutlineFileNumberString = "000"
                        End If
                    Else
                        ' Without leading zeros the pattern "0" prints the plain integer, so 5
                        ' shows as "5" even when there are more than nine files.
                        OutlineFileNumberString = "0"

                    End If

                    Select Case ThisChapterRow.Cells(CDGVChapterTypeIndex).Value.ToString

                        ' F rows count among themselves. A stated set value replaces the counter,
                        ' so later blank rows carry on from it: set values blank, 10, blank give
                        ' 1, 10, 11.
                        Case "F"
                            'this row is a file contents row

                            If ThisChapterRow.Cells(CDGVSetValueIndex).Value.ToString = "" Then
                                'no stated number, so use the next one
                                ThisFileNumberMatch += 1
                            Else
                                ' The cell value is converted implicitly to Integer here, so an
                                ' entry that is not numeric throws.
                                ThisFileNumberMatch = _
                                    ThisChapterRow.Cells(CDGVSetValueIndex).Value
                            End If

                            'set name to filename 1-x
                            If ThisChapterRow.Cells(CDGVSpecialPrefixIndex).Value.ToString = "" Then
                                ' A per-row special prefix wins over the input file prefix box.
                                FilenameString = InputFilePrefixComboBox.Text
                            Else
                                ' The chosen prefix is then matched exactly against four tokens.
                                ' The two without "#" write the bare file name or metadata title
                                ' and drop the number. The counter has already moved for them, so
                                ' the next numbered row still counts this one.
                                FilenameString = ThisChapterRow.Cells(CDGVSpecialPrefixIndex).Value
                            End If

                            'user using filename as name
                            If FilenameString = "<Filename>" Then

                                'use filename associated with this out-of-whack file number - if any
                                ThisSourceFileGridRow = _
                                    ThisChapterRow.Cells(CDGVSequenceIndex).Value - 1

                                'replace chapter name
                                LastChapterNumberPart = _
                                    System.IO.Path.GetFileNameWithoutExtension _
                                        (InputFilesGridView.Rows(ThisSourceFileGridRow).Cells(IFDGVFileNameIndex).Value)

                                'write name back to grid
                                ThisChapterRow.Cells(CDGVChapterNameIndex).Value = _
                                    LastChapterNumberPart

                            ElseIf FilenameString = "<Filename #>" Then

                                'use filename from grid with stated sequence number
                                'for outline line item
                                ThisSourceFileGridRow = _
                                    ThisChapterRow.Cells(CDGVSequenceIndex).Value - 1

                                'replace chapter name
                                LastChapterNumberPart = _
                                    Path.GetFileNameWithoutExtension _
                                        (InputFilesGridView.Rows(ThisSourceFileGridRow).Cells(IFDGVFileNameIndex).Value)

                                'format line item number
                                ThisFileDigitsDisplay = _
                                    Format(ThisFileNumberMatch, _
                                    OutlineFileNumberString)

                                'write name back to grid
                                ThisChapterRow.Cells(CDGVChapterNameIndex).Value = _
                                    LastChapterNumberPart & " " & ThisFileDigitsDisplay

                            ElseIf FilenameString = "<Metadata Title>" Then

                                'use metadata retrieved from stated file by sequence number
                                'for outline line item
                                ThisSourceFileGridRow = _
                                    ThisChapterRow.Cells(CDGVSequenceIndex).Value - 1

                                'replace chapter name
                                LastChapterNumberPart = _
                                    GetMetaName( _
                                    InputFilesGridView.Rows(ThisSourceFileGridRow).Cells _
                                        (IFDGVFileNameIndex).Value)

                                'write name back to grid
                                ThisChapterRow.Cells(CDGVChapterNameIndex).Value = _
                                    LastChapterNumberPart

                            ElseIf FilenameString = "<Metadata Title #>" Then

                                'use metadata retrieved from stated file by sequence number
                                'for outline line item
                                ThisSourceFileGridRow = _
                                    ThisChapterRow.Cells(CDGVSequenceIndex).Value - 1

                                'replace chapter name
                                LastChapterNumberPart = _
                                    GetMetaName _
                                        (InputFilesGridView.Rows(ThisSourceFileGridRow).Cells _
                                            (IFDGVFileNameIndex).Value)

                                'format line item number
                                ThisFileDigitsDisplay = _
                                    Format(ThisFileNumberMatch, _
                                        OutlineFileNumberString)

                                'write name back to grid
                                ThisChapterRow.Cells(CDGVChapterNameIndex).Value = _
                                    LastChapterNumberPart & " " & ThisFileDigitsDisplay
                            Else
                                'enter the stated name followed by line item number
                                'in the grid
                                LastChapterNumberPart = FilenameString

                                'format line item number
                                ThisFileDigitsDisplay = _
                                    Format(ThisFileNumberMatch, _
                                    OutlineFileNumberString)

                                'write name back to grid
                                ThisChapterRow.Cells(CDGVChapterNameIndex).Value = _
                                    LastChapterNumberPart & " " & ThisFileDigitsDisplay
                            End If

                        ' V rows in independent mode use their own counter, so rows F, V, F, V are
                        ' numbered 1, 1, 2, 2. The number is always appended, and only the two "#"
                        ' tokens are recognised here. A plain "<Filename>" prefix is written as
                        ' literal text followed by the number.
                        Case "V"

                            'if no stated number then use the next one
                            If ThisChapterRow.Cells(CDGVSetValueIndex).Value.ToString = "" Then
                                ' Same rule as for F rows: a stated value resets the interval
                                ' counter, and later blank rows continue from it.
                                LastFileOutlineNumberPart += 1
                            Else
                                'otherwise use the stated number
                                LastFileOutlineNumberPart = _
                                    ThisChapterRow.Cells(CDGVSetValueIndex).Value
                            End If

                            'get prefix for the line item
                            If ThisChapterRow.Cells(CDGVSpecialPrefixIndex).Value.ToString = "" Then
                                'if blank then use the chapters prefix
                                FilenameString = IntervalsPrefixComboBox.Text
                            Else
                                'otherwise use prefix from intervals grid
                                FilenameString = ThisChapterRow.Cells(CDGVSpecialPrefixIndex).Value
                            End If

                            ' The row's start time is passed to GetFilenameForTime. With True its
                            ' result is used directly as the name; with False its result is handed
                            ' to GetMetaName to get the title.
                            If FilenameString = "<Filename #>" Then

                                'replace chapter name with file name
                                LastChapterNumberPart = _
                                    GetFilenameForTime(ThisChapterRow.Cells(CDGVStartTimeIndex).Value, True)

                            ElseIf FilenameString = "<Metadata Title #>" Then

                                'use metadata retrieved from the file at this time
                                LastChapterNumberPart = _
                                    GetMetaName( _
                                      GetFilenameForTime(ThisChapterRow.Cells(CDGVStartTimeIndex).Value, False))

                            Else
                                'enter the stated name followed by line item number
                                'in the grid
                                LastChapterNumberPart = FilenameString

                            End If

                            'write to the grid
                            ThisChapterRow.Cells(CDGVChapterNameIndex).Value = _
                                LastChapterNumberPart & " " & _
                                Format(LastFileOutlineNumberPart, OutlineFileNumberString)

                        Case "U"
                            'do not increment

                        Case "I"
                            'increment by interval
                    End Select

                ElseIf CombinedRadioButton.Checked Then

                    'calculate leading zeroes
                    CombinedFileNumberString = "0"

                    ' Combined padding follows TotalChapters. For example, 8 input files and 5 V
                    ' rows make 13, which gives pattern "00", so the third chapter reads "03".
                    If LeadingZerosCheckBox.Checked Then

                        If (TotalChapters < 10) Then
                            CombinedFileNumberString = "0"
                        ElseIf ((TotalChapters > 9) And (TotalChapters < 100)) Then
                            CombinedFileNumberString = "00"
                        ElseIf ((TotalChapters > 99) And (TotalChapters < 1000)) Then
                            ' The same gap applies as in independent mode: a total of 1000 or more
                            ' keeps "0".
                            CombinedFileNumberString = "000"
                        End If
                    Else
                        CombinedFileNumberString = "0"

                    End If

                    Select Case ThisChapterRow.Cells(CDGVChapterTypeIndex).Value.ToString

                        ' In combined mode F and V rows share ThisFileNumber, so rows F, V, V, F
                        ' get 1, 2, 3, 4.
                        Case "F"
                            'this row is a file contents row

                            If ThisChapterRow.Cells(CDGVSetValueIndex).Value.ToString = "" Then
                                'no stated number, so use the next one
                                ThisFileNumber += 1
                            Else
                                ' A stated value resets the shared counter, so it also shifts the
                                ' numbers of the V rows that follow.
                                ThisFileNumber = _
                                    ThisChapterRow.Cells(CDGVSetValueIndex).Value
                            End If

                            'set name to filename 1-x
                            If ThisChapterRow.Cells(CDGVSpecialPrefixIndex).Value.ToString = "" Then
                                ' Prefix choice and token handling match the independent branch;
                                ' only the counter and the pattern differ.
                                FilenameString = InputFilePrefixComboBox.Text
                            Else
                                FilenameString = ThisChapterRow.Cells(CDGVSpecialPrefixIndex).Value
                            End If

                            'user using filename as name
                            If FilenameString = "<Filename>" Then

                                'use filename associated with this out-of-whack file number - if any
                                ThisSourceFileGridRow = _
                                    ThisChapterRow.Cells(CDGVSequenceIndex).Value - 1

                                'replace chapter name
                                LastChapterNumberPart = _
                                    Path.GetFileNameWithoutExtension _
                                        (InputFilesGridView.Rows(ThisSourceFileGridRow).Cells(IFDGVFileNameIndex).Value)

                                'write name back to grid
                                ThisChapterRow.Cells(CDGVChapterNameIndex).Value = _
                                    LastChapterNumberPart

                            ElseIf FilenameString = "<Filename #>" Then
                                'use filename from grid with stated sequence number
                                'for outline line item
                                ThisSourceFileGridRow = _
                                    ThisChapterRow.Cells(CDGVSequenceIndex).Value - 1

                                'replace chapter name
                                LastChapterNumberPart = _
                                    Path.GetFileNameWithoutExtension _
                                        (InputFilesGridView.Rows(ThisSourceFileGridRow).Cells(IFDGVFileNameIndex).Value)

                                'format line item number
                                ThisFileDigitsDisplay = _
                                    Format(ThisFileNumber, _
                                    CombinedFileNumberString)

                                'write name back to grid
                                ThisChapterRow.Cells(CDGVChapterNameIndex).Value = _
                                    LastChapterNumberPart & " " & ThisFileDigitsDisplay

                            ElseIf FilenameString = "<Metadata Title>" Then

                                'use metadata retrieved from stated file by sequence number
                                'for outline line item
                                ThisSourceFileGridRow = _
                                    ThisChapterRow.Cells(CDGVSequenceIndex).Value - 1

                                'replace chapter name
                                LastChapterNumberPart = _
                                    GetMetaName( _
                                    InputFilesGridView.Rows(ThisSourceFileGridRow).Cells _
                                        (IFDGVFileNameIndex).Value)

                                'write name back to grid
                                ThisChapterRow.Cells(CDGVChapterNameIndex).Value = _
                                    LastChapterNumberPart

                            ElseIf FilenameString = "<Metadata Title #>" Then

                                'use metadata retrieved from stated file by sequence number
                                'for outline line item
                                ThisSourceFileGridRow = _
                                    ThisChapterRow.Cells(CDGVSequenceIndex).Value - 1

                                'replace chapter name
                                LastChapterNumberPart = _
                                    GetMetaName _
                                        (InputFilesGridView.Rows(ThisSourceFileGridRow).Cells _
                                            (IFDGVFileNameIndex).Value)

                                'format line item number
                                ThisFileDigitsDisplay = _
                                    Format(ThisFileNumber, _
                                        CombinedFileNumberString)

                                'write name back to grid
                                ThisChapterRow.Cells(CDGVChapterNameIndex).Value = _
                                    LastChapterNumberPart & " " & ThisFileDigitsDisplay
                            Else
                                'enter the stated name followed by line item number
                                'in the grid
                                LastChapterNumberPart = FilenameString

                                'format line item number
                                ThisFileDigitsDisplay = _
                                    Format(ThisFileNumber, _
                                        CombinedFileNumberString)

                                'write name back to grid
                                ThisChapterRow.Cells(CDGVChapterNameIndex).Value = _
                                    LastChapterNumberPart & " " & ThisFileDigitsDisplay
                            End If

                        ' V rows advance the same counter as F rows and always carry a number.
                        Case "V"

                            'if no stated number then use the next one
                            If ThisChapterRow.Cells(CDGVSetValueIndex).Value.ToString = "" Then
                                ThisFileNumber += 1
                            Else
                                'otherwise use the stated number
                                ThisFileNumber = _
                                    ThisChapterRow.Cells(CDGVSetValueIndex).Value
                            End If

                            'get prefix for the line item
                            If ThisChapterRow.Cells(CDGVSpecialPrefixIndex).Value.ToString = "" Then
                                'if blank then use the chapters prefix
                                FilenameString = IntervalsPrefixComboBox.Text
                            Else
                                'otherwise use prefix from intervals grid
                                FilenameString = ThisChapterRow.Cells(CDGVSpecialPrefixIndex).Value
                            End If

                            ' Tokens are resolved as in the independent branch: only the two "#"
                            ' forms look anything up.
                            If FilenameString = "<Filename #>" Then

                                'replace chapter name with file name
                                LastChapterNumberPart = _
                                    GetFilenameForTime(ThisChapterRow.Cells(CDGVStartTimeIndex).Value, True)

                            ElseIf FilenameString = "<Metadata Title #>" Then

                                'use metadata retrieved from the file at this time
                                LastChapterNumberPart = _
                                    GetMetaName( _
                                        GetFilenameForTime(ThisChapterRow.Cells(CDGVStartTimeIndex).Value, False))

                            Else
                                'enter the stated name followed by line item number
                                'in the grid
                                LastChapterNumberPart = FilenameString

                            End If

                            'write to the grid
                            ThisChapterRow.Cells(CDGVChapterNameIndex).Value = _
                                LastChapterNumberPart & " " & _
                                Format(ThisFileNumber, CombinedFileNumberString)

                        Case "U"
                            'do not increment

                        Case "I"
                            'increment by interval
                    End Select

                ElseIf OutlineRadioButton.Checked Then
                    '################### OUTLINE ################################

                    Select Case ThisChapterRow.Cells(CDGVChapterTypeIndex).Value.ToString

                        ' Outline mode never reads the leading zeros box. F rows call NextOutline
                        ' with level 1 and V rows with level 2, each time passing the string left
                        ' by the previous F or V row. A stated F value is rounded by CInt and
                        ' becomes the whole outline string, so 3 gives "3" and drops any minor
                        ' part carried from earlier rows.
                        Case "F"
                            'this row is a file contents row

                            If ThisChapterRow.Cells(CDGVSetValueIndex).Value.ToString = "" Then
                                'increment line outline number for each line item
                                LastFileOutlineNumberString = _
                                    NextOutline(1, LastFileOutlineNumberString)
                            Else
                                'use the stated outline number
                                LastFileOutlineNumberString = _
                                    CStr(CInt(ThisChapterRow.Cells(CDGVSetValueIndex).Value))
                            End If

                            'set name to filename 1-x
                            If ThisChapterRow.Cells(CDGVSpecialPrefixIndex).Value.ToString = "" Then
                                FilenameString = InputFilePrefixComboBox.Text
                            Else
                                FilenameString = _
                                    ThisChapterRow.Cells(CDGVSpecialPrefixIndex).Value.ToString
                            End If

                            'user using filename as name
                            If FilenameString = "<Filename>" Then

                                'use filename associated with this out-of-whack file number - if any
                                ThisSourceFileGridRow = _
                                    ThisChapterRow.Cells(CDGVSequenceIndex).Value - 1

                                'replace chapter name
                                LastChapterNumberPart = _
                                    Path.GetFileNameWithoutExtension _
                                        (InputFilesGridView.Rows(ThisSourceFileGridRow).Cells(IFDGVFileNameIndex).Value)

                                'write name back to grid
                                ThisChapterRow.Cells(CDGVChapterNameIndex).Value = _
                                    LastChapterNumberPart

                            ElseIf FilenameString = "<Filename #>" Then

                                'use filename from grid with stated sequence number
                                'for outline line item
                                ThisSourceFileGridRow = _
                                    ThisChapterRow.Cells(CDGVSequenceIndex).Value - 1

                                'replace chapter name
                                LastChapterNumberPart = _
                                    Path.GetFileNameWithoutExtension _
                                        (InputFilesGridView.Rows(ThisSourceFileGridRow).Cells(IFDGVFileNameIndex).Value)

                                'write name back to grid
                                ThisChapterRow.Cells(CDGVChapterNameIndex).Value = _
                                    LastChapterNumberPart & " " & LastFileOutlineNumberString

                            ElseIf FilenameString = "<Metadata Title>" Then

                                'use metadata retrieved from stated file by sequence number
                                'for outline line item
                                ThisSourceFileGridRow = _
                                    ThisChapterRow.Cells(CDGVSequenceIndex).Value - 1

                                'replace chapter name
                                LastChapterNumberPart = _
                                    GetMetaName( _
                                        InputFilesGridView.Rows(ThisSourceFileGridRow).Cells _
                                            (IFDGVFileNameIndex).Value)

                                'write name back to grid
                                ThisChapterRow.Cells(CDGVChapterNameIndex).Value = _
                                    LastChapterNumberPart

                            ElseIf FilenameString = "<Metadata Title #>" Then

                                'use metadata retrieved from stated file by sequence number
                                'for outline line item
                                ThisSourceFileGridRow = _
                                    ThisChapterRow.Cells(CDGVSequenceIndex).Value - 1

                                'replace chapter name
                                LastChapterNumberPart = _
                                    GetMetaName _
                                        (InputFilesGridView.Rows(ThisSourceFileGridRow).Cells _
                                            (IFDGVFileNameIndex).Value)

                                'write name back to grid
                                ThisChapterRow.Cells(CDGVChapterNameIndex).Value = _
                                    LastChapterNumberPart & " " & LastFileOutlineNumberString
                            Else
                                'enter the stated name followed by line item number
                                'in the grid
                                LastChapterNumberPart = FilenameString

                                'write name back to grid
                                ThisChapterRow.Cells(CDGVChapterNameIndex).Value = _
                                    LastChapterNumberPart & " " & LastFileOutlineNumberString
                            End If

                        ' V rows form the minor level of the outline, and their name always ends
                        ' with the full outline string, for example "Chapter 2.3".
                        Case "V"

                            'if no stated number then use the next minor outline number
                            If ThisChapterRow.Cells(CDGVSetValueIndex).Value.ToString = "" Then
                                LastFileOutlineNumberString = _
                                    NextOutline(2, LastFileOutlineNumberString)
                            Else

                                ' Putting a dot in front before splitting makes element 1 always
                                ' exist and always hold the major part. A current "2.4" with
                                ' stated 7 splits ".2.4" into "", "2", "4" and gives "2.7". A
                                ' current "3" gives "3.7", and an empty current string gives ".7".
                                Dim tempMinor() As String = Split(("." & LastFileOutlineNumberString), ".")

                                'otherwise use the stated number under the current major number
                                LastFileOutlineNumberString = _
                                    tempMinor(1) & "." & _
                                    CInt(ThisChapterRow.Cells(CDGVSetValueIndex).Value)
                            End If

                            'get prefix for the line item
                            If ThisChapterRow.Cells(CDGVSpecialPrefixIndex).Value.ToString = "" Then
                                'if blank then use the chapters prefix
                                FilenameString = IntervalsPrefixComboBox.Text
                            Else
                                'otherwise use prefix from intervals grid
                                FilenameString = ThisChapterRow.Cells(CDGVSpecialPrefixIndex).Value.ToString
                            End If

                            ' Tokens are resolved as in the other two modes.
                            If FilenameString = "<Filename #>" Then

                                'replace chapter name with file name
                                LastChapterNumberPart = _
                                    GetFilenameForTime(ThisChapterRow.Cells(CDGVStartTimeIndex).Value, True)

                            ElseIf FilenameString = "<Metadata Title #>" Then

                                'use metadata retrieved from the file at this time
                                LastChapterNumberPart = _
                                    GetMetaName( _
                                        GetFilenameForTime(ThisChapterRow.Cells(CDGVStartTimeIndex).Value, False))

                            Else
                                'enter the stated name followed by line item number
                                'in the grid
                                LastChapterNumberPart = FilenameString

                            End If

                            'write to the grid
                            ThisChapterRow.Cells(CDGVChapterNameIndex).Value = _
                                LastChapterNumberPart & " " & LastFileOutlineNumberString

                        Case "U"
                            'do not increment

                        Case "I"
                            'increment by interval
                    End Select
                End If

            Next

            ' Runs only after every name is written, so Colorize and the duplicate and blank
            ' checks all see the final names.
            Colorize()

            'compare chapter numbers to see which are duplicated
            CheckForDuplicateChapters()

            'see which chapters are blank
            CheckForBlankChapterNames()

            'chapters track update needed
            ChapterTrackUpdateNeeded = True

            ' Restored after the checks, matching the wait cursor set at the start of this block.
            Me.Cursor = Cursors.Default
        End If

    End Sub

#End Region

End Class
