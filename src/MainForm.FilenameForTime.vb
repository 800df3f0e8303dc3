Imports System.IO
Imports Microsoft.VisualBasic
Imports iTunesLib

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Private Function GetFilenameForTime(ByVal Timecode As String, ByVal ShortName As Boolean) As String
        Dim DesiredLength As Long = GetLengthFromTimeCode(Timecode, MoviesTimescale)
        Dim CurrentLength As Long = 0
        Dim Row As Object
        Dim Filename As String = ""
        For Each Row In InputFilesGridView.Rows
            CurrentLength += Row.Cells(IFDGVLengthIndex).Value
            ' Strict comparison: with lengths 100 and 200, time 100 falls in the second row.
            If DesiredLength < CurrentLength Then
                Filename = Row.Cells(IFDGVFileNameIndex).Value
                If ShortName Then
                    Filename = Path.GetFileNameWithoutExtension(Filename)
                End If
                Exit For
            End If
        Next
        ' Stays empty when the time reaches or exceeds the total length.
        Return Filename
    End Function


End Class
