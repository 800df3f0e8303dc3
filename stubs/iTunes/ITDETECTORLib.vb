' Stand-in for the iTunes detector COM library (ITDETECTORLib): a plain stand-in so the program's
' own code runs; not the real detector. It reports the iTunes stand-in of this folder (iTunesLib.vb),
' which is available when its converter, Debian's ffmpeg, can be found on the PATH.
Imports System.IO

Namespace ITDETECTORLib

    ''' <summary>Tells whether the iTunes stand-in can run, and its version.</summary>
    Public Class iTunesDetector

        ''' <summary>True when the ffmpeg and ffprobe programs the stand-in converts with are on the PATH.</summary>
        Public ReadOnly Property IsiTunesAvailable As Boolean
            Get
                Return iTunesLib.Tools.FindProgram("ffmpeg") IsNot Nothing AndAlso iTunesLib.Tools.FindProgram("ffprobe") IsNot Nothing
            End Get
        End Property

        ''' <summary>
        ''' This assembly's version packed as one hex number: one digit each for major, minor and
        ''' bug-fix, the stage digit 8 (final), then three digits of build; 9.2.1.5 gives &amp;H9218005.
        ''' </summary>
        Public ReadOnly Property iTunesVersion As Integer
            Get
                Dim v As Version = GetType(iTunesDetector).Assembly.GetName().Version
                Return (v.Major << 24) Or (v.Minor << 20) Or (v.Build << 16) Or (8 << 12) Or (v.Revision And &HFFF)
            End Get
        End Property
    End Class

    ''' <summary>The creatable class of the detector.</summary>
    Public Class iTunesDetectorClass
        Inherits iTunesDetector
    End Class

End Namespace
