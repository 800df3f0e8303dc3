Imports System.Runtime.InteropServices

Public Class DLLStatus

    Private Declare Function GetLastError Lib "kernel32" () As Long

    Private Declare Ansi Function FormatMessage Lib "kernel32" Alias "FormatMessageA" (ByVal dwFlags As Integer, ByRef lpSource As Object, ByVal dwMessageId As Integer, ByVal dwLanguageId As Integer, ByVal lpBuffer As String, ByVal nSize As Integer, ByRef Arguments As Integer) As Integer

    Private Declare Auto Function LoadLibrary Lib "kernel32.dll" (ByVal lpFileName As String) As IntPtr

    Private Declare Function FreeLibrary Lib "kernel32" (ByVal hLibModule As IntPtr) As Boolean

    ''' <summary>LoadLibrary handles at or below this value are error codes (Win32).</summary>
    Private Const HINSTANCE_ERROR As Integer = 32

    ''' <summary>FormatMessage flag: look the message up in the system's message table (Win32).</summary>
    Private Const FORMAT_MESSAGE_FROM_SYSTEM As Integer = &H1000

    ''' <summary>
    ''' The library is loaded and then freed straight away, so the call only tests whether loading
    ''' succeeds and leaves nothing loaded. A handle above HINSTANCE_ERROR counts as success; any
    ''' failure returns False.
    ''' </summary>
    Public Shared Function IsDLLAvailable(ByVal DllFilename As String) As Boolean

        Dim hModule As Long
        Dim bLoaded As Boolean

        ' Loads a DLL into the process's address space and retrieves the DLL handle.
        hModule = LoadLibrary(DllFilename)

        If hModule > HINSTANCE_ERROR Then
            ' frees the loaded DLL handle
            bLoaded = FreeLibrary(hModule)
            Return True
        Else
            ' An error occured
            Return False
        End If

    End Function

    Public Shared Function GetLastErrorMessageDescription() As String

        Dim dwLastDllError As Integer
        Dim strBuffer As String

        ' The error is read first, before any other call can replace the recorded Win32 error.
        dwLastDllError = Marshal.GetLastWin32Error()
        ' FormatMessage writes into this space-filled 999-character buffer, and Trim removes the
        ' spaces left after the message text.
        strBuffer = Space(999)
        Call FormatMessage(FORMAT_MESSAGE_FROM_SYSTEM, 0, dwLastDllError, 0, strBuffer, 999, 0)

        Return Trim(strBuffer)

    End Function

End Class
