Imports System.IO

Public Class WMA_Info
    ' some guids used to decide whether file is WMA or not
    Dim stream As FileStream
    ''' <summary>
    ''' The reader is shared by every private helper: IsWMA creates it and closes it, so the helpers
    ''' only work while an IsWMA call holds the file open.
    ''' </summary>
    Dim br As BinaryReader

    ''' <summary>
    ''' Compared against the first GUID read from the file; any other value makes IsWMA return
    ''' False.
    ''' </summary>
    Dim hdrGUID As Guid = New Guid("75B22630-668E-11CF-A6D9-00AA0062CE6C")
    Dim AudioGUID As Guid
    ''' <summary>
    ''' Each header object's GUID is compared with this one, and the first match is treated as the
    ''' codec list.
    ''' </summary>
    Dim CodecListGUID As Guid = New Guid("86D15240-311D-11D0-A3A4-00A0C90348F6")
    ''' <summary>
    ''' Returns True if a file is a Windows Media Audio file
    ''' </summary>
    ''' <param name="MyFile">The file we're checking</param>
    ''' <param name="MyCodecName">The codec used, per any available metadata</param>
    ''' <returns>True if the file is likely to be a WMA, false otherwise</returns> 
    Public Function IsWMA(ByVal MyFile As String, ByRef MyCodecName As String) As Boolean
        Dim FileGUID As Guid
        Dim PeekGUID As String
        Dim pos As Long
        Dim IsWMAFile As Boolean = False
        ' This stays "Unknown" unless a codec list object is found and an audio codec entry is
        ' read from it.
        MyCodecName = "Unknown"

        Try
            stream = New FileStream(MyFile, FileMode.Open, FileAccess.Read)
            br = New BinaryReader(stream)
        Catch ex As Exception
            ' Any failure to open the file, such as a missing, locked or unreadable path, returns
            ' False and leaves the codec name as "Unknown".
            Return False
        End Try

        Try
            ' read in the first GUID in the file
            If readGUID(FileGUID) Then
                If FileGUID <> hdrGUID Then
                    Return False
                End If
            Else
                Return False
            End If
            ' skip over 
            '    int64 file size
            '    int32 number of header objects
            '    byte[2] reserved, must be 0x01 0x02
            br.ReadInt64()
            br.ReadInt32()

            br.ReadBytes(2)
            IsWMAFile = False
            ' Each pass reads one object's 16-byte GUID and 8-byte size, and the loop ends once fewer
            ' than 16 bytes remain.
            Do While readGUID(FileGUID)
                PeekGUID = FileGUID.ToString()
                ' read in the length of the block
                pos = br.ReadInt64()
                ' The stored size includes the GUID and size fields, so anything below 24 cannot be
                ' valid, and a size larger than the remaining bytes stops the scan instead of seeking
                ' past the end.
                If pos < 24 OrElse pos > stream.Length - br.BaseStream.Position Then
                    Exit Do
                End If
                If FileGUID = CodecListGUID Then
                    ' Finding the codec list marks the file as WMA even if no audio codec name can be
                    ' read from it.
                    IsWMAFile = True
                    MyCodecName = GetAudioCodecName()
                    Exit Do
                Else
                    ' skip to the end of the block, allowing for the
                    ' 16-byte GUID and 8-byte length we just read
                    pos = pos - 24
                    ' For example, a block size of 100 moves the stream 76 bytes past the size field,
                    ' to the next object's GUID.
                    br.BaseStream.Position += pos
                End If
            Loop
            Return IsWMAFile
        Finally
            br.Close()
            stream.Dispose()
        End Try
    End Function


