Imports System.Runtime.InteropServices

''' <summary>
''' The Windows API calls the program makes. Off Windows, stubs/NativeMethods.vb is built instead.
''' </summary>
Friend NotInheritable Class NativeMethods

    Friend Const SRCCOPY As Integer = &HCC0020

    <StructLayout(LayoutKind.Sequential)>
    Friend Structure NativeRect
        Public left As Integer
        Public top As Integer
        Public right As Integer
        Public bottom As Integer
    End Structure

    Friend Declare Function GetAsyncKeyState Lib "user32" (ByVal vKey As Integer) As Short
    Friend Declare Function SetWindowPos Lib "user32" (ByVal hWnd As Integer, ByVal hWndInsertAfter As Integer, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer
    Friend Declare Function GetDpiForWindow Lib "user32" (ByVal hWnd As IntPtr) As Integer
    Friend Declare Function SetProcessWorkingSetSize Lib "kernel32" (ByVal hProcess As IntPtr, ByVal dwMinimumWorkingSetSize As IntPtr, ByVal dwMaximumWorkingSetSize As IntPtr) As Boolean
    Friend Declare Function GetDC Lib "user32" (ByVal hWnd As IntPtr) As IntPtr
    Friend Declare Function GetPixel Lib "gdi32" (ByVal hdc As IntPtr, ByVal x As Integer, ByVal y As Integer) As Integer
    Friend Declare Function ReleaseDC Lib "user32" (ByVal hWnd As IntPtr, ByVal hDC As IntPtr) As Integer
    Friend Declare Function GetDesktopWindow Lib "user32" () As IntPtr
    Friend Declare Function GetWindowDC Lib "user32" (ByVal hWnd As IntPtr) As IntPtr
    Friend Declare Function GetWindowRect Lib "user32" (ByVal hWnd As IntPtr, ByRef lpRect As NativeRect) As Boolean
    Friend Declare Function CreateCompatibleDC Lib "gdi32" (ByVal hdc As IntPtr) As IntPtr
    Friend Declare Function CreateCompatibleBitmap Lib "gdi32" (ByVal hdc As IntPtr, ByVal nWidth As Integer, ByVal nHeight As Integer) As IntPtr
    Friend Declare Function SelectObject Lib "gdi32" (ByVal hdc As IntPtr, ByVal hObject As IntPtr) As IntPtr
    Friend Declare Function BitBlt Lib "gdi32" (ByVal hdcDest As IntPtr, ByVal nXDest As Integer, ByVal nYDest As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hdcSrc As IntPtr, ByVal nXSrc As Integer, ByVal nYSrc As Integer, ByVal dwRop As Integer) As Boolean
    Friend Declare Function DeleteDC Lib "gdi32" (ByVal hdc As IntPtr) As Boolean
    Friend Declare Function DeleteObject Lib "gdi32" (ByVal hObject As IntPtr) As Boolean

End Class
