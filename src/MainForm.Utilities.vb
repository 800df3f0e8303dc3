Option Strict Off
Option Explicit On

Imports System.Xml
Imports System
Imports System.IO
Imports System.Net
Imports System.Security.AccessControl
Imports System.Text

Partial Public Class MainForm
	Inherits System.Windows.Forms.Form
	
	
	''' <summary>
	''' Lists every access rule on the directory, including inherited ones, by account name, and
	''' shows the list in a message box. The result is True when an Allow rule for the current user
	''' or one of the user's groups carries FullControl or WriteData, and no Deny rule for them
	''' carries WriteData.
	''' </summary>
	Private Function HavePermissionsToDirectory(ByVal FullPathName As String) As Boolean
		
        Dim dsec As System.IO.DirectoryInfo
		Dim ds As System.Security.AccessControl.DirectorySecurity
        Dim AcRule As System.Security.AccessControl.AccessRule
        Dim FSR As System.Security.AccessControl.FileSystemAccessRule
		Dim rules As System.Security.AccessControl.AuthorizationRuleCollection
		Dim MyRes As String
		Dim MyPrincipal As System.Security.Principal.WindowsPrincipal
		Dim Applies As Boolean
		Dim Denied As Boolean = False
		
		MyRes = ""
		HavePermissionsToDirectory = False
		
		Try
            dsec = New System.IO.DirectoryInfo(FullPathName)
            ds = dsec.GetAccessControl
			rules = ds.GetAccessRules(True, True, Type.GetType("System.Security.Principal.NTAccount"))
			MyPrincipal = New System.Security.Principal.WindowsPrincipal(System.Security.Principal.WindowsIdentity.GetCurrent)
			For Each AcRule In rules
                ' With Option Strict Off this is an implicit cast. Directory rules are
                ' FileSystemAccessRule objects, so the FileSystemRights checks below can read
                ' them.
                FSR = AcRule
				MyRes = MyRes & FSR.IdentityReference.Value & vbCrLf
				MyRes = MyRes & "Access Control Type: "
				MyRes = MyRes & IIf(FSR.AccessControlType = AccessControlType.Allow, "Allow", "Deny") & vbCrLf
				' Only the rules for the current user or one of the user's groups count.
				Applies = MyPrincipal.IsInRole(CType(FSR.IdentityReference.Translate(GetType(System.Security.Principal.SecurityIdentifier)), System.Security.Principal.SecurityIdentifier))
                ' Each test masks the rule's rights with one flag. FullControl is a combination of
                ' many bits, so it matches only when all of them are present.
                If (FSR.FileSystemRights And FileSystemRights.FullControl) = FileSystemRights.FullControl Then
                    MyRes = MyRes & "FullControl" & vbCrLf
                    If Applies And FSR.AccessControlType = AccessControlType.Allow Then HavePermissionsToDirectory = True
                End If
                If (FSR.FileSystemRights And FileSystemRights.ReadData) = FileSystemRights.ReadData Then
                    MyRes = MyRes & "ReadData" & vbCrLf
                End If
                If (FSR.FileSystemRights And FileSystemRights.WriteData) = FileSystemRights.WriteData Then
                    MyRes = MyRes & "WriteData" & vbCrLf
                    If Applies And FSR.AccessControlType = AccessControlType.Allow Then HavePermissionsToDirectory = True
                    If Applies And FSR.AccessControlType = AccessControlType.Deny Then Denied = True
                End If
                ' FileSystemRights.ListDirectory has the same bit value as ReadData, so this test
                ' reports ListDirectory whenever ReadData is set.
                If (FSR.FileSystemRights And FileSystemRights.ReadData) = FileSystemRights.ReadData Then
                    MyRes = MyRes & "ListDirectory" & vbCrLf
                End If
                If (FSR.FileSystemRights And FileSystemRights.ExecuteFile) = FileSystemRights.ExecuteFile Then
                    MyRes = MyRes & "ExecuteFile" & vbCrLf
                End If
            Next
            ' A Deny rule takes precedence over any Allow rule.
            If Denied Then HavePermissionsToDirectory = False
        Catch
            ' Any failure, such as a missing path or access denied while reading the ACL, gives
            ' False. The message box then shows only "Error".
            HavePermissionsToDirectory = False
            MyRes = "Error"
        End Try
		
		MessageBoxEx.MyMsgBox(MyRes, MsgBoxStyle.Exclamation, "Permissions")
	End Function
	
	''' <summary>
	''' Returns True when a code-access demand for write permission on the path succeeds and a file
	''' can be created in the directory. A SecurityException, an access refusal or an I/O error gives
	''' False. A malformed path makes the FileIOPermission constructor throw before the Try, and that
	''' error reaches the caller.
	''' </summary>
	Private Function CanWriteToDirectory(ByVal FullPath As String) As Boolean
		Dim ss As System.Security.Permissions.FileIOPermission
		
        ss = New System.Security.Permissions.FileIOPermission(System.Security.Permissions.FileIOPermissionAccess.Write, FullPath)
		CanWriteToDirectory = False
		
		Try 
			ss.Demand()
			' A full-trust program passes every demand, so a file that deletes itself on close tests
			' the directory's own rights.
			IO.File.Create(IO.Path.Combine(FullPath, IO.Path.GetRandomFileName), 1, IO.FileOptions.DeleteOnClose).Close()
			CanWriteToDirectory = True
		Catch ex As Security.SecurityException
			Console.WriteLine(ex.Message)
		Catch ex As Exception When TypeOf ex Is UnauthorizedAccessException OrElse TypeOf ex Is IO.IOException
			Console.WriteLine(ex.Message)
		End Try
	End Function
	
	''' <summary>
	''' Encodes the string as UTF-16, converts the bytes to ASCII and decodes them back.
	''' Encoding.ASCII replaces every character above 127 with "?", so "café" becomes "caf?".
	''' </summary>
	Private Function UnicodetoAscii(ByVal InString As String) As String
		Dim ascii As System.Text.Encoding
		Dim unicode As System.Text.Encoding
		Dim unicodeBytes() As Byte
		Dim asciiBytes() As Byte
		Dim asciiChars() As Char
		
		ascii = System.Text.Encoding.ASCII
		unicode = System.Text.Encoding.Unicode
		unicodeBytes = unicode.GetBytes(InString)
		asciiBytes = System.Text.Encoding.Convert(unicode, ascii, unicodeBytes)
		
		ReDim asciiChars(ascii.GetCharCount(asciiBytes, 0, asciiBytes.Length) - 1)
		
		ascii.GetChars(asciiBytes, 0, asciiBytes.Length, asciiChars, 0)
		
		UnicodetoAscii = New String(asciiChars)
	End Function
	
	''' <summary>
	''' Same round trip as UnicodetoAscii, but through Encoding.Default, the system ANSI code page.
	''' Characters that code page can represent survive. The others become that encoding's
	''' replacement character.
	''' </summary>
	Private Function UnicodetoAnsi(ByVal InString As String) As String
		Dim ascii As System.Text.Encoding
		Dim unicode As System.Text.Encoding
		Dim unicodeBytes() As Byte
		Dim asciiBytes() As Byte
		Dim asciiChars() As Char
		
		ascii = System.Text.Encoding.Default
		unicode = System.Text.Encoding.Unicode
		unicodeBytes = unicode.GetBytes(InString)
		asciiBytes = System.Text.Encoding.Convert(unicode, ascii, unicodeBytes)
		
		ReDim asciiChars(ascii.GetCharCount(asciiBytes, 0, asciiBytes.Length) - 1)
		
		ascii.GetChars(asciiBytes, 0, asciiBytes.Length, asciiChars, 0)
		
		UnicodetoAnsi = New String(asciiChars)
	End Function
	
	''' <summary>
	''' Converts the UTF-16 bytes to UTF-8 and decodes them straight back as UTF-8. Well-formed text
	''' therefore comes out with the same characters it went in with.
	''' </summary>
	Private Function UnicodetoUTF8(ByVal InString As String) As String
		Dim utf8 As System.Text.Encoding
		Dim unicode As System.Text.Encoding
		Dim unicodeBytes() As Byte
		Dim utf8Bytes() As Byte
		Dim utf8Chars() As Char
		
		utf8 = System.Text.Encoding.UTF8
		unicode = System.Text.Encoding.Unicode
		unicodeBytes = unicode.GetBytes(InString)
		utf8Bytes = System.Text.Encoding.Convert(unicode, utf8, unicodeBytes)
		
		ReDim utf8Chars(utf8.GetCharCount(utf8Bytes, 0, utf8Bytes.Length) - 1)
		
		utf8.GetChars(utf8Bytes, 0, utf8Bytes.Length, utf8Chars, 0)
		
		UnicodetoUTF8 = New String(utf8Chars)
	End Function
	
	''' <summary>
	''' Reads a zero-terminated string from unmanaged memory and picks a decoder from the first two
	''' bytes. FF FE means UTF-16 little-endian, FE FF means UTF-16 big-endian, and anything else is
	''' UTF-8. A zero or negative pointer, an empty string or any exception yields "".
	''' </summary>
	Public Function PointerToString(ByVal lpStringA As Int64) As String
		Dim MyStr As String
		Dim MyBuffer() As Byte
		Dim ByteSize As Integer = 0
		
		MyStr = ""
		Try
			If lpStringA > 0 Then
				' lstrlenA stops at the first zero byte. A UTF-16 string such as FF FE 41 00
				' therefore measures as 3 bytes, and only those 3 bytes are copied and decoded.
				ByteSize = lstrlenA(CType(lpStringA, IntPtr))
				If ByteSize > 0 Then
					ReDim MyBuffer(ByteSize - 1)
					Runtime.InteropServices.Marshal.Copy(CType(lpStringA, IntPtr), MyBuffer, 0, ByteSize)
					' Byte-order-mark detection runs only when more than two bytes were copied.
					' Buffers of one or two bytes always go through the UTF-8 decoder.
					If MyBuffer.Length > 2 Then
						If MyBuffer(0) = 255 And MyBuffer(1) = 254 Then
                            MyStr = UTF16LEByteArrayToStr(MyBuffer)
						ElseIf MyBuffer(0) = 254 And MyBuffer(1) = 255 Then
                            MyStr = UTF16BEByteArrayToStr(MyBuffer)
						Else
                            MyStr = UTF8ByteArrayToStr(MyBuffer)
						End If
					Else
                        MyStr = UTF8ByteArrayToStr(MyBuffer)
					End If
				End If
			End If
		Catch
			MyStr = ""
		End Try
		
        PointerToString = MyStr
		
	End Function
	
	''' <summary>
	''' Measures the string up to its terminating null, in bytes, or in UTF-16 code units when it
	''' starts with a byte-order mark, copies only those bytes, then chooses a decoder by the same
	''' byte-order-mark test as PointerToString.
	''' </summary>
	Public Function ChapterTitlePtrToString(ByVal lpStringA As Int64) As String
		Dim MyStr As String
		Dim MyBuffer() As Byte
		Dim ByteSize As Integer
		
		MyStr = ""
		Try
			If lpStringA > 0 Then
				ByteSize = lstrlenA(CType(lpStringA, IntPtr))
				' A UTF-16 title has zero bytes inside it, so after its byte-order mark it is measured
				' in 16-bit units up to its two-byte null.
				ReDim MyBuffer(1)
				If ByteSize >= 2 Then
					Runtime.InteropServices.Marshal.Copy(CType(lpStringA, IntPtr), MyBuffer, 0, 2)
					If (MyBuffer(0) = 255 And MyBuffer(1) = 254) Or (MyBuffer(0) = 254 And MyBuffer(1) = 255) Then ByteSize = lstrlenW(CType(lpStringA, IntPtr)) * 2
				End If
				ReDim MyBuffer(ByteSize - 1)
				Runtime.InteropServices.Marshal.Copy(CType(lpStringA, IntPtr), MyBuffer, 0, ByteSize)
				If MyBuffer.Length > 1 AndAlso (MyBuffer(0) = 255 And MyBuffer(1) = 254) Then
                    MyStr = UTF16LEByteArrayToStr(MyBuffer)
				ElseIf MyBuffer.Length > 1 AndAlso (MyBuffer(0) = 254 And MyBuffer(1) = 255) Then
                    MyStr = UTF16BEByteArrayToStr(MyBuffer)
				Else
                    MyStr = UTF8ByteArrayToStr(MyBuffer)
				End If
			End If
		Catch ex As Exception
			MyStr = ""
		End Try
		
		ChapterTitlePtrToString = MyStr
		
	End Function
	'    Quick Time returns utf8 toolbox of useless character sets not fond of letting VB6 deal with utf8.  UHG!
	Private Function SpecialUTF8toUnicode(ByVal InString As String) As String
		Dim utf8 As System.Text.Encoding
		Dim unicode As System.Text.Encoding
		Dim unicodeBytes() As Byte
        Dim unicodeChars() As Byte
		Dim N As Integer
        Dim MyByte As Byte

        utf8 = System.Text.Encoding.UTF8
        unicode = System.Text.Encoding.Unicode
		unicodeBytes = unicode.GetBytes(InString)

        ' The byte count is always even, so this sizes the array to exactly one byte per UTF-16
        ' code unit. An empty input gives an upper bound of -1, which is an empty array, and the
        ' function returns "".
        ReDim unicodeChars(Int((unicodeBytes.Length / 2) - 1))

        N = 0
        For Each MyByte In unicodeBytes
            ' Even positions hold the low byte of each little-endian code unit. N / 2 maps each
            ' one to its character index, for example N = 6 to index 3.
            If N Mod 2 = 0 Then
                unicodeChars(Int(N / 2)) = MyByte
            End If
            N = N + 1
        Next

        SpecialUTF8toUnicode = Encoding.Unicode.GetString(System.Text.Encoding.Convert(Encoding.UTF8, Encoding.Unicode, unicodeChars))
    End Function
	
    ''' <summary>
    ''' Encodes the string to UTF-8, converts those bytes to UTF-16 and decodes them. The result
    ''' holds the same text as the input, because the bytes were produced from it.
    ''' </summary>
    Private Function UTF8toUnicode(ByVal MyUTF8 As String) As String
        UTF8toUnicode = Encoding.Unicode.GetString(System.Text.Encoding.Convert(Encoding.UTF8, Encoding.Unicode, Encoding.UTF8.GetBytes(MyUTF8)))
	End Function
	
	''' <summary>
	''' Keeps only the characters whose Unicode code point (AscW) is 127 or below. The characters
	''' that are removed are gathered in AstralStr, which is never returned.
	''' </summary>
	Private Function StripChars(ByVal Str2clean As String) As String
		Dim i As Long
		Dim MaxStringLength As Long
		Dim MyChar As String
		Dim R As Integer
		Dim CleanStr As String
		Dim AstralStr As String
		
		CleanStr = ""
        MaxStringLength = Len(Str2clean)
		AstralStr = ""
		For i = 1 To MaxStringLength
			MyChar = Mid(Str2clean, i, 1)
			R = AscW(MyChar)
			If R > 127 Then
				AstralStr = AstralStr & MyChar
			Else
				CleanStr = CleanStr & MyChar
			End If
		Next 
		
		StripChars = CleanStr
	End Function
	
	''' <summary>
	''' Scans the characters with the same AscW test as StripChars and stops at the first one above
	''' 127. An empty string returns True.
	''' </summary>
	Private Function IsOnlyAscii(ByVal InString As String) As Boolean
		Dim i As Integer
		Dim MaxStringLength As Integer
		Dim MyChar As String
		Dim R As Integer
		
        MaxStringLength = Len(InString)

        IsOnlyAscii = True
        For i = 1 To MaxStringLength
            MyChar = Mid(InString, i, 1)
            R = AscW(MyChar)
            If R > 127 Then
                IsOnlyAscii = False
                Exit For
            End If
        Next
    End Function
  
	''' <summary>
	''' ASCIIEncoding turns each character above 127 into the byte 63 ("?"), so the array always has
	''' one byte per UTF-16 code unit.
	''' </summary>
	Private Function StrToByteArray(ByVal str As String) As Byte()
		Dim encoding As New System.Text.ASCIIEncoding()
		StrToByteArray = encoding.GetBytes(str)
	End Function
	
	Private Function StrToUTF8ByteArray(ByVal str As String) As Byte()
		Dim encoding As New System.Text.UTF8Encoding()
		StrToUTF8ByteArray = encoding.GetBytes(str)
	End Function
	
	Private Function UTF8ByteArrayToStr(ByVal MyUTF8Bytes As Byte()) As String
		UTF8ByteArrayToStr = System.Text.Encoding.UTF8.GetString(MyUTF8Bytes)
	End Function
	
	Private Function UTF16LEByteArrayToStr(ByVal MyUTF16LEBytes As Byte()) As String
		UTF16LEByteArrayToStr = System.Text.Encoding.Unicode.GetString(MyUTF16LEBytes)
	End Function
	
	Private Function UTF16BEByteArrayToStr(ByVal MyUTF16BEBytes As Byte()) As String
		UTF16BEByteArrayToStr = System.Text.Encoding.BigEndianUnicode.GetString(MyUTF16BEBytes)
	End Function
	
	''' <summary>
	''' Converts UTF-8 bytes to UTF-16 bytes, then decodes them into a character array sized from
	''' GetCharCount.
	''' </summary>
	Private Function UTF8ByteArrayToUnicodeString(ByVal Bytes As Byte()) As String
		Dim uniEncoding As New System.Text.UnicodeEncoding()
		Dim utf8Encoding As New System.Text.UTF8Encoding()
		Dim unicodeBytes As Byte() = System.Text.Encoding.Convert(utf8Encoding, uniEncoding, Bytes)
		Dim unicodeChars(uniEncoding.GetCharCount(unicodeBytes, 0, unicodeBytes.Length) - 1) As [Char]
		uniEncoding.GetChars(unicodeBytes, 0, unicodeBytes.Length, unicodeChars, 0)
		UTF8ByteArrayToUnicodeString = New String(unicodeChars)
	End Function

    ''' <summary>
    ''' Handles both the file-properties and the file-info menu items. It loads the selected grid
    ''' row's file into AxQTControl1 and builds a text report of movie, audio and chapter details.
    ''' On Error Resume Next skips any failing statement, so a value that fails to load keeps its
    ''' earlier value, which is usually the reset value set below.
    ''' </summary>
    Private Sub GetFileInfoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GetFilePropToolStripMenuItem.Click, GetFileInfoToolStripMenuItem.Click
        Dim sInfo As String
        Dim MyFilename As String
        Dim MyTrackHandle As System.IntPtr
        Dim MyChapterHandle As System.IntPtr
        Dim hFile As Integer
        Dim MoovTimescale As Integer
        Dim CDTimescale As Integer
        Dim Duration As Long
        Dim DataRate As Integer
        Dim ChapterDuration As Long
        Dim ChapterTimeScale As Integer
        Dim MyQTT As QTOLibrary.QTTrack
        Dim CDMS As Integer
        Dim myQTM As QTOLibrary.QTMovie
        Dim AudioFormat As String
        Dim AudioSampleRate As String
        Dim AudioSamples As String
        Dim HaveQt As Boolean
        Dim CalculatedBitrate As Double

        sInfo = ""
        On Error Resume Next
        If InputFilesGridView.RowCount > 0 Then
            ' Only the current row is reported, even when several files are listed.
            MyFilename = InputFilesGridView.CurrentRow.Cells(IFDGVFileNameIndex).Value
            AxQTControl1.URL = MyFilename
            If Not AxQTControl1.Movie Is Nothing Then
                myQTM = AxQTControl1.Movie
                sInfo = sInfo & "Filename:         "
                sInfo = sInfo & My.Computer.FileSystem.GetName(MyFilename) & vbCrLf
                sInfo = sInfo & "Name:              "
                sInfo = sInfo & myQTM.Annotation(QTOLibrary.QTMovieAnnotationIndicesEnum.qtAnnotationFullName) & vbCrLf
                sInfo = sInfo & "Length:            "
                ' The file-size figure divides bytes by 1000, so 1,234,567 bytes shows as "1234
                ' kB".
                sInfo = sInfo & GetTimeCode(AxQTControl1.Movie, myQTM.Duration, 1000) & vbCrLf
                sInfo = sInfo & "Size:                "
                sInfo = sInfo & Format(Int(CDbl(myQTM.Size) / 1000), "0 kB") & vbCrLf

                AudioFormat = ""
                AudioSampleRate = ""
                Duration = 0
                CDTimescale = 0
                MoovTimescale = 0
                AudioSamples = ""
                ChapterTimeScale = 0
                DataRate = 0
                ' Average bitrate in bits per second: size in bytes × timescale ÷ duration in
                ' timescale units × 8. For example, 1,000,000 bytes at timescale 600 over 60,000
                ' units (100 s) gives 80,000 bps.
                CalculatedBitrate = CDbl(myQTM.Size)
                CalculatedBitrate = CalculatedBitrate * CDbl(myQTM.TimeScale)
                CalculatedBitrate = CalculatedBitrate / CDbl(myQTM.Duration)
                CalculatedBitrate = CalculatedBitrate * 8
       
                hFile = 0

                ' Every track that has sound elements overwrites the audio values, so when a file
                ' holds several sound tracks the report shows the last one.
                For Each MyQTT In myQTM.Tracks
                    If MyQTT.HasCharacteristic(QTOLibrary.QTTrackCharacteristicsEnum.qtTrackCharacteristicHasSoundTrackElements) Then
                        AudioFormat = MyQTT.Format & ", " & MyQTT.AudioChannelLayoutString
                        AudioSampleRate = MyQTT.AudioSampleRate
                        ' The sample count is looked up from grid column 1 of the current row, not
                        ' from the column at IFDGVFileNameIndex.
                        AudioSamples = GetTrackNumberOfSamplesFromFile(InputFilesGridView.CurrentRow.Cells(IFDGVFileNameIndex).Value, MyQTT.UniqueID)
                        DataRate = MyQTT.DataRate
                        MyTrackHandle = QTMLClient.GetMovieTrack(AxQTControl1._MovieHandle, MyQTT.UniqueID)
                        hFile = 0
                        ' libmp4v2 is tried first and is given the QuickTime track UniqueID as its
                        ' track id. When it opens the file, its bitrate, duration and timescale
                        ' replace the QuickTime values. When the handle is 0, the QuickTime track
                        ' values and the calculated file bitrate are used instead.
                        hFile = libMP4v2.MP4Read(MyFilename, 0)
                        If hFile <> 0 Then
                            DataRate = libMP4v2.MP4GetTrackBitRate(hFile, CUInt(MyQTT.UniqueID))
                            Duration = libMP4v2.MP4GetTrackDuration(hFile, CUInt(MyQTT.UniqueID))
                            CDTimescale = libMP4v2.MP4GetTrackTimeScale(hFile, CUInt(MyQTT.UniqueID))
                        Else
                            DataRate = CInt(CalculatedBitrate)
                            Duration = QTMLClient.GetTrackDuration(MyTrackHandle)
                            CDTimescale = QTMLClient.GetTrackTimescale(MyTrackHandle)
                        End If
                        ' Runs on both paths, so MP4Close is also called with a handle of 0 when
                        ' MP4Read failed.
                        libMP4v2.MP4Close(hFile)
                        If myQTM.Chapters.Count > 0 Then
                            ' Follows the audio track's first chapter-list reference to the
                            ' chapter track. Despite its name, MoovTimescale stores that chapter
                            ' track's timescale, and the report shows it under Chapter
                            ' Information.
                            MyChapterHandle = QTMLClient.GetTrackReference(MyTrackHandle, QTOLibrary.QTTrackReferenceTypesEnum.qtTrackReferenceChapterList, 1)
                            MoovTimescale = QTMLClient.GetTrackTimescale(MyChapterHandle)
                        End If
                    End If
                Next

                sInfo = sInfo & "Format:            "
                sInfo = sInfo & AudioFormat & vbCrLf
                sInfo = sInfo & vbCrLf & "Movie Information" & vbCrLf
                sInfo = sInfo & "Timescale:        "
                sInfo = sInfo & CStr(myQTM.TimeScale) & vbCrLf
                sInfo = sInfo & "Duration:          "
                sInfo = sInfo & CStr(AxQTControl1.Movie.Duration) & vbCrLf

                sInfo = sInfo & vbCrLf & "Audio Information" & vbCrLf
                sInfo = sInfo & "Timescale:               "
                sInfo = sInfo & CStr(CDTimescale) & vbCrLf
                sInfo = sInfo & "Duration:                 "
                sInfo = sInfo & CStr(Duration) & vbCrLf
                sInfo = sInfo & "Samplerate:             "
                sInfo = sInfo & AudioSampleRate & vbCrLf
                sInfo = sInfo & "Samples:                 "
                sInfo = sInfo & AudioSamples & vbCrLf
                sInfo = sInfo & "Encoder Bitrate:      "
                ' DataRate is in bits per second. Math.Round rounds halves to even, so 128,500 bps
                ' shows as "128 kbps" and 129,500 bps as "130 kbps".
                sInfo = sInfo & Format(Math.Round(DataRate / 1000), "0 kbps") & vbCrLf
                sInfo = sInfo & "Calculated Bitrate:   "
                sInfo = sInfo & Format(Math.Round(CalculatedBitrate / 1000.0#), "0 kbps") & vbCrLf

                sInfo = sInfo & vbCrLf & "Chapter Information" & vbCrLf
                sInfo = sInfo & "Count:             "
                sInfo = sInfo & myQTM.Chapters.Count & vbCrLf
                If myQTM.Chapters.Count > 0 Then
                    sInfo = sInfo & "Timescale:      "
                    sInfo = sInfo & CStr(MoovTimescale) & vbCrLf
                End If
                myQTM = Nothing
            Else
                sInfo = "Invalid Audio File"
            End If
        Else
            sInfo = "No Files Found"
        End If
        ' Reached on every path, including the no-files case, so the control is left with an empty
        ' URL before the report appears.
        AxQTControl1.URL = ""
        MessageBoxEx.MyMsgBox(sInfo, MsgBoxStyle.Information, "File Properties")

    End Sub

    ''' <summary>
    ''' Loads the file and returns one row of a pipe-separated text table with 12 columns.
    ''' IncludeHeader adds a header row framed by dashed rules, and IncludeAnchor adds a closing
    ''' dashed rule. Unlike the menu handler, it reads the audio timescale and duration from
    ''' QuickTime only and never opens the file with libmp4v2.
    ''' </summary>
    Private Function GetDetailedFileInfo(ByVal MyFilename As String, ByVal IncludeHeader As Boolean, Optional ByVal IncludeAnchor As Boolean = False) As String
        Dim MyBuffer As System.IntPtr
        Dim MyChapterHandle As System.IntPtr
        Dim hFile As Integer
        Dim MoovTimescale As Integer
        Dim CDTimescale As Integer
        Dim Duration As Long
        Dim DataRate As Integer
        Dim ChapterDuration As Long
        Dim ChapterTimeScale As Integer
        Dim MyQTT As QTOLibrary.QTTrack
        Dim CDMS As Integer
        Dim myQTM As QTOLibrary.QTMovie
        Dim FieldLength() As String
        Dim ItemHeader(11) As String
        Dim ItemText(11) As String
        Dim CalculatedBitrate As Double
        Dim headerRow As String
        Dim lineRow As String
        Dim dataRow As String
        Dim i As Integer
        Dim sep As String

        headerRow = "| "
        lineRow = "| "
        sep = " | "
        On Error Resume Next
        AxQTControl1.URL = ""
        AxQTControl1.URL = MyFilename
        If Not AxQTControl1.Movie Is Nothing Then

            myQTM = AxQTControl1.Movie

            ItemText(0) = My.Computer.FileSystem.GetName(MyFilename)
            ItemText(1) = myQTM.Annotation(QTOLibrary.QTMovieAnnotationIndicesEnum.qtAnnotationFullName)
            ItemText(1) = GetTimeCode(AxQTControl1.Movie, myQTM.Duration, 1000)
            ItemText(2) = CStr(myQTM.TimeScale)
            ItemText(3) = CStr(AxQTControl1.Movie.Duration)

            ItemText(10) = CStr(myQTM.Chapters.Count)
            ' "N/A" marks the chapter timescale column when there are no chapters. Otherwise the
            ' chapter-list lookup inside the track loop fills it.
            If myQTM.Chapters.Count = 0 Then ItemText(11) = "N/A"

            For Each MyQTT In myQTM.Tracks
                If MyQTT.HasCharacteristic(QTOLibrary.QTTrackCharacteristicsEnum.qtTrackCharacteristicHasSoundTrackElements) Then
                    ItemText(4) = MyQTT.Format & ", " & MyQTT.AudioChannelLayoutString
                    ItemText(5) = CStr(MyQTT.AudioSampleRate)
                    MyBuffer = QTMLClient.GetMovieTrack(AxQTControl1._MovieHandle, MyQTT.UniqueID)
                    ItemText(6) = CStr(MyQTT.TimeScale)
                    ItemText(7) = CStr(MyQTT.Duration)
                    If myQTM.Chapters.Count > 0 Then
                        MyChapterHandle = QTMLClient.GetTrackReference(MyBuffer, QTOLibrary.QTTrackReferenceTypesEnum.qtTrackReferenceChapterList, 1)
                        ' As in the menu handler, the last sound track with a chapter-list
                        ' reference decides this value.
                        ItemText(11) = QTMLClient.GetTrackTimescale(MyChapterHandle)
                    End If
                End If
            Next
            ItemText(8) = Format(Int(CDbl(myQTM.Size) / 1000), "0 kB")
            CalculatedBitrate = CDbl(myQTM.Size)
            CalculatedBitrate = CalculatedBitrate * CDbl(myQTM.TimeScale)
            CalculatedBitrate = CalculatedBitrate / CDbl(myQTM.Duration)
            CalculatedBitrate = CalculatedBitrate * 8
            ' Divides by 1000 once more to get kbps, and Int truncates instead of rounding. The
            ' 80,000 bps example therefore shows "80 kbps", but 80,900 bps also shows "80 kbps".
            CalculatedBitrate = CalculatedBitrate / 1000
            ItemText(9) = Format(Int(CalculatedBitrate), "0 kbps")
            myQTM = Nothing

            ItemHeader(0) = "Filename"
            ItemHeader(1) = "Length"
            ItemHeader(2) = "Mov Tscl"
            ItemHeader(3) = "Mov Dur"
            ItemHeader(4) = "Audio Format"
            ItemHeader(5) = "SmpRate"
            ItemHeader(6) = "Aud Tscl"
            ItemHeader(7) = "Aud Dur"
            ItemHeader(8) = "Size"
            ItemHeader(9) = "Bitrate"
            ItemHeader(10) = "No.Chaps"
            ItemHeader(11) = "Chap TScl"

            ' Pads the shorter of each header and cell to the longer length, so both rows line up.
            ' For example, header "Size" (4) and "1234 kB" (7) make the header "Size   ". Both
            ' rows start with "| " and add " | " after every column.
            For i = 0 To 11
                If ItemHeader(i).Length >= ItemText(i).Length Then
                    ItemText(i) = ItemText(i) & StrDup(ItemHeader(i).Length - ItemText(i).Length, " ")
                Else
                    ItemHeader(i) = ItemHeader(i) & StrDup(ItemText(i).Length - ItemHeader(i).Length, " ")
                End If
                headerRow = headerRow & ItemHeader(i) & sep
                lineRow = lineRow & ItemText(i) & sep
            Next

        Else
            headerRow = "File Error"
            lineRow = "Invalid Audio File"
        End If
        AxQTControl1.URL = ""
        If IncludeHeader Then
            ' TrimEnd removes the trailing space left by the last " | ", so each row ends with
            ' "|". The dashed rules take the header row's length, which equals the data row's
            ' length after padding.
            headerRow = headerRow.TrimEnd
            lineRow = lineRow.TrimEnd
            dataRow = StrDup(headerRow.Length, "-") & vbCrLf
            dataRow = dataRow & headerRow & vbCrLf
            dataRow = dataRow & StrDup(headerRow.Length, "-") & vbCrLf
            dataRow = dataRow & lineRow
        Else
            lineRow = lineRow.TrimEnd
            dataRow = lineRow
        End If
        ' This rule takes its length from the data row. In the file-error case, the header row and
        ' the data row differ in length.
        If IncludeAnchor Then dataRow = dataRow & vbCrLf & StrDup(lineRow.Length, "-")
        GetDetailedFileInfo = dataRow
    End Function

    ''' <summary>
    ''' Returns the movie timescale in units per second, or -1 when the file does not load as a
    ''' movie.
    ''' </summary>
    Private Function GetFileMovieTimescale(ByVal MyFilename As String) As Integer
        On Error Resume Next
        AxQTControl1.URL = ""
        AxQTControl1.URL = MyFilename
        If Not AxQTControl1.Movie Is Nothing Then
            GetFileMovieTimescale = AxQTControl1.Movie.TimeScale
        Else
            GetFileMovieTimescale = -1
        End If
        AxQTControl1.URL = ""
    End Function

    ''' <summary>
    ''' Returns the sample rate of the last sound track, truncated by Int, for example 44100.0 to
    ''' 44100. Returns -1 when the file does not load, and the function's default of 0 when no sound
    ''' track exists.
    ''' </summary>
    Private Function GetFileAudioSampleRate(ByVal MyFilename As String) As Integer
        Dim MyQTT As QTOLibrary.QTTrack
        Dim myQTM As QTOLibrary.QTMovie
        On Error Resume Next
        AxQTControl1.URL = ""
        AxQTControl1.URL = MyFilename
        If Not AxQTControl1.Movie Is Nothing Then
            myQTM = AxQTControl1.Movie
            For Each MyQTT In myQTM.Tracks
                If MyQTT.HasCharacteristic(QTOLibrary.QTTrackCharacteristicsEnum.qtTrackCharacteristicHasSoundTrackElements) Then
                    GetFileAudioSampleRate = Int(MyQTT.AudioSampleRate)
                End If
            Next
            myQTM = Nothing
        Else
            GetFileAudioSampleRate = -1
        End If
        AxQTControl1.URL = ""
    End Function

    ''' <summary>
    ''' Returns the last sound track's duration in that track's own timescale units, not in seconds.
    ''' Returns -1 for an unloadable file and 0 when there is no sound track.
    ''' </summary>
    Private Function GetFileAudioDuration(ByVal MyFilename As String) As Long
        Dim MyQTT As QTOLibrary.QTTrack
        Dim myQTM As QTOLibrary.QTMovie
        On Error Resume Next
        AxQTControl1.URL = ""
        AxQTControl1.URL = MyFilename
        If Not AxQTControl1.Movie Is Nothing Then
            myQTM = AxQTControl1.Movie
            For Each MyQTT In myQTM.Tracks
                If MyQTT.HasCharacteristic(QTOLibrary.QTTrackCharacteristicsEnum.qtTrackCharacteristicHasSoundTrackElements) Then
                    GetFileAudioDuration = Int(MyQTT.Duration)
                End If
            Next
            myQTM = Nothing
        Else
            GetFileAudioDuration = -1
        End If
        AxQTControl1.URL = ""
    End Function

    ''' <summary>
    ''' Reads a track's timescale through libmp4v2 alone. Returns 0 when the file does not exist,
    ''' because the -1 is set only inside the existence check. Returns -1 when MP4Read fails or
    ''' TrackId is 0.
    ''' </summary>
    Private Function GetTrackTimescaleMP4V2(ByVal MyFilename As String, ByVal TrackId As Integer) As Integer
        Dim MyQTT As QTOLibrary.QTTrack
        Dim myQTM As QTOLibrary.QTMovie
        Dim dummy As String
        If IO.File.Exists(MyFilename) Then
            Dim hFile As Integer
            dummy = ""
            GetTrackTimescaleMP4V2 = -1
            hFile = libMP4v2.MP4Read(MyFilename, 0)
            If hFile <> 0 Then
                If TrackId <> 0 Then
                    GetTrackTimescaleMP4V2 = libMP4v2.MP4GetTrackTimeScale(hFile, CUInt(TrackId))
                End If
            End If
            ' Called even when MP4Read returned 0.
            libMP4v2.MP4Close(hFile)
        End If
    End Function

    ''' <summary>
    ''' Lists each track of the movie loaded in AxQTControl2, not AxQTControl1, numbered from 1 with
    ''' its type, format, kind and duration. There is no error handling, so a control with no movie
    ''' makes the For Each throw to the caller.
    ''' </summary>
    Private Function GetTrackInfo() As String
        Dim info As String
        Dim movie As QTOLibrary.QTMovie
        Dim track As QTOLibrary.QTTrack
        Dim utils As QTOLibrary.QTUtils
        Dim i As Integer

        Dim sInfo As String = ""
        movie = AxQTControl2.Movie
        utils = New QTOLibrary.QTUtilsClass
        i = 1

        For Each track In movie.Tracks
            sInfo = sInfo & "Track : " & CStr(i) & vbCrLf
            ' A track type is a four-character code stored as a number. FourCharCodeToString turns
            ' it back into its four letters for display.
            sInfo = sInfo & vbTab & "Type : " & utils.FourCharCodeToString(track.Type) & vbCrLf
            sInfo = sInfo & vbTab & "Format : " & track.Format & vbCrLf
            sInfo = sInfo & vbTab & "Kind : " & track.Kind & vbCrLf
            sInfo = sInfo & vbTab & "Duration : " & CStr(track.Duration) & vbCrLf
            i = i + 1
        Next

        info = sInfo

        GetTrackInfo = info
    End Function

    ''' <summary>
    ''' Downloads the document at the VersionURL setting and overwrites MyTempDir &amp;
    ''' "Version.XML" with its full text. Returns True on success. Only WebException is caught and
    ''' turned into False, so a file-writing error propagates to the caller.
    ''' </summary>
    Public Function GetVersionFile() As Boolean
        Try
            Dim SR As StreamReader
            Dim SW As StreamWriter

            Dim Request As HttpWebRequest
            Dim Response As HttpWebResponse

            GetVersionFile = False

            ' Set up the web server request object
            Dim target As String = My.Settings.VersionURL

            Request = WebRequest.Create(target)
            ' The timeout is in milliseconds, so a request with no response after 20 seconds
            ' raises a WebException and the function returns False.
            Request.Timeout = 20000
            Response = Request.GetResponse()
            SR = New StreamReader(Response.GetResponseStream)
            SW = New StreamWriter(MyTempDir & "Version.XML", False)
            SW.Write(SR.ReadToEnd)
            SR.Close()
            SW.Close()
            Return True

        Catch ex As WebException

            GetVersionFile = False
        End Try

    End Function

    ''' <summary>
    ''' Returns 1 when the downloaded version is newer than the running assembly and fills
    ''' VersionMessage with its message text. Returns -1 when the download fails. Returns 0 when the
    ''' version is not newer, when the XML cannot be read, or when any other exception is swallowed
    ''' by the outer Try.
    ''' </summary>
    Function UpdateAvailable(ByRef VersionMessage As String) As Integer
        Try
            UpdateAvailable = 0
            VersionMessage = ""
            ' Removes any earlier copy first, so a failed download cannot leave stale data to be
            ' parsed.
            DeleteFile(MyTempDir & "Version.XML")
            If GetVersionFile() Then
                Dim doc As New XmlDocument()
                Dim Main As Single
                Dim Secondary As Single
                Dim Build As Single
                Dim Revision As Single
                Dim Version As String
                Dim Itm As XmlNode
                Dim message As String

                ' Prevent DTD download Microsoft security bulletin 835732
                doc.XmlResolver = Nothing
                ' A missing file, malformed XML or a missing child element such as "main" lands in
                ' this handler. The user sees the message and the function still returns 0.
                Try
                    doc.Load(MyTempDir & "Version.XML")
                    Dim versions As New Dictionary(Of Single, Single)
                    message = ""
                    ' Walks every child of the root "versions" element. Each pass overwrites the
                    ' fields, so only the last entry is compared. Val takes the leading number of
                    ' the text, for example "3rc" gives 3.
                    For Each Itm In doc("versions")
                        Main = Val(Itm("main").InnerXml)
                        Secondary = Val(Itm("secondary").InnerXml)
                        Build = Val(Itm("build").InnerXml)
                        Revision = Val(Itm("revision").InnerXml)
                        message = Itm("message").InnerXml
                    Next

                    If My.Application.Info.Version < New System.Version(CInt(Main), CInt(Secondary), CInt(Build), CInt(Revision)) Then
                        UpdateAvailable = 1
                        VersionMessage = message
                    End If

                Catch ex As Exception
                    MessageBoxEx.MyMsgBox("Error = " & ex.Message, MsgBoxStyle.Exclamation, "XML Load Error")
                End Try
            Else
                UpdateAvailable = -1
                VersionMessage = ""
            End If
        Catch ex As Exception

        End Try
    End Function

End Class