#Region "Private Functions"
    ' Reads the specified number of characters (including the
    '   terminating character) and returns them as a string.
    Private Function readUnicodeString(ByVal len As Short) As String
        ' read in the character data
        Dim ch As Char() = New Char(len - 2) {}
        ' This reads len-1 UTF-16 code units, and the last unit counted in len is the terminator,
        ' read below; for example, len 5 gives four characters.
        For i = 0 To len - 2
            Dim s As Short = br.ReadInt16()

            ' convert into characters
            ch(i) = ChrW(s)
        Next

        ' terminating value
        Dim val As Short = br.ReadInt16()

        Return New String(ch)
    End Function
    ' Reads a string from the file.  The string consists of
    '   a short to indicate the length in bytes        
    '   and a byte[length] with the characters
    Private Function readUnicodeString() As String
        Dim len1 As Short = br.ReadInt16()
        ' The byte count is halved into a character count, so 10 bytes becomes 5 characters
        ' including the terminator.
        Dim len2 As Short = len1 / 2
        Return readUnicodeString(len2)
    End Function
    ' Reads the codec type
    Private Function GetAudioCodecName() As String
        Dim InfoGUID As Guid
        Dim CodecName As String
        Dim codecDescr As [String]
        Dim CodecInfo As [String] = "Unknown"
        Try
            ' The GUID at the start of the codec list body is read only to advance the stream and
            ' is not checked.
            readGUID(InfoGUID)

            ' get the number of codecs
            '     read in the number of codecs stored in this chunk
            Dim numCodecs As Integer = br.ReadInt32()

            ' A count of zero or less runs no iterations, and the function returns "Unknown".
            For i As Integer = 1 To numCodecs
                ' read in the codec type      0x0001 for video codec
                '                           0x0002 for audio codec
                '                           0xffff for unknown codec
                Dim codecType As Short = br.ReadInt16()

                ' read in the codec name (a string), which starts with the
                ' number of characters that it fills up
                Dim codecNameLen As Short = br.ReadInt16()
                CodecName = readUnicodeString(codecNameLen)

                ' Only the first audio entry is reported, and other entries are skipped over.
                If codecType = &H2 Then
                    ' audio codec found
                    If CodecName.Contains("Windows Media Audio") Then
                        ' Any name containing this phrase is shortened to "WMA"; other audio
                        ' codecs are returned by name.
                        Return "WMA"
                    Else
                        Return CodecName
                    End If

                End If

                ' read in the codec description (a string), which starts with the
                ' number of characters that it fills up
                Dim codecDescripLen As Short = br.ReadInt16()
                ' The description and info bytes are read only so that the next entry starts at
                ' the right position.
                codecDescr = readUnicodeString(codecDescripLen)
                ' read in the number of information bytes (a WORD)
                Dim infoLength As Short = br.ReadInt16()

                ' read in the specified number of bytes
                Dim info As Byte() = br.ReadBytes(infoLength)
            Next
        Catch
            ' A read past the end of the stream or a bad length ends up here and gives "Unknown".
            CodecInfo = "Unknown"
        End Try

        Return CodecInfo
    End Function
    ' Reads in the GUID **DO NOT** extend to 24 bytes!
    Private Function readGUID(ByRef val As Guid) As Boolean
        ' Returns False without moving the stream when fewer than 16 bytes remain.
        If br.BaseStream.Position + 16 > br.BaseStream.Length Then Return False
        Dim a As Integer = br.ReadInt32()
        Dim b As Short = br.ReadInt16()
        Dim c As Short = br.ReadInt16()
        Dim d0 As Byte = br.ReadByte()
        Dim d1 As Byte = br.ReadByte()
        Dim d2 As Byte = br.ReadByte()
        Dim d3 As Byte = br.ReadByte()
        Dim d4 As Byte = br.ReadByte()
        Dim d5 As Byte = br.ReadByte()
        Dim d6 As Byte = br.ReadByte()
        Dim d7 As Byte = br.ReadByte()
        ' BinaryReader reads the first three fields little-endian and the last eight bytes in file
        ' order, which matches the Guid constructor's field layout.
        val = New Guid(a, b, c, d0, d1, d2, d3, d4, d5, d6, d7)
        Return True
    End Function
#End Region
End Class
