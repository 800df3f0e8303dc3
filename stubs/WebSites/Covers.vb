' Part of the book-site stand-in (stubs/WebSites, see Program.vb): the cover images that the
' Audible and OverDrive stand-in pages link, drawn per book with System.Drawing (the book's cover
' colour, its title and authors), and the noCoverImg.jpg placeholder. Not the sites' real images.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Text.RegularExpressions

Public Module Covers

    ''' <summary>
    ''' www.audible.com/images/ASIN._SLnnn_.jpg (nnn pixels square) or ASIN.jpg (500 square);
    ''' the name noCoverImg gives the placeholder.
    ''' </summary>
    Public Function AudibleImage(ByVal Url As Uri) As WebReply
        Dim M As Match = Regex.Match(Url.Segments(Url.Segments.Length - 1), "^([A-Za-z0-9]+)(?:\._SL(\d+)_)?\.(jpg|png|gif)$", RegexOptions.IgnoreCase)
        If Not M.Success Then Return WebReply.NotFound(Url)
        Dim Size As Integer = If(M.Groups(2).Success, Integer.Parse(M.Groups(2).Value), 500)
        If M.Groups(1).Value.Equals("noCoverImg", StringComparison.OrdinalIgnoreCase) Then Return Draw(Nothing, Size, Size, M.Groups(3).Value)
        Dim B As Book = Catalog.ByAsin(M.Groups(1).Value)
        If B Is Nothing OrElse B.Cover = "" Then Return WebReply.NotFound(Url)
        Return Draw(B, Size, Size, M.Groups(3).Value)
    End Function

    ''' <summary>
    ''' images.contentreserve.com/ImageType-N/.../{GUID}ImgN.ext: type 200 is the listing
    ''' thumbnail, any other type the full cover.
    ''' </summary>
    Public Function ContentReserveImage(ByVal Url As Uri) As WebReply
        Dim PathText As String = Uri.UnescapeDataString(Url.AbsolutePath)
        Dim M As Match = Regex.Match(PathText, "/ImageType-(\d+)/.*\{([0-9A-Fa-f-]{36})\}Img\d+\.(jpg|png|gif)$", RegexOptions.IgnoreCase)
        If Not M.Success Then Return WebReply.NotFound(Url)
        Dim B As Book = Catalog.ByOverDriveId(M.Groups(2).Value)
        If B Is Nothing OrElse B.Cover = "" Then Return WebReply.NotFound(Url)
        If M.Groups(1).Value = "200" Then Return Draw(B, 100, 150, M.Groups(3).Value)
        Return Draw(B, 300, 450, M.Groups(3).Value)
    End Function

    Public Function NoCover(ByVal Width As Integer, ByVal Height As Integer) As WebReply
        Return Draw(Nothing, Width, Height, "jpg")
    End Function

    ''' <summary>
    ''' Draws a cover of the given size: the book's colour with its title and authors, or grey
    ''' with "No Cover Image" when Book is Nothing; encoded as jpg, png or gif.
    ''' </summary>
    Private Function Draw(ByVal Book As Book, ByVal Width As Integer, ByVal Height As Integer, ByVal Extension As String) As WebReply
        Using Picture As New Bitmap(Width, Height)
            Using G As Graphics = Graphics.FromImage(Picture)
                Dim Back As Color = If(Book Is Nothing, Color.Gainsboro, ColorTranslator.FromHtml(Book.Cover))
                Dim Ink As Color = If(Book Is Nothing, Color.DimGray, Color.White)
                G.Clear(Back)
                Dim Margin As Integer = Math.Max(2, Width \ 16)
                Using Frame As New Pen(Ink, Math.Max(1, Width \ 100))
                    G.DrawRectangle(Frame, Margin \ 2, Margin \ 2, Width - Margin, Height - Margin)
                End Using
                Dim Centered As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                Using TitleFont As New Font(FontFamily.GenericSerif, Math.Max(6.0F, Width / 12.0F), FontStyle.Bold, GraphicsUnit.Pixel), _
                        AuthorFont As New Font(FontFamily.GenericSansSerif, Math.Max(5.0F, Width / 20.0F), FontStyle.Regular, GraphicsUnit.Pixel), _
                        Brush As New SolidBrush(Ink)
                    If Book Is Nothing Then
                        G.DrawString("No Cover Image", TitleFont, Brush, New RectangleF(Margin, Margin, Width - 2 * Margin, Height - 2 * Margin), Centered)
                    Else
                        G.DrawString(Book.Title, TitleFont, Brush, New RectangleF(Margin, Margin, Width - 2 * Margin, Height * 0.6F - Margin), Centered)
                        G.DrawString(String.Join(", ", Book.Authors), AuthorFont, Brush, New RectangleF(Margin, Height * 0.6F, Width - 2 * Margin, Height * 0.4F - Margin), Centered)
                    End If
                End Using
            End Using

            Dim Format As ImageFormat = ImageFormat.Jpeg
            Dim ContentType As String = "image/jpeg"
            Select Case Extension.ToLowerInvariant
                Case "png"
                    Format = ImageFormat.Png
                    ContentType = "image/png"
                Case "gif"
                    Format = ImageFormat.Gif
                    ContentType = "image/gif"
            End Select
            Using Buffer As New MemoryStream
                Picture.Save(Buffer, Format)
                Return New WebReply With {.ContentType = ContentType, .Body = Buffer.ToArray}
            End Using
        End Using
    End Function

End Module
