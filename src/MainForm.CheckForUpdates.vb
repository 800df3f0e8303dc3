Imports System.Data.OleDb
Imports iTunesLib
Imports WMPLib
Imports System.Windows.Forms
Imports TabControlEX

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    '******************************************************
    'Chapter and Verse Version Checking
    '******************************************************
    ''' <summary>
    ''' Builds one of three messages from what UpdateAvailable returns and shows it in an
    ''' information box: 1 means a newer release, 0 means the copy is current, and any other value
    ''' means the check failed. While AutoBuildInProcess is True it returns at once, so no dialog
    ''' appears.
    ''' </summary>
    Public Sub CheckForUpdates()
        If Me.AutoBuildInProcess = True Then Exit Sub

        ' Both strings start empty. sMessageExtra is handed to UpdateAvailable, and any text it
        ' holds afterwards is appended to the message.
        Dim sMessage As String = ""
        Dim sMessageExtra As String = ""

        'Check if update is available; modify message
        If UpdateAvailable(sMessageExtra) = 1 Then
            sMessage = "A newer version of Chapter and Verse" & Chr(13) & Chr(10)
            sMessage = sMessage & "is available." & Chr(13) & Chr(10) & Chr(13) & Chr(10)
            sMessage = sMessage & "Please go www.lodensoftware.com" & Chr(13) & Chr(10)
            sMessage = sMessage & "to download the updated version." & Chr(13) & Chr(10)
            ' Here the extra text follows a blank line, whereas in the up-to-date branch it
            ' follows directly and ends with a line break.
            If sMessageExtra <> String.Empty Then
                sMessage = sMessage & Chr(13) & Chr(10) & sMessageExtra
            End If

        ElseIf UpdateAvailable(sMessageExtra) = 0 Then
            sMessage = "Your version of Chapter and Verse" & Chr(13) & Chr(10)
            sMessage = sMessage & "is up to date." & Chr(13) & Chr(10)
            If sMessageExtra <> String.Empty Then
                sMessage = sMessage & sMessageExtra & Chr(13) & Chr(10)
            End If

        Else
            ' Reached when the second call returns anything other than 1 or 0.
            sMessage = "Unable to retrieve update information" & Chr(13) & Chr(10)
            sMessage = sMessage & "from www.lodensoftware.com." & Chr(13) & Chr(10) & Chr(13) & Chr(10)
            sMessage = sMessage & "Please check your firewall settings" & Chr(13) & Chr(10)
            sMessage = sMessage & "or try again later." & Chr(13) & Chr(10)

        End If

        'Display message
        MessageBoxEx.MyMsgBox(sMessage, MsgBoxStyle.Information, "Chapter and Verse Version Check")

    End Sub

    Private Sub CheckForUpdatesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CheckForUpdatesToolStripMenuItem.Click

        ' The menu item takes the same path, so it is also silenced while AutoBuildInProcess is
        ' True.
        CheckForUpdates()

    End Sub

    ''' <summary>
    ''' Holds one chapter, with its start time kept as text rather than as a numeric time.
    ''' </summary>
    Public Structure ChapterStructure
        Public StartTime As String
        Public ChapterName As String
        Public ImageFileName As String
    End Structure

    Public Structure FileValidationInfo
        Public FileFullPath As String
        Public FileName As String
        Public OpenByQT As Boolean
        Public OpenByWMA As Boolean
        Public DRMProtected As Boolean
        Public OpenByMP4V2 As Boolean
        Public HasAudioTrack As Boolean
        Public HasVideoTrack As Boolean
        Public HasJPEGTrack As Boolean
        Public HasTimescaleError As Boolean
        Public HasChapters As Boolean
        ''' <summary>
        ''' Each Long duration sits beside the Integer timescale of the same level: movie, audio
        ''' track and media.
        ''' </summary>
        Public MovieDuration As Long
        Public MovieTimescale As Integer
        Public AudioDuration As Long
        Public AudioTrackTimescale As Integer
        Public AudioChannels As Integer
        Public AudioSampleRate As Integer
        Public AudioBitRateCalc As Integer
        Public AudioBitRate As Integer
        Public AudioBitDepth As Integer
        Public AudioFormatSummary As String
        Public AudioFormat As String
        Public AudioTrackCount As Integer
        Public AudioTrackID As Integer
        Public MediaDuration As Long
        Public MediaTimescale As Integer
    End Structure

    ''' <summary>
    ''' Every tag value is a string, including Year and the track and disc fields TrackM, TrackN,
    ''' DiscM and DiscN.
    ''' </summary>
    Public Structure MetadataStructure
        Public Name As String
        Public Album As String
        Public Artist As String
        Public Composer As String
        Public Comments As String
        Public AlbumArtist As String
        Public Grouping As String
        Public Copyright As String
        Public Genre As String
        Public Year As String
        Public TrackM As String
        Public TrackN As String
        Public DiscM As String
        Public DiscN As String
        Public ImageFileName As String
        Public Tool As String
    End Structure

End Class
