' Stand-in for iTunes' COM interface (iTunesLib): a plain stand-in so the program's own code runs;
' not the real iTunes. It converts files to AAC (.m4a) with Debian's ffmpeg, using the "AAC Encoder"
' preset stored in iTunesPrefs.xml (see AacPreset.vb), and keeps a small library list in memory.
Imports System.IO
Imports System.Threading

Namespace iTunesLib

    Public Enum ITSourceKind
        ITSourceKindLibrary = 1
        ITSourceKindAudioCD = 3
    End Enum

    ''' <summary>The application object. Creating one is "starting iTunes".</summary>
    Public Class iTunesApp
        ''' <summary>Raised by Quit with reason 2 (quitting).</summary>
        Public Event OnCOMCallsDisabledEvent(ByVal reason As Integer)
        Public Event OnCOMCallsEnabledEvent()

        ''' <summary>The library: every track added or converted by any instance in this process.</summary>
        Friend Shared ReadOnly Library As New List(Of IITTrack)
        Private ReadOnly Running As New List(Of IITConvertOperationStatus)

        ''' <summary>On first start, writes iTunesPrefs.xml as a new iTunes would.</summary>
        Public Sub New()
            AacPreset.CreatePrefsFile()
            CurrentEncoder = Encoders.ItemByName("AAC Encoder")
        End Sub

        Public Property CurrentEncoder As IITEncoder
        Public ReadOnly Property Encoders As New IITEncoderCollection
        Public ReadOnly Property BrowserWindow As New IITBrowserWindow
        ''' <summary>0 to 100.</summary>
        Public Property SoundVolume As Integer = 100
        Public ReadOnly Property LibraryPlaylist As New IITLibraryPlaylist

        Public ReadOnly Property Sources As IITSourceCollection
            Get
                Return New IITSourceCollection(New IITSource With {.Name = "Library", .Kind = ITSourceKind.ITSourceKindLibrary, .Playlists = New IITPlaylistCollection(LibraryPlaylist)})
            End Get
        End Property

        ''' <summary>Starts converting one file; see ConvertFiles2.</summary>
        Public Function ConvertFile2(ByVal filePath As String) As IITConvertOperationStatus
            Return ConvertFiles2(New String() {filePath})
        End Function

        ''' <summary>
        ''' Starts converting the files (an array of paths), one after another on a worker thread,
        ''' with the current AAC Encoder preset read from iTunesPrefs.xml now. Files ffprobe finds
        ''' no audio in are skipped.
        ''' </summary>
        Public Function ConvertFiles2(ByVal filePaths As Object) As IITConvertOperationStatus
            Dim status As New IITConvertOperationStatus(CType(filePaths, IEnumerable), AacPreset.Read())
            Running.Add(status)
            Return status
        End Function

        ''' <summary>Stops any conversion still running and tells listeners that calls are disabled.</summary>
        Public Sub Quit()
            For Each status In Running
                status.StopConversion()
            Next
            Running.Clear()
            RaiseEvent OnCOMCallsDisabledEvent(2)
        End Sub
    End Class

    Public Class IITEncoder
        Public Property Name As String
    End Class

    Public Class IITEncoderCollection
        ''' <summary>The stand-in has only the AAC encoder; any other name gives Nothing.</summary>
        Public Function ItemByName(ByVal name As String) As IITEncoder
            If name = "AAC Encoder" Then Return New IITEncoder With {.Name = name}
            Return Nothing
        End Function
    End Class

    Public Class IITBrowserWindow
        Public Property Minimized As Boolean
    End Class

    Public Class IITTrack
        Public Property Name As String

        ''' <summary>Removes the track from the library (the file stays).</summary>
        Public Sub Delete()
            SyncLock iTunesApp.Library
                iTunesApp.Library.Remove(Me)
            End SyncLock
        End Sub
    End Class

    Public Class IITFileOrCDTrack
        Inherits IITTrack
        Public Property Location As String
        ''' <summary>Length in whole seconds.</summary>
        Public Property Duration As Integer

        ''' <summary>Makes a track from a file ffprobe finds audio in, else Nothing.</summary>
        Friend Shared Function FromFile(ByVal path As String) As IITFileOrCDTrack
            Dim info = Tools.Probe(path)
            If Not info.ContainsKey("codec_type") Then Return Nothing
            Return New IITFileOrCDTrack With {.Location = path, .Name = Tools.TrackName(path, info), .Duration = CInt(Math.Round(Tools.Seconds(info)))}
        End Function
    End Class

    ''' <summary>Tracks of an operation or playlist; Item is 1-based.</summary>
    Public Class IITTrackCollection
        Implements IEnumerable
        Private ReadOnly List As List(Of IITTrack)

        Friend Sub New(ByVal tracks As List(Of IITTrack))
            List = tracks
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Public ReadOnly Property Item(ByVal index As Integer) As IITTrack
            Get
                Return List(index - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.ToArray().GetEnumerator()
        End Function
    End Class

    Public Class IITPlaylist
        Public Property Name As String = "Library"

        Public ReadOnly Property Tracks As IITTrackCollection
            Get
                SyncLock iTunesApp.Library
                    Return New IITTrackCollection(New List(Of IITTrack)(iTunesApp.Library))
                End SyncLock
            End Get
        End Property
    End Class

    Public Class IITLibraryPlaylist
        Inherits IITPlaylist

        ''' <summary>Adds the file to the library when ffprobe finds audio in it; the add is finished on return.</summary>
        Public Function AddFile(ByVal filePath As String) As IITOperationStatus
            Dim status As New IITOperationStatus
            Dim track = IITFileOrCDTrack.FromFile(filePath)
            If track IsNot Nothing Then
                SyncLock iTunesApp.Library
                    iTunesApp.Library.Add(track)
                End SyncLock
                status.Added.Add(track)
            End If
            Return status
        End Function
    End Class

    Public Class IITPlaylistCollection
        Implements IEnumerable
        Private ReadOnly Items() As IITPlaylist

        Friend Sub New(ByVal ParamArray playlists() As IITPlaylist)
            Items = playlists
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class IITSource
        Public Property Name As String
        Public Property Kind As ITSourceKind
        Public Property Playlists As IITPlaylistCollection
    End Class

    Public Class IITSourceCollection
        Implements IEnumerable
        Private ReadOnly Items() As IITSource

        Friend Sub New(ByVal ParamArray sources() As IITSource)
            Items = sources
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    ''' <summary>State of an add: the tracks it made. InProgress is False once they are known.</summary>
    Public Class IITOperationStatus
        Friend ReadOnly Added As New List(Of IITTrack)
        Protected Busy As Boolean

        Public ReadOnly Property InProgress As Boolean
            Get
                Return Busy
            End Get
        End Property

        Public ReadOnly Property Tracks As IITTrackCollection
            Get
                SyncLock Added
                    Return New IITTrackCollection(New List(Of IITTrack)(Added))
                End SyncLock
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A running conversion. Progress is counted in tenths of a second of audio over the whole
    ''' batch; each converted file becomes a library track in iTunes' media folder.
    ''' </summary>
    Public Class IITConvertOperationStatus
        Inherits IITOperationStatus

        Private ReadOnly Inputs As New List(Of KeyValuePair(Of String, Dictionary(Of String, String)))
        Private ReadOnly Preset As AacPreset
        Private Ffmpeg As Process
        Private Stopping As Boolean
        Private DoneSeconds As Double
        Private CurrentSeconds As Double
        Private Name As String
        Private Total As Integer

        Friend Sub New(ByVal filePaths As IEnumerable, ByVal preset As AacPreset)
            Me.Preset = preset
            For Each path As String In filePaths
                Dim info = Tools.Probe(path)
                If info.ContainsKey("codec_type") Then
                    Inputs.Add(New KeyValuePair(Of String, Dictionary(Of String, String))(path, info))
                    Total += Math.Max(1, CInt(Tools.Seconds(info) * 10))
                End If
            Next
            If Inputs.Count = 0 Then Return
            Name = Tools.TrackName(Inputs(0).Key, Inputs(0).Value)
            Busy = True
            Dim worker As New Thread(AddressOf Run)
            worker.IsBackground = True
            worker.Start()
        End Sub

        ''' <summary>Name of the track being converted; Nothing when no input could be read.</summary>
        Public ReadOnly Property trackName As String
            Get
                Return Name
            End Get
        End Property

        Public ReadOnly Property maxProgressValue As Integer
            Get
                Return Total
            End Get
        End Property

        Public ReadOnly Property progressValue As Integer
            Get
                Return Math.Min(Total, CInt((DoneSeconds + CurrentSeconds) * 10))
            End Get
        End Property

        ''' <summary>Ends the batch: the running ffmpeg is killed and its partial file removed.</summary>
        Public Sub StopConversion()
            Stopping = True
            Try
                If Ffmpeg IsNot Nothing AndAlso Not Ffmpeg.HasExited Then Ffmpeg.Kill()
            Catch
            End Try
        End Sub

        Private Sub Run()
            Try
                For Each item In Inputs
                    If Stopping Then Exit For
                    Name = Tools.TrackName(item.Key, item.Value)
                    CurrentSeconds = 0
                    Dim output As String = Tools.MediaFile(Name)
                    If Convert(item.Key, item.Value, output) Then
                        Dim track = IITFileOrCDTrack.FromFile(output)
                        SyncLock iTunesApp.Library
                            iTunesApp.Library.Add(track)
                        End SyncLock
                        SyncLock Added
                            Added.Add(track)
                        End SyncLock
                    ElseIf File.Exists(output) Then
                        File.Delete(output)
                    End If
                    DoneSeconds += Tools.Seconds(item.Value)
                Next
            Finally
                CurrentSeconds = 0
                Busy = False
            End Try
        End Sub

        ''' <summary>Runs ffmpeg for one file, following its -progress output.</summary>
        Private Function Convert(ByVal input As String, ByVal info As Dictionary(Of String, String), ByVal output As String) As Boolean
            Dim args As String = "-nostdin -y -v error -i " & Tools.Quote(input) & " -vn -map_metadata 0 " &
                                 Preset.FfmpegOptions(info) & " -progress pipe:1 -nostats " & Tools.Quote(output)
            Dim psi As New ProcessStartInfo("ffmpeg", args) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True, .CreateNoWindow = True}
            Ffmpeg = Process.Start(psi)
            Dim errors = Ffmpeg.StandardError.ReadToEndAsync()
            Dim line As String = Ffmpeg.StandardOutput.ReadLine()
            While line IsNot Nothing
                Dim us As Long
                If line.StartsWith("out_time_us=") AndAlso Long.TryParse(line.Substring(12), us) Then CurrentSeconds = Math.Max(0, us / 1000000.0)
                line = Ffmpeg.StandardOutput.ReadLine()
            End While
            Ffmpeg.WaitForExit()
            errors.Wait()
            Return Ffmpeg.ExitCode = 0 AndAlso Not Stopping
        End Function
    End Class

End Namespace
