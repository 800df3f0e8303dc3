' Stand-in for QuickTime's file reading (its movie importers): a plain stand-in so the program's own
' code runs; not the real QuickTime. ffprobe (Debian's ffmpeg package) reads each file's streams,
' tags and chapters; for MP4 files the movie header boxes (mvhd, tkhd, mdhd, hdlr, stsd, tref, udta)
' give the time scales, durations, track ids and chapter references as QuickTime reports them.
' A QTtext file (the chapter text that the program writes) becomes a movie with one text track.
Imports System.Collections.Generic
Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml

Namespace QTOLibrary

    Friend Module MediaReader

        Private ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
        Private ReadOnly ProbeCache As New Dictionary(Of String, String) ' ffprobe's XML by file, size and date

        ''' <summary>Runs a tool and returns its standard output as bytes, or Nothing when it fails.</summary>
        Public Function RunBytes(ByVal exe As String, ByVal args As String) As Byte()
            Try
                Dim psi As New ProcessStartInfo(exe, args) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True, .CreateNoWindow = True}
                Using p As Process = Process.Start(psi)
                    p.BeginErrorReadLine()
                    Dim ms As New MemoryStream
                    p.StandardOutput.BaseStream.CopyTo(ms)
                    p.WaitForExit()
                    If p.ExitCode <> 0 Then Return Nothing
                    Return ms.ToArray()
                End Using
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Public Function Run(ByVal exe As String, ByVal args As String) As String
            Dim b As Byte() = RunBytes(exe, args)
            If b Is Nothing Then Return Nothing
            Return System.Text.Encoding.UTF8.GetString(b)
        End Function

        ''' <summary>The movie for a file, or Nothing when neither ffprobe nor the QTtext reader can read it.</summary>
        Public Function Open(ByVal url As String) As QTMovie
            ' The program builds some paths with Windows separators.
            Dim path As String = If(IO.Path.DirectorySeparatorChar = "/"c, url.Replace("\"c, "/"c), url)
            If Not File.Exists(path) Then Return Nothing
            Dim head As String = ""
            Using f As FileStream = File.OpenRead(path)
                Dim b(10) As Byte
                head = System.Text.Encoding.UTF8.GetString(b, 0, f.Read(b, 0, 11)).TrimStart(ChrW(&HFEFF))
            End Using
            If head.StartsWith("{QTtext}") Then Return OpenQTText(path)

            Dim info As New FileInfo(path)
            Dim key As String = info.FullName & "|" & info.Length & "|" & info.LastWriteTimeUtc.Ticks
            Dim xml As String = Nothing
            If Not ProbeCache.TryGetValue(key, xml) Then
                ' Real QuickTime reads files through its own movie importers and needs no outside
                ' program; this stub runs ffprobe instead, so ffprobe must be on the path, and if
                ' it is missing, exits with an error or gives XML without a format element, the
                ' file opens as no movie (Nothing).
                xml = Run("ffprobe", "-v error -of xml -show_format -show_streams -show_chapters -i """ & path & """")
                If xml Is Nothing Then Return Nothing
                ProbeCache(key) = xml
            End If
            Dim doc As New XmlDocument
            doc.LoadXml(xml)
            Dim format As XmlElement = CType(doc.SelectSingleNode("/ffprobe/format"), XmlElement)
            If format Is Nothing Then Return Nothing

            Dim m As New QTMovie With {.Path = path, .Size = New FileInfo(path).Length}
            For Each tag As XmlElement In format.SelectNodes("tag")
                m.Annotations_(tag.GetAttribute("key").ToLowerInvariant()) = tag.GetAttribute("value")
            Next
            Dim formatName As String = format.GetAttribute("format_name")
            Dim streams As XmlNodeList = doc.SelectNodes("/ffprobe/streams/stream")

            If formatName.StartsWith("mov") AndAlso ReadMP4(m, path) Then
                ' Tracks come from the MP4 boxes; ffprobe adds the codec facts by track id.
                For Each t As QTTrack In m.TrackList
                    For Each s As XmlElement In streams
                        If ParseInt(s.GetAttribute("id")) = t.UniqueID Then ApplyStream(t, s)
                    Next
                    If t.Type = FourCC.Code("text") Then t.Format = "Text" : t.Kind = "Text"
                Next
                Dim chap As QTTrack = Nothing
                For Each t As QTTrack In m.TrackList
                    Dim refs As List(Of QTTrack) = Nothing
                    If t.References.TryGetValue(FourCC.Code("chap"), refs) AndAlso refs.Count > 0 Then chap = refs(0)
                Next
                If chap IsNot Nothing Then
                    For Each c As XmlElement In doc.SelectNodes("/ffprobe/chapters/chapter")
                        Dim title As XmlElement = CType(c.SelectSingleNode("tag[@key='title']"), XmlElement)
                        chap.Samples.Add(New TextSample With {.Time = CLng(Math.Round(ParseDouble(c.GetAttribute("start_time")) * chap.TimeScale)),
                                                              .Text = If(title Is Nothing, "", title.GetAttribute("value"))})
                    Next
                End If
            Else
                Dim id As Integer = 0
                For Each s As XmlElement In streams
                    Dim disp As XmlElement = CType(s.SelectSingleNode("disposition"), XmlElement)
                    If disp IsNot Nothing AndAlso disp.GetAttribute("attached_pic") = "1" Then m.CoverFromFile = True : Continue For
                    Dim t As New QTTrack
                    id += 1
                    t.UniqueID = id
                    Select Case s.GetAttribute("codec_type")
                        Case "audio" : t.Type = FourCC.Code("soun")
                        Case "video" : t.Type = FourCC.Code("vide")
                        Case "subtitle" : t.Type = FourCC.Code("text")
                        Case Else : t.Type = FourCC.Code("data")
                    End Select
                    ApplyStream(t, s)
                    Dim rate As Integer = ParseInt(s.GetAttribute("sample_rate"))
                    t.TimeScale = If(rate > 0, rate, 600)
                    t.MediaDuration = CLng(Math.Round(ParseDouble(s.GetAttribute("duration")) * t.TimeScale))
                    m.AddTrack(t)
                Next
                Dim sound As QTTrack = m.TrackList.Find(Function(x) x.Type = FourCC.Code("soun"))
                If sound IsNot Nothing Then m.TimeScale = sound.TimeScale
                m.MovieDuration = CLng(Math.Round(ParseDouble(format.GetAttribute("duration")) * m.TimeScale))
            End If
            If m.TrackList.Count = 0 Then Return Nothing

            ' Tag names as QuickTime's annotation codes.
            Dim names As String(,) = {{"name", "title"}, {"albm", "album"}, {"arts", "artist"}, {"auth", "composer"}, {"auth", "author"}, {"cmmt", "comment"}, {"cpyr", "copyright"}, {"date", "date"}, {"genr", "genre"}}
            For i As Integer = 0 To names.GetLength(0) - 1
                Dim v As String = Nothing
                If Not m.Annotations_.ContainsKey(names(i, 0)) AndAlso m.Annotations_.TryGetValue(names(i, 1), v) Then m.Annotations_(names(i, 0)) = v
            Next
            Select Case True
                Case formatName.Contains("wav") : m.MIMEType = "audio/x-wav"
                Case formatName.Contains("aiff") : m.MIMEType = "audio/x-aiff"
                Case formatName = "au" : m.MIMEType = "audio/basic"
                Case formatName = "mp3" : m.MIMEType = "audio/mpeg"
                Case formatName.StartsWith("mov")
                    Dim ext As String = IO.Path.GetExtension(path).ToLowerInvariant().TrimStart("."c)
                    If ext = "mov" Then
                        m.MIMEType = "video/quicktime"
                    ElseIf ext.StartsWith("m4") Then
                        m.MIMEType = "audio/x-" & ext
                    Else
                        m.MIMEType = If(m.TrackList.Exists(Function(x) x.Type = FourCC.Code("vide")), "video/mp4", "audio/mp4")
                    End If
                Case Else : m.MIMEType = "application/x-" & formatName.Split(","c)(0)
            End Select
            For Each t As QTTrack In m.TrackList
                If t.Enabled Then m.Height = Math.Max(m.Height, t.Height)
            Next
            Return m
        End Function

        ''' <summary>Codec facts of one ffprobe stream.</summary>
        Private Sub ApplyStream(ByVal t As QTTrack, ByVal s As XmlElement)
            Dim codec As String = s.GetAttribute("codec_name")
            Select Case codec
                Case "aac" : t.Format = If(s.GetAttribute("profile").StartsWith("HE"), "MPEG 4 High Efficiency AAC", "AAC")
                Case "mp3" : t.Format = "MPEG Layer 3"
                Case "mp2" : t.Format = "MPEG Layer 2"
                Case "alac" : t.Format = "Apple Lossless"
                Case "mjpeg" : t.Format = "Photo - JPEG"
                Case "png" : t.Format = "PNG"
                Case "h264" : t.Format = "H.264"
                Case "mov_text", "text", "bin_data" : t.Format = "Text"
                Case Else
                    t.Format = If(codec.StartsWith("pcm_"), "Linear PCM", s.GetAttribute("codec_long_name"))
            End Select
            t.Kind = If(t.Type = FourCC.Code("soun"), "Sound", If(t.Type = FourCC.Code("vide"), "Video", If(t.Type = FourCC.Code("text"), "Text", "Data")))
            t.DataRate = ParseInt(s.GetAttribute("bit_rate"))
            If t.Type = FourCC.Code("soun") Then
                t.AudioSampleRate = ParseInt(s.GetAttribute("sample_rate"))
                t.AudioChannelCount = ParseInt(s.GetAttribute("channels"))
                Select Case t.AudioChannelCount
                    Case 1 : t.AudioChannelLayoutString = "Mono"
                    Case 2 : t.AudioChannelLayoutString = "Stereo (L R)"
                    Case Else : t.AudioChannelLayoutString = If(s.GetAttribute("channel_layout") <> "", s.GetAttribute("channel_layout"), t.AudioChannelCount & " channels")
                End Select
            ElseIf t.Height = 0 Then
                t.Height = ParseInt(s.GetAttribute("height"))
            End If
        End Sub

        Private Function ParseInt(ByVal s As String) As Integer
            If s.StartsWith("0x") Then Return Convert.ToInt32(s.Substring(2), 16)
            Dim d As Double
            If Double.TryParse(s, NumberStyles.Float, Inv, d) Then Return CInt(d)
            Return 0
        End Function

        Private Function ParseDouble(ByVal s As String) As Double
            Dim d As Double
            Double.TryParse(s, NumberStyles.Float, Inv, d)
            Return d
        End Function

        ''' <summary>The cover image of a non-MP4 file, taken out by ffmpeg.</summary>
        Public Function ExtractCover(ByVal path As String) As Byte()
            Return RunBytes("ffmpeg", "-v error -i """ & path & """ -map 0:v:0 -c copy -frames:v 1 -f image2pipe -")
        End Function

        ' ---- MP4 boxes ----

        Private Function U32(ByVal b As Byte(), ByVal i As Long) As Long
            Return (CLng(b(i)) << 24) Or (CLng(b(i + 1)) << 16) Or (CLng(b(i + 2)) << 8) Or b(i + 3)
        End Function

        Private Function U64(ByVal b As Byte(), ByVal i As Long) As Long
            Return (U32(b, i) << 32) Or U32(b, i + 4)
        End Function

        ''' <summary>The boxes directly inside b(start..end): type, payload start, payload end.</summary>
        Private Iterator Function Boxes(ByVal b As Byte(), ByVal start As Long, ByVal [end] As Long) As IEnumerable(Of Tuple(Of String, Long, Long))
            Dim i As Long = start
            While i + 8 <= [end]
                Dim size As Long = U32(b, i), header As Long = 8
                If size = 1 Then size = U64(b, i + 8) : header = 16
                If size = 0 Then size = [end] - i
                If size < header OrElse i + size > [end] Then Exit While
                Yield Tuple.Create(System.Text.Encoding.ASCII.GetString(b, CInt(i + 4), 4), i + header, i + size)
                i += size
            End While
        End Function

        Private Function Child(ByVal b As Byte(), ByVal start As Long, ByVal [end] As Long, ByVal type As String) As Tuple(Of String, Long, Long)
            For Each x In Boxes(b, start, [end])
                If x.Item1 = type Then Return x
            Next
            Return Nothing
        End Function

        ''' <summary>Reads the moov box of an MP4 file into the movie; False when there is none.</summary>
        Private Function ReadMP4(ByVal m As QTMovie, ByVal path As String) As Boolean
            Dim moov As Byte() = Nothing
            Using f As FileStream = File.OpenRead(path)
                Dim h(15) As Byte
                Dim pos As Long = 0
                While pos + 8 <= f.Length
                    f.Position = pos
                    f.Read(h, 0, 16)
                    Dim size As Long = U32(h, 0)
                    If size = 1 Then size = U64(h, 8)
                    If size = 0 Then size = f.Length - pos
                    If size < 8 Then Exit While
                    If System.Text.Encoding.ASCII.GetString(h, 4, 4) = "moov" Then
                        ReDim moov(CInt(size) - 1)
                        f.Position = pos
                        f.Read(moov, 0, CInt(size))
                        Exit While
                    End If
                    pos += size
                End While
            End Using
            If moov Is Nothing Then Return False

            Dim refs As New Dictionary(Of QTTrack, List(Of Long))
            For Each box In Boxes(moov, 8, moov.Length)
                Select Case box.Item1
                    Case "mvhd"
                        Dim p As Long = box.Item2
                        If moov(p) = 1 Then
                            m.TimeScale = CInt(U32(moov, p + 20)) : m.MovieDuration = U64(moov, p + 24)
                        Else
                            m.TimeScale = CInt(U32(moov, p + 12)) : m.MovieDuration = U32(moov, p + 16)
                        End If
                    Case "udta"
                        Dim meta = Child(moov, box.Item2, box.Item3, "meta")
                        If meta IsNot Nothing Then
                            m.MetaBox = New Byte(CInt(meta.Item3 - meta.Item2 + 7)) {}
                            Array.Copy(moov, meta.Item2 - 8, m.MetaBox, 0, m.MetaBox.Length)
                            Dim ilst = Child(moov, meta.Item2 + 4, meta.Item3, "ilst")
                            Dim covr = If(ilst Is Nothing, Nothing, Child(moov, ilst.Item2, ilst.Item3, "covr"))
                            Dim data = If(covr Is Nothing, Nothing, Child(moov, covr.Item2, covr.Item3, "data"))
                            If data IsNot Nothing AndAlso data.Item3 - data.Item2 > 8 Then
                                m.CoverArt = New Byte(CInt(data.Item3 - data.Item2 - 9)) {}
                                Array.Copy(moov, data.Item2 + 8, m.CoverArt, 0, m.CoverArt.Length)
                            End If
                        End If
                    Case "trak"
                        Dim t As New QTTrack
                        Dim tkhd = Child(moov, box.Item2, box.Item3, "tkhd")
                        If tkhd IsNot Nothing Then
                            Dim p As Long = tkhd.Item2
                            t.Enabled = (moov(p + 3) And 1) = 1
                            t.UniqueID = CInt(U32(moov, p + If(moov(p) = 1, 20, 12)))
                            t.Height = CInt(U32(moov, tkhd.Item3 - 4) >> 16)
                        End If
                        Dim mdia = Child(moov, box.Item2, box.Item3, "mdia")
                        If mdia IsNot Nothing Then
                            Dim mdhd = Child(moov, mdia.Item2, mdia.Item3, "mdhd")
                            If mdhd IsNot Nothing Then
                                Dim p As Long = mdhd.Item2
                                If moov(p) = 1 Then
                                    t.TimeScale = CInt(U32(moov, p + 20)) : t.MediaDuration = U64(moov, p + 24)
                                Else
                                    t.TimeScale = CInt(U32(moov, p + 12)) : t.MediaDuration = U32(moov, p + 16)
                                End If
                            End If
                            Dim hdlr = Child(moov, mdia.Item2, mdia.Item3, "hdlr")
                            If hdlr IsNot Nothing Then t.Type = CInt(U32(moov, hdlr.Item2 + 8))
                            If t.Type = FourCC.Code("sbtl") Then t.Type = FourCC.Code("text")
                            Dim minf = Child(moov, mdia.Item2, mdia.Item3, "minf")
                            Dim stbl = If(minf Is Nothing, Nothing, Child(moov, minf.Item2, minf.Item3, "stbl"))
                            Dim stsd = If(stbl Is Nothing, Nothing, Child(moov, stbl.Item2, stbl.Item3, "stsd"))
                            If stsd IsNot Nothing AndAlso stsd.Item3 - stsd.Item2 >= 16 Then
                                t.Format = System.Text.Encoding.ASCII.GetString(moov, CInt(stsd.Item2 + 12), 4)
                            End If
                        End If
                        Dim tref = Child(moov, box.Item2, box.Item3, "tref")
                        If tref IsNot Nothing Then
                            Dim chap = Child(moov, tref.Item2, tref.Item3, "chap")
                            If chap IsNot Nothing Then
                                Dim ids As New List(Of Long)
                                For p As Long = chap.Item2 To chap.Item3 - 4 Step 4
                                    ids.Add(U32(moov, p))
                                Next
                                refs(t) = ids
                            End If
                        End If
                        m.AddTrack(t)
                End Select
            Next
            For Each kv In refs
                Dim list As New List(Of QTTrack)
                For Each id As Long In kv.Value
                    Dim target As QTTrack = m.TrackList.Find(Function(x) x.UniqueID = id)
                    If target IsNot Nothing Then list.Add(target)
                Next
                kv.Key.References(FourCC.Code("chap")) = list
            Next
            Return True
        End Function

        ' ---- QTtext ----

        ''' <summary>
        ''' A QTtext file: "{timeScale:N}" sets the time scale, each "[HH:MM:SS.fff]" starts a sample
        ''' (the digits after the point count time scale units) holding the lines that follow; the last
        ''' stamp ends the track.
        ''' </summary>
        Private Function OpenQTText(ByVal path As String) As QTMovie
            Dim text As String = File.ReadAllText(path)
            Dim scale As Integer = 600
            Dim sm = Regex.Match(text, "\{timeScale:\s*(\d+)\}", RegexOptions.IgnoreCase)
            If sm.Success Then scale = Integer.Parse(sm.Groups(1).Value, Inv)
            Dim t As New QTTrack With {.Type = FourCC.Code("text"), .Format = "Text", .Kind = "Text", .TimeScale = scale, .UniqueID = 1}
            Dim hm = Regex.Match(text, "\{height:\s*(\d+)\}", RegexOptions.IgnoreCase)
            If hm.Success Then t.Height = Integer.Parse(hm.Groups(1).Value, Inv)
            Dim stamps = Regex.Matches(text, "\[(\d+):(\d+):(\d+)(?:\.(\d+))?\]")
            If stamps.Count = 0 Then Return Nothing
            For i As Integer = 0 To stamps.Count - 1
                Dim g = stamps(i).Groups
                Dim time As Long = (CLng(g(1).Value) * 3600 + CLng(g(2).Value) * 60 + CLng(g(3).Value)) * scale
                If g(4).Success Then time += CLng(g(4).Value)
                If i = stamps.Count - 1 Then
                    t.MediaDuration = time
                Else
                    Dim from As Integer = stamps(i).Index + stamps(i).Length
                    Dim body As String = text.Substring(from, stamps(i + 1).Index - from).Trim(ControlChars.Cr, ControlChars.Lf)
                    t.Samples.Add(New TextSample With {.Time = time, .Text = body})
                End If
            Next
            Dim m As New QTMovie With {.Path = path, .Size = New FileInfo(path).Length, .TimeScale = scale, .MovieDuration = t.MediaDuration, .MIMEType = "text/plain"}
            m.AddTrack(t)
            Return m
        End Function

    End Module

End Namespace
