Imports System.Text
Imports System.Net
Imports System.Globalization
Imports System.Web
Imports System.Collections.Specialized
Imports HtmlAgilityPack

Public Class OverDriveMetadataProvider
    Inherits MetadataProvider

    ''    ''''''''''''''''''''''''''''''''''''''''''''
    '' MetadataProvider Interface Implementation  '' 
    ''''''''''''''''''''''''''''''''''''''''''''''''
    
    Protected _UniqueIDs As New List(Of String)
    ''' <summary>
    ''' Runs the whole lookup in a fixed order. It searches, falls back to a keyword search, parses
    ''' the listing into records, fetches each record's detail page and then scores the records.
    ''' Scoring has to come after GetMetadata, because the Title, Creators and Duration fields it
    ''' compares only exist once the detail pages have been parsed into the records.
    ''' </summary>
    Public Overrides Sub PerformQuery()
        'Get search parameters from metadata window
        Dim MyTitle As String = _SearchParameters("Title")
        Dim MyAuthor As String = _SearchParameters("Authors")
        ' The duration is never sent in a search request; it only feeds the duration part of the
        ' relevancy score.
        Dim MyDuration As String = _SearchParameters("Duration")

        'To mark if we have retrieved metadata
        _FoundMetadata = False

        'Get search search results page from OverDrive webserver
        Dim htmlSearchResults As String = GetOverDriveSearchResultsPage(MyTitle, MyAuthor)

        'Verify that the search results page downloaded and that we have results
        If Not htmlSearchResults = String.Empty Then
            'Verify that an exception didn't occur and we have at least one result
            Dim ExactSearch As Boolean = False
            ' A fetch returns either page HTML or text starting with "Exception". Or does not
            ' short-circuit, so GetNumberOfResults also runs on the exception text and gives 0
            ' there. Either a failed advanced search or one with no listing entries triggers the
            ' keyword search.
            If Left(htmlSearchResults, 9) = "Exception" Or GetNumberOfResults(htmlSearchResults) = 0 Then
                htmlSearchResults = GetOverDriveSearchResultsPage(MyTitle, MyAuthor, True)
                ExactSearch = True
            End If

            ' This tests whichever page is now held: the keyword result if the fallback ran,
            ' otherwise the advanced result. If it also failed or is empty, no records are added
            ' and _FoundMetadata stays False.
            If Not Left(htmlSearchResults, 9) = "Exception" And GetNumberOfResults(htmlSearchResults) > 0 Then
                'Parse results page to get first result detail page URL
                Dim LoadedMetadata As Boolean = False

                'Get results from the search results page
                LoadedMetadata = ParseOverDriveIDImageURL(htmlSearchResults)

                ' GetMetadata's result is set by the last record that either parsed (True) or
                ' failed its ID check or threw (False). Records it removes leave the result
                ' unchanged.
                _FoundMetadata = GetMetadata()

                'Calculate relevancy of returned results
                CalculateRelevancy(MyTitle, MyAuthor, MyDuration)

                GenerateFullText()

                'Use custom sorter for ascending sort
                _MetadataRecords.Sort(New ResultsSorter)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Posts the catalogue's search form and returns the response body as text. SimpleSearch
    ''' selects the keyword form, which joins title and author into one field; otherwise the
    ''' advanced form sends them as separate fields. Any failure comes back as "Exception:  " plus
    ''' the message rather than being thrown, so callers must check the first nine characters.
    ''' </summary>
    Private Function GetOverDriveSearchResultsPage(ByVal MyTitle As String, ByVal MyAuthor As String, Optional ByVal SimpleSearch As Boolean = False) As String
        'Create web client
        Dim MyWebClient As New MyWebClient()

        Dim OverDriveLink As String
        Dim ContentType As String
        Dim SearchParameters As NameValueCollection
        ' The Referer header uses the same host that the form is posted to.
        OverDriveLink = "http://search.overdrive.com/"
        ContentType = "application/x-www-form-urlencoded"
        SearchParameters = New NameValueCollection()

        'Construct the queryString
        'Force TLS 1.2
        ServicePointManager.SecurityProtocol = CType(3072, SecurityProtocolType)

        MyWebClient.Headers.Add("Referer", OverDriveLink)
        MyWebClient.Headers.Add("Content-Type", ContentType)

        If SimpleSearch Then
            Dim SearchString As String
            ' Trimmed below, so an empty author leaves no trailing space: "Dune" with "" becomes
            ' "Dune".
            SearchString = MyTitle & " " & MyAuthor
            SearchParameters.Add("hidSearchType", "keyword")
            SearchParameters.Add("hidShowEbooks", "False")
            SearchParameters.Add("hidShowAudiobooks", "True")
            SearchParameters.Add("hidShowMusic", "False")
            SearchParameters.Add("hidShowVideo", "False")
            SearchParameters.Add("txtKeyword", SearchString.Trim)
            ' Both forms ask for 25 results per page; ParseOverDriveIDImageURL further caps how
            ' many become records.
            SearchParameters.Add("ddlResultsPerPage", "25")
            SearchParameters.Add("x", "0")
            SearchParameters.Add("y", "0")
        Else
            ' The advanced form sends every field, including the empty ones, with the title and
            ' creator in their own fields and the results sorted by title.
            SearchParameters.Add("hidSearchType", "advancedsearch")
            SearchParameters.Add("hidShowEbooks", "False")
            SearchParameters.Add("hidShowAudiobooks", "True")
            SearchParameters.Add("hidShowMusic", "False")
            SearchParameters.Add("hidShowVideo", "False")
            SearchParameters.Add("hidFormatType", "View+All")
            SearchParameters.Add("txtTitle", MyTitle)
            SearchParameters.Add("ddlMediaFormat", "")
            SearchParameters.Add("txtCreator", MyAuthor)
            SearchParameters.Add("ddlSubject", "")
            SearchParameters.Add("txtKeywords", "")
            SearchParameters.Add("ddlPublisher", "")
            SearchParameters.Add("ddlImprint", "")
            SearchParameters.Add("txtISBN", "")
            SearchParameters.Add("ddlLanguage", "")
            SearchParameters.Add("ddlSortBy", "Title")
            SearchParameters.Add("ddlResultsPerPage", "25")
            SearchParameters.Add("x", "0")
            SearchParameters.Add("y", "0")
        End If

        Try
            ' UploadValues encodes the collection as the body of the POST and returns the raw
            ' response bytes.
            Dim resultsBytes As Byte() = MyWebClient.UploadValues("http://search.overdrive.com/SearchResults/ShowResults", "POST", SearchParameters)
            ' Decoding as ASCII turns any byte above 127 into "?", so non-ASCII characters in the
            ' listing do not survive.
            Dim TextResult As String = System.Text.Encoding.ASCII.GetString(resultsBytes)
            Return TextResult
        Catch ex As WebException
            ' Any real page that happened to begin with the word "Exception" would be read by the
            ' callers as a failure, the same as these two branches.
            Return "Exception:  " & ex.Message
        Catch ex As Exception
            Return "Exception:  " & ex.Message
        End Try

    End Function

    ''' <summary>
    ''' Counts listing entries by their cover divs. When nothing matches, HtmlAgilityPack's
    ''' SelectNodes returns Nothing, and reading Count then throws. The catch turns that into 0,
    ''' which also covers the "Exception" text and unparseable input.
    ''' </summary>
    Private Function GetNumberOfResults(ByVal htmlToParse As String) As Integer

        Dim NumberOfResults As Integer = 0
        If htmlToParse = "" Then
            NumberOfResults = 0
        Else
            Try


                Dim DalveNoDoc As New HtmlAgilityPack.HtmlDocument
                DalveNoDoc.LoadHtml(htmlToParse)

                Dim searchNode = DalveNoDoc.DocumentNode.SelectNodes("//div[@class='listItemCover']")
                NumberOfResults = searchNode.Count
            Catch ex As Exception

                Return 0
            End Try
        End If
        Return NumberOfResults
    End Function

    ''' <summary>
    ''' Walks the listing's cover divs and turns each new title into a record. Each record gets an
    ''' ID, a cover image URL and a format ID, and is added to _MetadataRecords. Its image URL also
    ''' goes into _ImageURLs under the key "OverDrive n". Returns True if at least one record was
    ''' added. An entry that raises an exception is skipped and the loop moves on to the next one.
    ''' </summary>
    Private Function ParseOverDriveIDImageURL(ByVal htmlToParse As String) As Boolean
        Dim bolreturn As Boolean
        Dim OverDriveIDFromDetailURL As String = ""
        Dim OverDriveIDFromCoverURL As String = ""
        Dim ImageURL As String = ""
        Dim FormatID As String = ""

        Try
            bolreturn = False
            Dim DalveNoDoc As New HtmlAgilityPack.HtmlDocument
            DalveNoDoc.LoadHtml(htmlToParse)

            Dim searchNode = DalveNoDoc.DocumentNode.SelectNodes("//div[@class='listItemCover']")

            Dim i As Integer
            Dim j As Integer = 1
            Dim aNodeCollection As HtmlAgilityPack.HtmlNodeCollection
            Dim HaveCoverID, HaveFormatID As Boolean
            HaveCoverID = False
            HaveFormatID = False
            i = 0
            ' i walks the divs, while j counts records actually added, starting at 1. The loop
            ' therefore stops after MaxMetadataRecordReturns records or when the divs run out.
            ' Skipped duplicates do not advance j.
            Do While i < searchNode.Count And j <= MaxMetadataRecordReturns
                ' The first link is the detail URL. Mid is 1-based while IndexOf is 0-based, so
                ' IndexOf("/ti/") + 5 starts right after the marker. For example, "/ti/" at index
                ' 10 gives Mid start 15, which is 0-based index 14. From there 36 characters are
                ' taken and uppercased.
                Try
                    aNodeCollection = searchNode.Item(i).SelectNodes(".//a[@href]")

                    'Get OverDriveID from detail url
                    OverDriveIDFromDetailURL = Mid(aNodeCollection.Item(0).Attributes("href").Value.ToString(), (aNodeCollection.Item(0).Attributes("href").Value.ToString().IndexOf("/ti/") + 5), 36).ToUpper

                    'Get OverDriveID and image url from cover image tag
                    Dim imgNode As HtmlAgilityPack.HtmlNode = aNodeCollection(0).SelectSingleNode("img/@src")
                    ' A cover image without a src attribute adds nothing for this div.
                    If imgNode.Attributes("src") IsNot Nothing Then
                        ' IndexOf("{") + 2 starts one character after the brace. If there is no brace,
                        ' IndexOf returns -1 and Mid starts at 1. This ID is not uppercased, unlike
                        ' the detail ID.
                        OverDriveIDFromCoverURL = Mid(imgNode.Attributes("src").Value.ToString(), (imgNode.Attributes("src").Value.ToString().IndexOf("{") + 2), 36)
                        ImageURL = imgNode.Attributes("src").Value.ToString()
                        'Replace the thumbnail image type with image type 100
                        If ImageURL.Contains("ImageType-200") Then
                            ' Type-200 thumbnails are rewritten to the type-100 jpg image by changing
                            ' the type, file name and extension.
                            ImageURL = ImageURL.Replace("ImageType-200", "ImageType-100")
                            ImageURL = ImageURL.Replace("Img200.", "Img100.")
                            ImageURL = ImageURL.Replace(".gif", ".jpg")
                        ElseIf Left(ImageURL, 1) = "/" Then
                            ' A relative path is made absolute on the search host.
                            ImageURL = "http://search.overdrive.com" & ImageURL
                        Else
                            ' Any other absolute URL is replaced with the catalogue's no-cover image.
                            ImageURL = "http://search.overdrive.com/Content/Images/noCoverImg.jpg"
                        End If

                        'Get OverDrive ID from img tag
                        HaveCoverID = True

                        'Find Format ID
                        If Not aNodeCollection(1).Attributes("href") Is Nothing Then
                            ' The second link's href decides the format. Only an explicit
                            ' FormatType-25 gives "25"; everything else, including no match, gives
                            ' "425". This means HaveFormatID is True whenever the href exists.
                            If aNodeCollection(1).Attributes("href").Value.ToString Like "*/FormatType-25/*" Then
                                FormatID = "25"
                            ElseIf aNodeCollection(1).Attributes("href").Value.ToString Like "*/FormatType-425/*" Then
                                FormatID = "425"
                            Else
                                FormatID = "425"
                            End If
                            HaveFormatID = True
                        End If

                        ' Duplicates are detected by the cover ID. _UniqueIDs is a field and nothing
                        ' here clears it, so a title seen in an earlier query on the same instance is
                        ' skipped.
                        If HaveCoverID And HaveFormatID And Not _UniqueIDs.Contains(OverDriveIDFromCoverURL) Then
                            _UniqueIDs.Add(OverDriveIDFromCoverURL)
                            Dim aMetadataRecord As New System.Collections.Specialized.NameValueCollection
                            aMetadataRecord.Set("Provider", "OverDrive")
                            ' Both branches store the detail-URL ID: it is used when the IDs differ,
                            ' and when they match the cover ID equals it. The comparison is
                            ' case-sensitive.
                            If Not OverDriveIDFromDetailURL = OverDriveIDFromCoverURL Then
                                aMetadataRecord.Set("OverDrive ID", OverDriveIDFromDetailURL)
                            Else
                                aMetadataRecord.Set("OverDrive ID", OverDriveIDFromCoverURL)
                            End If

                            aMetadataRecord.Set("Audiobook URL", "")
                            aMetadataRecord.Set("Image URL", ImageURL)
                            aMetadataRecord.Set("Format ID", FormatID)

                            _MetadataRecords.Add(aMetadataRecord)
                            ' Keys follow j, so they are "OverDrive 1", "OverDrive 2" and so on in
                            ' listing order. Removals in GetMetadata do not renumber them.
                            _ImageURLs.Add("OverDrive " & j.ToString, ImageURL)
                            bolreturn = True
                            HaveCoverID = False
                            HaveFormatID = False
                            j += 1
                        End If
                    End If
                Catch ex As Exception
                    ' An entry that cannot be read is skipped.
                End Try
                i += 1
            Loop
        Catch ex As Exception

        End Try

        Return bolreturn

    End Function

    ''' <summary>
    ''' Fetches the title-info page for each record using its ID in braces and its Format ID. If
    ''' that fails, it tries the other format once. A record is removed if both formats fail or its
    ''' page cannot be parsed; otherwise the parsed fields and the working URL are written into it.
    ''' </summary>
    Public Function GetMetadata() As Boolean
        Dim i As Integer
        Dim PossibleURL As String = ""

        'Assume no metadata returned
        Dim bolreturn As Boolean = False

        i = 0
        ' The bound shrinks with each removal while i stays put, so the next record slides into
        ' slot i. For example, with 3 records, removing index 1 makes the bound 1, and i = 1 now
        ' holds the former third record.
        Dim metadataCount As Integer = _MetadataRecords.Count - 1
        Do While i <= metadataCount
            'Get OverDrive ID from detail URL
            PossibleURL = _MetadataRecords(i).Item("OverDrive ID")

            'Verify ID appears to be a valid Guid
            If PossibleURL.ToString.Length <> 36 Then 'GUID string length would always be this length
                ' A record whose ID is not 36 characters is kept but never fetched. It therefore
                ' scores 0 for title and author in CalculateRelevancy.
                bolreturn = False
                i += 1
            Else
                'Iterate through the two different format IDs; 25 and 425
                Dim OverDriveTitleInfoURL As String = "http://www.contentreserve.com/TitleInfo.asp?ID={" & PossibleURL & "}&Format="
                Dim AudioBookURL As String = OverDriveTitleInfoURL & _MetadataRecords(i).Item("Format ID")
                Dim aMetadataRecord As New System.Collections.Specialized.NameValueCollection
                'Try to get metadata
                Dim myWebClient As New MyWebClient
                Dim aMetadataString As String
                Try
                    ' An exception from either download jumps to the catches. They keep the record
                    ' unfetched and move on without trying the other format.
                    aMetadataString = myWebClient.DownloadString(AudioBookURL)

                    If Left(aMetadataString, 9) = "Exception" Or aMetadataString.Contains("error loading") Then
                        'Try opposite format ID
                        If _MetadataRecords(i).Item("Format ID") = "25" Then
                            ' The fallback page is checked by the same test below before it is
                            ' used.
                            AudioBookURL = OverDriveTitleInfoURL & "425"
                        Else
                            AudioBookURL = OverDriveTitleInfoURL & "25"
                        End If
                        aMetadataString = myWebClient.DownloadString(AudioBookURL)
                    Else
                        _MetadataRecords(i).Set("Audiobook URL", AudioBookURL)
                    End If

                    If Left(aMetadataString, 9) = "Exception" Or aMetadataString.Contains("error loading") Then
                        _MetadataRecords.RemoveAt(i)
                        metadataCount -= 1
                    Else
                        ' This overwrites the URL set above, so the record ends up holding
                        ' whichever format's URL actually loaded.
                        _MetadataRecords(i).Set("Audiobook URL", AudioBookURL)
                        ' The record is filled in place. If parsing fails, it is dropped even
                        ' though some fields may already have been set.
                        If Me.HAPParseMetadata(aMetadataString, _MetadataRecords(i)) Then
                            bolreturn = True
                            i += 1
                        Else
                            _MetadataRecords.RemoveAt(i)
                            metadataCount -= 1
                        End If
                    End If
                Catch ex As WebException

                    bolreturn = False
                    i += 1
                Catch ex As Exception

                    bolreturn = False
                    i += 1
                End Try
            End If
        Loop
        Return bolreturn
    End Function

    ''' <summary>
    ''' Depends on fixed page layout. Key/value rows come from the table at index 13, and
    ''' label/value cells from the table at index 14. If either table is missing, or a cell or
    ''' attribute the code reads is absent, an exception is raised and the result is False.
    ''' </summary>
    Public Function HAPParseMetadata(ByVal htmlToParse As String, ByRef MyMetadataRecord As System.Collections.Specialized.NameValueCollection) As Boolean
        Dim bolreturn As Boolean

        Try

            Dim DalveNoDoc As New HtmlAgilityPack.HtmlDocument
            DalveNoDoc.LoadHtml(htmlToParse)

            Dim TableNodeCollection As HtmlAgilityPack.HtmlNodeCollection
            Dim TableNode As HtmlAgilityPack.HtmlNode
            Dim RowNodeCollection, ShortDescriptionTD As HtmlAgilityPack.HtmlNodeCollection
            Dim i As Integer
            Dim foundShortDescription As Boolean
            Dim ColumnText, keyvalue, aNodeValue As String
            Dim TableNodes As HtmlAgilityPack.HtmlNodeCollection
            TableNodes = DalveNoDoc.DocumentNode.SelectNodes("//table")
            ColumnText = ""
            keyvalue = ""
            aNodeValue = ""
            i = 0

            ' In rows with one cell, the row's class, proper-cased, becomes the key. An empty
            ' class reuses the previous row's key, and a row with no class attribute throws.
            TableNode = TableNodes(13)
            RowNodeCollection = TableNode.SelectNodes(".//tr")
            For Each aTRNode In RowNodeCollection
                ShortDescriptionTD = aTRNode.SelectNodes(".//td")
                If ShortDescriptionTD.Count = 1 Then
                    If Not aTRNode.Attributes("class").Value = String.Empty Then
                        keyvalue = StrConv(aTRNode.Attributes("class").Value, VbStrConv.ProperCase).Trim
                    End If
                    If ShortDescriptionTD(0).InnerText = String.Empty Then
                        aNodeValue = ""
                    ElseIf ShortDescriptionTD(0).InnerText.Trim = "null" Then
                        ' A literal "null" cell is stored as an empty value, the same as an empty
                        ' cell.
                        aNodeValue = ""
                    Else
                        aNodeValue = HtmlAgilityPack.HtmlEntity.DeEntitize(ShortDescriptionTD(0).InnerText).ToString.Trim
                    End If
                    MyMetadataRecord.Set(keyvalue, aNodeValue)
                ElseIf ShortDescriptionTD.Count = 2 Then

                    ' In rows with two cells, the first cell's label minus colons becomes the key.
                    ' For example, "Duration:" becomes "Duration", the field CalculateRelevancy
                    ' reads.
                    keyvalue = HtmlAgilityPack.HtmlEntity.DeEntitize(ShortDescriptionTD(0).InnerText).ToString.Replace(":", "").Trim

                    If ShortDescriptionTD(1).InnerText = String.Empty Then
                        aNodeValue = ""
                    ElseIf ShortDescriptionTD(1).InnerText.Trim = "null" Then
                        aNodeValue = ""
                    Else
                        aNodeValue = HtmlAgilityPack.HtmlEntity.DeEntitize(ShortDescriptionTD(1).InnerText).ToString.Trim
                    End If
                    MyMetadataRecord.Set(keyvalue, aNodeValue)
                End If
            Next

            Dim aNodeCollection As HtmlAgilityPack.HtmlNodeCollection
            TableNode = TableNodes(14)
            aNodeCollection = TableNode.SelectNodes(".//td")
            i = 0
            foundShortDescription = False

            ' Scans cells in label/value pairs and stops once i passes 8 or Short Description has
            ' been stored. From a label, i steps by 2. From any other cell it steps by 1, so it
            ' resynchronises on the next label: a label at 0 moves to 2, and a non-label at 2
            ' moves to 3. A value cell past the end of the collection throws.
            Do While i <= 8 And foundShortDescription = False

                If aNodeCollection(i).Attributes("class").Value = "shelf-label" Then
                    keyvalue = HtmlAgilityPack.HtmlEntity.DeEntitize(aNodeCollection(i).InnerText).ToString.Replace(":", "")
                    keyvalue = StrConv(keyvalue, VbStrConv.ProperCase).Trim


                    If aNodeCollection(i + 1).InnerText = String.Empty Then
                        aNodeValue = ""
                    ElseIf aNodeCollection(i + 1).InnerText.Trim = "null" Then
                        aNodeValue = ""
                    Else
                        ' The value is taken from the inner HTML, passed through HTMLToText and
                        ' then de-entitized, rather than read from InnerText.
                        aNodeValue = HTMLToText(aNodeCollection(i + 1).InnerHtml)
                        aNodeValue = HtmlAgilityPack.HtmlEntity.DeEntitize(aNodeValue).ToString.Trim
                    End If
                    MyMetadataRecord.Set(keyvalue, aNodeValue)
                    ' The comparison works because the key has already been proper-cased, so
                    ' "short description:" becomes "Short Description".
                    If keyvalue = "Short Description" Then
                        foundShortDescription = True
                    End If
                Else
                    i -= 1
                End If
                i += 2
            Loop

            bolreturn = True

        Catch ex As Exception
            bolreturn = False
        End Try

        Return bolreturn

    End Function

    ''' <summary>
    ''' Both cases return their own input, so every tag comes back unchanged. A Nothing tag matches
    ''' the empty case under VB string comparison and comes back as "".
    ''' </summary>
    Public Overrides Function TranslateMetaTag(ByVal ProviderTag As String) As String
        'Put IO providers metadata record tags here that pertain to our providers format
        'Possible conditions are for local override preference or case of original metadata
        Select Case ProviderTag
            Case "Title"
                Return "Title"
            Case ""
                Return ""
        End Select
        Return ProviderTag
    End Function

    ''' <summary>
    ''' Scores each record as the mean of three 0–100 similarities: title, author and duration. The
    ''' mean is stored as an en-US string in "Relevancy" for the sorter. A missing field counts as
    ''' 0, so a perfect title match alone gives 33.3.
    ''' </summary>
    Public Overrides Sub CalculateRelevancy(ByVal MyTitleSearch As String, ByVal MyAuthorSearch As String, ByVal MyDuration As String)


        Dim originaldistance As Integer = 0
        Dim titledistance As Double = 0
        Dim authordistance As Double = 0
        Dim durationdistance As Double = 0
        Dim relevancy As Double = 0
        For Each metadataRecord As System.Collections.Specialized.NameValueCollection In _MetadataRecords
            Dim MetadataTitle As String
            MetadataTitle = metadataRecord("Title")
            If Not MetadataTitle = "" Then
                originaldistance = Levenshtein_distance(MyTitleSearch, MetadataTitle)
                ' This is the edit distance turned into a percentage of the longer string. For
                ' example, "Dune" against "Dune 2" has distance 2 and a longer length of 6, giving
                ' (1 − 2/6) × 100 ≈ 66.7.
                titledistance = (1 - (originaldistance / Math.Max(MyTitleSearch.Length, MetadataTitle.Length))) * 100
            Else
                titledistance = 0.0
            End If

            'Get author from metadata and parse out multiple authors into one
            Dim MetadataAuthor As String = metadataRecord("Creators")
            Dim MetadataDuration As String
            If Not MetadataAuthor = "" Then
                Dim aMetadataAuthorList() As String
                aMetadataAuthorList = MetadataAuthor.Split(","c)
                ' With three or more comma parts, the last part is dropped and the rest are
                ' rejoined, so "X, Y, Z" becomes "X, Y". With two parts only the first is kept, so
                ' "X, Y" becomes "X". A single part stays whole.
                If aMetadataAuthorList.Count > 2 Then
                    Dim aTempMetadataAuthor As String = ""
                    Dim i As Integer
                    For i = 0 To aMetadataAuthorList.Count - 3
                        aTempMetadataAuthor &= aMetadataAuthorList(i).Trim & ", "
                    Next
                    aTempMetadataAuthor &= aMetadataAuthorList(aMetadataAuthorList.Count - 2).Trim
                    MetadataAuthor = aTempMetadataAuthor
                ElseIf aMetadataAuthorList.Count = 2 Then
                    MetadataAuthor = aMetadataAuthorList(0).Trim
                End If
            End If
            If Not MetadataAuthor = "" Then
                originaldistance = Levenshtein_distance(MyAuthorSearch, MetadataAuthor)
                ' An empty author search against a non-empty creator gives a distance equal to the
                ' creator's length, which scores 0.
                authordistance = (1 - (originaldistance / Math.Max(MyAuthorSearch.Length, MetadataAuthor.Length))) * 100
            Else
                authordistance = 0.0
            End If

            'Get duration from metadata and calculate actual distance
            MetadataDuration = metadataRecord("Duration")
            Dim MetadataDurationLong, MyDurationLong As Long
            If Not MetadataDuration = "" And Not MyDuration = "" Then
                MyDurationLong = GetLengthFromTimeCode(MyDuration)
                MetadataDurationLong = GetLengthFromTimeCode(MetadataDuration)
                ' The difference is taken relative to the user's duration and clamped at 0, so
                ' durations off by 100% or more score nothing. For example, 10000 against 9000
                ' gives (1 − 1000/10000) × 100 = 90.
                durationdistance = Math.Max(0, (1 - (Math.Abs(MetadataDurationLong - MyDurationLong) / MyDurationLong)) * 100)
            Else
                durationdistance = 0.0
            End If

            'Calculate average of three metadata elements
            relevancy = (titledistance + authordistance + durationdistance) / 3

            'Store percentage in metadata record
            metadataRecord.Set("Relevancy", relevancy.ToString(New System.Globalization.CultureInfo("en-US", False)))
            
        Next

    End Sub

End Class
