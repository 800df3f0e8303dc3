' Stand-in for QuickTime's C API as the program calls it (QTMLClient): a plain stand-in so the
' program's own code runs; not the real QuickTime. Handles name the stand-in's movies and tracks.
Imports System.Collections.Generic
Imports QTOLibrary

Public Class QTMLClient

    Private Shared ReadOnly Objects As New Dictionary(Of Integer, Object)
    Private Shared LastHandle As Integer

    Friend Shared Function Register(ByVal o As Object) As Integer
        SyncLock Objects
            LastHandle += 1
            Objects(LastHandle) = o
            Return LastHandle
        End SyncLock
    End Function

    Friend Shared Sub Unregister(ByVal handle As Integer)
        SyncLock Objects
            Objects.Remove(handle)
        End SyncLock
    End Sub

    Private Shared Function Track(ByVal handle As IntPtr) As QTTrack
        Dim o As Object = Nothing
        SyncLock Objects
            Objects.TryGetValue(handle.ToInt32(), o)
        End SyncLock
        Dim t As QTTrack = TryCast(o, QTTrack)
        If t IsNot Nothing AndAlso t.Movie IsNot Nothing AndAlso t.Movie.TrackList.Contains(t) Then Return t
        Return Nothing
    End Function

    Private Const paramErr As Integer = -50

    ''' <summary>
    ''' Always returns 0 without setting anything up, whereas the real InitializeQTML loads the
    ''' QuickTime Media Layer and can return an error.
    ''' </summary>
    Public Shared Function InitializeQTML(ByVal flags As Integer) As Integer
        Return 0
    End Function

    ''' <summary>
    ''' The body is empty, so nothing is shut down, unlike the real TerminateQTML, which closes the
    ''' QuickTime Media Layer.
    ''' </summary>
    Public Shared Sub TerminateQTML(ByVal flags As Integer)
    End Sub

    ''' <summary>The track with this id in the movie, or IntPtr.Zero.</summary>
    Public Shared Function GetMovieTrack(ByVal movie As Integer, ByVal trackID As Integer) As IntPtr
        Dim o As Object = Nothing
        SyncLock Objects
            Objects.TryGetValue(movie, o)
        End SyncLock
        Dim m As QTMovie = TryCast(o, QTMovie)
        If m Is Nothing Then Return IntPtr.Zero
        Dim t As QTTrack = m.TrackList.Find(Function(x) x.UniqueID = trackID)
        Return If(t Is Nothing, IntPtr.Zero, New IntPtr(t.Handle))
    End Function

    ''' <summary>Makes refTrack the next reference of this type from track; index gets its 1-based place.</summary>
    Public Shared Function AddTrackReference(ByVal track As IntPtr, ByVal refTrack As IntPtr, ByVal refType As Integer, ByRef index As Integer) As Integer
        Dim t As QTTrack = QTMLClient.Track(track), r As QTTrack = QTMLClient.Track(refTrack)
        If t Is Nothing OrElse r Is Nothing OrElse t.Movie IsNot r.Movie Then Return paramErr
        If Not t.References.ContainsKey(refType) Then t.References(refType) = New List(Of QTTrack)
        t.References(refType).Add(r)
        index = t.References(refType).Count
        Return 0
    End Function

    Public Shared Function DeleteTrackReference(ByVal track As IntPtr, ByVal refType As Integer, ByVal index As Integer) As Integer
        Dim t As QTTrack = QTMLClient.Track(track)
        If t Is Nothing OrElse Not t.References.ContainsKey(refType) Then Return paramErr
        Dim list As List(Of QTTrack) = t.References(refType)
        If index < 1 OrElse index > list.Count Then Return paramErr
        list.RemoveAt(index - 1)
        Return 0
    End Function

    Public Shared Function GetTrackReferenceCount(ByVal track As IntPtr, ByVal refType As Integer) As Integer
        Dim t As QTTrack = QTMLClient.Track(track)
        If t Is Nothing OrElse Not t.References.ContainsKey(refType) Then Return 0
        Return t.References(refType).Count
    End Function

    Public Shared Function GetTrackReference(ByVal track As IntPtr, ByVal refType As Integer, ByVal index As Integer) As IntPtr
        Dim t As QTTrack = QTMLClient.Track(track)
        If t Is Nothing OrElse Not t.References.ContainsKey(refType) Then Return IntPtr.Zero
        Dim list As List(Of QTTrack) = t.References(refType)
        If index < 1 OrElse index > list.Count OrElse Not t.Movie.TrackList.Contains(list(index - 1)) Then Return IntPtr.Zero
        Return New IntPtr(list(index - 1).Handle)
    End Function

    ''' <summary>Removes the track from its movie, and every reference to it.</summary>
    Public Shared Sub DisposeMovieTrack(ByVal track As IntPtr)
        Dim t As QTTrack = QTMLClient.Track(track)
        If t Is Nothing Then Return
        Dim m As QTMovie = t.Movie
        m.TrackList.Remove(t)
        For Each other As QTTrack In m.TrackList
            For Each list As List(Of QTTrack) In other.References.Values
                list.Remove(t)
            Next
        Next
        Unregister(t.Handle)
        m.HasChanged = True
    End Sub

    ''' <summary>The track's media duration, in its media time scale.</summary>
    Public Shared Function GetTrackDuration(ByVal track As IntPtr) As Integer
        ' This gives the media duration in the track's own time scale, while the real
        ' GetTrackDuration gives the track's duration in the movie's time scale.
        Dim t As QTTrack = QTMLClient.Track(track)
        Return If(t Is Nothing, 0, t.Duration)
    End Function

    Public Shared Function GetTrackTimescale(ByVal track As IntPtr) As Integer
        Dim t As QTTrack = QTMLClient.Track(track)
        Return If(t Is Nothing, 0, t.TimeScale)
    End Function

End Class
