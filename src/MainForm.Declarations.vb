Imports System
Imports System.Xml.XPath
Imports System.Xml.Linq
Imports System.Threading
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Xml.XPath.XPathExpression
Imports System.Collections.Specialized
Imports System.Windows.Forms
Imports QTOControlLib
Imports ChapterAndVerse.XComponent.SliderBar

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "initialization"

    'Required by the Windows Form Designer

#Region "Variable Declarations"

    Public MyTempFileExists As Boolean

    'This is an object used to check whether the chapters being updated at the same time is attempted

    Public iTunesGoodVersionFound As Boolean
    'the values of start medatdata tabs are global


#End Region

    ''' <summary>
    ''' The value is &amp;H31A (794). Windows sends this message to windows after the visual theme
    ''' changes.
    ''' </summary>
    Private Const WM_THEMECHANGED = &H31A 'Need to refresh appearance after a form is open.

    ''' <summary>
    ''' SendMessage is synchronous: it returns only after the target window procedure has handled
    ''' the message, and it passes back that procedure's result. CharSet.Auto binds to the Unicode
    ''' entry point on NT-based Windows, and SetLastError lets Marshal.GetLastWin32Error read the
    ''' failure code afterwards.
    ''' </summary>
    <DllImport("user32", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Public Shared Function SendMessage(ByVal hWnd As IntPtr, _
   ByVal Msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    End Function

    ''' <summary>
    ''' GetPixel returns a COLORREF laid out as &amp;H00BBGGRR, with red in the lowest byte. For
    ''' example, &amp;H00FF8000 gives R=0, G=&amp;H80, B=&amp;HFF. The result is CLR_INVALID when
    ''' the point lies outside the clipping region.
    ''' </summary>
    Public Declare Function GetPixel Lib "gdi32.dll" (ByVal hdc As Integer, ByVal x As Integer, ByVal y As Integer) As Integer

    ''' <summary>
    ''' GetWindowDC covers the whole window, including its title bar and borders. Every DC it
    ''' returns must be given back with ReleaseDC, or GDI handles leak. Passing it
    ''' GetDesktopWindow's handle yields a DC over the screen.
    ''' </summary>
    Public Declare Function GetWindowDC Lib "user32.dll" (ByVal hwnd As Integer) As Integer

    Public Declare Function GetDesktopWindow Lib "user32.dll" () As Integer

    ''' <summary>
    ''' Both functions count up to the first terminating null character. lstrlenA counts bytes in an
    ''' ANSI string and lstrlenW counts UTF-16 code units, so "abc" gives 3 from either. Taking an
    ''' IntPtr lets callers pass pointers to unmanaged memory directly.
    ''' </summary>
    Public Declare Function lstrlenA Lib "kernel32" (ByVal lpString As IntPtr) As Integer
    Public Declare Function lstrlenW Lib "kernel32" (ByVal lpString As IntPtr) As Integer

#End Region

End Class
