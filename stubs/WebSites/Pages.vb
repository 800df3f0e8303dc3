' Part of the book-site stand-in (stubs/WebSites, see Program.vb): renders the Audible search and
' product pages, the OverDrive search listing and the ContentReserve title page from the catalog,
' laid out the way the program's AudibleMetadataProvider and OverDriveMetadataProvider read them.
' Not the real sites' pages.
Imports System.Collections.Specialized
Imports System.Globalization
Imports System.Text

Public Module Pages

    Private ReadOnly Invariant As CultureInfo = CultureInfo.InvariantCulture

    ''' <summary>
    ''' Escapes text for HTML. Only &amp;, &lt;, &gt; and the double quote are escaped, so an
    ''' apostrophe stays as it is in InnerText.
    ''' </summary>
    Public Function Enc(ByVal Text As String) As String
        Return Text.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("""", "&quot;")
    End Function

    Private Function Slug(ByVal Text As String) As String
        Return String.Join("-", Catalog.Words(Text).ConvertAll(Function(W) Char.ToUpperInvariant(W(0)) & W.Substring(1)))
    End Function

    Private Function Q(ByVal Text As String) As String
        Return Uri.EscapeDataString(Text)
    End Function

#Region "Audible"

    ''' <summary>
    ''' "6 hrs and 22 mins", "1 hr", "52 mins" from "hh:mm:ss" (seconds dropped).
    ''' </summary>
    Public Function AudibleLength(ByVal Length As String) As String
        Dim Parts() As String = Length.Split(":"c)
        Dim Hours As Integer = Integer.Parse(Parts(0))
        Dim Minutes As Integer = Integer.Parse(Parts(1))
        Dim Pieces As New List(Of String)
        If Hours > 0 Then Pieces.Add(Hours & If(Hours = 1, " hr", " hrs"))
        If Minutes > 0 OrElse Hours = 0 Then Pieces.Add(Minutes & If(Minutes = 1, " min", " mins"))
        Return String.Join(" and ", Pieces)
    End Function

    ''' <summary>
    ''' The ten-character ASIN in a /pd/Title-Audiobook/ASIN/... path, or Nothing.
    ''' </summary>
    Public Function AsinFromPath(ByVal PathText As String) As String
        For Each Segment As String In PathText.Split("/"c)
            If Segment.Length = 10 AndAlso Catalog.ByAsin(Segment) IsNot Nothing Then Return Segment
        Next
        Return Nothing
    End Function

    Private Function CoverUrl(ByVal B As Book, ByVal SizeTag As String) As String
        Dim Name As String = If(B.Cover = "", "noCoverImg", B.Asin)
        Return "http://www.audible.com/images/" & Name & SizeTag & ".jpg"
    End Function

    Private Function AudiblePeopleLinks(ByVal B As Book) As String
        Dim Html As New StringBuilder
        Html.Append("By: ")
        Html.Append(String.Join(", ", B.Authors.ConvertAll(Function(A) "<a href=""/search?searchAuthor=" & Q(A) & """>" & Enc(A) & "</a>")))
        If B.Narrators.Count > 0 Then
            Html.Append(" Narrated by: ")
            Html.Append(String.Join(", ", B.Narrators.ConvertAll(Function(N) "<a href=""/search?searchNarrator=" & Q(N) & """>" & Enc(N) & "</a>")))
        End If
        Return Html.ToString
    End Function

    ''' <summary>
    ''' The search results page for the posted advanced-search form (or a /search link's query).
    ''' </summary>
    Public Function AudibleSearch(ByVal Form As NameValueCollection) As String
        Dim Found As List(Of Book) = Catalog.Search(Form("searchTitle"), Form("searchAuthor"), _
            Form("searchNarrator"), Form("searchProvider"), Form("advsearchKeywords"))
        Dim Asked As String = String.Join(" ", New String() {Form("advsearchKeywords"), Form("searchTitle"), _
            Form("searchAuthor"), Form("searchNarrator"), Form("searchProvider")}).Trim
        Do While Asked.Contains("  ")
            Asked = Asked.Replace("  ", " ")
        Loop

        Dim Html As New StringBuilder
        Html.AppendLine("<!DOCTYPE html>")
        Html.AppendLine("<html><head><title>Audible.com: Search results (local stand-in)</title></head><body>")
        If Found.Count = 0 Then
            Html.AppendLine("<div class=""adbl-search-noresults""><h2>No results for keyword """ & Enc(Asked) & """</h2>")
            Html.AppendLine("<p>Check the spelling or try fewer words.</p></div>")
            Html.AppendLine("</body></html>")
            Return Html.ToString
        End If

        ' Left navigation: the categories of the books found, in order, without repeats.
        Dim Categories As New List(Of String)
        For Each B As Book In Found
            For Each C As String In B.Categories
                If Not Categories.Contains(C) Then Categories.Add(C)
            Next
        Next
        Html.AppendLine("<div class=""adbl-left-nav"">")
        Html.AppendLine("<h3>Category</h3>")
        Html.AppendLine("<ul>")
        For Each C As String In Categories
            Dim InCategory As Integer = Found.FindAll(Function(B) B.Categories.Contains(C)).Count
            Html.AppendLine("<li><a href=""/search?field_subjectbin=" & Q(C) & """>" & Enc(C) & "</a> (" & InCategory & ")</li>")
        Next
        Html.AppendLine("</ul>")
        Html.AppendLine("</div>")

        Html.AppendLine("<div class=""adbl-search-results""><p>" & Found.Count & " results for """ & Enc(Asked) & """</p>")
        Html.AppendLine("<ul class=""adbl-result-list"">")
        For n As Integer = 0 To Found.Count - 1
            Dim B As Book = Found(n)
            Dim ItemClass As String = If(n = Found.Count - 1, "adbl-result-item adbl-last", "adbl-result-item")
            Html.AppendLine("<li class=""" & ItemClass & """>")
            Html.AppendLine("<div class=""adbl-prod-image-sample-cont"">")
            Html.AppendLine("<a href=""/pd/" & Slug(B.Title) & "-Audiobook/" & B.Asin & "/ref=a_search_c4_1_" & (n + 1) & "_srImg""><img src=""" & _
                CoverUrl(B, "._SL100_") & """ alt=""" & Enc(B.Title) & """ width=""100"" height=""100""></a>")
            Html.AppendLine("</div>")
            Html.AppendLine("<div class=""adbl-prod-meta-data-cont"">")
            Html.AppendLine("<div class=""adbl-prod-type"">AUDIOBOOK</div>")
            Html.AppendLine("<div class=""adbl-prod-title""><a href=""/pd/" & Slug(B.Title) & "-Audiobook/" & B.Asin & "/ref=a_search_c4_1_" & (n + 1) & "_srTtl"">" & Enc(B.Title) & "</a></div>")
            Html.AppendLine("<div class=""adbl-prod-version"">" & Enc(B.Version.ToUpperInvariant) & "</div>")
            Html.AppendLine("<div class=""adbl-prod-meta"">" & AudiblePeopleLinks(B) & "</div>")
            If B.Series <> "" Then
                Html.AppendLine("<div class=""adbl-series-link"">Series: <a href=""/search?searchTitle=" & Q(B.Series) & """>" & Enc(B.Series) & "</a>" & _
                    If(B.SeriesBook <> "", ", " & Enc(B.SeriesBook), "") & "</div>")
            End If
            Html.AppendLine("<div class=""socialTile-summary""><p>" & Enc(B.Description) & "</p></div>")
            Html.AppendLine("<ul class=""adbl-prod-meta-data"">")
            Html.AppendLine("<li><span class=""adbl-label"">Length:</span> <span class=""adbl-label"">" & AudibleLength(B.Length) & "</span></li>")
            Html.AppendLine("<li><span class=""adbl-label"">Release Date:</span> <span class=""adbl-label"">" & B.Released.ToString("MM-dd-yy", Invariant) & "</span></li>")
            Html.AppendLine("</ul>")
            Html.AppendLine("</div>")
            Html.AppendLine("</li>")
        Next
        Html.AppendLine("</ul></div>")
        Html.AppendLine("</body></html>")
        Return Html.ToString
    End Function

    ''' <summary>
    ''' The product page of one book (/pd?asin=...), with its publisher in the adbl-publisher div.
    ''' </summary>
    Public Function AudibleProduct(ByVal B As Book) As String
        Dim Html As New StringBuilder
        Html.AppendLine("<!DOCTYPE html>")
        Html.AppendLine("<html><head><title>" & Enc(B.Title) & " Audiobook | Audible.com (local stand-in)</title></head><body>")
        Html.AppendLine("<div class=""adbl-prod-detail"">")
        Html.AppendLine("<div class=""adbl-prod-image""><img src=""" & CoverUrl(B, "._SL300_") & """ alt=""" & Enc(B.Title) & """></div>")
        Html.AppendLine("<h1 class=""adbl-prod-h1-title"">" & Enc(B.Title) & "</h1>")
        Html.AppendLine("<div class=""adbl-prod-version"">" & Enc(B.Version) & "</div>")
        Html.AppendLine("<div class=""adbl-prod-meta"">" & AudiblePeopleLinks(B) & "</div>")
        Html.AppendLine("<div class=""adbl-run-time"">Length: " & AudibleLength(B.Length) & "</div>")
        Html.AppendLine("<div class=""adbl-date"">Release Date: " & B.Released.ToString("MM-dd-yy", Invariant) & "</div>")
        Html.AppendLine("<div class=""adbl-publisher""><a href=""/search?searchProvider=" & Q(B.Publisher) & """>" & Enc(B.Publisher) & "</a></div>")
        Html.AppendLine("<div class=""adbl-content""><p>" & Enc(B.Description) & "</p></div>")
        Html.AppendLine("</div>")
        Html.AppendLine("</body></html>")
        Return Html.ToString
    End Function

#End Region

#Region "OverDrive and ContentReserve"

    Private Function FormatName(ByVal FormatId As String) As String
        Select Case FormatId
            Case "25"
                Return "OverDrive WMA Audiobook"
            Case "425"
                Return "OverDrive MP3 Audiobook"
            Case Else
                Return "Format " & FormatId
        End Select
    End Function

    Private Function Creators(ByVal B As Book) As String
        Dim All As New List(Of String)(B.Authors)
        All.AddRange(B.Narrators)
        Return String.Join(", ", All)
    End Function

    ''' <summary>
    ''' The search listing for the posted form: keyword search (txtKeyword) or advanced search
    ''' (txtTitle, txtCreator, txtKeywords), at most ddlResultsPerPage entries.
    ''' </summary>
    Public Function OverDriveSearch(ByVal Form As NameValueCollection) As String
        Dim Found As List(Of Book)
        Dim Asked As String
        If String.Equals(Form("hidSearchType"), "keyword", StringComparison.OrdinalIgnoreCase) Then
            Asked = If(Form("txtKeyword"), "")
            Found = Catalog.Search("", "", "", "", Asked)
        Else
            Asked = (Form("txtTitle") & " " & Form("txtCreator") & " " & Form("txtKeywords")).Trim
            If Catalog.Words(Asked).Count = 0 Then
                Found = New List(Of Book)
            Else
                Found = Catalog.Books.FindAll(Function(B) Catalog.HasAllWords(B.Title & " " & B.Series, Form("txtTitle")) AndAlso _
                    Catalog.HasAllWords(Creators(B), Form("txtCreator")) AndAlso _
                    Catalog.HasAllWords(B.AllText, Form("txtKeywords")))
            End If
        End If
        Dim PerPage As Integer
        If Integer.TryParse(Form("ddlResultsPerPage"), PerPage) AndAlso PerPage > 0 AndAlso Found.Count > PerPage Then
            Found = Found.GetRange(0, PerPage)
        End If

        Dim Html As New StringBuilder
        Html.AppendLine("<!DOCTYPE html>")
        Html.AppendLine("<html><head><title>OverDrive Search (local stand-in)</title></head><body>")
        If Found.Count = 0 Then
            Html.AppendLine("<div class=""noResults"">Your search for """ & Enc(Asked) & """ returned no results.</div>")
            Html.AppendLine("</body></html>")
            Return Html.ToString
        End If
        Html.AppendLine("<div class=""searchSummary"">" & Found.Count & " titles found for """ & Enc(Asked) & """</div>")
        Html.AppendLine("<div id=""searchResults"">")
        For Each B As Book In Found
            Dim DetailUrl As String = "http://search.overdrive.com/ti/" & B.OverDriveId & "/" & Slug(B.Title)
            Dim ImageSrc As String
            If B.Cover = "" Then
                ImageSrc = "/Content/Images/noCoverImg.jpg"
            Else
                ImageSrc = "http://images.contentreserve.com/ImageType-200/0111-1/{" & B.OverDriveId & "}Img200.gif"
            End If
            Html.AppendLine("<div class=""listItem"">")
            Html.AppendLine("<div class=""listItemCover"">")
            Html.AppendLine("<a href=""" & DetailUrl & """><img src=""" & ImageSrc & """ alt=""" & Enc(B.Title) & """></a>")
            Html.AppendLine("<a href=""http://search.overdrive.com/SearchResults/FormatType-" & B.Formats(0) & "/"">" & FormatName(B.Formats(0)) & "</a>")
            Html.AppendLine("</div>")
            Html.AppendLine("<div class=""listItemInfo""><a href=""" & DetailUrl & """>" & Enc(B.Title) & "</a><br>by " & Enc(String.Join(", ", B.Authors)) & "</div>")
            Html.AppendLine("</div>")
        Next
        Html.AppendLine("</div>")
        Html.AppendLine("</body></html>")
        Return Html.ToString
    End Function

    ''' <summary>
    ''' The ContentReserve title page for ID={GUID}&amp;Format=N. Its 14th and 15th tables in
    ''' document order hold the title details and the shelf (subjects, description); the 13 tables
    ''' before them are the page's frame. A book that is not offered in that format, or an unknown
    ''' ID, gets the "error loading" page.
    ''' </summary>
    Public Function TitleInfo(ByVal Id As String, ByVal FormatId As String) As String
        Dim B As Book = Catalog.ByOverDriveId(Id)
        Dim Html As New StringBuilder
        Html.AppendLine("<!DOCTYPE html>")
        If B Is Nothing OrElse Not B.Formats.Contains(FormatId) Then
            Html.AppendLine("<html><head><title>ContentReserve (local stand-in)</title></head><body>")
            Html.AppendLine("<p>There was an error loading the title information for " & Enc(If(Id, "")) & " in format " & Enc(If(FormatId, "")) & ".</p>")
            Html.AppendLine("</body></html>")
            Return Html.ToString
        End If

        Dim ImageUrl As String = If(B.Cover = "", "http://search.overdrive.com/Content/Images/noCoverImg.jpg", _
            "http://images.contentreserve.com/ImageType-100/0111-1/{" & B.OverDriveId & "}Img100.jpg")
        Html.AppendLine("<html><head><title>" & Enc(B.Title) & " - ContentReserve (local stand-in)</title></head><body>")

        ' The page frame: tables 0 to 12.
        Dim Frame() As String = {"ContentReserve", "Home | Titles | Publishers | Help", "Search titles", _
            "Titles &gt; " & Enc(B.Title), "<img src=""" & ImageUrl & """ alt=""cover"">", FormatName(FormatId), _
            "Other formats: " & String.Join(", ", B.Formats.FindAll(Function(F) F <> FormatId).ConvertAll(Function(F) FormatName(F))), _
            "Sample", "Add to cart", "Reviews", "Related titles", "Share", "&nbsp;"}
        For n As Integer = 0 To Frame.Length - 1
            Html.AppendLine("<table class=""frame frame" & n & """><tr><td>" & Frame(n) & "</td></tr></table>")
        Next

        ' Table 13: title details.
        Html.AppendLine("<table class=""title-details"">")
        Html.AppendLine("<tr class=""title""><td>" & Enc(B.Title) & "</td></tr>")
        Html.AppendLine("<tr class=""subtitle""><td>null</td></tr>")
        Html.AppendLine("<tr><td>Creators:</td><td>" & Enc(Creators(B)) & "</td></tr>")
        Html.AppendLine("<tr><td>Series:</td><td>" & If(B.Series = "", "null", Enc(B.Series)) & "</td></tr>")
        Html.AppendLine("<tr><td>Edition:</td><td>" & Enc(B.Version) & "</td></tr>")
        Html.AppendLine("<tr><td>Publisher:</td><td>" & Enc(B.Publisher) & "</td></tr>")
        Html.AppendLine("<tr><td>Pub. date:</td><td>" & B.Released.ToString("MM/dd/yyyy", Invariant) & "</td></tr>")
        Html.AppendLine("<tr><td>Format:</td><td>" & FormatName(FormatId) & "</td></tr>")
        Html.AppendLine("<tr><td>Duration:</td><td>" & Enc(B.Length) & "</td></tr>")
        ' Every title is listed as English here, since catalog.xml holds no language for a book;
        ' the real ContentReserve page gives each title's own language.
        Html.AppendLine("<tr><td>Language:</td><td>English</td></tr>")
        Html.AppendLine("</table>")

        ' Table 14: the shelf, label and value cells.
        Html.AppendLine("<table class=""shelf"">")
        Html.AppendLine("<tr><td class=""shelf-label"">Subjects:</td><td class=""shelf-value"">" & Enc(String.Join(", ", B.Categories)) & "</td></tr>")
        Html.AppendLine("<tr><td class=""shelf-label"">Short description:</td><td class=""shelf-value""><p>" & Enc(B.Description) & "</p></td></tr>")
        Html.AppendLine("</table>")
        Html.AppendLine("</body></html>")
        Return Html.ToString
    End Function

#End Region

End Module
