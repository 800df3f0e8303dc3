' Stand-in for the web sites the program reads: the connectivity probe (www.google.com), Audible's
' search and product pages (www.audible.com), OverDrive's search (search.overdrive.com), the
' ContentReserve title pages and cover images (www/images.contentreserve.com), and the update
' site's version.xml (updates.example). A plain local HTTP server on 127.0.0.1 that the program
' reaches through the http_proxy environment variable; it answers from its own catalog.xml and
' releases.txt and is not any of those sites.
'
' Usage: mono WebSites.exe [PORT] [--versions FILE]     (PORT defaults to 8642)
Imports System.Collections.Specialized
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' One HTTP response: status line text, content type and body.
''' </summary>
Public Class WebReply
    Public Status As String = "200 OK"
    Public ContentType As String = "text/html; charset=us-ascii"
    Public Body As Byte()

    Public Shared Function Html(ByVal Text As String) As WebReply
        Return New WebReply With {.Body = Encoding.ASCII.GetBytes(Text)}
    End Function

    Public Shared Function NotFound(ByVal Url As Uri) As WebReply
        Dim Reply As WebReply = Html("<html><body><h1>404 Not Found</h1><p>" & Pages.Enc(Url.ToString) & "</p></body></html>")
        Reply.Status = "404 Not Found"
        Return Reply
    End Function
End Class

Module Program

    Public VersionsFile As String

    Function Main(ByVal Args() As String) As Integer
        Dim Port As Integer = 8642
        Dim DataDir As String = AppDomain.CurrentDomain.BaseDirectory
        VersionsFile = Path.Combine(DataDir, "releases.txt")
        Dim i As Integer = 0
        Do While i < Args.Length
            If Args(i) = "--versions" AndAlso i + 1 < Args.Length Then
                VersionsFile = Path.GetFullPath(Args(i + 1))
                i += 1
            Else
                Port = Integer.Parse(Args(i))
            End If
            i += 1
        Loop

        Catalog.Load(Path.Combine(DataDir, "catalog.xml"))

        Dim Listener As New TcpListener(IPAddress.Loopback, Port)
        Listener.Start()
        Console.WriteLine("listening on http://127.0.0.1:" & Port & "/")
        Console.Out.Flush()
        Do
            Dim Client As TcpClient = Listener.AcceptTcpClient()
            Threading.ThreadPool.QueueUserWorkItem(Sub(State) Serve(Client))
        Loop
    End Function

    ''' <summary>
    ''' Reads one request (absolute-form from a proxy client, or origin-form with a Host header),
    ''' answers it and closes the connection.
    ''' </summary>
    Private Sub Serve(ByVal Client As TcpClient)
        Try
            Using Client
                Dim Stream As NetworkStream = Client.GetStream()
                Dim Head As String = ReadHead(Stream)
                If Head = "" Then Return
                Dim Lines() As String = Head.Split(New String() {vbCrLf}, StringSplitOptions.None)
                Dim RequestLine() As String = Lines(0).Split(" "c)
                Dim Method As String = RequestLine(0).ToUpperInvariant
                Dim Target As String = RequestLine(1)
                Dim Headers As New NameValueCollection(StringComparer.OrdinalIgnoreCase)
                For n As Integer = 1 To Lines.Length - 1
                    Dim Colon As Integer = Lines(n).IndexOf(":"c)
                    If Colon > 0 Then Headers(Lines(n).Substring(0, Colon).Trim) = Lines(n).Substring(Colon + 1).Trim
                Next

                If String.Equals(Headers("Expect"), "100-continue", StringComparison.OrdinalIgnoreCase) Then
                    Dim Continue100() As Byte = Encoding.ASCII.GetBytes("HTTP/1.1 100 Continue" & vbCrLf & vbCrLf)
                    Stream.Write(Continue100, 0, Continue100.Length)
                End If

                Dim Body As String = ""
                If Headers("Content-Length") IsNot Nothing Then
                    Dim Length As Integer = Integer.Parse(Headers("Content-Length"))
                    Dim Buffer(Length - 1) As Byte
                    Dim Got As Integer = 0
                    Do While Got < Length
                        Dim Count As Integer = Stream.Read(Buffer, Got, Length - Got)
                        If Count = 0 Then Exit Do
                        Got += Count
                    Loop
                    Body = Encoding.ASCII.GetString(Buffer, 0, Got)
                End If

                Dim Url As Uri
                If Target.StartsWith("http://", StringComparison.OrdinalIgnoreCase) Then
                    Url = New Uri(Target)
                Else
                    Url = New Uri("http://" & Headers("Host") & Target)
                End If

                Dim Reply As WebReply = Route(Method, Url, ParseForm(Body))
                Console.WriteLine(Method & " " & Url.ToString & " -> " & Reply.Status)

                Dim ReplyHead As String = "HTTP/1.1 " & Reply.Status & vbCrLf & _
                    "Content-Type: " & Reply.ContentType & vbCrLf & _
                    "Content-Length: " & Reply.Body.Length & vbCrLf & _
                    "Connection: close" & vbCrLf & vbCrLf
                Dim HeadBytes() As Byte = Encoding.ASCII.GetBytes(ReplyHead)
                Stream.Write(HeadBytes, 0, HeadBytes.Length)
                If Method <> "HEAD" Then Stream.Write(Reply.Body, 0, Reply.Body.Length)
                Stream.Flush()
            End Using
        Catch Ex As Exception
            Console.Error.WriteLine("request failed: " & Ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the request line and headers up to the blank line; returns "" if the client closed first.
    ''' </summary>
    Private Function ReadHead(ByVal Stream As Stream) As String
        Dim Bytes As New List(Of Byte)
        Do
            Dim b As Integer = Stream.ReadByte()
            If b < 0 Then Return ""
            Bytes.Add(CByte(b))
            Dim n As Integer = Bytes.Count
            If n >= 4 AndAlso Bytes(n - 4) = 13 AndAlso Bytes(n - 3) = 10 AndAlso Bytes(n - 2) = 13 AndAlso Bytes(n - 1) = 10 Then
                Return Encoding.ASCII.GetString(Bytes.ToArray, 0, n - 4)
            End If
        Loop
    End Function

    ''' <summary>
    ''' Decodes an application/x-www-form-urlencoded body or query string.
    ''' </summary>
    Public Function ParseForm(ByVal Text As String) As NameValueCollection
        Dim Form As New NameValueCollection(StringComparer.OrdinalIgnoreCase)
        For Each Pair As String In Text.TrimStart("?"c).Split("&"c)
            If Pair = "" Then Continue For
            Dim Eq As Integer = Pair.IndexOf("="c)
            Dim Name As String = If(Eq < 0, Pair, Pair.Substring(0, Eq))
            Dim Value As String = If(Eq < 0, "", Pair.Substring(Eq + 1))
            Form(Uri.UnescapeDataString(Name.Replace("+", " "))) = Uri.UnescapeDataString(Value.Replace("+", " "))
        Next
        Return Form
    End Function

    ''' <summary>
    ''' Picks the answer by host and path.
    ''' </summary>
    Private Function Route(ByVal Method As String, ByVal Url As Uri, ByVal Form As NameValueCollection) As WebReply
        Dim Host As String = Url.Host.ToLowerInvariant
        Dim PathText As String = Url.AbsolutePath
        Dim Query As NameValueCollection = ParseForm(Url.Query)

        Select Case Host
            Case "www.google.com", "google.com"
                If PathText = "/" Then Return WebReply.Html("<html><head><title>Connectivity probe (local stand-in)</title></head><body>OK</body></html>")

            Case "www.audible.com", "audible.com"
                If PathText = "/search" AndAlso Method = "POST" Then Return WebReply.Html(Pages.AudibleSearch(Form))
                If PathText = "/search" Then Return WebReply.Html(Pages.AudibleSearch(Query))
                If PathText = "/pd" OrElse PathText.StartsWith("/pd/") Then
                    Dim Asin As String = Query("asin")
                    If Asin Is Nothing Then Asin = Pages.AsinFromPath(PathText)
                    Dim Book As Book = Catalog.ByAsin(Asin)
                    If Book IsNot Nothing Then Return WebReply.Html(Pages.AudibleProduct(Book))
                End If
                If PathText.StartsWith("/images/") Then Return Covers.AudibleImage(Url)

            Case "search.overdrive.com"
                If PathText = "/SearchResults/ShowResults" Then Return WebReply.Html(Pages.OverDriveSearch(If(Method = "POST", Form, Query)))
                If PathText.EndsWith("/noCoverImg.jpg", StringComparison.OrdinalIgnoreCase) Then Return Covers.NoCover(300, 450)

            Case "www.contentreserve.com", "contentreserve.com"
                If PathText.Equals("/TitleInfo.asp", StringComparison.OrdinalIgnoreCase) Then
                    Return WebReply.Html(Pages.TitleInfo(Query("ID"), Query("Format")))
                End If

            Case "images.contentreserve.com"
                Return Covers.ContentReserveImage(Url)

            Case "updates.example"
                If PathText.EndsWith("/version.xml", StringComparison.OrdinalIgnoreCase) Then
                    Dim Reply As WebReply = WebReply.Html(UpdateSite.VersionXml(VersionsFile))
                    Reply.ContentType = "text/xml; charset=us-ascii"
                    Return Reply
                End If
        End Select

        ' Every host and path not matched above gets a 404 page here, while the real sites serve
        ' many more pages than the few this server imitates.
        Return WebReply.NotFound(Url)
    End Function

End Module
