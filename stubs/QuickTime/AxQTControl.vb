' Stand-in for QuickTime's ActiveX control wrapper (AxQTOControlLib.AxQTControl): a plain stand-in so
' the program's own code runs; not the real QuickTime. Setting URL opens the file's facts as Movie;
' a Windows Forms timer runs the play clock and raises QTEvent on the UI thread.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports QTOLibrary

Namespace AxQTOControlLib

    Public Delegate Sub _IQTControlEvents_QTEventEventHandler(ByVal sender As Object, ByVal e As _IQTControlEvents_QTEventEvent)

    Public Class _IQTControlEvents_QTEventEvent
        Public eventID As Integer
        Public eventObject As Object
        Public Sub New(ByVal eventID As Integer, ByVal eventObject As Object)
            Me.eventID = eventID
            Me.eventObject = eventObject
        End Sub
    End Class

    Public Class AxQTControl
        Inherits Control
        Implements ISupportInitialize

        Private mMovie As QTMovie
        Private mURL As String = ""
        Private WithEvents Ticker As New Timer With {.Interval = 50}

        Public Event QTEvent As _IQTControlEvents_QTEventEventHandler

        Public Sub New()
            Ticker.Start()
        End Sub

        ''' <summary>The design-time state of the ActiveX; the stand-in keeps none, so Nothing is fine.</summary>
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property OcxState As AxHost.State

        Public Property ErrorHandling As QTOControlLib.QTErrorHandlingOptionsEnum

        Public ReadOnly Property QuickTime As New QTQuickTime

        Public ReadOnly Property Movie As QTMovie
            Get
                Return mMovie
            End Get
        End Property

        ''' <summary>Identifies the current movie to QTMLClient; 0 without one.</summary>
        Public ReadOnly Property _MovieHandle As Integer
            Get
                Return If(mMovie Is Nothing, 0, mMovie.Handle)
            End Get
        End Property

        ''' <summary>A path opens that file as Movie ("" unloads); an unreadable file leaves Movie Nothing.</summary>
        Public Property URL As String
            Get
                Return mURL
            End Get
            Set(ByVal value As String)
                Unload()
                mURL = If(value, "")
                If mURL <> "" Then mMovie = MediaReader.Open(mURL)
            End Set
        End Property

        Public Sub CreateNewMovie(Optional ByVal movieIsActive As Boolean = True)
            Unload()
            mURL = ""
            mMovie = New QTMovie
        End Sub

        Private Sub Unload()
            If mMovie IsNot Nothing Then
                mMovie.Pause()
                mMovie.Release()
            End If
            mMovie = Nothing
        End Sub

        Public Sub ShowAboutBox()
            MessageBox.Show("QuickTime stand-in " & QuickTime.VersionAsString & vbCrLf &
                            "A plain stand-in for QuickTime: reads media files with ffprobe; plays no sound.",
                            "About QuickTime")
        End Sub

        Private Sub Ticker_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Ticker.Tick
            Dim m As QTMovie = mMovie
            If m Is Nothing Then Return
            Dim t As Integer = m.Time ' advances the clock, stopping it at an end
            m.CheckChapter()
            While m.Pending.Count > 0
                Dim ev = m.Pending.Dequeue()
                RaiseEvent QTEvent(Me, New _IQTControlEvents_QTEventEvent(ev.Key, ev.Value))
            End While
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                Ticker.Stop()
                Ticker.Dispose()
                Unload()
            End If
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
