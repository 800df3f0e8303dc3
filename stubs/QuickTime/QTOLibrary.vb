' Stand-in for QuickTime's COM library (QTOLibrary): a plain stand-in so the program's own code runs;
' not the real QuickTime. A movie carries the facts read from its file (MediaReader.vb); a new movie
' is the "virtual book" built from segments of other movies, with a text track as its chapter list
' and a play clock in movie time (no sound is played).
Imports System.Collections.Generic
Imports System.Runtime.InteropServices

Namespace QTOLibrary

    Public Enum QTEventIDsEnum
        qtEventTimeWillChange = 1668573549          ' 'ctim'
        qtEventRateWillChange = 1918989413          ' 'rate'
        qtEventCurrentChapterDidChange = 1668183405 ' 'cnum'
        qtEventExportProgress = 1702391920          ' 'expp'
    End Enum

    Public Enum QTEventObjectParametersEnum
        qtEventParamMovieTime = 1
        qtEventParamMovieRate = 2
        qtEventParamAmount = 3
    End Enum

    Public Enum QTMovieAnnotationIndicesEnum
        qtAnnotationFullName = 1851878757 ' 'name'
    End Enum

    Public Enum QTMovieCharacteristicsEnum
        qtMovieCharacteristicHasAudio = 1700885107    ' 'ears'
        qtMovieCharacteristicHasVideo = 1702454643    ' 'eyes'
        qtMovieCharacteristicHasChapters = 1667785072 ' 'chap'
    End Enum

    Public Enum QTTrackCharacteristicsEnum
        qtTrackCharacteristicHasAudio = 1700885107                ' 'ears'
        qtTrackCharacteristicHasVideo = 1702454643                ' 'eyes'
        qtTrackCharacteristicHasText = 1954051135                 ' 'txt?'
        qtTrackCharacteristicHasSoundTrackElements = 1936614501   ' 'snde'
    End Enum

    Public Enum QTTrackReferenceTypesEnum
        qtTrackReferenceChapterList = 1667785072 ' 'chap'
    End Enum

    Public Enum QTTransferModesEnum
        qtTransferModeBlend = 32
    End Enum

    ''' <summary>Four-character codes as the Integer the code passes around.</summary>
    Friend Module FourCC
        Public Function Code(ByVal s As String) As Integer
            Return (AscW(s(0)) << 24) Or (AscW(s(1)) << 16) Or (AscW(s(2)) << 8) Or AscW(s(3))
        End Function
        Public Function ToText(ByVal c As Integer) As String
            Return ChrW((c >> 24) And 255) & ChrW((c >> 16) And 255) & ChrW((c >> 8) And 255) & ChrW(c And 255)
        End Function
        ''' <summary>Converts a time between two time scales, rounding.</summary>
        Public Function Rescale(ByVal t As Double, ByVal fromScale As Integer, ByVal toScale As Integer) As Long
            If fromScale <= 0 Then Return 0
            Return CLng(Math.Round(t * toScale / fromScale))
        End Function
    End Module

    Public Class QTUtils
        Public Function FourCharCodeToString(ByVal code As Integer) As String
            Return FourCC.ToText(code)
        End Function
        ''' <summary>The QuickTime error in an HRESULT of facility ITF, otherwise the code itself.</summary>
        Public Function QTErrorFromErrorCode(ByVal errorCode As Integer) As Integer
            If (errorCode And &HFFFF0000) <> &H80040000 Then Return errorCode
            Dim low As Integer = errorCode And &HFFFF
            Return If(low >= 32768, low - 65536, low)
        End Function
    End Class

    Public Class QTUtilsClass
        Inherits QTUtils
    End Class

    Public Class QTQuickTime
        Public ReadOnly Property VersionAsString As String
            Get
                ' This reports the version of this stub assembly, not the version of any installed
                ' QuickTime.
                Dim v As Version = GetType(QTQuickTime).Assembly.GetName().Version
                Return v.Major & "." & v.Minor & "." & v.Build
            End Get
        End Property
    End Class

    Public Interface IQTEventObject
        Function GetParam(ByVal param As QTEventObjectParametersEnum) As Object
    End Interface

    Public Class QTEventObject
        Implements IQTEventObject
        Friend ReadOnly Params As New Dictionary(Of QTEventObjectParametersEnum, Object)
        Public Function GetParam(ByVal param As QTEventObjectParametersEnum) As Object Implements IQTEventObject.GetParam
            Dim v As Object = Nothing
            Params.TryGetValue(param, v)
            Return v
        End Function
    End Class

    Public Class QTEventListeners
        Friend ReadOnly EventIDs As New List(Of Integer)
        Public Sub Add(ByVal eventClass As Integer, ByVal eventID As Integer, Optional ByVal options As Integer = 0, Optional ByVal target As Object = Nothing)
            ' Only the event ID is recorded, and the event class, options and target are ignored,
            ' so listeners that differ only in those are not told apart.
            EventIDs.Add(eventID)
        End Sub
        Public Sub RemoveAll()
            EventIDs.Clear()
        End Sub
    End Class

    Public Class QTFrequencyMeter
        Private ReadOnly Owner As QTMovie
        Friend Sub New(ByVal owner As QTMovie)
            Me.Owner = owner
        End Sub
        ''' <summary>The largest channel count among the movie's sound tracks.</summary>
        Public ReadOnly Property ChannelCount As Integer
            Get
                Dim n As Integer = 0
                For Each t As QTTrack In Owner.TrackList
                    If t.Type = FourCC.Code("soun") Then n = Math.Max(n, t.AudioChannelCount)
                Next
                Return n
            End Get
        End Property
    End Class

    Public Class CFObject
        Friend Sub New(ByVal value As Object, Optional ByVal children As CFObjects = Nothing)
            Me.Value = value
            Me.ChildItems = children
        End Sub
        Public ReadOnly Property Value As Object
        Public ReadOnly Property ChildItems As CFObjects
    End Class

    Public Class CFObjects
        Private ReadOnly Lookup As Func(Of String, Object)
        Friend Sub New(ByVal lookup As Func(Of String, Object))
            Me.Lookup = lookup
        End Sub
        ''' <summary>The item under the key, or Nothing when the movie has none.</summary>
        Public Function ItemByKey(ByVal key As String) As CFObject
            Dim v As Object = Lookup(key)
            If v Is Nothing Then Return Nothing
            Return New CFObject(v)
        End Function
    End Class

    Public Class QTChapter
        Public Property Number As Integer
        Public Property StartTime As Integer
        Public Property Name As String
    End Class

    Public Class QTChapters
        Implements IEnumerable
        Private ReadOnly Items As List(Of QTChapter)
        Friend Sub New(ByVal items As List(Of QTChapter))
            Me.Items = items
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal index As Integer) As QTChapter
            Get
                Return Items(index - 1)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class QTTracks
        Implements IEnumerable
        Private ReadOnly Owner As QTMovie
        Friend Sub New(ByVal owner As QTMovie)
            Me.Owner = owner
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Owner.TrackList.Count
            End Get
        End Property
        ''' <summary>1-based, as QuickTime collections are; Nothing outside the range.</summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As QTTrack
            Get
                If index < 1 OrElse index > Owner.TrackList.Count Then Return Nothing
                Return Owner.TrackList(index - 1)
            End Get
        End Property
        ''' <summary>Enumerates a snapshot, so tracks may be disposed while looping.</summary>
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return New List(Of QTTrack)(Owner.TrackList).GetEnumerator()
        End Function
    End Class

    ''' <summary>A span of a media file laid into a sound track, at a movie time of its movie.</summary>
    Friend Class Segment
        Public Path As String
        Public SourceStart As Double   ' seconds into the file
        Public Length As Double        ' seconds
        Public At As Long              ' movie time units
    End Class

    ''' <summary>A text sample: a start in the track's media time scale and its text.</summary>
    Friend Class TextSample
        Public Time As Long
        Public Text As String
    End Class

    Public Class IQTTrack
        Friend Handle As Integer
        Friend Movie As QTMovie
        Friend Offset As Long                     ' movie time at which the track starts
        Friend Segments As New List(Of Segment)
        Friend Samples As New List(Of TextSample)
        Friend References As New Dictionary(Of Integer, List(Of QTTrack))
        Friend MediaDuration As Long

        Public Property Type As Integer
        Public Property UniqueID As Integer
        Public Property Format As String = ""
        Public Property Kind As String = ""
        Public Property TimeScale As Integer
        Public Property AudioSampleRate As Single
        Public Property AudioChannelCount As Integer
        Public Property AudioChannelLayoutString As String = ""
        Public Property DataRate As Integer
        Public Property Height As Integer
        Public Property top As Integer
        Public Property TransferMode As QTTransferModesEnum
        Public Property OperationColor As String = ""
        Public Property HighQualityMode As Boolean
        Public Property Enabled As Boolean = True
        Public Property Preload As Boolean

        ''' <summary>Media duration in the track's own time scale.</summary>
        Public ReadOnly Property Duration As Integer
            Get
                Return CInt(MediaDuration)
            End Get
        End Property

        Public ReadOnly Property AudioFormatSummaryString As String
            Get
                If Type <> FourCC.Code("soun") Then Return ""
                Return Format & ", " & AudioChannelLayoutString & ", " &
                    (AudioSampleRate / 1000).ToString("0.000", Globalization.CultureInfo.InvariantCulture) & " kHz"
            End Get
        End Property

        Public Function HasCharacteristic(ByVal characteristic As Integer) As Boolean
            Select Case FourCC.ToText(characteristic)
                Case "ears", "snde" : Return Type = FourCC.Code("soun")
                Case "eyes" : Return Type = FourCC.Code("vide") OrElse Type = FourCC.Code("text")
                Case "txt?" : Return Type = FourCC.Code("text")
            End Select
            Return False
        End Function

        ''' <summary>A copy of the track's facts and content, not yet in any movie.</summary>
        Friend Function CloneTrack() As QTTrack
            Dim t As QTTrack = CType(MemberwiseClone(), QTTrack)
            t.Segments = New List(Of Segment)(Segments)
            t.Samples = New List(Of TextSample)(Samples)
            t.References = New Dictionary(Of Integer, List(Of QTTrack))
            Return t
        End Function
    End Class

    Public Class QTTrack
        Inherits IQTTrack
    End Class

    Public Class IQTMovie
        Private Shared ReadOnly Clock As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
        Private Shared Clipboard As QTMovie

        Friend Handle As Integer
        Friend Path As String = ""
        Friend ReadOnly TrackList As New List(Of QTTrack)
        Friend ReadOnly Annotations_ As New Dictionary(Of String, String)
        Friend MetaBox As Byte()
        Friend CoverArt As Byte()
        Friend CoverFromFile As Boolean
        Friend Pending As New Queue(Of KeyValuePair(Of Integer, QTEventObject))
        Friend MovieDuration As Long
        Private BaseTime As Double, BaseClock As Double, CurrentRate As Single, LastChapter As Integer

        Public Property TimeScale As Integer = 600
        Public Property MIMEType As String = ""
        Public Property Size As Long
        Public Property Height As Integer
        Public Property HasChanged As Boolean
        Public Property SelectionStart As Integer
        Public Property SelectionDuration As Integer
        Public ReadOnly Property EventListeners As New QTEventListeners
        Public ReadOnly Property Tracks As QTTracks
        Public ReadOnly Property FrequencyMeter As QTFrequencyMeter

        Friend Sub New()
            Tracks = New QTTracks(CType(Me, QTMovie))
            FrequencyMeter = New QTFrequencyMeter(CType(Me, QTMovie))
            Handle = QTMLClient.Register(Me)
        End Sub

        Public ReadOnly Property Duration As Integer
            Get
                Return CInt(MovieDuration)
            End Get
        End Property

        ' ---- facts ----

        Public Function HasCharacteristic(ByVal characteristic As Integer) As Boolean
            If FourCC.ToText(characteristic) = "chap" Then Return Chapters.Count > 0
            For Each t As QTTrack In TrackList
                If FourCC.ToText(characteristic) = "eyes" AndAlso Not t.Enabled Then Continue For
                If t.HasCharacteristic(characteristic) Then Return True
            Next
            Return False
        End Function

        ''' <summary>The annotation's text, or "" when the movie has none.</summary>
        Public ReadOnly Property Annotation(ByVal annotationID As Integer) As String
            Get
                Dim v As String = Nothing
                If Annotations_.TryGetValue(FourCC.ToText(annotationID), v) Then Return v
                Return ""
            End Get
        End Property

        ''' <summary>Raw annotation data: "artw" the cover image bytes, "meta" the file's meta box.</summary>
        Public ReadOnly Property Annotations As CFObject
            Get
                Return New CFObject(Nothing, New CFObjects(AddressOf AnnotationData))
            End Get
        End Property

        Private Function AnnotationData(ByVal key As String) As Object
            Select Case key
                Case "artw"
                    If CoverArt Is Nothing AndAlso CoverFromFile Then CoverArt = MediaReader.ExtractCover(Path)
                    Return CoverArt
                Case "meta" : Return MetaBox
            End Select
            Return Nothing
        End Function

        ''' <summary>The chapters of the text track that a sound track references as its chapter list.</summary>
        Public ReadOnly Property Chapters As QTChapters
            Get
                Dim list As New List(Of QTChapter)
                Dim chap As QTTrack = ChapterTrack()
                If chap IsNot Nothing Then
                    For Each s As TextSample In chap.Samples
                        Dim start As Long = chap.Offset + FourCC.Rescale(s.Time, chap.TimeScale, TimeScale)
                        If start < MovieDuration OrElse list.Count = 0 Then
                            list.Add(New QTChapter With {.Number = list.Count + 1, .StartTime = CInt(start), .Name = s.Text})
                        End If
                    Next
                End If
                Return New QTChapters(list)
            End Get
        End Property

        Private Function ChapterTrack() As QTTrack
            For Each t As QTTrack In TrackList
                Dim refs As List(Of QTTrack) = Nothing
                If t.Type = FourCC.Code("soun") AndAlso t.References.TryGetValue(FourCC.Code("chap"), refs) Then
                    For Each r As QTTrack In refs
                        If TrackList.Contains(r) Then Return r
                    Next
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>1-based index of the chapter that holds the current time, 0 without chapters.</summary>
        Public ReadOnly Property CurrentChapterIndex As Integer
            Get
                Dim t As Integer = Time, index As Integer = 0
                For Each c As QTChapter In Chapters
                    If c.StartTime <= t OrElse index = 0 Then index = c.Number
                Next
                Return index
            End Get
        End Property

        Public Sub GoToChapter(ByVal chapterNumber As Integer)
            Dim list As QTChapters = Chapters
            If chapterNumber >= 1 AndAlso chapterNumber <= list.Count Then Time = list(chapterNumber).StartTime
        End Sub

        ' ---- play clock ----

        Private Shared Function Seconds() As Double
            Return Clock.Elapsed.TotalSeconds
        End Function

        ''' <summary>Current movie time; playing stops at either end of the movie.</summary>
        Public Property Time As Integer
            Get
                If CurrentRate <> 0 Then
                    ' Time comes from a stopwatch scaled by the rate, so the clock advances
                    ' without any media being decoded or played.
                    Dim t As Double = BaseTime + (Seconds() - BaseClock) * CurrentRate * TimeScale
                    If (CurrentRate > 0 AndAlso t >= MovieDuration) OrElse (CurrentRate < 0 AndAlso t <= 0) Then
                        BaseTime = Math.Max(0, Math.Min(MovieDuration, t))
                        BaseClock = Seconds()
                        SetRate(0)
                    Else
                        Return CInt(Math.Floor(t))
                    End If
                End If
                Return CInt(Math.Floor(BaseTime))
            End Get
            Set(ByVal value As Integer)
                BaseTime = Math.Max(0, Math.Min(MovieDuration, value))
                BaseClock = Seconds()
                Raise(QTEventIDsEnum.qtEventTimeWillChange, QTEventObjectParametersEnum.qtEventParamMovieTime, CInt(BaseTime))
                CheckChapter()
            End Set
        End Property

        Public Property Rate As Single
            Get
                Dim t As Integer = Time ' stops the clock at an end
                Return CurrentRate
            End Get
            Set(ByVal value As Single)
                SetRate(value)
            End Set
        End Property

        Private Sub SetRate(ByVal value As Single)
            If CurrentRate <> 0 Then BaseTime = Math.Max(0, Math.Min(MovieDuration, BaseTime + (Seconds() - BaseClock) * CurrentRate * TimeScale))
            BaseClock = Seconds()
            If value = CurrentRate Then Return
            CurrentRate = value
            Raise(QTEventIDsEnum.qtEventRateWillChange, QTEventObjectParametersEnum.qtEventParamMovieRate, value)
        End Sub

        Public Sub Play()
            ' This only starts the play clock at rate 1; no sound or picture is played, unlike the
            ' real Play.
            SetRate(1)
        End Sub

        Public Sub Pause()
            SetRate(0)
        End Sub

        Private Sub Raise(ByVal eventID As Integer, ByVal param As QTEventObjectParametersEnum, ByVal value As Object)
            If Not EventListeners.EventIDs.Contains(eventID) Then Return
            Dim e As New QTEventObject
            e.Params(param) = value
            ' The event is only queued in Pending, not raised to handlers as the real control
            ' does, and nothing is queued for an ID that no listener was added for.
            Pending.Enqueue(New KeyValuePair(Of Integer, QTEventObject)(eventID, e))
        End Sub

        ''' <summary>Called by the control's timer: advances the clock and notes chapter changes.</summary>
        Friend Sub CheckChapter()
            Dim c As Integer = CurrentChapterIndex
            If c <> LastChapter Then
                LastChapter = c
                Raise(QTEventIDsEnum.qtEventCurrentChapterDidChange, QTEventObjectParametersEnum.qtEventParamAmount, c)
            End If
        End Sub

        ' ---- editing (the virtual book) ----

        Public Sub SelectAll()
            SelectionStart = 0
            SelectionDuration = Duration
        End Sub

        Private Function NextTrackID() As Integer
            Dim id As Integer = 0
            For Each t As QTTrack In TrackList
                id = Math.Max(id, t.UniqueID)
            Next
            Return id + 1
        End Function

        Friend Function AddTrack(ByVal t As QTTrack) As QTTrack
            t.Movie = CType(Me, QTMovie)
            t.Handle = QTMLClient.Register(t)
            TrackList.Add(t)
            Return t
        End Function

        ''' <summary>
        ''' Inserts src's span [start, start+duration) (src movie time) at movie time "at". Sound goes
        ''' into this movie's sound track as a segment of the source file; later material moves on. An
        ''' empty movie takes the source's time scale.
        ''' </summary>
        Public Sub InsertSegment(ByVal src As QTMovie, ByVal start As Integer, ByVal duration As Integer, ByVal at As Integer)
            If TrackList.Count = 0 AndAlso MovieDuration = 0 Then TimeScale = src.TimeScale
            Dim length As Long = FourCC.Rescale(duration, src.TimeScale, TimeScale)
            For Each t As QTTrack In TrackList
                If t.Offset >= at Then t.Offset += length
                For Each s As Segment In t.Segments
                    If s.At >= at Then s.At += length
                Next
            Next
            For Each st As QTTrack In src.TrackList
                ' Only sound tracks are carried over from the source; video, text and other tracks
                ' in the span are skipped, whereas the real InsertSegment inserts every track.
                If st.Type <> FourCC.Code("soun") Then Continue For
                Dim dt As QTTrack = TrackList.Find(Function(x) x.Type = st.Type)
                If dt Is Nothing Then
                    dt = st.CloneTrack()
                    dt.Segments.Clear()
                    dt.MediaDuration = 0
                    dt.Offset = 0
                    dt.UniqueID = NextTrackID()
                    AddTrack(dt)
                End If
                Dim from As Double = start / src.TimeScale, len As Double = duration / src.TimeScale
                If st.Segments.Count = 0 Then
                    dt.Segments.Add(New Segment With {.Path = src.Path, .SourceStart = from, .Length = len, .At = at})
                Else
                    For Each s As Segment In st.Segments ' a source that is itself built from segments
                        Dim a As Double = Math.Max(from, s.At / src.TimeScale), b As Double = Math.Min(from + len, s.At / src.TimeScale + s.Length)
                        If b > a Then dt.Segments.Add(New Segment With {.Path = s.Path, .SourceStart = s.SourceStart + a - s.At / src.TimeScale, .Length = b - a, .At = at + FourCC.Rescale(a - from, 1, TimeScale)})
                    Next
                End If
                dt.MediaDuration += FourCC.Rescale(duration, src.TimeScale, dt.TimeScale)
            Next
            If src.MovieDuration > 0 Then Size += CLng(src.Size * (CDbl(duration) / src.MovieDuration))
            MovieDuration = Math.Max(MovieDuration, at) + length
            HasChanged = True
        End Sub

        ''' <summary>Copies the selection (the whole movie when nothing is selected) to a shared clipboard.</summary>
        Public Sub Copy()
            Dim start As Integer = SelectionStart, length As Integer = SelectionDuration
            If length = 0 Then start = 0 : length = Duration
            Dim clip As New QTMovie With {.TimeScale = TimeScale, .MovieDuration = length}
            For Each t As QTTrack In TrackList
                Dim c As QTTrack = t.CloneTrack()
                c.Samples.Clear()
                Dim first As Long = FourCC.Rescale(start - t.Offset, TimeScale, t.TimeScale)
                Dim last As Long = FourCC.Rescale(start + length - t.Offset, TimeScale, t.TimeScale)
                For Each s As TextSample In t.Samples
                    If s.Time >= first AndAlso s.Time < last Then c.Samples.Add(New TextSample With {.Time = s.Time - first, .Text = s.Text})
                Next
                c.Offset = 0
                c.MediaDuration = Math.Max(0, Math.Min(t.MediaDuration, last) - Math.Max(0, first))
                clip.AddTrack(c)
            Next
            ' The clipboard is a shared field inside this process, not the system clipboard that
            ' the real Copy writes to.
            Clipboard = clip
        End Sub

        ''' <summary>Adds the clipboard's tracks alongside this movie's, starting at the current time.</summary>
        Public Sub Add()
            If Clipboard Is Nothing Then Throw New COMException("Nothing to add", &H80040000 Or (-50 And &HFFFF))
            Dim at As Integer = If(SelectionDuration > 0, SelectionStart, Time)
            For Each t As QTTrack In Clipboard.TrackList
                Dim c As QTTrack = t.CloneTrack()
                c.UniqueID = NextTrackID()
                c.Offset = at
                AddTrack(c)
            Next
            MovieDuration = Math.Max(MovieDuration, at + FourCC.Rescale(Clipboard.MovieDuration, Clipboard.TimeScale, TimeScale))
            HasChanged = True
        End Sub

        ''' <summary>Writes the movie's sound, its segments joined, to a QuickTime file with ffmpeg.</summary>
        Public Sub SaveSelfContained(ByVal fileName As String, Optional ByVal flags As Object = Nothing)
            ' The flags argument is ignored, and only sound segments are written, joined by ffmpeg
            ' and encoded as AAC. Text tracks, chapters and annotations are not saved, unlike the
            ' real SaveSelfContained, which writes the whole movie.
            Dim args As New System.Text.StringBuilder("-v error -y")
            Dim n As Integer = 0
            For Each t As QTTrack In TrackList
                For Each s As Segment In t.Segments
                    args.AppendFormat(Globalization.CultureInfo.InvariantCulture, " -ss {0} -t {1} -i ""{2}""", s.SourceStart, s.Length, s.Path)
                    n += 1
                Next
            Next
            If n = 0 Then Throw New COMException("Movie has no sound", &H80040000 Or (-2010 And &HFFFF))
            args.Append(" -filter_complex """)
            For i As Integer = 0 To n - 1
                args.Append("[" & i & ":a]")
            Next
            args.Append("concat=n=" & n & ":v=0:a=1"" -c:a aac """ & fileName & """")
            If MediaReader.Run("ffmpeg", args.ToString()) Is Nothing Then Throw New COMException("Save failed", &H80040000 Or (-36 And &HFFFF))
        End Sub

        Friend Sub Release()
            QTMLClient.Unregister(Handle)
            For Each t As QTTrack In TrackList
                QTMLClient.Unregister(t.Handle)
            Next
        End Sub
    End Class

    Public Class QTMovie
        Inherits IQTMovie
    End Class

End Namespace
