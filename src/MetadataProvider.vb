Imports System.Text.RegularExpressions

''' <summary>
''' Base class for online metadata sources. A caller sets search parameters and calls PerformQuery
''' to fill _MetadataRecords with one NameValueCollection per found record. It may then call
''' CalculateRelevancy to score each record's Title against the chapter title, and GenerateFullText
''' to add a readable "Full Text" entry. Results are read back through the Get properties.
''' </summary>
Public Class MetadataProvider

    '' The MetadataRecords list will contain a collection of name-value pair collections, where the name is the metadata describing the value.  The list should be able to handle multiple returns of metadata if later on I decide to do something about returning that many results.
    '' Each metadata collections is basically a metadata record (i.e., what in an actual database table would be a row, and the various metadata names would be column names)
    '' A NVP (Name/Value Pair) collection, therefore, is a list of metadata names and values associated with a record, along with their metadata names.  The metadata names are those defined in the TranslateMetaTag and we can add additional name-value pairs that we define such as "Full Text" for the mp4 files, Relevancy (define our own) and file path.

    Protected _MetadataRecords As New List(Of Specialized.NameValueCollection)
    ''' <summary>
    ''' Image URLs keyed by name. GetImageCount counts distinct keys, because that is what
    ''' NameValueCollection.Count returns.
    ''' </summary>
    Protected _ImageURLs As New Specialized.NameValueCollection
    Protected _SearchParameters As New Specialized.NameValueCollection
    Protected _ReturnMetadataRecords As Boolean = True
    Protected _ReturnImages As Boolean = True
    ''' <summary>
    ''' The defaults ask for a single record and a single image. The setters below only store
    ''' values, so any limit is applied by the code that reads them.
    ''' </summary>
    Protected _MaxMetadataRecordReturns As Integer = 1
    Protected _MaxImageReturns As Integer = 1
    ''' <summary>
    ''' Readable only through FoundMetadata. Nothing in this class sets it, so it stays False unless
    ''' a derived provider changes it.
    ''' </summary>
    Protected _FoundMetadata As Boolean = False

    Public Property ReturnMetadataRecords() As Boolean
        Get
            Return _ReturnMetadataRecords
        End Get
        Set(ByVal value As Boolean)
            _ReturnMetadataRecords = value
        End Set
    End Property

    Public Property ReturnImages() As Boolean
        Get
            Return _ReturnImages
        End Get
        Set(ByVal value As Boolean)
            _ReturnImages = value
        End Set
    End Property

    Public Property MaxMetadataRecordReturns() As Integer
        Get
            Return _MaxMetadataRecordReturns
        End Get
        Set(ByVal value As Integer)
            _MaxMetadataRecordReturns = value
        End Set
    End Property

    Public Property MaxImageReturns() As Integer
        Get
            Return _MaxImageReturns
        End Get
        Set(ByVal value As Integer)
            _MaxImageReturns = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the live list, not a copy, so records a caller adds or edits change this provider's
    ''' results.
    ''' </summary>
    Public ReadOnly Property GetMetadataRecords() As List(Of Specialized.NameValueCollection)
        Get
            Return _MetadataRecords
        End Get
    End Property

    Public ReadOnly Property GetMetadataRecordsCount() As Integer
        Get
            ' The list is created at declaration, so this check matters only if a derived class
            ' sets the field to Nothing.
            If _MetadataRecords Is Nothing Then
                Return 0
            Else
                Return _MetadataRecords.Count
            End If
        End Get
    End Property

    Public ReadOnly Property GetImageURLs() As Specialized.NameValueCollection
        Get
            Return _ImageURLs
        End Get
    End Property

    Public ReadOnly Property GetImageCount() As Integer
        Get
            Return _ImageURLs.Count
        End Get
    End Property

    Public ReadOnly Property FoundMetadata() As Boolean
        Get
            Return _FoundMetadata
        End Get
    End Property

    Public Sub AddSearchParameter(ByVal ParamName As String, ByVal ParamValue As String)
        ' Set replaces any earlier value for the same name instead of appending a second one as
        ' Add would, so each parameter holds exactly one value.
        _SearchParameters.Set(ParamName, ParamValue)
    End Sub

    Public ReadOnly Property GetSearchParameters() As Specialized.NameValueCollection
        Get
            Return _SearchParameters
        End Get
    End Property

    Public ReadOnly Property GetSearchParameter(ByVal ParamName As String) As String
        Get
            ' Returns Nothing when no parameter of that name has been added.
            Return _SearchParameters(ParamName)
        End Get
    End Property

    Public Sub ClearSearchParameters()
        _SearchParameters.Clear()
    End Sub

    ''' <summary>
    ''' The base mapping passes names through unchanged. A provider whose source uses other labels
    ''' overrides this so its records use the standard names, such as the "Title" that
    ''' CalculateRelevancy reads.
    ''' </summary>
    Public Overridable Function TranslateMetaTag(ByVal ProviderTag As String) As String
        '' Translates any unique, provider-specific metadata names into standard metadata names.  Different providers may identify metadata names differently.
        Return ProviderTag
    End Function

    Public Sub AddMetadataRecord(ByVal objNVC As Specialized.NameValueCollection)

        _MetadataRecords.Add(objNVC)

    End Sub

    ''' <summary>
    ''' Scores every record from 0 to 100 by the edit distance between its Title and MyTitleSearch,
    ''' stored as the "Relevancy" entry. MyAuthorSearch and MyDuration are accepted but not read.
    ''' Example: Title "Chapter 10" against the search "Chapter 1" has distance 1, and the longer
    ''' length is 10, so the score is (1 - 1/10) * 100 = 90. MyTitleSearch must not be Nothing,
    ''' because its Length is read.
    ''' </summary>
    Public Overridable Sub CalculateRelevancy(ByVal MyTitleSearch As String, ByVal MyAuthorSearch As String, ByVal MyDuration As String)

        '' Calculates the relevancy percentage score for each metadata record.  The relevancy, though variable, is based specifically upon whether the metadata record remains true to the original chapter's name and its search author.
        '' This function performs two primary functions:
        ''       (1) Selects relevancy only between the actual chapter name and the searched for metadata name; not the searched for author.  At some point in time, we may decide to include these two as well if the database allows.  The reason these are being left out is because the databases are generally unreliable in providing us the exact name of the author - especially the audiobook database (AudioBook).  In studying the results it becomes very apparent that the names provided by the chapter file-by-file did not match what we are searching for.
        ''       (2) If the title being searched for does not have a metadata name associated with it, such as the metadata "Title" with a value of "22 – The Great Royal Feast (8-01-19 - 8-9-5)," then the relevancy is set to 0 - do this because the algorithm to calculate relevancy returns a value above 0.  Meaning, if it is not present, then the relevancy should be 0.  Otherwise if we receive a metadata record with no metadata named for at least one of the metadata values as illustrated above, then the metadata will not be present and the relevancy should be set to 0.
        ''       All of this happens within the _MetadataRecords object, which is a list of name-value pair collections.  To make that clean and readable, this function mainly assigns local variables to the _MetadataRecords object instead of dealing with the weird _MetadataRecords.Item("x")("y") syntax.

        Dim NameValueCollectionName As String = "Title"
        Dim strSearchString As String = MyTitleSearch
        Dim SearchMetadata As String
        Dim Relevancy As Double
        Dim LevenshtienNumber As Integer

        For Each NVCRecord As Specialized.NameValueCollection In _MetadataRecords

            ' A missing key returns Nothing, which VB compares equal to "". Absent and empty
            ' titles therefore both take the "0" branch.
            SearchMetadata = NVCRecord(NameValueCollectionName)

            If SearchMetadata <> "" Then

                LevenshtienNumber = 0
                LevenshtienNumber = Levenshtein_distance(SearchMetadata, strSearchString)
                Relevancy = 0
                ' The distance never exceeds the longer length, so the score stays within 0 to
                ' 100. SearchMetadata is non-empty here, so the divisor is never zero. An empty
                ' search string gives a distance equal to the title's length, which scores 0.
                Relevancy = (1 - (LevenshtienNumber / Math.Max(SearchMetadata.Length, strSearchString.Length))) * 100

                ' Formatting with en-US keeps a period as the decimal separator whatever the
                ' user's regional settings, so the stored text is the same on every machine.
                NVCRecord.Set("Relevancy", Relevancy.ToString(New Globalization.CultureInfo("en-US", False)))
            Else
                NVCRecord.Set("Relevancy", "0")
            End If
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds the "Full Text" entry of each record as one "key:  value" line per entry, joined
    ''' with CRLF. Run it after CalculateRelevancy if the relevancy score should appear in that
    ''' text.
    ''' </summary>
    Public Overridable Sub GenerateFullText()

        '' This function will turn each record into a single fulltext form that can be displayed in the result window so that someone may manually search for what they need

        Dim i As Integer = 0
        Dim intLoop As Integer = 0
        Dim FullText As String

        For i = 0 To _MetadataRecords.Count - 1

            ' Removing the old entry first keeps the previous full text from being folded into the
            ' new one, so repeated calls give the same result.
            _MetadataRecords.Item(i).Remove("Full Text")

            FullText = ""

            For intLoop = 0 To _MetadataRecords.Item(i).Count - 1

                FullText &= _MetadataRecords.Item(i).GetKey(intLoop) & ":  "
                ' Item by index returns all values for that key joined by commas when a key holds
                ' more than one.
                FullText &= _MetadataRecords.Item(i).Item(intLoop) & vbCrLf

            Next

            _MetadataRecords.Item(i).Set("Full Text", FullText)

        Next

    End Sub

    ''' <summary>
    ''' Converts "HH:MM:SS" (8 characters) or "HH:MM:SS.mmm" (12 characters) to milliseconds; any
    ''' other length gives 0. Example: "01:02:03.500" gives 3,600,000 + 120,000 + 3,000 + 500 =
    ''' 3,723,500. Fields are read by position (1, 4, 7 and 10, using Mid's 1-based indexing), so
    ''' separator characters are never checked. A non-digit field makes Integer.Parse throw a
    ''' FormatException.
    ''' </summary>
    Public Function GetLengthFromTimeCode(ByVal MyTimeCode As String) As Long

        Dim MyLength As Long = 0
        Dim MyMilliseconds As Long = 1000

        If MyTimeCode.Length = 8 Or MyTimeCode.Length = 12 Then

            Dim MyHourSeconds As Long = Integer.Parse(Mid(MyTimeCode, 1, 2)) * 3600 * MyMilliseconds
            Dim MyMinuteSeconds As Long = Integer.Parse(Mid(MyTimeCode, 4, 2)) * 60 * MyMilliseconds
            Dim MySeconds As Long = Integer.Parse(Mid(MyTimeCode, 7, 2)) * MyMilliseconds
            Dim MyMilliSecondsPart As Long

            If MyTimeCode.Length = 12 Then
                MyMilliSecondsPart = Integer.Parse(Mid(MyTimeCode, 10, 3))
            Else
                MyMilliSecondsPart = 0
            End If

            MyLength = MyHourSeconds + MyMinuteSeconds + MySeconds + MyMilliSecondsPart

        Else

            MyLength = 0

        End If

        Return MyLength

    End Function

    ''' <summary>
    ''' Dynamic-programming edit distance. d(i, j) holds the number of single-character inserts,
    ''' deletes or substitutions needed to turn the first i characters of s into the first j
    ''' characters of t, so d(n, m) is the answer. For example, "cat" to "cut" is 1 and "kitten" to
    ''' "sitting" is 3. Time and memory grow with n * m, and neither argument may be Nothing.
    ''' </summary>
    Public Function Levenshtein_distance(ByVal s As String, ByVal t As String) As Integer

        '' This algorithm is how we figure out relevancy, and particularly alphabetical relevancy (does it match)
        '' Compute the edit distance between the two given strings

        Dim n As Integer = s.Length
        Dim m As Integer = t.Length
        Dim i, j As Integer
        ' VB array bounds are upper indexes, so this array is (n+1) by (m+1). That leaves row 0
        ' and column 0 for the empty-prefix cases.
        Dim d(n, m) As Integer
        Dim cost As Integer
        Dim s_i, t_j As String
        '  Step 1:  Check for empty string.

        If (n = 0) Then

            Return m

        End If

        If (m = 0) Then

            Return n

        End If

        '  Step 2:  Initialize index.
        For i = 0 To n

            ' Turning i characters into an empty string takes i deletions. The next loop likewise
            ' fills row 0 with j insertions.
            d(i, 0) = i

        Next

        For j = 0 To m

            d(0, j) = j

        Next

        '  Step 3:  Analyze rows in substring.
        For i = 1 To n

            s_i = s.Substring(i - 1, 1)

            ' Step 4:  Analyze columns in substring.
            For j = 1 To m

                t_j = t.Substring(j - 1, 1)
                '  Step 5:  Determine Cost
                If (s_i = t_j) Then

                    cost = 0

                Else

                    cost = 1

                End If

                '  Step 6:  The value in cell d[i,j] is the minimum of:
                '        (1) The value immediately to the left plus 1.
                '        (2) The cell immediately above plus 1.
                '        (3) The cell diagonally above and to the left plus the cost.  Use the value that has already been set
                d(i, j) = Math.Min(Math.Min(d(i - 1, j) + 1, d(i, j - 1) + 1), d(i - 1, j - 1) + cost)

            Next

        Next

        '  Step 7:  Compare then return Levenshtein distance (number of edits to get from one string to another)

        Return d(n, m)

    End Function

    ''' <summary>
    ''' Reduces an HTML page to plain text. It drops head and script blocks, decodes a fixed list of
    ''' named entities, and puts a line break before each br and p tag. It then strips every
    ''' remaining tag. Example: "&lt;p class=x&gt;Hi&lt;/p&gt;&lt;br&gt;There" becomes CRLF, "Hi",
    ''' CRLF, "There". Entities not in the list, such as numeric ones, are left as written.
    ''' </summary>
    Public Function HTMLToText(ByVal HTMLCodeStr As String) As String

        'Declarations
        Dim ReturnTextStr As String = HTMLCodeStr

        ReturnTextStr = ReturnTextStr.Replace(vbLf, " ")
        ReturnTextStr = ReturnTextStr.Replace(vbTab, " ")
        ReturnTextStr = System.Text.RegularExpressions.Regex.Replace(ReturnTextStr, "\s+", " ")

        ' Singleline lets . span line breaks, and the lazy .*? stops at the first closing tag.
        ' Each block is therefore removed on its own, without swallowing the content between two
        ' blocks.
        ReturnTextStr = Regex.Replace(ReturnTextStr, "<head.*?</head>", "", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
        ReturnTextStr = Regex.Replace(ReturnTextStr, "<script.*?</script>", "", RegexOptions.Singleline Or RegexOptions.IgnoreCase)

        'Replace Special Characters
        Dim arrStrReplace() As String = {"&nbsp;", "&amp;", "&quot;", "&lt;", "&gt;", "&reg;", "&copy;", "&bull;", "&trade;"}
        ' Paired by index with arrStrReplace, so both arrays must keep the same length and order.
        Dim arrStrToReplaceWith() As String = {" ", "&", """", "<", ">", "®", "©", "•", "™"}

        Dim intLoop As Integer = 0

        ' Breaks go in before tag stripping because the tags that mark them are about to vanish.
        ' These matches are case-sensitive, so "<BR>" gets no break.
        ReturnTextStr = ReturnTextStr.Replace("<br>", vbCrLf & "<br>")
        ReturnTextStr = ReturnTextStr.Replace("<br ", vbCrLf & "<br ")
        ReturnTextStr = ReturnTextStr.Replace("<p ", vbCrLf & "<p ")
        ReturnTextStr = ReturnTextStr.Replace("<p>", vbCrLf & "<p>")

        ' Removes everything from each "<" to the next ">", including the br and p tags just
        ' marked.
        ReturnTextStr = Regex.Replace(ReturnTextStr, "<[^>]*>", "")

        For intLoop = 0 To arrStrReplace.Length - 1

            ReturnTextStr = ReturnTextStr.Replace(arrStrReplace(intLoop), arrStrToReplaceWith(intLoop))

        Next

        'Return result
        Return ReturnTextStr

    End Function

    ''' <summary>
    ''' The base query does nothing and leaves the records unchanged. For the rest of this class to
    ''' have anything to work on, an override must take its inputs from _SearchParameters, add
    ''' results with AddMetadataRecord, and set _FoundMetadata.
    ''' </summary>
    Public Overridable Sub PerformQuery()

        '' This function takes whatever parameters it needs through the search parameters collection instead of as arguments, then performs the search - the results being a list of name/value pairs entitled the MetadataRecords, within the records should be whatever metadata names as standardized by this code (some metadata names may/will be unique between different providers).  The result list should be capable of allowing for multiple results on a specific search, not on just one result.

        '' Specifically, the implementations of PerformQuery will be highly specific to the metadata provider being queried - be very specific in commenting about the actions required to parses the information being provided.  It may be a separate database, an RSS feed, an XML feed, or an HTML webpage - use all means necessary.

    End Sub

    '' calculate relevancy percentage based upon matching the search terms.  Ensure that all the metadata sought is present by setting it at 0 if a metadata name is missing.  Utilize the Levenshtein algorithm.

End Class
