Imports QTOControlLib
Imports QTOLibrary
Imports System.Threading
Imports System.ComponentModel

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    'Windows Forms Designer uses it
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The image name, width and height are all kept as strings, and each is empty until set.
    ''' </summary>
    Public MyImageFileName As String = ""
    Public MyImageFileWidth As String = ""
    Public MyImageFileHeight As String = ""
    Public QTMLFound As Boolean = False
    Public ChaptersGridViewSortNeeded As Boolean = False
    Public ChapterTrackUpdateNeeded As Boolean = False
    Public UpdatingInputFiles As Boolean = False
    ''' <summary>
    ''' The length starts at zero, and the text form below starts as zero hours, minutes, seconds
    ''' and milliseconds.
    ''' </summary>
    Public TotalMovieLength As Long = 0
    Public TotalMovieDuration As String = "00:00:00.000"

    Public AACFormat As String = "AAC"
    Public HEAACFormat As String = "MPEG 4 High Efficiency AAC"
    Public HEAACAlternateFormat As String = "MPEG-4 HE AAC"
    Public MoviesAudioFormat As String = ""
    Public AudioAACFormat As String = ""
    ''' <summary>
    ''' A QuickTime timescale counts units per second, so 1000 makes each time value a millisecond.
    ''' </summary>
    Public MoviesTimescale As Integer = 1000
    Public AudioTrackTimescale As Integer = 1000
    Public AudioSampleRate As Integer = 44100
    Public AudioAverageBitRate As Integer = 16000
    Public AudioBitDepth As Integer = 16
    Public MoviesChannels As Single = 2

    Public ExportRunning As Boolean = False
    Public alarmCounter As Integer = 0
    Public RateChangeFromZeroWasTriggered As Boolean = True
    Public ScrubbingAudio As Boolean = False

    Public AutoBuild As Boolean = False
    ''' <summary>
    ''' Space(3) puts three spaces in front of each label text.
    ''' </summary>
    Public AutoBuildOnText As String = Space(3) & "Autobuild On"
    Public AutoBuildOffText As String = Space(3) & "Autobuild Off"
    Public AutoBuildInProcess As Boolean = False
    Public SaveInProcess As Boolean = False

    Public MyOutputFileName As String = ""
    Public MyOutputFileLength As Long = 0
    Public MyTempFile As String = ""
    Public UserAddedChapters As Integer = 0

    ''' <summary>
    ''' This holds Nothing until a thread is assigned.
    ''' </summary>
    Public MP4Thread As Thread = Nothing

    ''' <summary>
    ''' It is typed as Object, though it starts as the Boolean False.
    ''' </summary>
    Public UpdatingChapterTrackNow As Object = False

    ''' <summary>
    ''' The start tab begins as the input files tab, named by the same string.
    ''' </summary>
    Public StartTab As String = "InputFilesTabPageEX"
    Public InputFilesTab As String = "InputFilesTabPageEX"
    Public ChapterTab As String = "ChaptersTabPageEX"
    Public MetadataTab As String = "MetadataTabPageEX"
    Public TempFiles As New System.Collections.Specialized.StringCollection
    Public OpenedProjectFile As String = ""
    ''' <summary>
    ''' SortOrder.None means no sort order has been recorded yet.
    ''' </summary>
    Public LastInputFilesSortOrder As SortOrder = SortOrder.None
    Public FileOrderChanged As Boolean = False
    Public AutobuildState As Boolean = False
    Public ProjectDirty As Boolean = False
    Public CurrentProjectName As String = "the current project"

    'Global column index variables for the DataGridView columns
    Public IFDGVFileNumIndex As Integer = 0
    ''' <summary>
    ''' Indexes count from zero, so the file name is the second column of the input files grid.
    ''' </summary>
    Public IFDGVFileNameIndex As Integer = 1
    Public IFDGVLengthIndex As Integer = 2
    Public IFDGVAudioLengthIndex As Integer = 3
    ''' <summary>
    ''' The chapter grid indexes run from 0 to 8 in the order declared here.
    ''' </summary>
    Public CDGVNumberIndex As Integer = 0
    Public CDGVStartTimeIndex As Integer = 1
    Public CDGVChapterNameIndex As Integer = 2
    Public CDGVChapterTypeIndex As Integer = 3
    Public CDGVSequenceIndex As Integer = 4
    Public CDGVSetValueIndex As Integer = 5
    Public CDGVSpecialPrefixIndex As Integer = 6
    Public CDGVChapterImageIndex As Integer = 7
    Public CDGVImageFileNameIndex As Integer = 8

    Public FilesWaitingToBeAdded As Boolean = False
    Public UserCancelledConversion As Boolean = False
    Public FirstPassForceConversion As Boolean = True

    ''' <summary>
    ''' InitializeComponent creates the designer-made controls, so it runs before anything else in
    ''' the constructor.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' disposing is False when the call comes from the finalizer, and then the components
            ' are left alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Because this is in Finally, the base Dispose runs even if disposing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
