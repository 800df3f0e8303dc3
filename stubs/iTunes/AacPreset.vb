' Part of the iTunes stand-in (iTunesLib): a plain stand-in so the program's own code runs; not the
' real iTunes. Reads and first writes iTunesPrefs.xml, turns the "AAC Encoder" preset stored there
' into ffmpeg options, and holds the small process/ffprobe helpers the stand-in uses.
Imports System.IO
Imports System.Text
Imports System.Xml

Namespace iTunesLib

    ''' <summary>
    ''' The AAC encoder settings in force. The "iTunes.exe:AAC Encoder" data starts with four zero
    ''' bytes, a length byte and the preset's name (Better, Best, iTunesPlus, Podcast or Custom);
    ''' Custom takes its values from "iTunes.exe:AAC Encoder:Custom": 32-bit rates at offsets 4
    ''' (mono bit rate), 8 (stereo bit rate) and 16 (sample rate, 0 = auto), and bytes at 12
    ''' (channels: 0 auto, 1 mono, 2 stereo), 20 (optimize for voice), 24 (VBR) and 32 (HE).
    ''' </summary>
    Friend Class AacPreset
        Public MonoBitrate As Integer = 64000
        Public StereoBitrate As Integer = 128000
        Public SampleRate As Integer
        Public Channels As Integer
        Public Voice As Boolean
        Public Vbr As Boolean
        Public HE As Boolean

        Friend Shared ReadOnly Property PrefsFile As String
            Get
                Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Apple Computer", "iTunes", "iTunesPrefs.xml")
            End Get
        End Property

        ''' <summary>Writes a new preference file (preset Better, a default Custom block) when there is none.</summary>
        Friend Shared Sub CreatePrefsFile()
            If File.Exists(PrefsFile) Then Return
            Directory.CreateDirectory(Path.GetDirectoryName(PrefsFile))
            Dim encoder(386) As Byte
            encoder(4) = 6
            Encoding.ASCII.GetBytes("Better").CopyTo(encoder, 5)
            Dim custom(99) As Byte
            BitConverter.GetBytes(64000).CopyTo(custom, 4)
            BitConverter.GetBytes(128000).CopyTo(custom, 8)
            custom(12) = 2
            Dim visualizer(15) As Byte
            Dim text As New StringBuilder
            text.AppendLine("<?xml version=""1.0"" encoding=""UTF-8""?>")
            text.AppendLine("<!DOCTYPE plist PUBLIC ""-//Apple Computer//DTD PLIST 1.0//EN"" ""http://www.apple.com/DTDs/PropertyList-1.0.dtd"">")
            text.AppendLine("<plist version=""1.0"">").AppendLine("<dict>")
            text.AppendLine(vbTab & "<key>User Preferences</key>").AppendLine(vbTab & "<dict>")
            For Each entry In {Tuple.Create("AAC Encoder", encoder), Tuple.Create("AAC Encoder:Custom", custom), Tuple.Create("iTunes Classic Visualizer", visualizer)}
                text.AppendLine(vbTab & vbTab & "<key>iTunes.exe:" & entry.Item1 & "</key>")
                text.AppendLine(vbTab & vbTab & "<data>").AppendLine(vbTab & vbTab & Convert.ToBase64String(entry.Item2)).AppendLine(vbTab & vbTab & "</data>")
            Next
            text.AppendLine(vbTab & "</dict>").AppendLine("</dict>").AppendLine("</plist>")
            File.WriteAllText(PrefsFile, text.ToString())
        End Sub

        ''' <summary>Reads the current preset from the preference file.</summary>
        Friend Shared Function Read() As AacPreset
            Dim doc As New XmlDocument With {.XmlResolver = Nothing}
            doc.Load(PrefsFile)
            Dim data As New Dictionary(Of String, Byte())
            For Each key As XmlNode In doc.GetElementsByTagName("key")
                If key.NextSibling IsNot Nothing AndAlso key.NextSibling.Name = "data" Then data(key.InnerText) = Convert.FromBase64String(key.NextSibling.InnerText)
            Next
            Dim preset As New AacPreset
            Dim name As String = ""
            If data.ContainsKey("iTunes.exe:AAC Encoder") Then
                Dim b = data("iTunes.exe:AAC Encoder")
                name = Encoding.ASCII.GetString(b, 5, Math.Min(b(4), b.Length - 5))
            End If
            Select Case name
                Case "Best", "iTunesPlus"
                    preset.MonoBitrate = 128000 : preset.StereoBitrate = 256000 : preset.SampleRate = 44100 : preset.Vbr = True
                Case "Podcast"
                    preset.MonoBitrate = 32000 : preset.StereoBitrate = 64000 : preset.Voice = True
                Case "Custom"
                    Dim c = data("iTunes.exe:AAC Encoder:Custom")
                    If BitConverter.ToInt32(c, 4) > 0 Then preset.MonoBitrate = BitConverter.ToInt32(c, 4)
                    If BitConverter.ToInt32(c, 8) > 0 Then preset.StereoBitrate = BitConverter.ToInt32(c, 8)
                    preset.SampleRate = BitConverter.ToInt32(c, 16)
                    preset.Channels = c(12)
                    preset.Voice = c(20) <> 0
                    preset.Vbr = c(24) <> 0
                    preset.HE = c(32) <> 0
                Case Else ' Better, the "High Quality" preset
                    preset.SampleRate = 44100
            End Select
            Return preset
        End Function

        ''' <summary>
        ''' ffmpeg output options for an input ffprobe described. Auto channels keep the input's
        ''' (at most 2) and auto sample rate keeps the input's. VBR uses the encoder's quality mode
        ''' scaled from the bit rate per channel (64 kbps per channel = quality 1). Optimize for
        ''' voice adds a high-pass filter and a compressor. Debian's ffmpeg has no HE-AAC encoder,
        ''' so HE presets are encoded as AAC-LC at the same bit rate.
        ''' </summary>
        Friend Function FfmpegOptions(ByVal info As Dictionary(Of String, String)) As String
            Dim inputChannels As Integer = 2
            If info.ContainsKey("channels") Then Integer.TryParse(info("channels"), inputChannels)
            Dim outChannels As Integer = If(Channels = 1 OrElse Channels = 2, Channels, Math.Max(1, Math.Min(2, inputChannels)))
            Dim bitrate As Integer = If(outChannels = 1, MonoBitrate, StereoBitrate)
            Dim options As String = "-c:a aac -ac " & outChannels
            If SampleRate > 0 Then options &= " -ar " & SampleRate
            If Vbr Then
                Dim quality As Double = Math.Max(0.1, Math.Min(2.0, bitrate / outChannels / 64000.0))
                options &= " -q:a " & quality.ToString(Globalization.CultureInfo.InvariantCulture)
            Else
                options &= " -b:a " & bitrate
            End If
            If Voice Then options &= " -af highpass=f=80,acompressor"
            Return options
        End Function
    End Class

    ''' <summary>Helpers: finding programs, ffprobe facts, paths.</summary>
    Friend Module Tools

        ''' <summary>Full path of a program on the PATH, or Nothing.</summary>
        Function FindProgram(ByVal name As String) As String
            For Each folder In (If(Environment.GetEnvironmentVariable("PATH"), "")).Split(Path.PathSeparator)
                If folder <> "" AndAlso File.Exists(Path.Combine(folder, name)) Then Return Path.Combine(folder, name)
            Next
            Return Nothing
        End Function

        ''' <summary>A Windows-style path as the file system here names it (drive letter dropped, / for \).</summary>
        Function LocalPath(ByVal p As String) As String
            Dim s As String = p.Replace("\"c, "/"c)
            If s.Length >= 2 AndAlso s(1) = ":"c AndAlso Char.IsLetter(s(0)) Then s = s.Substring(2)
            Return s
        End Function

        Function Quote(ByVal p As String) As String
            Return """" & LocalPath(p) & """"
        End Function

        ''' <summary>
        ''' ffprobe's facts on the first audio stream: codec_type, channels, sample_rate, duration
        ''' and TAG:title; empty when the file has no readable audio.
        ''' </summary>
        Function Probe(ByVal p As String) As Dictionary(Of String, String)
            Dim info As New Dictionary(Of String, String)
            Dim psi As New ProcessStartInfo("ffprobe", "-v error -select_streams a:0 -show_entries stream=codec_type,channels,sample_rate:format=duration:format_tags=title -of default=nw=1 " & Quote(p)) With {
                .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True, .CreateNoWindow = True}
            Using proc = Process.Start(psi)
                Dim errors = proc.StandardError.ReadToEndAsync()
                For Each line In proc.StandardOutput.ReadToEnd().Split({vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries)
                    Dim eq As Integer = line.IndexOf("="c)
                    If eq > 0 AndAlso Not info.ContainsKey(line.Substring(0, eq)) Then info(line.Substring(0, eq)) = line.Substring(eq + 1)
                Next
                proc.WaitForExit()
                errors.Wait()
            End Using
            If info.ContainsKey("codec_type") AndAlso info("codec_type") <> "audio" Then info.Remove("codec_type")
            Return info
        End Function

        Function Seconds(ByVal info As Dictionary(Of String, String)) As Double
            Dim d As Double
            If info.ContainsKey("duration") Then Double.TryParse(info("duration"), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d)
            Return d
        End Function

        ''' <summary>The title tag, else the file name without its extension.</summary>
        Function TrackName(ByVal p As String, ByVal info As Dictionary(Of String, String)) As String
            If info.ContainsKey("TAG:title") AndAlso info("TAG:title").Trim() <> "" Then Return info("TAG:title").Trim()
            Return Path.GetFileNameWithoutExtension(LocalPath(p))
        End Function

        ''' <summary>A free .m4a path for the track in iTunes' media folder under the user's music folder.</summary>
        Function MediaFile(ByVal name As String) As String
            Dim music As String = Environment.GetFolderPath(Environment.SpecialFolder.MyMusic)
            If music = "" Then music = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            Dim folder As String = Path.Combine(music, "iTunes", "iTunes Media", "Music")
            Directory.CreateDirectory(folder)
            For Each c In Path.GetInvalidFileNameChars()
                name = name.Replace(c, "_"c)
            Next
            Dim candidate As String = Path.Combine(folder, name & ".m4a")
            Dim n As Integer = 1
            While File.Exists(candidate)
                candidate = Path.Combine(folder, name & " " & n & ".m4a")
                n += 1
            End While
            File.WriteAllBytes(candidate, New Byte() {})
            Return candidate
        End Function
    End Module

End Namespace
