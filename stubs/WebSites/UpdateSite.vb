' Part of the web stand-in (stubs/WebSites, see Program.vb): the update site's version.xml, built
' from a releases list (releases.txt, or the file given with --versions). Not the real update site.
Imports System.IO
Imports System.Text

Public Module UpdateSite

    ''' <summary>
    ''' Reads "main.secondary.build.revision|message" lines ('#' starts a comment) and writes them
    ''' as &lt;versions&gt; entries sorted oldest first, so the newest release is the last entry,
    ''' the one the program compares with its own version. The file is read on every request.
    ''' </summary>
    Public Function VersionXml(ByVal FileName As String) As String
        Dim Releases As New List(Of KeyValuePair(Of Version, String))
        For Each Line As String In File.ReadAllLines(FileName)
            If Line.Trim = "" OrElse Line.TrimStart.StartsWith("#") Then Continue For
            Dim Bar As Integer = Line.IndexOf("|"c)
            Dim Number As String = If(Bar < 0, Line, Line.Substring(0, Bar)).Trim
            Dim Message As String = If(Bar < 0, "", Line.Substring(Bar + 1).Trim)
            Releases.Add(New KeyValuePair(Of Version, String)(Version.Parse(Number), Message))
        Next
        Releases.Sort(Function(A, B) A.Key.CompareTo(B.Key))

        Dim Xml As New StringBuilder
        Xml.AppendLine("<?xml version=""1.0"" encoding=""us-ascii""?>")
        Xml.AppendLine("<versions>")
        For Each Release As KeyValuePair(Of Version, String) In Releases
            Dim V As Version = Release.Key
            Xml.AppendLine("  <version>")
            Xml.AppendLine("    <main>" & V.Major & "</main>")
            Xml.AppendLine("    <secondary>" & V.Minor & "</secondary>")
            Xml.AppendLine("    <build>" & Math.Max(0, V.Build) & "</build>")
            Xml.AppendLine("    <revision>" & Math.Max(0, V.Revision) & "</revision>")
            Xml.AppendLine("    <message>" & Security.SecurityElement.Escape(Release.Value) & "</message>")
            Xml.AppendLine("  </version>")
        Next
        Xml.AppendLine("</versions>")
        Return Xml.ToString
    End Function

End Module
