Imports System.Runtime.InteropServices

''' <summary>
''' Holds the raw libmp4v2 entry points and shared helpers that wrap them. Every file handle is an
''' Integer returned by MP4Read, MP4Modify or MP4CreateEx, and it must be passed back unchanged
''' until MP4Close or MP4BasicClose. Several helpers copy managed arrays into unmanaged memory
''' because the native calls take a pointer and a byte count.
''' </summary>
Public Class libmp4v2

#Region "libmp4v2 declarations"        
    Public Declare Function MP4FileInfo Lib "libmp4v2.dll" (ByVal filename As String, Optional ByVal trackid As UInt32 = 0) As IntPtr
    ''' <summary>
    ''' Opens an existing file read-only and returns its handle; the callers here treat 0 as
    ''' failure. A handle from MP4Read is used only as a source, for example inFile in
    ''' MP4ConcatenateAudio.
    ''' </summary>
    Public Declare Function MP4Read Lib "libmp4v2.dll" (ByVal filename As String, ByVal verbosity As UInt32) As Integer
    ''' <summary>
    ''' Opens a file for in-place changes. Chapters, samples and properties written through this
    ''' handle reach the file when MP4Close is called on it, which is why CreateQTChaptersEvery and
    ''' MP4ConcatenateAudio end with MP4Close.
    ''' </summary>
    Public Declare Function MP4Modify Lib "libmp4v2.dll" (ByVal filename As String, ByVal verbosity As UInt32, ByVal flags As UInt32) As Integer
    Public Declare Function MP4Optimize Lib "libmp4v2.dll" (ByVal existingfilename As String, ByVal newfilename As String, ByVal verbosity As UInt32) As Boolean
    Public Declare Auto Sub MP4Close Lib "libmp4v2.dll" (ByVal hfile As Integer)
    ''' <summary>
    ''' CreateQTChaptersEvery uses this only on its abort path, where no chapter track has been
    ''' added.
    ''' </summary>
    Public Declare Auto Sub MP4BasicClose Lib "libmp4v2.dll" (ByVal hfile As Integer) 'Don't clean-up everything
    Public Declare Function MP4Create Lib "libmp4v2.dll" (ByVal filename As String, ByVal verbosity As UInt32, flags As UInt32) As Integer
    ''' <summary>
    ''' Creates a new file with explicit brands. MP4ConcatenateAudio uses it when the destination
    ''' does not exist yet, passing the brand array and its count, which must match.
    ''' </summary>
    Public Declare Function MP4CreateEx Lib "libmp4v2.dll" (ByVal filename As String, ByVal verbosity As UInt32, ByVal flags As UInt32, ByVal add_ftyp As Integer, ByVal add_iods As Integer, ByVal majorBrand As String, ByVal minorVersion As UInt32, ByVal compatibleBrands() As String, ByVal compatibleBrandsCount As UInt32) As Integer
    Public Declare Auto Sub MP4DeleteChapters Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal chapterTrackID As UInt32, ByVal deleteQT As Boolean)
    ''' <summary>
    ''' Returns the track ID of the index-th track of the given four-character type, or
    ''' MP4_INVALID_TRACK_ID when there is none. The callers always pass index 0 and subType 0,
    ''' which selects the first audio track.
    ''' </summary>
    Public Declare Function MP4FindTrackId Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal index As UInt16, ByVal type As String, ByVal subType As Byte) As UInt32
    Public Declare Function MP4GetTrackIntegerProperty Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal trackid As UInt32, ByVal propname As String, ByRef retvalue As UInt64) As Boolean
    Public Declare Function MP4GetTrackStringProperty Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal trackid As UInt32, ByVal propname As String, ByRef retvalue As String) As Boolean
    Public Declare Auto Function MP4AddAudioTrack Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal timescale As UInt32, ByVal sampleDuration As Int64, ByVal audioType As Byte) As UInt32
    ''' <summary>
    ''' Copies a track's definition into another open file and returns the new track ID.
    ''' MP4ConcatenateAudio then appends samples to that track with MP4CopySample.
    ''' </summary>
    Public Declare Auto Function MP4CloneTrack Lib "libmp4v2.dll" (ByVal srcfile As Integer, ByVal srcTrackId As UInt32, ByVal dstfile As Integer, Optional ByVal dstHintTrackReferenceTrack As UInt32 = MP4_INVALID_TRACK_ID) As UInt32
    Public Declare Auto Function MP4GetTrackEsdsObjectTypeId Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal trackId As UInt32) As Byte
    Public Declare Auto Function MP4GetTrackBitRate Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal trackId As UInt32) As Integer
    Public Declare Auto Function MP4AddTextTrack Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal refTrackId As UInt32) As Integer
    ''' <summary>
    ''' Property names are passed as byte arrays. The helpers build them with StrToUTF8ByteArray,
    ''' for example from "moov.mvhd.duration".
    ''' </summary>
    Public Declare Auto Function MP4SetIntegerProperty Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal propName() As Byte, ByVal value As Int64) As Boolean
    Public Declare Auto Function MP4SetTrackIntegerProperty Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal trackId As UInt32, ByVal propName() As Byte, ByVal value As Int64) As Boolean
    Public Declare Auto Function MP4SetTrackFloatProperty Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal trackId As UInt32, ByVal propName() As Byte, ByVal value As Single) As Boolean
    Public Declare Auto Function MP4SetTrackStringProperty Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal trackId As UInt32, ByVal propName() As Byte, ByVal value() As Byte) As Boolean
    Public Declare Auto Function MP4AddSubtitleTrack Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal refTrackId As UInt32) As Integer
    Public Declare Auto Function MP4AddHrefTrack Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal timescale As UInt32, ByVal sampleDuration As Int64, ByVal base_url As String) As UInt32
    ''' <summary>
    ''' Creates a text track that serves as the chapter track for refTrackId. Chapter durations
    ''' given later to MP4AddChapter are counted in the timescale passed here.
    ''' </summary>
    Public Declare Auto Function MP4AddChapterTextTrack Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal refTrackId As UInt32, ByVal timescale As UInt32) As Integer
    ''' <summary>
    ''' Creates the track that MP4AddChapterImage fills with one image sample per chapter;
    ''' sampleDuration and timescale define that track's time units.
    ''' </summary>
    Public Declare Auto Function MP4AddChapterImageTrack Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal refTrackId As UInt32, ByVal timescale As UInt32, ByVal sampleDuration As Int64, ByVal width As UInt16, ByVal height As UInt16, ByVal videoType As Byte) As UInt32
    Public Declare Auto Function MP4AddURLTrack Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal refTrackId As UInt32, ByVal timescale As UInt32, ByVal width As UInt16, ByVal height As UInt16) As UInt32
    Public Declare Auto Function MP4AddVideoTrack Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal timescale As UInt32, ByVal sampleDuration As Int64, ByVal width As UInt16, ByVal height As UInt16, ByVal videoType As Byte) As UInt32
    Public Declare Auto Function MP4HaveTrackAtom Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal trackId As UInt32, ByVal atomName() As Byte) As UInt32
    Public Declare Auto Function MP4GetDuration Lib "libmp4v2.dll" (ByVal hfile As Integer) As UInt64
    Public Declare Auto Function MP4GetTrackAudioChannels Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal trackId As UInt32) As UInt32
    Public Declare Auto Function MP4GetTrackDuration Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal trackId As UInt32) As UInt64
    Public Declare Auto Function MP4GetTrackTimeScale Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal trackId As UInt32) As UInt32
    Public Declare Auto Function MP4GetTimeScale Lib "libmp4v2.dll" (ByVal hfile As Integer) As UInt32
    Public Declare Auto Function MP4SetTimeScale Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal value As UInt32) As Boolean
    Public Declare Auto Function MP4SetTrackTimeScale Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal trackId As UInt32, ByVal value As UInt32) As Boolean
    Public Declare Auto Sub MP4ChangeMovieTimeScale Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal value As UInt32)
    ''' <summary>
    ''' Appends one chapter of chapterDuration to the chapter track, in that track's timescale. The
    ''' title is passed as encoded bytes, not as a String.
    ''' </summary>
    Public Declare Auto Sub MP4AddChapter Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal chapterTrackID As UInt32, ByVal chapterDuration As UInt64, ByVal chapterTitle() As Byte)
    ''' <summary>
    ''' Returns a native list pointer and a count through ByRef parameters. chapterType takes one of
    ''' the MP4ChapterType constants below.
    ''' </summary>
    Public Declare Auto Function MP4GetChapters Lib "libmp4v2.dll" (ByVal hfile As Integer, ByRef chapterList As IntPtr, ByRef chapterCount As UInt32, ByVal chapterType As Integer) As Integer
    Public Declare Auto Function MP4GetTrackMediaDataName Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal trackId As UInt32) As IntPtr
    Public Declare Auto Function MP4FindChapterTrack Lib "libmp4v2.dll" (ByVal hfile As Integer) As Integer
    Public Declare Auto Function MP4GetSingleChapter Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal chapterNumber As UInt32, ByRef chapterDuration As Int64, ByRef chapterTitle As IntPtr, ByVal chapterType As Integer) As Integer
    Public Declare Auto Function MP4GetChapterCount Lib "libmp4v2.dll" (ByVal hfile As Integer, ByRef chapterCount As UInt32, ByVal chapterType As Integer) As Integer
    Public Declare Auto Function MP4GetTrackNumberOfSamples Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal trackId As UInt32) As Integer
    ''' <summary>
    ''' All outputs come back through ByRef parameters. ppBytes receives a native buffer holding the
    ''' sample data, with its length in pNumBytes.
    ''' </summary>
    Public Declare Auto Function MP4ReadSample Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal trackId As UInt32, ByVal sampleId As UInt32, ByRef ppBytes As IntPtr, ByRef pNumBytes As UInt32, ByRef pStartTime As UInt64, ByRef pDuration As UInt32, ByRef pRenderingOffset As UInt32, ByRef pIsSyncSample As Boolean) As Boolean
    Public Declare Auto Function MP4GetSampleIdFromTime Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal trackId As UInt32, ByVal WhenTime As UInt64, ByVal wantSyncSample As Boolean) As UInt32
    Public Declare Auto Function MP4GetSampleDuration Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal trackId As UInt32, ByVal sampleId As UInt32) As UInt32
    Public Declare Sub ExtractTrack Lib "libmp4v2.dll" (ByVal mp4file As Integer, ByVal trackId As UInt32, ByVal samplemode As Boolean, ByVal sampleId As UInt32, ByVal dstFileName As String)
    Public Declare Auto Function MP4GetSampleSize Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal trackId As UInt32, ByVal sampleId As UInt32) As UInt32
    ''' <summary>
    ''' Appends a sample read from the source track to the destination track, and gives it
    ''' dstSampleDuration in the destination track's timescale.
    ''' </summary>
    Public Declare Auto Function MP4CopySample Lib "libmp4v2.dll" (ByVal srcFile As Integer, ByVal srcTrackId As UInt32, ByVal srcSampleId As UInt32, ByVal dstFile As Integer, ByVal dstTrackId As UInt32, ByVal dstSampleDuration As Int64) As Boolean
    ''' <summary>
    ''' Writes raw bytes from unmanaged memory as one sample. MP4AddChapterImage and MP4AddURL first
    ''' copy their managed arrays into AllocHGlobal memory to get the pointer this call needs.
    ''' </summary>
    Public Declare Auto Function MP4WriteSample Lib "libmp4v2.dll" (ByVal hFile As Integer, ByVal trackId As UInt32, ByVal pBytes As IntPtr, ByVal numBytes As UInt32, ByVal duration As Int64, ByVal renderingOffset As Int64, ByVal isSyncSample As Boolean) As Boolean
    Public Declare Auto Function MP4AddTrackEdit Lib "libmp4v2.dll" (ByVal hFile As Integer, ByVal trackId As UInt32, ByVal editId As UInt32, ByVal startTime As UInt64, ByVal duration As Int64, ByVal dwell As Boolean) As UInt32
    Public Declare Auto Function MP4SetMetadataString Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal atom() As Byte, ByVal value() As Byte) As Boolean
    Public Declare Auto Function MP4SetMetadataName Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal value() As Byte) As Boolean
    Public Declare Auto Function MP4GetMetadataName Lib "libmp4v2.dll" (ByVal hfile As Integer, ByRef value As IntPtr) As Boolean
    Public Declare Auto Function MP4DeleteMetadataName Lib "libmp4v2.dll" (ByVal hfile As Integer) As Boolean
    Public Declare Auto Function MP4SetMetadataComposer Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal value() As Byte) As Boolean
    Public Declare Auto Function MP4GetMetadataComposer Lib "libmp4v2.dll" (ByVal hfile As Integer, ByRef value As IntPtr) As Boolean
    Public Declare Auto Function MP4DeleteMetadataComposer Lib "libmp4v2.dll" (ByVal hfile As Integer) As Boolean
    Public Declare Auto Function MP4SetMetadataAlbum Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal value() As Byte) As Boolean
    Public Declare Auto Function MP4GetMetadataAlbum Lib "libmp4v2.dll" (ByVal hfile As Integer, ByRef value As IntPtr) As Boolean
    Public Declare Auto Function MP4DeleteMetadataAlbum Lib "libmp4v2.dll" (ByVal hfile As Integer) As Boolean
    Public Declare Auto Function MP4SetMetadataArtist Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal value() As Byte) As Boolean
    Public Declare Auto Function MP4GetMetadataArtist Lib "libmp4v2.dll" (ByVal hfile As Integer, ByRef value As IntPtr) As Boolean
    Public Declare Auto Function MP4DeleteMetadataArtist Lib "libmp4v2.dll" (ByVal hfile As Integer) As Boolean
    Public Declare Auto Function MP4SetMetadataComment Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal value() As Byte) As Boolean
    Public Declare Auto Function MP4GetMetadataComment Lib "libmp4v2.dll" (ByVal hfile As Integer, ByRef value As IntPtr) As Boolean
    Public Declare Auto Function MP4DeleteMetadataComment Lib "libmp4v2.dll" (ByVal hfile As Integer) As Boolean
    Public Declare Auto Function MP4SetMetadataGenre Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal value() As Byte) As Boolean
    Public Declare Auto Function MP4GetMetadataGenre Lib "libmp4v2.dll" (ByVal hfile As Integer, ByRef value As IntPtr) As Boolean
    Public Declare Auto Function MP4DeleteMetadataGenre Lib "libmp4v2.dll" (ByVal hfile As Integer) As Boolean
    Public Declare Auto Function MP4SetMetadataAlbumArtist Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal value() As Byte) As Boolean
    Public Declare Auto Function MP4GetMetadataAlbumArtist Lib "libmp4v2.dll" (ByVal hfile As Integer, ByRef value As IntPtr) As Boolean
    Public Declare Auto Function MP4DeleteMetadataAlbumArtist Lib "libmp4v2.dll" (ByVal hfile As Integer) As Boolean
    Public Declare Auto Function MP4SetMetadataTool Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal value() As Byte) As Boolean
    Public Declare Auto Function MP4GetMetadataTool Lib "libmp4v2.dll" (ByVal hfile As Integer, ByRef value As IntPtr) As Boolean
    Public Declare Auto Function MP4DeleteMetadataTool Lib "libmp4v2.dll" (ByVal hfile As Integer) As Boolean
    Public Declare Auto Function MP4SetMetadataReleaseDate Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal value() As Byte) As Boolean
    Public Declare Auto Function MP4GetMetadataReleaseDate Lib "libmp4v2.dll" (ByVal hfile As Integer, ByRef value As IntPtr) As Boolean
    Public Declare Auto Function MP4DeleteMetadataReleaseDate Lib "libmp4v2.dll" (ByVal hfile As Integer) As Boolean
    Public Declare Auto Function MP4SetMetadataCopyright Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal value() As Byte) As Boolean
    Public Declare Auto Function MP4GetMetadataCopyright Lib "libmp4v2.dll" (ByVal hfile As Integer, ByRef value As IntPtr) As Boolean
    Public Declare Auto Function MP4DeleteMetadataCopyright Lib "libmp4v2.dll" (ByVal hfile As Integer) As Boolean
    Public Declare Auto Function MP4SetMetadataGrouping Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal value() As Byte) As Boolean
    Public Declare Auto Function MP4GetMetadataGrouping Lib "libmp4v2.dll" (ByVal hfile As Integer, ByRef value As IntPtr) As Boolean
    Public Declare Auto Function MP4DeleteMetadataGrouping Lib "libmp4v2.dll" (ByVal hfile As Integer) As Boolean
    Public Declare Auto Function MP4SetMetadataTrack Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal track As Integer, ByVal totalTracks As Integer) As Boolean
    ''' <summary>
    ''' The track and total values come back through the ByRef Integers; the Boolean reports whether
    ''' the tag could be read.
    ''' </summary>
    Public Declare Auto Function MP4GetMetadataTrack Lib "libmp4v2.dll" (ByVal hfile As Integer, ByRef track As Integer, ByRef totalTracks As Integer) As Boolean
    Public Declare Auto Function MP4DeleteMetadataTrack Lib "libmp4v2.dll" (ByVal hfile As Integer) As Boolean
    Public Declare Auto Function MP4SetMetadataDisk Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal disk As Integer, ByVal totalDisks As Integer) As Boolean
    Public Declare Auto Function MP4GetMetadataDisk Lib "libmp4v2.dll" (ByVal hfile As Integer, ByRef disk As Integer, ByRef totalDisks As Integer) As Boolean
    Public Declare Auto Function MP4DeleteMetadataDisk Lib "libmp4v2.dll" (ByVal hfile As Integer) As Boolean
    Public Declare Auto Function MP4SetMetadataMediaType Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal value As Byte) As Boolean
    Public Declare Function MP4GetMetadataMediaType Lib "libmp4v2.dll" (ByVal hfile As Integer, ByRef value As Byte) As Boolean
    Public Declare Auto Function MP4DeleteMetadataMediaType Lib "libmp4v2.dll" (ByVal hfile As Integer) As Boolean
    Public Declare Auto Function MP4GetMetadataFreeForm Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal name() As Byte, ByRef pvalue As Byte, ByRef valuesize As UInt32, ByVal owner() As Byte) As Boolean
    Public Declare Auto Function MP4GetMetadataEncodingParams Lib "libmp4v2.dll" (ByVal hfile As Integer, ByRef pvalue As IntPtr, ByRef valuesize As UInt32) As Boolean
    Public Declare Auto Function MP4SetMetadataEncodingParams Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal pvalue As IntPtr, ByVal valuesize As UInt32) As Boolean
    ''' <summary>
    ''' Takes the image as an unmanaged pointer plus its size. MP4SetMetadataCoverArtWithFile is the
    ''' helper that loads a file into such a buffer.
    ''' </summary>
    Public Declare Auto Function MP4SetMetadataCoverArt Lib "libmp4v2.dll" (ByVal hfile As Integer, ByVal coverArt As IntPtr, ByVal size As UInt32) As Boolean

    ''' <summary>
    ''' With 1000 ticks per second, any duration in this timescale is in milliseconds.
    ''' CreateQTChaptersEvery relies on this, so its milliSeconds argument can be used directly as a
    ''' chapter duration.
    ''' </summary>
    Public Const MP4_MILLISECONDS_TIME_SCALE As UInt32 = 1000
    ''' <summary>
    ''' This is the return value of MP4FindTrackId when no track matches. MP4ConcatenateAudio also
    ''' uses it as the "no target track yet" marker.
    ''' </summary>
    Public Const MP4_INVALID_TRACK_ID As UInt32 = 0
    Public Const MP4_INVALID_DURATION As Int64 = -1L
    ''' <summary>
    ''' These four-character track type codes are passed to MP4FindTrackId to select tracks by media
    ''' kind.
    ''' </summary>
    Public Const MP4_AUDIO_TRACK_TYPE As String = "soun"
    Public Const MP4_TEXT_TRACK_TYPE As String = "text"
    Public Const MP4_VIDEO_TRACK_TYPE As String = "vide"
    ''' <summary>
    ''' This is the track-reference path through which a media track points at its chapter track.
    ''' </summary>
    Public Const MP4_CHAPTER_REF_TYPE As String = "tref.chap"

    'Please note that these video types are not actually supported, they are future placeholders
    Public Const MP4_JPEG_VIDEO_TYPE As Byte = 108 'jpeg

    'for chapter type parameters
    Public Const MP4ChapterTypeNone As Integer = 0
    ''' <summary>
    ''' The chapterType arguments of MP4GetChapters, MP4GetSingleChapter and MP4GetChapterCount take
    ''' one of these values.
    ''' </summary>
    Public Const MP4ChapterTypeAny As Integer = 1
    Public Const MP4ChapterTypeQt As Integer = 2
    Public Const MP4ChapterTypeNero As Integer = 4 'not supported

#End Region

#Region "libmp4v2 helper functions"                
    ''' <summary>
    ''' Sequential layout keeps the fields in declaration order, duration first and then Title, for
    ''' interop use.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Public Class MP4Chapter
        Public duration As UInt64 ' expressed in milliseconds
        ''' <summary>
        ''' In VB the array bound 1024 is the upper index, so Title holds 1025 bytes.
        ''' </summary>
        Public Title() As Byte = New Byte(1024) {}
    End Class

    ''' <summary>
    ''' Reads the sampleSize field of the track's sample description. The "*" step matches whichever
    ''' sample entry sits under stsd. The function falls back to 16 both when the native call
    ''' reports failure and when it throws, so callers always get a usable bit depth.
    ''' </summary>
    Public Shared Function MP4GetTrackBitDepth(ByVal hfile As Integer, ByVal TrackID As UInt32) As Integer
        Dim Answer As Integer = 0
        Dim cellName As String = "mdia.minf.stbl.stsd.*.sampleSize"
        Dim fRet As Boolean

        'Default bitDepth value to 16 in case this value isn't available.
        Try
            ' The property is returned through the ByRef argument, which is read only when fRet is
            ' True.
            fRet = MP4GetTrackIntegerProperty(hfile, TrackID, cellName, Answer)
            If fRet = True Then
                Return Answer
            Else
                Return 16
            End If
        Catch
            Return 16
        End Try
    End Function  'MP4GetTrackBitDepth

    ''' <summary>
    ''' Writes the duration field of the movie header directly. Value is counted in the movie
    ''' timescale, not in milliseconds unless that timescale is 1000. The function returns True only
    ''' when the native setter succeeds; any exception from the call, such as a missing DLL or entry
    ''' point, also yields False.
    ''' </summary>
    Public Shared Function MP4SetMovieDuration(ByVal hfile As Integer, ByVal Value As Integer) As Boolean
        '////////////////////////////////////////////////////////////////////////////////
        ' NOTE: If you use either MP4SetMovieDuration() or MP4SetTrackDuration() to
        ' extend the duration of the file, you may encounter an assertion in
        ' ismacryp.c:errCollect(), called from ismacryp_visit_esds() during a subsequent
        ' MP4Close(). To avoid this problem use the CLI mp4file utility to modify either
        ' movie duration or track duration, either prior to ismacryp or after ismacryp
        ' with 'keepCumulativeAuBoundaries' set to false.
        '////////////////////////////////////////////////////////////////////////////////
        Dim cellName As String = "moov.mvhd.duration"
        Dim fRet As Boolean

        Try
            ' The property path is sent as UTF-8 bytes because the declaration takes a byte array.
            fRet = MP4SetIntegerProperty(hfile, libmp4v2.StrToUTF8ByteArray(cellName), Value)
            If fRet = True Then
                Return True
            End If
            Return False
        Catch
            Return False
        End Try

    End Function  'MP4SetMovieDuration

    ''' <summary>
    ''' Sets the media header duration of a single track, counted in that track's own timescale as
    ''' returned by MP4GetTrackTimeScale. It returns False on native failure or on any exception.
    ''' </summary>
    Public Shared Function MP4SetTrackDuration(ByVal hfile As Integer, ByVal TrackID As UInt32, ByVal Value As Integer) As Boolean
        '////////////////////////////////////////////////////////////////////////////////
        ' NOTE: If you use either MP4SetMovieDuration() or MP4SetTrackDuration() to
        ' extend the duration of the file, you may encounter an assertion in
        ' ismacryp.c:errCollect(), called from ismacryp_visit_esds() during a subsequent
        ' MP4Close(). To avoid this problem use the CLI mp4file utility to modify either
        ' movie duration or track duration, either prior to ismacryp or after ismacryp
        ' with 'keepCumulativeAuBoundaries' set to false.
        '////////////////////////////////////////////////////////////////////////////////
        Dim cellName As String = "mdia.mdhd.duration"
        Dim fRet As Boolean

        Try
            fRet = MP4SetTrackIntegerProperty(hfile, TrackID, libmp4v2.StrToUTF8ByteArray(cellName), Value)
            If fRet = True Then
                Return True
            End If
            Return False
        Catch
            Return False
        End Try

    End Function  'MP4SetTrackDuration

    ''' <summary>
    ''' Loads an image file from disk and stores it as cover art on an open handle. If the file does
    ''' not exist, nothing is written and the result stays False.
    ''' </summary>
    Public Shared Function MP4SetMetadataCoverArtWithFile(ByVal hfile As Integer, ByVal filename As String) As Boolean
        Dim MyReturnValue As Boolean = False

        'Verify the file exists
        If System.IO.File.Exists(filename) = True Then
            'Get the byte-array from the file on disk
            Dim fsImage As System.IO.FileStream = System.IO.File.OpenRead(filename)
            ' The file is read in a single pass; CInt limits the length to what fits in an
            ' Integer.
            Dim MyBuffer(CInt(fsImage.Length) - 1) As Byte
            fsImage.Read(MyBuffer, 0, fsImage.Length)

            'Add the byte-array to the MP4 file as the cover art
            Dim intCoverArt As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(MyBuffer.Length)
            ' The native cover-art call takes a pointer, so the managed buffer is copied into
            ' unmanaged memory first.
            Runtime.InteropServices.Marshal.Copy(MyBuffer, 0, intCoverArt, MyBuffer.Length)

            MyReturnValue = MP4SetMetadataCoverArt(hfile, intCoverArt, MyBuffer.Length)

            ' The stream and the unmanaged block are released only after MP4SetMetadataCoverArt
            ' has returned, so the pointer stays valid for the whole native call.
            fsImage.Close()
            fsImage.Dispose()
            Runtime.InteropServices.Marshal.FreeHGlobal(intCoverArt) 'release the unmanaged pointer memory aka intCoverArt so it doesn't create a memory-leak!
        End If

        'Return the result of the action
        Return MyReturnValue
    End Function

    ''' <summary>
    ''' Writes one chapter image as a sync sample on the chapter image track created by
    ''' MP4AddChapterImageTrack. chapterDuration is in that track's timescale. The Boolean result of
    ''' MP4WriteSample is not passed back to the caller.
    ''' </summary>
    Public Shared Sub MP4AddChapterImage(ByVal hfile As Integer, ByVal ChapterImageTrackID As UInt32, ByVal chapterDuration As UInt64, ByVal renderingOffset As UInt64, ByVal MyBuffer() As Byte)
        Dim MyImage As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(MyBuffer.Length)
        Runtime.InteropServices.Marshal.Copy(MyBuffer, 0, MyImage, MyBuffer.Length)
        Dim MyReturnValue As Boolean = libmp4v2.MP4WriteSample(hfile, ChapterImageTrackID, MyImage, MyBuffer.Length, chapterDuration, renderingOffset, True)
        Runtime.InteropServices.Marshal.FreeHGlobal(MyImage) 'release the unmanaged pointer memory aka MyImage so it doesn't create a memory-leak!
    End Sub

    ''' <summary>
    ''' ASCII encoding yields exactly one byte per character and turns non-ASCII characters into a
    ''' single replacement byte. MP4AddURL relies on this when it uses string lengths as byte
    ''' counts.
    ''' </summary>
    Public Shared Function StrToByteArray(ByVal str As String) As Byte()
        Return System.Text.Encoding.ASCII.GetBytes(str)
    End Function

    ''' <summary>
    ''' UTF-8 is used for property paths, chapter-related text and metadata values handed to the
    ''' native byte-array parameters.
    ''' </summary>
    Public Shared Function StrToUTF8ByteArray(ByVal str As String) As Byte()
        Return System.Text.Encoding.UTF8.GetBytes(str)
    End Function

    ''' <summary>
    ''' BitConverter emits host byte order. On a little-endian host, HostToNetworkOrder first swaps
    ''' the value, so with SwitchEndian True the result is big-endian, as MP4 structures use.
    ''' Example: 5 gives bytes 00 05 with the swap and 05 00 without it.
    ''' </summary>
    Public Shared Function Int16ToByteArray(ByVal MyInt As Int16, ByVal SwitchEndian As Boolean) As Byte()
        If SwitchEndian = True Then
            MyInt = System.Net.IPAddress.HostToNetworkOrder(MyInt)
        End If
        Return BitConverter.GetBytes(MyInt)
    End Function

    ''' <summary>
    ''' This is the same conversion for 32-bit values. For example, 24 with SwitchEndian True gives
    ''' 00 00 00 18 on a little-endian host.
    ''' </summary>
    Public Shared Function Int32ToByteArray(ByVal MyInt As Int32, ByVal SwitchEndian As Boolean) As Byte()
        If SwitchEndian = True Then
            MyInt = System.Net.IPAddress.HostToNetworkOrder(MyInt)
        End If
        Return BitConverter.GetBytes(MyInt)
    End Function

    ''' <summary>
    ''' Builds one href text sample in a byte array and writes it to the URL track for URLDuration.
    ''' The layout is a 2-byte display length, the display text, a 4-byte size, the "href" tag, 2
    ''' zero bytes, the 2-byte display length again, a 1-byte link length, the link, and a final
    ''' zero byte. All multi-byte numbers are big-endian. The total is DisplayText.Length +
    ''' HyperLinkText.Length + 16, so the array is filled exactly to its last byte.
    ''' </summary>
    Public Shared Sub MP4AddURL(ByVal hfile As Integer, ByVal URLTextTrackID As UInt32, ByVal URLDuration As UInt64, ByVal DisplayText As String, ByVal HyperLinkText As String)
        ' Worked example: "Hello" (5) with a 10-character link gives 5 + 10 + 16 = 31 bytes, made
        ' up of 2 + 5 + 4 + 4 + 2 + 2 + 1 + 10 + 1.
        Dim MyBufferSize As Integer = DisplayText.Length + HyperLinkText.Length + 16
        ' The upper bound is MyBufferSize - 1 because VB array bounds are inclusive, so the array
        ' has exactly MyBufferSize elements.
        Dim MyThiefChapter(MyBufferSize - 1) As Byte
        Dim MyHref As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(MyThiefChapter.Length)

        Dim byteIndexOfMyThiefChapter As Integer = 0
        System.Buffer.BlockCopy(libmp4v2.Int16ToByteArray(CType(DisplayText.Length, Int16), True), 0, MyThiefChapter, byteIndexOfMyThiefChapter, 2) 'add the Text length to the first 2 bytes of the MyThiefChapter byte array
        byteIndexOfMyThiefChapter += 2
        System.Buffer.BlockCopy(libmp4v2.StrToByteArray(DisplayText), 0, MyThiefChapter, byteIndexOfMyThiefChapter, DisplayText.Length) 'add the Text to the bytes 3,4,5,6,7... of the MyThiefChapter byte array
        byteIndexOfMyThiefChapter += DisplayText.Length
        ' The value MyBufferSize - DisplayText.Length - 2 covers everything from this size field
        ' to the end of the sample. In the 5/10 example that is 31 - 5 - 2 = 24, which is 4 + 4 +
        ' 2 + 2 + 1 + 10 + 1.
        System.Buffer.BlockCopy(libmp4v2.Int32ToByteArray(MyBufferSize - DisplayText.Length - 2, True), 0, MyThiefChapter, byteIndexOfMyThiefChapter, 4) 'add the size ... I think it is the size of the video for the chapter
        byteIndexOfMyThiefChapter += 4
        System.Buffer.BlockCopy(libmp4v2.StrToByteArray("href"), 0, MyThiefChapter, byteIndexOfMyThiefChapter, 4) 'add the type ... "href"
        byteIndexOfMyThiefChapter += 4
        System.Buffer.BlockCopy(libmp4v2.Int16ToByteArray(0, True), 0, MyThiefChapter, byteIndexOfMyThiefChapter, 2) 'not sure what the 2 bytes here are for
        byteIndexOfMyThiefChapter += 2
        System.Buffer.BlockCopy(libmp4v2.Int16ToByteArray(DisplayText.Length, True), 0, MyThiefChapter, byteIndexOfMyThiefChapter, 2) 'not sure what the 2 bytes before the text are for
        byteIndexOfMyThiefChapter += 2
        ' The link length is stored in a single byte, so it must fit in 0 to 255 for this
        ' assignment to succeed.
        MyThiefChapter(byteIndexOfMyThiefChapter) = HyperLinkText.Length 'The length of the html link
        byteIndexOfMyThiefChapter += 1
        System.Buffer.BlockCopy(libmp4v2.StrToByteArray(HyperLinkText), 0, MyThiefChapter, byteIndexOfMyThiefChapter, HyperLinkText.Length) 'The html link bytes
        byteIndexOfMyThiefChapter += HyperLinkText.Length
        MyThiefChapter(byteIndexOfMyThiefChapter) = 0 'not sure what the last byte is used for ... maybe a buffer to unicode(2bytes) or 32bytes ???
        ' The finished sample is copied into unmanaged memory because MP4WriteSample takes a
        ' pointer; that memory is freed right after the write.
        System.Runtime.InteropServices.Marshal.Copy(MyThiefChapter, 0, MyHref, MyThiefChapter.Length)
        Dim MyReturnValue As Boolean = libmp4v2.MP4WriteSample(hfile, URLTextTrackID, MyHref, MyThiefChapter.Length, URLDuration, 0, True) 'should a ulong be accepted here ???
        System.Runtime.InteropServices.Marshal.FreeHGlobal(MyHref) 'remember to release the unmanaged pointer memory aka MyHref so it doesn't create a memory-leak!
    End Sub

    ''' <summary>
    ''' Appends every sample of the first audio track of srcFilename to the first audio track of
    ''' dstFilename. If dstFilename does not exist, it is first created with M4A branding and a
    ''' clone of the source track. The function returns True once the copy loop has run. It advances
    ''' MyProgressBar from its current value by up to 100 × ProgressFactor, so a caller merging
    ''' several files can give each file a share of the bar.
    ''' </summary>
    Public Shared Function MP4ConcatenateAudio(ByVal srcFilename As String, ByVal dstFilename As String, ByVal ProgressFactor As Double, ByRef MyProgressBar As ToolStripProgressBar) As Boolean
        Dim MyReturnValue As Boolean = False ' assume the worst until we succeed

        If System.IO.File.Exists(srcFilename) = True Then
            Dim message As String = "" 'init
            Dim inTracks As UInt32 ' Track IDs
            Dim outTracks As UInt32 ' Track IDs

            ' open the files
            Dim inFile As Integer = libmp4v2.MP4Read(srcFilename, 0)
            ' 0 means the source could not be opened. In that case the function skips straight to
            ' the close and returns False.
            If (inFile <> 0) Then

                ' find the input track
                inTracks = libmp4v2.MP4FindTrackId(inFile, 0, MP4_AUDIO_TRACK_TYPE, 0)
                ' If the source has no audio track, the user is told and no destination is opened.
                If (inTracks = MP4_INVALID_TRACK_ID) Then
                    message = "Could not find audio track in file... aborting" & vbNewLine & srcFilename
                    MessageBoxEx.MyMsgBox(message, MsgBoxStyle.Exclamation, "Audio Merging Error")
                Else

                    'get source file track details
                    Dim srcTimeScale As UInt32 = libmp4v2.MP4GetTimeScale(inFile)
                    ' Only the track timescale is used later. It becomes the movie timescale of a
                    ' newly created destination.
                    Dim srcTrackScale As UInt32 = libmp4v2.MP4GetTrackTimeScale(inFile, inTracks)

                    ' This starts as the failure marker. Each branch below replaces it only when
                    ' it finds or creates a destination audio track.
                    outTracks = MP4_INVALID_TRACK_ID ' indicates failure

                    ' Application.DoEvents is called between native steps so the form keeps
                    ' repainting during a long merge.
                    Application.DoEvents()

                    Dim outFile As Integer
                    ' If the destination already exists, samples are appended to its first audio
                    ' track. Otherwise the file is created from scratch.
                    If System.IO.File.Exists(dstFilename) = True Then
                        'the file exists, so no need to create a new one
                        outFile = libmp4v2.MP4Modify(dstFilename, 0, 0)

                        ' found a track to add to?
                        If (outFile <> 0) Then
                            ' Skipped when MP4Modify returns 0, so outTracks stays invalid and the
                            ' error branch below runs.
                            outTracks = libmp4v2.MP4FindTrackId(outFile, 0, MP4_AUDIO_TRACK_TYPE, 0)
                        End If
                    Else
                        ' supported brands for the output file
                        Dim compatibleBrands() As String = {"M4A ", "mp42", "isom", "3gp5"}
                        ' no supported brand for the main brand so use one of them.
                        outFile = MP4CreateEx(dstFilename, 0, 0, _
                          1, 0, "M4A ", 0, compatibleBrands, 4)

                        Application.DoEvents()

                        ' The new file's movie timescale is set to the source track's timescale.
                        Dim success As Boolean = MP4SetTimeScale(outFile, srcTrackScale)

                        ' found a track to clone?
                        If (outFile <> 0) Then
                            Dim esdsObjectTypeId As Byte = libmp4v2.MP4GetTrackEsdsObjectTypeId(inFile, inTracks)

                            ' The cloned track receives the copied samples in the loop below.
                            outTracks = libmp4v2.MP4CloneTrack(inFile, inTracks, outFile, MP4_INVALID_TRACK_ID)

                            Application.DoEvents()
                        End If

                        ' write out the moov atom
                        libmp4v2.MP4Close(outFile)

                        ' The new file was closed to write its moov atom; it is reopened with
                        ' MP4Modify to get the handle the copy loop writes through.
                        outFile = libmp4v2.MP4Modify(dstFilename, 0, 0)
                    End If

                    ' do we have a target track yet?
                    If (outTracks = MP4_INVALID_TRACK_ID) Then
                        ' oops
                        message = "Could not find or create audio track in file... aborting" & vbNewLine & dstFilename
                        ' Reached when the destination had no audio track or could not be opened
                        ' or cloned into. MyReturnValue stays False.
                        MessageBoxEx.MyMsgBox(message, MsgBoxStyle.Exclamation, "Audio Merging Error")
                    Else

                        Dim srcTrackDuration As UInt64 = libmp4v2.MP4GetTrackDuration(inFile, inTracks)
                        ' get # of samples in source duration
                        Dim numSamples As Int32 = libmp4v2.MP4GetTrackNumberOfSamples(inFile, inTracks)

                        'get index # from progressbar to start incrementing from
                        Dim MinimumProgress As Integer = MyProgressBar.Value

                        ' Each pass copies one sample and then moves the progress bar.
                        For i As Integer = 1 To numSamples
                            ' get sample duration
                            Dim sampleDuration As Int32 = libmp4v2.MP4GetSampleDuration(inFile, inTracks, i)
                            ' copy sample
                            libmp4v2.MP4CopySample(inFile, inTracks, i, outFile, outTracks, sampleDuration)
                            ' The bar advances in proportion to the fraction of samples done.
                            ' Example: starting value 20, ProgressFactor 0.25, 400 samples, at i =
                            ' 100 gives 20 + Round(100 × 0.25 × 0.25) = 20 + 6 = 26. At i =
                            ' numSamples the full 100 × ProgressFactor has been added.
                            Dim incrementValue As Integer = Convert.ToInt32(MinimumProgress + Math.Round(CDec(100 * ProgressFactor * (CDbl(i) / numSamples))))
                            ' Capping at 100 keeps Value within the bar's range even when
                            ' MinimumProgress plus the full share passes 100. The bar is set only
                            ' when the value moves, since each set repaints it.
                            If MyProgressBar.Value <> Math.Min(incrementValue, 100) Then MyProgressBar.Value = Math.Min(incrementValue, 100) 'prevent a crash when copying an audio file from the sources folder
                            Application.DoEvents()
                        Next

                        MyReturnValue = True

                    End If

                    ' Closing the destination writes the appended samples and the updated track
                    ' tables to disk.
                    libmp4v2.MP4Close(outFile)

                    Application.DoEvents()

                End If
            End If

            ' The source handle is closed on every path that reaches here, including the error
            ' branches above.
            libmp4v2.MP4Close(inFile)

            Application.DoEvents()
        End If

        Return MyReturnValue
    End Function

    ''' <summary>
    ''' Rescales a time value from one timescale to another by multiplying by newTimeScale /
    ''' oldTimeScale. The implicit conversion back to ULong rounds to the nearest value. Example:
    ''' 1,000,000 ticks at 44100 converted to 1000 gives 22675.74, which becomes 22676.
    ''' </summary>
    Public Shared Function MP4ConvertTime(ByVal t As ULong, ByVal oldTimeScale As UInt32, ByVal newTimeScale As UInt32) As ULong
        If oldTimeScale = 0 Then
            Dim message As String = "division by zero"
            Throw New System.DivideByZeroException(message)
        End If
        ' Equal timescales return t untouched and skip the Double arithmetic, which cannot hold
        ' every ULong exactly.
        If oldTimeScale = newTimeScale Then
            Return t
        End If
        Return (CDbl(t) * newTimeScale / oldTimeScale)
    End Function

    ''' <summary>
    ''' Replaces any chapters in filename with evenly spaced QuickTime chapters every milliSeconds,
    ''' then saves by closing. The chapter text track is added at the millisecond timescale, so
    ''' milliSeconds is used directly as each chapter's duration. The audio track's length is
    ''' converted to milliseconds to bound the loop. It returns 0 when the chapters were written and
    ''' 6 when the file has no audio track.
    ''' </summary>
    Public Shared Function CreateQTChaptersEvery(ByVal milliSeconds As Integer, ByVal filename As String) As Integer
        ' Opens the file for in-place editing. Every chapter added below is saved only by the
        ' MP4Close at the end.
        Dim inFile As Integer = libmp4v2.MP4Modify(filename, 0, 0)

        'Clean-up existing chapters -- Chapters are sometimes stored in multiple formats, so don't skip this step!
        libmp4v2.MP4DeleteChapters(inFile, 1, True)

        ' find the input track
        Dim inTracks As UInt32 = libmp4v2.MP4FindTrackId(inFile, 0, MP4_AUDIO_TRACK_TYPE, 0)
        ' Without an audio track there is nothing for the chapter track to reference, so the
        ' handle is closed without the full clean-up and the function returns.
        If inTracks = MP4_INVALID_TRACK_ID Then
            'If the file has no audio track then notify the user and quit
            libmp4v2.MP4BasicClose(inFile)
            Dim message As String = "Could not find audio track in file... aborting" & vbNewLine & filename
            MessageBoxEx.MyMsgBox(message, MsgBoxStyle.Exclamation, "Audio Merging Error")
            Return 6
        Else

            'create chapter track
            Dim chapterTrackId As UInt32 = libmp4v2.MP4AddChapterTextTrack(inFile, inTracks, MP4_MILLISECONDS_TIME_SCALE)

            'gather some information
            Dim inDuration As UInt64 = libmp4v2.MP4GetTrackDuration(inFile, inTracks)
            ' The audio track's own timescale is needed to convert its duration into milliseconds
            ' for maxDuration.
            Dim inTimeScale As UInt32 = libmp4v2.MP4GetTrackTimeScale(inFile, inTracks)

            'define variables
            Dim chapterIndex As Integer = 1
            ' Chapter durations start at the requested interval. Only near the end are they
            ' replaced by a smaller remainder.
            Dim chapterDuration As UInt64 = milliSeconds
            Dim currentTime As UInt64 = 0
            ' Example: a track of 66,150,000 ticks at timescale 44100 converts to 1,500,000 ms,
            ' which is 25 minutes.
            Dim maxDuration As UInt32 = libmp4v2.MP4ConvertTime(inDuration, inTimeScale, MP4_MILLISECONDS_TIME_SCALE)

            'encode texts, duration, etc.
            Dim encoder As New System.Text.UTF8Encoding
            ' Once one more full step would pass maxDuration, chapterDuration is set to the gap
            ' between maxDuration and currentTime. currentTime then advances by chapterDuration
            ' before the chapter is added.
            Do While maxDuration > currentTime
                If maxDuration < currentTime + chapterDuration Then
                    chapterDuration = maxDuration - currentTime
                End If
                currentTime += chapterDuration

                Dim chapterTitle As String
                ' Str reserves a leading space for the sign of a positive number, so the title
                ' reads "Chapter" followed by two spaces and the index.
                chapterTitle = "Chapter " & Str(chapterIndex)

                Dim byteTitle() As Byte = encoder.GetBytes(chapterTitle)
                ' The title is passed as UTF-8 bytes to match the byte-array parameter of the
                ' native call.
                libmp4v2.MP4AddChapter(inFile, chapterTrackId, chapterDuration, byteTitle)

                chapterIndex += 1
            Loop

            'save chapters
            libmp4v2.MP4Close(inFile)
            ' MP4Close on the modify handle writes the new chapter track and its chapters to the
            ' file before the function reports success.
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Writes an encoding-parameters tag on an open handle. The managed array is copied into
    ''' unmanaged memory, handed to the native setter with its length, and then freed. The native
    ''' result is returned, and any exception gives False.
    ''' </summary>
    Public Shared Function MP4SetEncodingParams(ByVal hfile As Integer, ByVal EncodingParams() As Byte) As Boolean
        Try
            'Write the encoding params to the file
            Dim MyEncodingParamsPointer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(EncodingParams.Length)
            Runtime.InteropServices.Marshal.Copy(EncodingParams, 0, MyEncodingParamsPointer, EncodingParams.Length)
            Dim MyReturnValue As Boolean = libmp4v2.MP4SetMetadataEncodingParams(hfile, MyEncodingParamsPointer, EncodingParams.Length)
            Runtime.InteropServices.Marshal.FreeHGlobal(MyEncodingParamsPointer) 'remember to release the unmanaged memory or the application will leak memory

            Return MyReturnValue
        Catch
            Return False
        End Try
    End Function
#End Region
  
End Class
