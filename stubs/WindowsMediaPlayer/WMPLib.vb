' Stand-in for Windows Media Player's COM library (WMPLib) and its ActiveX control (AxWMPLib): a plain
' stand-in so the program's own code runs; not the real Windows Media Player. A media item's
' duration and protection are read from the file with ffprobe (Debian's ffmpeg).
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace WMPLib

    ''' <summary>The player object; it only opens media items.</summary>
    Public Class WindowsMediaPlayerClass
        Private Current As IWMPMedia

        ''' <summary>Makes a media item for the file (Windows-style paths are accepted).</summary>
        Public Function newMedia(ByVal bstrURL As String) As IWMPMedia
            Current = New IWMPMedia(bstrURL)
            Return Current
        End Function

        ''' <summary>Closes the current media item.</summary>
        Public Sub close()
            Current = Nothing
        End Sub
    End Class

    ''' <summary>A media item: its facts are read from the file when it is made.</summary>
    Public Class IWMPMedia
        Private ReadOnly Seconds As Double
        Private ReadOnly IsProtected As Boolean

        Friend Sub New(ByVal path As String)
            Dim local As String = path.Replace("\"c, "/"c)
            If local.Length >= 2 AndAlso local(1) = ":"c AndAlso Char.IsLetter(local(0)) Then local = local.Substring(2)
            Dim psi As New ProcessStartInfo("ffprobe", "-v warning -show_entries format=duration:stream=codec_tag_string -of default=nw=1 """ & local & """") With {
                .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True, .CreateNoWindow = True}
            Using proc = Process.Start(psi)
                Dim errors = proc.StandardError.ReadToEndAsync()
                Dim output As String = proc.StandardOutput.ReadToEnd()
                proc.WaitForExit()
                For Each line In output.Split({vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries)
                    If line.StartsWith("duration=") Then Double.TryParse(line.Substring(9), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, Seconds)
                    ' Encrypted MP4 sample entries (protected iTunes AAC, CENC).
                    If line = "codec_tag_string=drms" OrElse line = "codec_tag_string=enca" OrElse line = "codec_tag_string=encv" Then IsProtected = True
                Next
                ' ffmpeg's ASF reader warns about a DRM (content encryption) header object.
                If errors.Result.Contains("DRM protected") Then IsProtected = True
            End Using
        End Sub

        ''' <summary>Length in seconds; 0 when the file cannot be read.</summary>
        Public ReadOnly Property duration As Double
            Get
                Return Seconds
            End Get
        End Property

        ''' <summary>"Is_Protected" gives "True" or "False"; other attributes give "".</summary>
        Public Function getItemInfo(ByVal bstrItemName As String) As String
            If bstrItemName = "Is_Protected" Then Return If(IsProtected, "True", "False")
            Return ""
        End Function
    End Class

End Namespace

Namespace AxWMPLib

    ''' <summary>The player control the designer places; it plays nothing and keeps its OcxState.</summary>
    Public Class AxWindowsMediaPlayer
        Inherits Control
        Implements ISupportInitialize

        ''' <summary>The control's saved state; Nothing is accepted.</summary>
        Public Property OcxState As AxHost.State

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
