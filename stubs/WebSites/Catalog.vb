' Part of the book-site stand-in (stubs/WebSites, see Program.vb): the audiobook catalog that the
' Audible and OverDrive stand-in pages search, read from catalog.xml. Not any real catalog.
Imports System.Text.RegularExpressions
Imports System.Xml

''' <summary>
''' One audiobook of catalog.xml. Length is "hh:mm:ss"; Formats are OverDrive format IDs.
''' </summary>
Public Class Book
    Public Asin As String
    Public OverDriveId As String
    Public Formats As New List(Of String)
    Public Title As String
    Public Version As String
    Public Authors As New List(Of String)
    Public Narrators As New List(Of String)
    Public Series As String
    Public SeriesBook As String
    Public Length As String
    Public Released As Date
    Public Categories As New List(Of String)
    Public Publisher As String
    Public Description As String
    Public Cover As String

    ''' <summary>
    ''' Every word a keyword search may hit: title, version, authors, narrators, series, ASIN.
    ''' </summary>
    Public Function AllText() As String
        Return String.Join(" ", {Title, Version, String.Join(" ", Authors), String.Join(" ", Narrators), Series, Asin, OverDriveId})
    End Function
End Class

Public Module Catalog

    Public Books As New List(Of Book)

    Public Sub Load(ByVal FileName As String)
        Dim Doc As New XmlDocument
        Doc.Load(FileName)
        For Each Node As XmlNode In Doc.SelectNodes("/catalog/book")
            Dim B As New Book
            B.Asin = Node("asin").InnerText.Trim
            B.OverDriveId = Node("overdriveId").InnerText.Trim.ToUpperInvariant
            B.Formats.AddRange(Node("formats").InnerText.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries))
            B.Title = Node("title").InnerText.Trim
            B.Version = Node("version").InnerText.Trim
            For Each A As XmlNode In Node.SelectNodes("author")
                B.Authors.Add(A.InnerText.Trim)
            Next
            For Each N As XmlNode In Node.SelectNodes("narrator")
                B.Narrators.Add(N.InnerText.Trim)
            Next
            B.Series = Node("series").InnerText.Trim
            B.SeriesBook = Node("seriesBook").InnerText.Trim
            B.Length = Node("length").InnerText.Trim
            B.Released = Date.ParseExact(Node("released").InnerText.Trim, "yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
            For Each C As XmlNode In Node.SelectNodes("category")
                B.Categories.Add(C.InnerText.Trim)
            Next
            B.Publisher = Node("publisher").InnerText.Trim
            B.Description = Node("description").InnerText.Trim
            B.Cover = Node("cover").InnerText.Trim
            Books.Add(B)
        Next
    End Sub

    Public Function ByAsin(ByVal Asin As String) As Book
        Return Books.Find(Function(B) String.Equals(B.Asin, Asin, StringComparison.OrdinalIgnoreCase))
    End Function

    Public Function ByOverDriveId(ByVal Id As String) As Book
        If Id Is Nothing Then Return Nothing
        Id = Id.Trim("{"c, "}"c, " "c)
        Return Books.Find(Function(B) String.Equals(B.OverDriveId, Id, StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>
    ''' Lower-case words of a text, split at anything but letters and digits.
    ''' </summary>
    Public Function Words(ByVal Text As String) As List(Of String)
        Dim Result As New List(Of String)
        If Text Is Nothing Then Return Result
        For Each W As String In Regex.Split(Text.ToLowerInvariant, "[^a-z0-9]+")
            If W <> "" Then Result.Add(W)
        Next
        Return Result
    End Function

    ''' <summary>
    ''' True when every word of Query is a word of Target (an empty query matches anything).
    ''' </summary>
    Public Function HasAllWords(ByVal Target As String, ByVal Query As String) As Boolean
        Dim TargetWords As List(Of String) = Words(Target)
        Return Words(Query).TrueForAll(Function(W) TargetWords.Contains(W))
    End Function

    ''' <summary>
    ''' Books matching all the given fields (title, author, narrator, publisher, keywords); a field
    ''' left empty is not checked, and a query with every field empty finds nothing.
    ''' </summary>
    Public Function Search(ByVal Title As String, ByVal Author As String, ByVal Narrator As String, ByVal Publisher As String, ByVal Keywords As String) As List(Of Book)
        If Words(Title & " " & Author & " " & Narrator & " " & Publisher & " " & Keywords).Count = 0 Then Return New List(Of Book)
        Return Books.FindAll(Function(B) HasAllWords(B.Title & " " & B.Series, Title) AndAlso _
            HasAllWords(String.Join(" ", B.Authors), Author) AndAlso _
            HasAllWords(String.Join(" ", B.Narrators), Narrator) AndAlso _
            HasAllWords(B.Publisher, Publisher) AndAlso _
            HasAllWords(B.AllText, Keywords))
    End Function

End Module
