' Checks MetadataProvider on its own, with no window: relevancy scoring of stored records and HTML
' to text conversion.
Imports System.Collections.Specialized
Imports Xunit

Public Class MetadataProviderTests

    <Fact>
    Public Sub CalculateRelevancyScoresTitlesByEditDistance()
        Dim provider As New ChapterAndVerse.MetadataProvider()
        provider.AddMetadataRecord(New NameValueCollection From {{"Title", "Chapter 10"}})
        provider.AddMetadataRecord(New NameValueCollection From {{"Author", "Nobody"}})
        ' "Chapter 1" is one insertion away from "Chapter 10", scored 90. A record without a Title
        ' scores 0.
        provider.CalculateRelevancy("Chapter 1", "", "")
        Assert.Equal("90", provider.GetMetadataRecords(0)("Relevancy"))
        Assert.Equal("0", provider.GetMetadataRecords(1)("Relevancy"))
    End Sub

    <Fact>
    Public Sub HTMLToTextCollapsesWhitespaceBreaksParagraphsAndKeepsEscapedBrackets()
        Dim provider As New ChapterAndVerse.MetadataProvider()
        ' Whitespace runs collapse to one space, each paragraph starts a new line, and escaped
        ' brackets are decoded.
        Assert.Equal(vbCrLf & "Science Fiction " & vbCrLf & "1 < 2 > 0", provider.HTMLToText("<p>Science" & vbLf & vbTab & " Fiction</p>" & vbLf & "<p>1 &lt; 2 &gt; 0</p>"))
    End Sub

End Class
