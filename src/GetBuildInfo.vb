Public Class GetBuildInfo

    ' Retrieve the assembly linker timestamp, converted from UTC to local time
    Public Shared Function RetrieveLinkerTimestamp(ByVal filePath As String) As System.DateTime

        ' 60 (0x3C) is where the PE format stores the file offset of the PE header; the linker
        ' timestamp sits 8 bytes past that header's start.
        Const PeHeaderOffset As Integer = 60
        Const LinkerTimestampOffset As Integer = 8

        Dim arrayHeaders(2047) As Byte
        Dim stream As System.IO.Stream = Nothing
        Dim intHeaderOffset As Integer
        Dim intSecondsSince1970 As Integer
        Dim genDateTime As System.DateTime

        Try
            stream = New System.IO.FileStream(filePath, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            ' Only the first 2048 bytes are read, so the header offset plus 12 must fall inside
            ' them, or ToInt32 throws.
            stream.Read(arrayHeaders, 0, 2048)
        Finally
            If Not stream Is Nothing Then
                stream.Close()
            End If
        End Try

        intHeaderOffset = System.BitConverter.ToInt32(arrayHeaders, PeHeaderOffset)
        ' Example: if the value at offset 60 is 128, the timestamp is read from bytes 136 to 139.
        intSecondsSince1970 = System.BitConverter.ToInt32(arrayHeaders, intHeaderOffset + LinkerTimestampOffset)
        genDateTime = New DateTime(1970, 1, 1, 0, 0, 0)

        genDateTime = genDateTime.AddSeconds(intSecondsSince1970)
        ' The timestamp counts seconds since 1970 UTC. The current zone's UTC offset is added as
        ' hours, including fractions, so a +5:30 zone adds 5.5.
        genDateTime = genDateTime.AddHours(System.TimeZone.CurrentTimeZone.GetUtcOffset(genDateTime).TotalHours)

        Return genDateTime

    End Function
End Class
