Option Explicit On

Imports QTOControlLib
Imports QTOLibrary
Imports System.Environment
Imports System.Security.Permissions

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    'These store the colors of the different chapter types.
    Public FileColor As Drawing.Color
    Public IntervalColor As Drawing.Color
    Public ImportColor As Drawing.Color
    Public UserColor As Drawing.Color
    Public DefaultColor As Drawing.Color
    ' the column index of the chapter list cdgv


#Region "Chapter Functions"

    ''' <summary>
    ''' Paints the start time, name and image cells of each row by the type code in the type column:
    ''' "F", "V", "I" or "U". Any other value falls to DefaultColor, and CStr turns an empty cell
    ''' into "", so it does too.
    ''' </summary>
    Private Sub Colorize()
        For Each row As DataGridViewRow In ChaptersGridView.Rows
            Select Case CStr(row.Cells(CDGVChapterTypeIndex).Value)
                Case "F"
                    row.Cells(CDGVStartTimeIndex).Style.BackColor = Me.FileColor
                    row.Cells(CDGVChapterNameIndex).Style.BackColor = Me.FileColor
                    row.Cells(CDGVChapterImageIndex).Style.BackColor = Me.FileColor
                Case "V"
                    row.Cells(CDGVStartTimeIndex).Style.BackColor = Me.IntervalColor
                    row.Cells(CDGVChapterNameIndex).Style.BackColor = Me.IntervalColor
                    row.Cells(CDGVChapterImageIndex).Style.BackColor = Me.IntervalColor
                Case "I"
                    row.Cells(CDGVStartTimeIndex).Style.BackColor = Me.ImportColor
                    row.Cells(CDGVChapterNameIndex).Style.BackColor = Me.ImportColor
                    row.Cells(CDGVChapterImageIndex).Style.BackColor = Me.ImportColor
                Case "U"
                    row.Cells(CDGVStartTimeIndex).Style.BackColor = Me.UserColor
                    row.Cells(CDGVChapterNameIndex).Style.BackColor = Me.UserColor
                    row.Cells(CDGVChapterImageIndex).Style.BackColor = Me.UserColor
                Case Else
                    row.Cells(CDGVStartTimeIndex).Style.BackColor = Me.DefaultColor
                    row.Cells(CDGVChapterNameIndex).Style.BackColor = Me.DefaultColor
                    row.Cells(CDGVChapterImageIndex).Style.BackColor = Me.DefaultColor
            End Select
        Next
    End Sub

    'This function checks for duplicate chapter start times and chapter names. It sets the error
    '   text for both the Start Time column and the Chapter Name column of the involved rows.
    Private Sub CheckForDuplicateChapters()
        Dim HasDupStartTime As Boolean = False ' this indicates a duplicate start time
        Dim HasDupChapterName As Boolean = False ' This indicates a dupicate chapter name

        ' Each row is compared with every other row, so both rows of a matching pair get flagged,
        ' each on its own pass.
        For Each row1 In ChaptersGridView.Rows ' THE FIRST FOR EACH LOOP SELECTS ONE ROW TO BE EXAMINED
            HasDupStartTime = False ' these reset the flags for this row.
            HasDupChapterName = False

            For Each row2 In ChaptersGridView.Rows  'THE SECOND FOR EACH LOOP SELECTS A *DIFFERENT* ROW 
                If row1.Index <> row2.Index Then    '   DIFFERENT FROM THE FIRST (MUST BE DIFFERENT ROWS)
                    If row1.Cells(CDGVStartTimeIndex).Value = row2.Cells(CDGVStartTimeIndex).Value Then
                        HasDupStartTime = True      'HasDupSTartTime = True if TWO StartTimes are the same
                    End If
                    If row1.Cells(CDGVChapterNameIndex).Value = row2.Cells(CDGVChapterNameIndex).Value Then
                        HasDupChapterName = True    'HasDupChapterName = True if TWO ChapterNames are the same
                    End If
                End If
            Next ' repeat the For Each until the second row has been compared to all other rows in the grid view

            If HasDupStartTime Then 'If there are TWO StartTimes the same
                ' The duplicate message is written only into a cell with no error yet, so a format
                ' or length error already there takes precedence.
                If row1.Cells(CDGVStartTimeIndex).ErrorText = String.Empty Then
                    row1.Cells(CDGVStartTimeIndex).ErrorText = "Duplicate Chapter Start Times Are Not Allowed."
                End If
            Else ' If NOT, then ...
                ' InStr returns the match position, which converts to True when non-zero. Only
                ' duplicate messages are cleared here, so other errors survive a rescan.
                If InStr(row1.Cells(CDGVStartTimeIndex).ErrorText, "Duplicate") Then
                    row1.Cells(CDGVStartTimeIndex).ErrorText = String.Empty
                End If
            End If

            If HasDupChapterName Then 'If there are TWO ChapterNames the same
                If row1.Cells(CDGVChapterNameIndex).ErrorText = String.Empty Then
                    row1.Cells(CDGVChapterNameIndex).ErrorText = "Duplicate Chapter Names Are Not Allowed."
                End If
            Else ' If NOT, then ...
                If InStr(row1.Cells(CDGVChapterNameIndex).ErrorText, "Duplicate") Then
                    row1.Cells(CDGVChapterNameIndex).ErrorText = String.Empty
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Marks every row whose name equals String.Empty. Under VB's loose comparison a Nothing value
    ''' also counts. This routine only sets errors and never clears them.
    ''' </summary>
    Private Sub CheckForBlankChapterNames()
        For Each row In ChaptersGridView.Rows
            If row.Cells(CDGVChapterNameIndex).Value = String.Empty Then
                row.cells(CDGVChapterNameIndex).ErrorText = "Chapter Name must not be empty."
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets error text but never sets e.Cancel, so the value is committed anyway and CellEndEdit
    ''' gets the chance to rewrite it and clear the message.
    ''' </summary>
    Private Sub ChaptersGridView_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles ChaptersGridView.CellValidating

        ' If the cell is a Start Time cell then verify proper format and validity of start time value.
        If e.ColumnIndex = CDGVStartTimeIndex Then
            ' The checks run in order, and the duplicate scan runs only if the value is non-empty,
            ' well formed and within the book length. Entries such as "00:01:30" or "+00:00:30"
            ' fail the format check here and get the format message, which CellEndEdit clears once
            ' it has converted them.
            If e.FormattedValue IsNot Nothing AndAlso String.IsNullOrEmpty(e.FormattedValue.ToString()) Then
                ChaptersGridView.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = "Start Time must not be empty"
            ElseIf Not ValidateTimeString(e.FormattedValue.ToString) Then
                ChaptersGridView.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = "Format [HH:MM:SS:FFF], FFF must be between 000 and 999"
            ElseIf GetNumbersOutOfString(e.FormattedValue.ToString) > GetNumbersOutOfString(Me.TotalMovieDuration) Then
                ChaptersGridView.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = "Start Time must be less than length of audiobook."
            Else
                For Each row In ChaptersGridView.Rows
                    If Not row.Index = e.RowIndex Then
                        ' Compares the typed text with each other row's stored start time. The
                        ' current row is skipped so that an unchanged value does not match itself.
                        If e.FormattedValue = row.cells(CDGVStartTimeIndex).Value Then
                            ChaptersGridView.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = "Duplicate Chapter Start Times Are Not Allowed."
                        End If
                    End If
                Next
            End If
            'If the cell is a chapter Name cell then verify not empty and not duplicate name.
        ElseIf e.ColumnIndex = CDGVChapterNameIndex Then
            ' A blank name gets its message first, but the duplicate loop below still runs and can
            ' replace it with the duplicate message.
            If e.FormattedValue IsNot Nothing AndAlso String.IsNullOrEmpty(e.FormattedValue.ToString()) Then
                ChaptersGridView.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = "Chapter Name must not be empty."
            End If
            For Each row In ChaptersGridView.Rows
                If Not row.Index = e.RowIndex Then
                    If e.FormattedValue = row.Cells(CDGVChapterNameIndex).Value Then
                        ChaptersGridView.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = "Duplicate Chapter Names Are Not Allowed."
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Runs after the value is committed: it normalises start times first and then decides whether
    ''' an existing error can be removed.
    ''' </summary>
    Private Sub ChaptersGridView_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ChaptersGridView.CellEndEdit
        Dim TimeStr As String

        If e.ColumnIndex = CDGVStartTimeIndex Then
            ' A length of 8 means HH:MM:SS without milliseconds. For example, "00:01:30" becomes
            ' "00:01:30.000" if that passes ValidateTimeString.
            If CStr(ChaptersGridView.Rows(e.RowIndex).Cells(e.ColumnIndex).Value).Length = 8 Then
                TimeStr = ChaptersGridView.Rows(e.RowIndex).Cells(e.ColumnIndex).Value + ".000"
                If ValidateTimeString(TimeStr) Then
                    ChaptersGridView.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = TimeStr
                End If
            End If

            ' Relative entries need a previous row to count from, so row 0 is never adjusted.
            If e.RowIndex > 0 Then
                ' The first character is dropped as the sign. For example, "+00:00:30" becomes
                ' "00:00:30.000", which is added to the previous row's time after both are
                ' converted with MoviesTimescale, and the sum is converted back to a time code.
                If CStr(ChaptersGridView.Rows(e.RowIndex).Cells(e.ColumnIndex).Value).Contains("+") Then
                    ' If the '+' though '- 'precedes the time code i.e. "00:00:00:000"the happily take care of it
                    TimeStr = ChaptersGridView.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString.Substring(1)
                    Dim CurrentLength As Long
                    Dim AdjustmentLength As Long
                    Dim ModifiedLength As Long
                    Dim CurrentTimeStr As String
                    Dim ModifiedTimeStr As String
                    If TimeStr.Length = 8 Then
                        TimeStr = TimeStr + ".000"
                    End If
                    ' The base for the shift is the start time of the row directly above, not this
                    ' row's old value.
                    CurrentTimeStr = CStr(ChaptersGridView.Rows(e.RowIndex - 1).Cells(e.ColumnIndex).Value)
                    ' If either string is not a valid time, the cell keeps the raw "+..." text,
                    ' and the error from CellValidating stays.
                    If ValidateTimeString(TimeStr) And ValidateTimeString(CurrentTimeStr) Then
                        CurrentLength = GetLengthFromTimeCode(CurrentTimeStr, Me.MoviesTimescale)
                        AdjustmentLength = GetLengthFromTimeCode(TimeStr, Me.MoviesTimescale)
                        ModifiedLength = CurrentLength + AdjustmentLength
                        ModifiedTimeStr = GetTimeCodeFromLength(ModifiedLength, Me.MoviesTimescale)
                        If ValidateTimeString(ModifiedTimeStr) Then
                            ChaptersGridView.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = ModifiedTimeStr
                        End If
                    End If
                End If
                ' This check runs on the value the "+" branch may just have written, but a
                ' converted HH:MM:SS.mmm time contains no "-", so only one branch changes the
                ' cell.
                If CStr(ChaptersGridView.Rows(e.RowIndex).Cells(e.ColumnIndex).Value).Contains("-") Then
                    ' only dealing with '- ' as opoosed to + a simple '-' can still happily be dealt with. The minute you precede the time with '-' any way.
                    TimeStr = ChaptersGridView.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString.Substring(1)
                    Dim CurrentLength As Long
                    Dim AdjustmentLength As Long
                    Dim ModifiedLength As Long
                    Dim CurrentTimeStr As String
                    Dim ModifiedTimeStr As String
                    If TimeStr.Length = 8 Then
                        TimeStr = TimeStr + ".000"
                    End If
                    CurrentTimeStr = CStr(ChaptersGridView.Rows(e.RowIndex - 1).Cells(e.ColumnIndex).Value)
                    If ValidateTimeString(TimeStr) And ValidateTimeString(CurrentTimeStr) Then
                        CurrentLength = GetLengthFromTimeCode(CurrentTimeStr, Me.MoviesTimescale)
                        AdjustmentLength = GetLengthFromTimeCode(TimeStr, Me.MoviesTimescale)
                        ModifiedLength = CurrentLength - AdjustmentLength
                        ' A result that is zero or negative is rejected, and the cell keeps its
                        ' "-..." text. For example, "-00:10:00" under a row at "00:05:00.000"
                        ' gives a negative length and changes nothing.
                        If ModifiedLength > 0 Then
                            ModifiedTimeStr = GetTimeCodeFromLength(ModifiedLength, Me.MoviesTimescale)
                            If ValidateTimeString(ModifiedTimeStr) Then
                                ChaptersGridView.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = ModifiedTimeStr
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' Clearing happens only when the cell already has an error, which is usually one set by
        ' CellValidating before the value was normalised.
        If Not ChaptersGridView.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = String.Empty Then
            If e.ColumnIndex = CDGVStartTimeIndex Then
                ' The error is removed only if the now-final value is well formed and not beyond
                ' TotalMovieDuration. The full duplicate rescan then runs whether or not it was
                ' removed.
                If ValidateTimeString(CStr(ChaptersGridView.Rows(e.RowIndex).Cells(e.ColumnIndex).Value)) AndAlso (GetNumbersOutOfString(ChaptersGridView.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString) <= GetNumbersOutOfString(Me.TotalMovieDuration)) Then
                    ChaptersGridView.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = String.Empty
                End If
                CheckForDuplicateChapters()

            ElseIf e.ColumnIndex = CDGVChapterNameIndex Then
                ' A name that is present clears its error. Any remaining duplicate is put back by
                ' the rescan below, since the rescan writes into empty error text.
                If (ChaptersGridView.Rows(e.RowIndex).Cells(e.ColumnIndex).Value IsNot Nothing) AndAlso Not String.IsNullOrEmpty(ChaptersGridView.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString()) Then
                    ChaptersGridView.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = String.Empty
                End If
                CheckForDuplicateChapters()
            End If
        End If
    End Sub

    Private Sub ChaptersGridView_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles ChaptersGridView.CellMouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' Toggling MultiSelect off and on drops any earlier multi-row selection, so that only
            ' the clicked row ends up selected.
            If (ChaptersGridView.RowCount > 0) And (e.RowIndex >= 0) Then
                ChaptersGridView.MultiSelect = False
                ChaptersGridView.MultiSelect = True

                ' The current cell is moved to the clicked row so that SetChapterProperties, which
                ' reads CurrentCell.RowIndex, opens the row that was right-clicked.
                ChaptersGridView.CurrentCell = ChaptersGridView.Rows(e.RowIndex).Cells(CDGVStartTimeIndex)
                ChaptersGridView.Rows(e.RowIndex).Selected = True
                ' Cursor.Position is in screen coordinates and is converted so the menu opens
                ' where the mouse is, relative to the grid.
                Dim currentMouseOverRow As Point = ChaptersGridView.PointToClient(Cursor.Position)
                ChaptersContextMenuStrip.Show(ChaptersGridView, currentMouseOverRow)
            End If
        End If

    End Sub

    Private Sub SetChapterPropertiesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SetChapterPropertiesToolStripMenuItem.Click
        ' Passes the current row's index to ChapterProperties.ShowMyDialog.
        If ChaptersGridView.RowCount > 0 And ChaptersGridView.CurrentCell.RowIndex >= 0 Then
            ChapterProperties.ShowMyDialog(ChaptersGridView.CurrentCell.RowIndex)
        End If
    End Sub

    ''' <summary>
    ''' Accepts only the exact 12-character form HH:MM:SS.mmm: digits at positions 0-1, 3-4, 6-7 and
    ''' 9-11, ":" at 2 and 5, and "." at 8. For example, "01:02:03.456" passes, while "01:02:03:456"
    ''' fails at position 8 and "1:02:03.456" fails on length.
    ''' </summary>
    Private Function ValidateTimeString(ByVal TimeStr As String) As Boolean
        Dim LocalDecimalSeparator As String = ""
        ' This function takes a string that is supposed to be a valid time string and tests it or validity. 
        ' A proper string is of the form HH:MM:SS.mmm
        ValidateTimeString = True

        If TimeStr.Length = 12 Then
            'Make sure HH, MM, SS, and mmm are numeric
            ValidateTimeString = True
            If Not IsNumeric(TimeStr.Substring(0, 1)) Then
                ValidateTimeString = False
            ElseIf Not IsNumeric(TimeStr.Substring(1, 1)) Then
                ValidateTimeString = False
            ElseIf Not IsNumeric(TimeStr.Substring(3, 1)) Then
                ValidateTimeString = False
            ElseIf Not IsNumeric(TimeStr.Substring(4, 1)) Then
                ValidateTimeString = False
            ElseIf Not IsNumeric(TimeStr.Substring(6, 1)) Then
                ValidateTimeString = False
            ElseIf Not IsNumeric(TimeStr.Substring(7, 1)) Then
                ValidateTimeString = False
            ElseIf Not IsNumeric(TimeStr.Substring(9, 1)) Then
                ValidateTimeString = False
            ElseIf Not IsNumeric(TimeStr.Substring(10, 1)) Then
                ValidateTimeString = False
            ElseIf Not IsNumeric(TimeStr.Substring(11, 1)) Then
                ValidateTimeString = False
            ElseIf Not TimeStr.Substring(2, 1) = ":" Then
                ValidateTimeString = False
            ElseIf Not TimeStr.Substring(5, 1) = ":" Then
                ValidateTimeString = False
            ElseIf Not TimeStr.Substring(8, 1) = "." Then
                ValidateTimeString = False
            ElseIf ValidateTimeString Then
                ' Three characters already known to be digits convert to a value between 0 and
                ' 999, so this range check passes whenever it is reached.
                If (CInt(TimeStr.Substring(9, 3)) > 999) Or (CInt(TimeStr.Substring(9, 3)) < 0) Then
                    ValidateTimeString = False
                End If
            End If
        Else
            ValidateTimeString = False
        End If
    End Function

    ''' <summary>
    ''' Returns True at the first start-time cell carrying any error text, whatever the message. An
    ''' empty grid returns False.
    ''' </summary>
    Private Function StartTimeErrorTextExists() As Boolean
        StartTimeErrorTextExists = False
        For Each row As DataGridViewRow In ChaptersGridView.Rows
            If row.Cells(CDGVStartTimeIndex).ErrorText <> String.Empty Then
                StartTimeErrorTextExists = True
                Exit Function
            End If
        Next
    End Function

#End Region 'change chapter names, starttimes


End Class
