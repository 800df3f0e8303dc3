Imports System.Text.RegularExpressions
Imports HtmlAgilityPack

''' <summary>
''' Audible search provider built on MetadataProvider. Each record in the inherited _MetadataRecords
''' list is a NameValueCollection keyed by tag names such as "Title", "Author", "Length" and
''' "Relevancy". These tag names are what TranslateMetaTag, CalculateRelevancy and ResultsSorter
''' look up later.
''' </summary>
Public Class AudibleMetadataProvider
    Inherits MetadataProvider

    ''' <summary>
    ''' ASINs already turned into records. ParseAudibleImageASIN checks this list before adding a
    ''' record, so a book that shows up twice in the results is fetched only once. Nothing in this
    ''' class clears the list, so on the same instance an ASIN met in an earlier query is also
    ''' skipped in later queries.
    ''' </summary>
    Protected _UniqueIDs As List(Of String) = New List(Of String)

    ''' <summary>
    ''' Control runs in a fixed order. It searches, falls back to a keyword search if needed, and
    ''' collects ASINs and image URLs into new records. It then fills each record from a per-ASIN
    ''' search and a detail page, scores every record against the user's values, builds full text
    ''' and sorts. CalculateRelevancy and the sort depend on the records having been filled first.
    ''' </summary>
    Public Overrides Sub PerformQuery()
        ' This routine is used to call the methods that perform the querying of the provider
        ' web site, follows links to detail screens, and parses search results and details.
        ' This will be provider dependent...
        ' For Amazon, this will include handing the four level deep querying needed
        ' Audible only needs three levels (perhaps two, for simple exact match searches?)
        ' Deep providers like Amazon will only conduct additional searches if necessary

        ' First, unpack the search parameters into local variables for ease of syntax
        Dim MyTitleSearch As String
        Dim MyAuthorSearch As String
        Dim MyDurationSearch As String

        ' The three values are taken from the inherited _SearchParameters by key. The duration is
        ' only passed on to CalculateRelevancy and is never sent to the site.
        MyTitleSearch = _SearchParameters.Item("Title")
        MyAuthorSearch = _SearchParameters.Item("Authors")
        MyDurationSearch = _SearchParameters.Item("Duration")

        ' Second, execute search and parsing actions

        ' For Audible, we only need three levels for the search.  
        ' 1.  The initial search results pages to get a list of unique ASINs.
        ' 2.  A second result page for each ASIN, in order to pull further metadata.
        ' 3.  A third page from the Audible web site (not search result) for each ASIN,
        '   because the length value in the search results is unreliable

        ' We will likely never need more searches than just the exact match search on
        ' Title and Author (if they exist) - we shouldn't have to fall back on 
        ' a simple search.  But, let's build the logic for that in if we need to
        ' use it later....

        Dim AudibleSearchResultsPage As String

        ' Perform the Audible search, get the first search results hit
        _FoundMetadata = False

        ' Conduct an exact match search first.  If that fails, execute a simple search.
        ' Call the function to retrieve search results
        AudibleSearchResultsPage = GetAudibleSearchResultsPage(MyTitleSearch, _
            MyAuthorSearch, False)


        ' An empty response body leaves _FoundMetadata False and skips both the fallback and all
        ' parsing.
        If AudibleSearchResultsPage <> String.Empty Then

            Dim ConductedSimpleSearch As Boolean = False

            ' GetAudibleSearchResultsPage reports failures as text starting with "Exception"
            ' rather than throwing, so a failed request and a page with no result items both lead
            ' to a second attempt as a keyword search.
            If (Left(AudibleSearchResultsPage, 9) = "Exception") Or _
                        (Me.GetNumberOfResults(AudibleSearchResultsPage) = 0) Then

                AudibleSearchResultsPage = GetAudibleSearchResultsPage(MyTitleSearch, _
                    MyAuthorSearch, True)

                ConductedSimpleSearch = True

            End If


            ' The check is repeated because the page may now be the fallback's. Records are built
            ' only when this page parses to at least one result item.
            If (Not (Left(AudibleSearchResultsPage, 9) = "Exception")) And _
                    (Me.GetNumberOfResults(AudibleSearchResultsPage) > 0) Then

                ' Parse the search results page into individual records
                Dim MetadataPresent As Boolean = False
                ' Handle the retrieved images...
                MetadataPresent = ParseAudibleImageASIN(AudibleSearchResultsPage)


                ' parse each unique ASIN
                _FoundMetadata = GetAudibleMetadata()

                ' Calculate relevancy
                Me.CalculateRelevancy(MyTitleSearch, MyAuthorSearch, _
                        MyDurationSearch)
                ' The sort needs the "Relevancy" value that CalculateRelevancy has just set on
                ' every record.
                Me.GenerateFullText()
                ' ResultsSorter orders records by descending relevancy, so the best match ends up
                ' at index 0.
                Me._MetadataRecords.Sort(New ResultsSorter)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Posts the advanced-search form and returns the response as a string. On any failure it
    ''' returns "Exception:  " followed by the error message; callers test the first nine characters
    ''' for that text. SimpleSearch chooses between a keyword search and a search by the separate
    ''' title and author fields.
    ''' </summary>
    Private Function GetAudibleSearchResultsPage(ByVal MyTitle As String, _
        ByVal MyAuthor As String, Optional ByVal SimpleSearch As Boolean = False) As String

        ' Populate the headers and search URL
        Dim MyWebClient As New MyWebClient
        Dim AudibleSearchURL As String = "http://www.audible.com/advsr"
        Dim AudibleContentType As String = "application/x-www-form-urlencoded"
        Dim nvc As New Specialized.NameValueCollection
        ' Only the Referer header uses the advsr address; the form itself is posted to the search
        ' address below.
        MyWebClient.Headers.Add("Referer", AudibleSearchURL)
        MyWebClient.Headers.Add("Content-Type", AudibleContentType)

        ' Keyword mode joins title and author with a space and trims the result. With an empty
        ' author, as GetAudibleMetadata passes, the keyword is just the title argument, which
        ' there is an ASIN.
        If SimpleSearch = True Then
            Dim SearchString As String = MyTitle & " " & MyAuthor
            nvc.Add("advsearchKeywords", SearchString.Trim)
            nvc.Add("searchTitle", "")
            nvc.Add("searchAuthor", "")
            nvc.Add("searchNarrator", "")
            nvc.Add("searchProvider", "")
            nvc.Add("field_subjectbin", "")
            nvc.Add("field_content_type-bin", "")
            nvc.Add("field_format-bin", "")
            nvc.Add("field_product_site_launch_date", "")
            nvc.Add("field_runtime", "")
            nvc.Add("field_language", "English")
            nvc.Add("x", "0")
            nvc.Add("y", "0")
        Else
            ' Field mode sends title and author in their own fields and leaves the keyword empty.
            ' Both branches send the same set of field names, and the language is fixed to
            ' English.
            nvc.Add("advsearchKeywords", "")
            nvc.Add("searchTitle", MyTitle)
            nvc.Add("searchAuthor", MyAuthor)
            nvc.Add("searchNarrator", "")
            nvc.Add("searchProvider", "")
            nvc.Add("field_subjectbin", "")
            nvc.Add("field_content_type-bin", "")
            nvc.Add("field_format-bin", "")
            nvc.Add("field_product_site_launch_date", "")
            nvc.Add("field_runtime", "")
            nvc.Add("field_language", "English")
            nvc.Add("x", "0")
            nvc.Add("y", "0")

        End If

        Try
            Dim MyAudibleResponse = MyWebClient.UploadValues( _
                "http://www.audible.com/search", nvc)
            ' UTF-8 decoding keeps accented characters in titles and names intact for the
            ' similarity scores later.
            Dim AudibleResponse = System.Text.Encoding.UTF8.GetString(MyAudibleResponse)
            Return AudibleResponse
        Catch Ex As System.Net.WebException
            Return "Exception:  " & Ex.Message
        Catch Ex As Exception
            Return "Exception:  " & Ex.Message
        End Try

    End Function

    ''' <summary>
    ''' Counts the result items in a search page. Zero covers an empty string, a page with no
    ''' matching divs and any parse error, and that zero is what triggers PerformQuery's fallback
    ''' search.
    ''' </summary>
    Private Function GetNumberOfResults(ByVal htmlToParse As String) As Integer
        ' passes the search results, returns the number of results.
        ' If 0 found, then conduct the simple search to catch the correct record

        Dim MyCount As Integer = 0

        If htmlToParse = "" Then
            MyCount = 0
        Else
            Try
                Dim MyHtmlDoc As New HtmlAgilityPack.HtmlDocument
                MyHtmlDoc.LoadHtml(htmlToParse)

                ' Try matching on nodes representing individual result items
                Dim ResultNodes As HtmlNodeCollection

                ' HtmlAgilityPack's SelectNodes returns Nothing when no node matches. In that case
                ' reading Count throws, the Catch runs and the method returns 0.
                ResultNodes = MyHtmlDoc.DocumentNode.SelectNodes("//div[@class='adbl-prod-meta-data-cont']")
                MyCount = ResultNodes.Count

            Catch ex As Exception
                MyCount = 0
            End Try
        End If

        Return MyCount

    End Function

    ''' <summary>
    ''' Makes one new record per new ASIN on a results page, holding the provider, ASIN, detail URL
    ''' and image URL. It also registers the image under "Audible n" in _ImageURLs. It returns True
    ''' if at least one record was added. An exception in one result item skips only that item;
    ''' any other exception ends the scan quietly, and records added before it are kept.
    ''' </summary>
    Private Function ParseAudibleImageASIN(ByVal htmlToParse As String) As Boolean
        ' Parses out the image URL, and the book detail URL (and ASIN).  Note that
        ' the unique ASINs are built up in the _UniqueIDs list to prevent
        ' multiple queries on the same ASIN.
        '
        Dim ParsedDetailURL As String = ""
        Dim ParsedDetailBookASIN As String = ""
        Dim ParsedImageURL As String = ""
        Dim ParsedLargeImageURL As String = ""

        Try
            ParseAudibleImageASIN = False

            Dim MyHtmlDoc As New HtmlAgilityPack.HtmlDocument
            MyHtmlDoc.LoadHtml(htmlToParse)

            Dim ResultCounter As Integer
            Dim DesiredCounter As Integer

            Dim SearchResultNode As HtmlNode
            Dim ImageNodeCollection As HtmlNodeCollection

            Dim ImageNode As HtmlNode
            Dim CurrentMetadataRecord As Collections.Specialized.NameValueCollection

            ' DesiredCounter is one more than the number of records added, so it both numbers the
            ' image keys and caps the additions at MaxMetadataRecordReturns.
            DesiredCounter = 1
            Dim ParsedRecord As Boolean = False
            ' Result items carry either plain class "adbl-result-item" or "adbl-result-item
            ' adbl-last", so both exact class strings are matched. An item whose class differs in
            ' any other way is not found.
            ImageNodeCollection = MyHtmlDoc.DocumentNode.SelectNodes( _
                    "//li[@class='adbl-result-item']|" & _
                    "//li[@class='adbl-result-item adbl-last']")


            ResultCounter = 0
            ' The loop ends at the last result item or once the cap of added records is reached,
            ' whichever comes first. Duplicate ASINs do not count toward the cap.
            Do While ResultCounter < ImageNodeCollection.Count And _
                    DesiredCounter <= MaxMetadataRecordReturns

                Try
                    ParsedRecord = False
                    ImageNode = ImageNodeCollection(ResultCounter).SelectSingleNode( _
                        ".//div[starts-with(@class,'adbl-prod-image-sample-cont')]")

                    ' parse the large thumbnail
                    If ImageNode IsNot Nothing Then

                        SearchResultNode = ImageNode.SelectSingleNode(".//a[@href]")
                        If SearchResultNode IsNot Nothing Then

                            ' The ASIN is taken as the ten characters just before "/ref=a" in the
                            ' link. Pos is zero-based and Mid is one-based, so starting at Pos - 9
                            ' starts at zero-based Pos - 10. For example, with
                            ' "/pd/X/ABCDEFGHIJ/ref=a_s", Pos is 16 and Mid(…, 7, 10) gives
                            ' "ABCDEFGHIJ". If "/ref=a" is absent, Pos is -1, Mid throws, and only
                            ' this result item is skipped.
                            Dim Pos As Integer = SearchResultNode.Attributes.Item("href").Value.ToString.IndexOf("/ref=a")
                            ParsedDetailBookASIN = SearchResultNode.Attributes.Item("href").Value.ToString()
                            ParsedDetailBookASIN = Mid(ParsedDetailBookASIN, Pos - 9, 10)

                            ' Later steps use this URL: GetPublisherMetadata downloads it to read the
                            ' publisher.
                            ParsedDetailURL = "http://www.audible.com/pd?asin=" & ParsedDetailBookASIN

                            Dim ImageNodeLargeThumb As HtmlNode
                            ' Large thumb
                            ImageNodeLargeThumb = SearchResultNode.SelectSingleNode("img/@src")

                            If ImageNodeLargeThumb.Attributes.Item("src") IsNot Nothing Then
                                ' These steps remove the second-to-last dot segment of the image
                                ' source and keep its extension. The first Mid keeps the text before
                                ' the last dot, the second keeps the text before the dot before that,
                                ' and Right puts back the tail from the last dot. For example,
                                ' "img/abc.small.jpg" becomes "img/abc.small", then "img/abc", then
                                ' "img/abc.jpg".
                                ParsedImageURL = Mid(ImageNodeLargeThumb.Attributes.Item("src").Value.ToString(), 1, _
                                    ImageNodeLargeThumb.Attributes.Item("src").Value.ToString().LastIndexOf("."))
                                ParsedImageURL = Mid(ParsedImageURL, 1, ParsedImageURL.LastIndexOf("."))

                                ParsedImageURL = ParsedImageURL & Microsoft.VisualBasic.Right(ImageNodeLargeThumb.Attributes.Item("src").Value.ToString(), _
                                    ImageNodeLargeThumb.Attributes.Item("src").Value.ToString().Length - ImageNodeLargeThumb.Attributes.Item("src").Value.ToString().LastIndexOf("."))

                                ParsedRecord = True


                                ' Add to the list of URLs to pass on
                                If ParsedRecord = True And _
                                        Not _UniqueIDs.Contains(ParsedDetailBookASIN) Then

                                    ' The ASIN is recorded before the record is built, so a later
                                    ' result item with the same ASIN fails the Contains test above.
                                    _UniqueIDs.Add(ParsedDetailBookASIN)

                                    ' create a new record in the metadata collection
                                    CurrentMetadataRecord = New Specialized.NameValueCollection
                                    CurrentMetadataRecord.Set("Provider", "Audible")
                                    CurrentMetadataRecord.Set("Audible ASIN", ParsedDetailBookASIN)
                                    CurrentMetadataRecord.Set("Audiobook URL", ParsedDetailURL)
                                    CurrentMetadataRecord.Set("Image URL", ParsedImageURL)
                                    Me._MetadataRecords.Add(CurrentMetadataRecord)
                                    ' The image key numbers run 1, 2, 3 in the order records are
                                    ' added, not in the order of all result items.
                                    Me._ImageURLs.Add("Audible " & DesiredCounter.ToString, ParsedImageURL)
                                    ParseAudibleImageASIN = True
                                    DesiredCounter = DesiredCounter + 1

                                End If

                            End If
                        End If
                    End If
                Catch Ex As Exception

                End Try

                ' The counter advances for every result item, including those without an image, a
                ' link or a new ASIN.
                ResultCounter = ResultCounter + 1
            Loop

        Catch Ex As Exception

        End Try


    End Function

    ''' <summary>
    ''' Fills in every record made by ParseAudibleImageASIN. For each one it runs a keyword search
    ''' on its ASIN and hands the resulting page to HAPParseMetadata. Records whose search fails,
    ''' finds nothing or will not parse are removed from _MetadataRecords. The returned flag is
    ''' whatever the last successful parse, malformed ASIN or caught exception left in it; removals
    ''' do not change it.
    ''' </summary>
    Public Function GetAudibleMetadata() As Boolean
        ' All iterations of search results and the initial book detail pages have been parsed
        ' At this point, we should have a number of metadata collections, each of which has
        ' an ASIN.  Iterate through the list of metadata, get the Audible ASIN, and query
        ' the date, publisher, reviews, etc. from the book detail page.

        Dim BookASIN As String = ""
        Dim AudibleSearchResultsPage As String
        GetAudibleMetadata = False

        Dim MetadataCount As Integer

        MetadataCount = 0
        Dim MaxRecords As Integer = _MetadataRecords.Count - 1

        ' MaxRecords is the last valid index. It is decremented on each removal while
        ' MetadataCount stays put, because RemoveAt shifts the next record into the current slot.
        ' For example, with three records, removing index 0 leaves the loop on index 0 with
        ' MaxRecords 1.
        Do Until MetadataCount > MaxRecords

            ' get the next ASIN from the list of metadata records
            BookASIN = _MetadataRecords(MetadataCount).Item("Audible ASIN")

            ' A record whose ASIN is not exactly ten characters is skipped but kept in the list.
            ' It therefore still gets scored and sorted, without the details the other records
            ' get.
            If Not BookASIN.ToString.Length = 10 Then
                ' throw away malformed ASINs
                GetAudibleMetadata = False
                MetadataCount = MetadataCount + 1
            Else
                ' going to call for the publisher, release date, and reviews so that
                ' we don't have to retrieve the entire page again
                ' Perform the Audibile search, get the first search results hit


                Try

                    ' The ASIN becomes the keyword of a simple search. The page returned is a
                    ' results page in which that ASIN should be the only item, and
                    ' HAPParseMetadata reads it.
                    AudibleSearchResultsPage = GetAudibleSearchResultsPage _
                        (BookASIN, "", True)

                    If Left(AudibleSearchResultsPage, 9) = "Exception" Or _
                            AudibleSearchResultsPage.Contains("No results for keyword") Then

                        ' The audible page returned a error,
                        ' remove this from the list and try again and again
                        ' until the list contains no malformed ASINs
                        _MetadataRecords.RemoveAt(MetadataCount)
                        ' The record is removed and the index is left as it is, so the next
                        ' iteration examines the record that moved into this slot.
                        MaxRecords = MaxRecords - 1

                    Else
                        ' HAPParseMetadata writes into the record in place; ByRef only lets it
                        ' swap the reference. A True result moves the loop on to the next record.
                        If Me.HAPParseMetadata(AudibleSearchResultsPage, _
                                    _MetadataRecords(MetadataCount)) Then

                            GetAudibleMetadata = True
                            MetadataCount = MetadataCount + 1
                        Else
                            _MetadataRecords.RemoveAt(MetadataCount)
                            MaxRecords = MaxRecords - 1

                        End If
                    End If

                Catch Ex As System.Net.WebException
                    GetAudibleMetadata = False

                Catch Ex As Exception
                    GetAudibleMetadata = False
                End Try

            End If

        Loop


    End Function

    ''' <summary>
    ''' Reads the first product block of a results page into the record: type, title, version,
    ''' authors, narrators and series. It also reads length and release date from the first result
    ''' item, and takes version, description and categories from the page. It then fetches the
    ''' publisher from the detail page. Any exception, such as a missing block or an unparsable
    ''' length, makes it return False, and GetAudibleMetadata then drops the record.
    ''' </summary>
    Public Function HAPParseMetadata(ByVal htmlToParse As String, _
        ByRef MyMetadataRecord As System.Collections.Specialized.NameValueCollection) As Boolean

        Try
            Dim MyHtmlDoc As New HtmlAgilityPack.HtmlDocument
            MyHtmlDoc.LoadHtml(htmlToParse)

            Dim FoundAbridgedFlag As Boolean = False
            Dim BookDescriptionHTML As HtmlNode

            Dim PublisherDataOK As Boolean
            Dim Index As Integer
            Dim ii As Integer

            ' This code parses the Audible Audiobook Detail page, normally referred
            ' to as the link page.

            ' Parse the description into MyMetadataRecord 

            Dim MyDivNodeCollection As HtmlNodeCollection
            Dim MySearchResultsNode As HtmlNode
            Dim MySearchResultsNodeCollection As HtmlNodeCollection
            Dim MyDivNode As HtmlNode
            Dim MyClassValue As String
            Dim CurrentSeries As String
            Dim TextInformation As Globalization.TextInfo
            Dim MyHtmlAnchor As HtmlNode
            Dim MyHtmlAnchorCollection As HtmlNodeCollection

            ' Define local string builders
            Dim MyAuthor As String
            Dim MyNarrator As String

            Dim MyLength As String

            ' Extract the subtitle for audio file (which contains the series title).
            MyDivNode = MyHtmlDoc.DocumentNode.SelectSingleNode(".//div[@class='adbl-prod-meta-data-cont']")

            ' identify all the divs within the node
            MyDivNodeCollection = MyDivNode.SelectNodes(".//div")

            MyClassValue = ""
            ' A fixed en-US TextInfo keeps title-casing the same on every machine culture. The
            ' text is lowercased first because ToTitleCase leaves all-caps words as they are;
            ' "UNABRIDGED" becomes "Unabridged" only after ToLower.
            TextInformation = New System.Globalization.CultureInfo("en-US", False).TextInfo

            ' Filter out and process the divs in the detail page
            ' This page contains the minimal metadata that we need for the search
            CurrentSeries = ""
            Index = 0

            ' Primary metadata parse

            For Index = 0 To MyDivNodeCollection.Count - 1

                If Not MyDivNodeCollection(Index).Attributes.Item("class") Is Nothing Then
                    MyClassValue = MyDivNodeCollection(Index).Attributes.Item("class").Value.ToString
                Else
                    MyClassValue = ""
                End If

                ' Only divs whose class attribute equals one of these strings exactly are used.
                ' Later divs with the same class overwrite earlier values, because Set replaces
                ' rather than appends.
                Select Case MyClassValue
                    Case "adbl-prod-type"
                        MyMetadataRecord.Set("Product Type", _
                            TextInformation.ToTitleCase(MyDivNodeCollection(Index).InnerText.Trim.ToLower))

                    Case "adbl-prod-title"
                        MyMetadataRecord.Set("Title", MyDivNodeCollection(Index).InnerText.Trim)

                    Case "adbl-prod-version"
                        MyMetadataRecord.Set("Version", _
                           TextInformation.ToTitleCase(MyDivNodeCollection(Index).InnerText.Trim.ToLower))

                    ' Every anchor is sorted by its href. Those containing "Author" are joined
                    ' into Author and those containing "Narrator" into Narrator, each list
                    ' separated by ", ". Anchors that match neither are ignored. Both keys are
                    ' always set, possibly to empty strings.
                    Case "adbl-prod-meta"

                        ' Retrieve the author and narrator(s)
                        MyHtmlAnchorCollection = MyDivNodeCollection(Index).SelectNodes(".//a[@href]")
                        MyAuthor = ""
                        MyNarrator = ""

                        ' Itereate through the anchor collection and look for either the speicific author
                        ' or the a specific narrator.  The author collection is complete
                        ' for sure.  The narrator collection is complete if the narrator
                        ' is:  Various, Narrated by author, or completely lacking.  
                        ' Otherwise, we're relying on the search results page for the narrator.
                        For Each MyHtmlAnchor In MyHtmlAnchorCollection

                            ' The Author test comes first, so an href containing both words counts
                            ' as an author.
                            If MyHtmlAnchor.Attributes.Item("href").Value.ToString.Contains("Author") Then
                                If MyAuthor = "" Then
                                    MyAuthor = MyHtmlAnchor.InnerText
                                Else
                                    MyAuthor = MyAuthor & ", " & MyHtmlAnchor.InnerText
                                End If

                            ElseIf MyHtmlAnchor.Attributes.Item("href").Value.ToString.Contains("Narrator") Then
                                If MyNarrator = "" Then
                                    MyNarrator = MyHtmlAnchor.InnerText
                                Else
                                    MyNarrator = MyNarrator & ", " & MyHtmlAnchor.InnerText
                                End If

                            Else
                                ' no biggie...
                            End If
                        Next

                        MyMetadataRecord.Set("Author", MyAuthor)
                        MyMetadataRecord.Set("Narrator", MyNarrator)

                    Case "adbl-series-link"
                        ' Note, the series book and number is sometimes hidden in the title value.
                        ' Handle:  Series:  Baby-Sitters Club, Super Mystery Series #23: Baby-Sitters and the Haunted House
                        ' all the way to the colon is desribed title, to the comma name the series, rest is book
                        CurrentSeries = MyDivNodeCollection(Index).InnerText.Trim
                        ' The text splits at its last comma: the part before, without "Series:",
                        ' becomes Series, and the part after becomes Series Book. For example,
                        ' "Series: Saga of X, Book 3" gives Series "Saga of X" and Series Book
                        ' "Book 3". Splitting at the last comma keeps any commas inside the series
                        ' name.
                        If CurrentSeries.Contains(",") Then
                            CurrentSeries = Microsoft.VisualBasic.Left(MyDivNodeCollection(Index).InnerText.Trim, _
                                MyDivNodeCollection(Index).InnerText.Trim.LastIndexOf(","))
                            CurrentSeries = CurrentSeries.Replace("Series:", "")
                            MyMetadataRecord.Set("Series", CurrentSeries.Trim)
                            CurrentSeries = Microsoft.VisualBasic.Right(MyDivNodeCollection(Index).InnerText.Trim, _
                                MyDivNodeCollection(Index).InnerText.Trim.Length - _
                                MyDivNodeCollection(Index).InnerText.Trim.LastIndexOf(",") - 1)
                            MyMetadataRecord.Set("Series Book", CurrentSeries.Trim)

                        Else
                            ' Without a comma, the whole trimmed text is stored as Series and the
                            ' "Series:" label is not removed in this branch.
                            MyMetadataRecord.Set("Series", MyDivNodeCollection(Index).InnerText.Trim)

                        End If


                    Case Else
                        ' do nothing

                End Select

            Next

            ' The duration and publisher information is contained in the audible-result-item subtree
            MySearchResultsNode = MyHtmlDoc.DocumentNode.SelectSingleNode( _
                                            "//li[@class='adbl-result-item']|" & _
                                            "//li[@class='adbl-result-item adbl-last']")

            ' get the duration and publisher from the value nodes
            ' isolate the span node
            MySearchResultsNodeCollection = MySearchResultsNode.SelectNodes(".//li/span[@class='adbl-label']")

            ' Exactly four label spans are needed. The second is read as the length and the fourth
            ' as the release date. With any other count, neither Length nor Release Date is set.
            If Not MySearchResultsNodeCollection Is Nothing AndAlso _
                    MySearchResultsNodeCollection.Count = 4 Then
                MyLength = ""

                ' The length text is brought into "hours,minutes" form and then into hh:mm:00. For
                ' example, "10 hrs and 5 mins" becomes "10hrs5mins", then "10,5", then "10:05:00".
                ' "45 mins" becomes "0,45", then "00:45:00", and "3 hrs" becomes "3,0", then
                ' "03:00:00".
                MyLength = MySearchResultsNodeCollection(1).InnerText.Trim
                ' remove spaces, and an amazing number of commas, hours mixed in with minutes
                MyLength = MyLength.Replace(" ", "")
                MyLength = MyLength.Replace("and", "")

                If Not MyLength.ToString.Contains("hr") Then
                    ' The plural forms are replaced before the singular ones so no stray "s" is
                    ' left behind to break Int32.Parse.
                    MyLength = MyLength.Replace("mins", "")
                    MyLength = MyLength.Replace("min", "")
                    MyLength = "0," & MyLength

                ElseIf Not MyLength.ToString.Contains("min") Then
                    ' Hours only: the hour word turns into the separator and "0" is appended as
                    ' the minutes.
                    MyLength = MyLength.Replace("hrs", ",")
                    MyLength = MyLength.Replace("hr", ",")
                    MyLength = MyLength & "0"

                Else
                    MyLength = MyLength.Replace("hrs", ",")
                    MyLength = MyLength.Replace("mins", "")
                    MyLength = MyLength.Replace("hr", ",")
                    MyLength = MyLength.Replace("min", "")

                End If

                ' Split the string at the commas
                Dim WorkLengthString() As String
                WorkLengthString = MyLength.Split(",")
                ' Any text that does not give exactly two parts stores "00:00:00". Two parts that
                ' are not plain integers make Int32.Parse throw, which fails the whole record.
                If WorkLengthString.Length = 2 Then

                    ' In the custom format "00:" the colon is a literal, so each number is padded
                    ' to two digits and followed by a colon.
                    MyLength = Format(Int32.Parse(WorkLengthString(0)), "00:") & _
                        Format(Int32.Parse(WorkLengthString(1)), "00:") & "00"

                    MyMetadataRecord.Set("Length", MyLength)
                Else
                    MyMetadataRecord.Set("Length", "00:00:00")
                End If

                ' The release date is stored exactly as the page shows it, without parsing.
                MyMetadataRecord.Set("Release Date", MySearchResultsNodeCollection(3).InnerText.Trim)


            End If

            ' pick up unabridged from the summary
            If MyMetadataRecord.Item("Version") Is Nothing Then
                Dim abridgedNode As HtmlNode
                abridgedNode = MySearchResultsNode.SelectSingleNode(".//div[@class='socialTile-summary']")

                If Not abridgedNode Is Nothing Then

                    ' "UNABRIDGED" must be tested first because it contains "ABRIDGED". Both tests
                    ' are case-sensitive, and when neither word appears Version stays unset.
                    If abridgedNode.InnerText.Contains("UNABRIDGED") Then
                        MyMetadataRecord.Set("Version", "Unabridged")
                    ElseIf abridgedNode.InnerText.Contains("ABRIDGED") Then
                        MyMetadataRecord.Set("Version", "Abridged")
                    End If

                End If

            End If

            ' Primary description parse
            BookDescriptionHTML = MySearchResultsNode.SelectSingleNode( _
                    ".//div[@class='socialTile-summary']/p")
            ' Detect and parse the description
            If Not (BookDescriptionHTML Is Nothing) Then
                ' Only the first paragraph of the summary is kept, as its plain inner text.
                MyMetadataRecord.Set("Description", BookDescriptionHTML.InnerText.Trim)

            End If


            ' sidebar categories parse
            Dim LeftNav As HtmlNode = MyHtmlDoc.DocumentNode.SelectSingleNode( _
                "//div[@class='adbl-left-nav']")
            Dim ParsedCategoryNode As HtmlNode
            Dim ParsedCategoryCollection As HtmlNodeCollection
            Dim FoundCat As Boolean = False
            Dim jj As Integer
            Dim CategoryNodesFound As Boolean
            Dim CategoryValue As String

            ii = 0
            ' Only direct children of the left navigation are searched. A child whose whole inner
            ' text is exactly "Category" marks the heading, and the first ul sibling after it
            ' holds the categories.
            If Not LeftNav Is Nothing Then
                Do Until (FoundCat = True) Or (ii > LeftNav.ChildNodes.Count - 1)
                    If LeftNav.ChildNodes(ii).InnerText = "Category" Then
                        ' Next node should be the UL list
                        jj = ii + 1
                        CategoryNodesFound = False
                        Do Until jj > LeftNav.ChildNodes.Count - 1 Or _
                                CategoryNodesFound = True
                            ' Text and other nodes between the heading and the list are skipped
                            ' until the first ul. If none follows, no categories are set for this
                            ' heading.
                            If LeftNav.ChildNodes(jj).Name = "ul" Then
                                CategoryNodesFound = True
                            Else
                                jj = jj + 1
                            End If
                        Loop
                        If CategoryNodesFound Then
                            ' jj contains ul, parse the chidren of jj for A href and concatenate
                            ' as categories

                            ParsedCategoryCollection = LeftNav.ChildNodes(jj).SelectNodes( _
                                ".//a[@href]")
                            ' If that list has no links, FoundCat stays False and the outer loop
                            ' keeps looking for another "Category" heading further on.
                            If Not ParsedCategoryCollection Is Nothing Then
                                CategoryValue = ""

                                For Each ParsedCategoryNode In ParsedCategoryCollection

                                    If CategoryValue = "" Then
                                        CategoryValue = HTMLToText(ParsedCategoryNode.InnerText.Trim)
                                    Else
                                        CategoryValue = CategoryValue & ", " & _
                                            HTMLToText(ParsedCategoryNode.InnerText.Trim)

                                    End If

                                Next

                                ' Category names are joined with ", " in page order. FoundCat then
                                ' ends the outer loop, so only the first usable list counts.
                                MyMetadataRecord.Set("Categories", CategoryValue)
                                FoundCat = True

                            Else
                                FoundCat = False

                            End If

                        End If

                    End If

                    ii = ii + 1
                Loop

            End If

            ' Begin detail publisher parse
            PublisherDataOK = GetPublisherMetadata(MyMetadataRecord)

            ' True is returned whatever the publisher lookup gave, so a missing publisher never
            ' costs the record.
            Return True

        Catch Ex As Exception
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Downloads the record's detail page, the URL built in ParseAudibleImageASIN, and sets
    ''' Publisher from the first link inside the adbl-publisher div. It returns True only when that
    ''' link is found; download and parse errors return False and leave the record as it was. This
    ''' is the second request made for each record.
    ''' </summary>
    Public Function GetPublisherMetadata(ByRef MyMetadataRecord As System.Collections.Specialized.NameValueCollection) As Boolean
        ' Audible provides too many publisher names on the search page - this 
        ' function parses the title detail page and grabs the canonical publisher
        Try

            GetPublisherMetadata = False
            Dim PublisherWebClient As New MyWebClient
            Dim WorkingDetailPage As String
            Dim MyHTMLDoc As HtmlAgilityPack.HtmlDocument
            Dim PublisherNode As HtmlAgilityPack.HtmlNode

            WorkingDetailPage = PublisherWebClient.DownloadString(MyMetadataRecord.Item("Audiobook URL"))
            MyHTMLDoc = New HtmlAgilityPack.HtmlDocument
            MyHTMLDoc.LoadHtml(WorkingDetailPage)

            ' Only the first matching anchor is taken, so a title that names several publishers
            ' keeps the first one.
            PublisherNode = MyHTMLDoc.DocumentNode.SelectSingleNode("//div[@class='adbl-publisher']/a")

            If Not PublisherNode Is Nothing Then
                MyMetadataRecord.Set("Publisher", PublisherNode.InnerText.Trim)
                GetPublisherMetadata = True
            End If


        Catch Ex As System.Net.WebException
            Return False

        Catch Ex As Exception
            Return False

        End Try

    End Function



    ''' <summary>
    ''' Maps a provider tag to the application's tag name. Every case here returns its input
    ''' unchanged, so Audible tag names pass through as they are.
    ''' </summary>
    Public Overrides Function TranslateMetaTag(ByVal ProviderTag As String) As String
        ' This function will pass the name of the match metadata tag generated by a
        ' metadata provider within this application and return the custom metadata
        ' tag that provider maps to it.
        Select Case ProviderTag
            Case "Title"
                Return "Title"

            Case ""
                Return ""

            Case Else
                Return ProviderTag
        End Select

    End Function

    ''' <summary>
    ''' Scores each record from 0 to 100 by averaging the title, author and duration similarities,
    ''' and stores the result under "Relevancy". A missing title, author or length scores 0 for that
    ''' part, which drags the average down rather than being left out of it.
    ''' </summary>
    Public Overrides Sub CalculateRelevancy(ByVal MyTitleSearch As String, _
            ByVal MyAuthorSearch As String, ByVal MyDuration As String)
        ' Simply executes similarity measures on the key metadata returned from Audible
        ' versus user-entered metadata from the local PC
        ' This also assigns the "Relevancy" value to each metadata name/value collection

        Dim Levenshtein_DistanceValue As Integer = 0
        Dim TitleSimilarityValue As Double = 0
        Dim AuthorSimilarityValue As Double = 0
        Dim DurationSimilarityValue As Double = 0
        Dim RelevancyValue As Double = 0

        For Each MDRecord As System.Collections.Specialized.NameValueCollection In _
                    _MetadataRecords

            ' Handle Title Similarity
            Dim MyTitleResult As String = MDRecord.Item("Title")
            If Not MyTitleResult = "" Then
                Levenshtein_DistanceValue = Levenshtein_distance(MyTitleSearch, MyTitleResult)
                ' The distance returned by Levenshtein_distance is scaled by the longer string's
                ' length. For example, a 4-character search against a 12-character title at
                ' distance 8 gives (1 - 8/12) * 100 ≈ 33.3. The inputs are compared as they are,
                ' with no change of case.
                TitleSimilarityValue = (1 - (Levenshtein_DistanceValue / _
                    (Math.Max(MyTitleSearch.Length, MyTitleResult.Length)))) * 100
            Else
                TitleSimilarityValue = 0
            End If

            ' Handle Author Similarity
            Dim MyAuthorResult As String = MDRecord.Item("Author")
            If Not MyAuthorResult = "" Then
                Levenshtein_DistanceValue = Levenshtein_distance(MyAuthorSearch, MyAuthorResult)
                AuthorSimilarityValue = (1 - (Levenshtein_DistanceValue / _
                    (Math.Max(MyAuthorSearch.Length, MyAuthorResult.Length)))) * 100
            Else
                AuthorSimilarityValue = 0
            End If

            ' Handle Duration similariy
            ' Note that this is a linear scale, not dependent upon string length
            ' The numbers for both length values are in clock format:  hh:mm:ss
            ' Convert the format of both lengths to number of seconds and then
            ' plug into the durationsimilarityvalue formula.
            Dim MyLengthResult As String = MDRecord.Item("Length")
            Dim MyWorkingLengthResult As Long
            Dim MyWorkingDurationToSearch As Long
            ' Both values are turned into numbers by GetLengthFromTimeCode. The score falls
            ' linearly with the gap relative to the searched duration and is floored at 0. For
            ' example, a search of 36000 against a result of 32400 gives (1 - 3600/36000) * 100 =
            ' 90; any gap of 36000 or more gives 0.
            If Not MyLengthResult = "" And Not MyDuration = "" Then
                MyWorkingDurationToSearch = GetLengthFromTimeCode(MyDuration)
                MyWorkingLengthResult = GetLengthFromTimeCode(MyLengthResult)
                DurationSimilarityValue = Math.Max(0, (1 - (Math.Abs(MyWorkingLengthResult - _
                    MyWorkingDurationToSearch) / MyWorkingDurationToSearch)) * 100)
            Else
                DurationSimilarityValue = 0
            End If

            ' Perform Simple Average to assign relevancy level
            RelevancyValue = (TitleSimilarityValue + AuthorSimilarityValue _
                + DurationSimilarityValue) / 3

            ' The score is written with en-US formatting so its decimal separator is always a
            ' period, whatever the machine's culture.
            MDRecord.Set("Relevancy", RelevancyValue.ToString(New System.Globalization.CultureInfo("en-US", False)))

        Next

    End Sub


End Class

' This class implements a comparer function to allow built-in 
' .net List sorting using the List.Sort
Public Class ResultsSorter
    Implements System.Collections.Generic.IComparer(Of _
        System.Collections.Specialized.NameValueCollection)

    Public Function Compare(x As System.Collections.Specialized.NameValueCollection, y As System.Collections.Specialized.NameValueCollection) As Integer _
        Implements System.Collections.Generic.IComparer(Of System.Collections.Specialized.NameValueCollection).Compare


        ' Handle the sort by Relevancy
        ' Checks to see if they convert to double values, if not, possible 
        ' casting error
        If Convert.ToDouble(x.Item("Relevancy"), System.Globalization.CultureInfo.InvariantCulture) > Convert.ToDouble(y.Item("Relevancy"), System.Globalization.CultureInfo.InvariantCulture) Then
            Return -1
        ElseIf Convert.ToDouble(x.Item("Relevancy"), System.Globalization.CultureInfo.InvariantCulture) = Convert.ToDouble(y.Item("Relevancy"), System.Globalization.CultureInfo.InvariantCulture) Then
            Return 0
        Else
            Return 1
        End If

    End Function
End Class
