' Stand-in for the Windows API (user32, gdi32, kernel32), built in place of src/NativeMethods.vb
' when the build is not on Windows. It does the same work with Mono's own Windows Forms and
' System.Drawing: the real Shift, Ctrl and Alt state, the real DPI, real screen pixels, a real
' capture of the screen, and the topmost state of a window.
Imports System.Reflection

Friend NotInheritable Class NativeMethods

    Friend Const SRCCOPY As Integer = &HCC0020

    Friend Structure NativeRect
        Public left As Integer
        Public top As Integer
        Public right As Integer
        Public bottom As Integer
    End Structure

    ''' <summary>
    ''' A device context: the window it reads (IntPtr.Zero is the screen) and the bitmap selected
    ''' into it.
    ''' </summary>
    Private NotInheritable Class DeviceContext
        Friend Window As IntPtr
        Friend Selected As IntPtr
    End Class

    Private Shared ReadOnly Contexts As New Dictionary(Of IntPtr, DeviceContext)
    Private Shared ReadOnly Bitmaps As New Dictionary(Of IntPtr, Bitmap)
    Private Shared LastContext As Integer = 0

    Friend Shared Function GetAsyncKeyState(ByVal vKey As Integer) As Short
        Dim key As Keys
        Select Case vKey
            Case 16, 160, 161
                key = Keys.Shift
            Case 17, 162, 163
                key = Keys.Control
            Case 18, 164, 165
                key = Keys.Alt
            Case Else
                Return 0
        End Select
        ' The high bit tells that the key is down, as in Windows.
        Return If((Control.ModifierKeys And key) = key, Short.MinValue, 0S)
    End Function

    ''' <summary>
    ''' The program only changes the Z-order (SWP_NOSIZE Or SWP_NOMOVE): -1 is HWND_TOPMOST, -2 is
    ''' HWND_NOTOPMOST, and any other place in the order keeps the topmost state, as in Windows.
    ''' </summary>
    Friend Shared Function SetWindowPos(ByVal hWnd As Integer, ByVal hWndInsertAfter As Integer, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer
        Dim window As Form = TryCast(Control.FromHandle(New IntPtr(hWnd)), Form)
        If window Is Nothing Then Return 0
        If hWndInsertAfter = -1 OrElse hWndInsertAfter = -2 Then window.TopMost = (hWndInsertAfter = -1)
        Return 1
    End Function

    Friend Shared Function GetDpiForWindow(ByVal hWnd As IntPtr) As Integer
        Using g As Graphics = Graphics.FromHwnd(hWnd)
            Return CInt(g.DpiX)
        End Using
    End Function

    Friend Shared Function SetProcessWorkingSetSize(ByVal hProcess As IntPtr, ByVal dwMinimumWorkingSetSize As IntPtr, ByVal dwMaximumWorkingSetSize As IntPtr) As Boolean
        GC.Collect()
        Return True
    End Function

    Friend Shared Function GetDesktopWindow() As IntPtr
        Return IntPtr.Zero
    End Function

    Friend Shared Function GetWindowRect(ByVal hWnd As IntPtr, ByRef lpRect As NativeRect) As Boolean
        Dim bounds As Rectangle = WindowBounds(hWnd)
        lpRect.left = bounds.Left
        lpRect.top = bounds.Top
        lpRect.right = bounds.Right
        lpRect.bottom = bounds.Bottom
        Return True
    End Function

    Friend Shared Function GetDC(ByVal hWnd As IntPtr) As IntPtr
        Return AddContext(hWnd)
    End Function

    Friend Shared Function GetWindowDC(ByVal hWnd As IntPtr) As IntPtr
        Return AddContext(hWnd)
    End Function

    Friend Shared Function CreateCompatibleDC(ByVal hdc As IntPtr) As IntPtr
        Return AddContext(IntPtr.Zero)
    End Function

    Friend Shared Function ReleaseDC(ByVal hWnd As IntPtr, ByVal hDC As IntPtr) As Integer
        Return If(DeleteDC(hDC), 1, 0)
    End Function

    Friend Shared Function DeleteDC(ByVal hdc As IntPtr) As Boolean
        SyncLock Contexts
            Return Contexts.Remove(hdc)
        End SyncLock
    End Function

    ''' <summary>
    ''' Reads the screen pixel under the context's point, as a COLORREF (0x00BBGGRR).
    ''' </summary>
    Friend Shared Function GetPixel(ByVal hdc As IntPtr, ByVal x As Integer, ByVal y As Integer) As Integer
        Dim origin As Point = WindowBounds(Context(hdc).Window).Location
        Using pixel As New Bitmap(1, 1)
            Using g As Graphics = Graphics.FromImage(pixel)
                g.CopyFromScreen(origin.X + x, origin.Y + y, 0, 0, New Size(1, 1))
            End Using
            Dim colour As Color = pixel.GetPixel(0, 0)
            Return colour.R Or (CInt(colour.G) << 8) Or (CInt(colour.B) << 16)
        End Using
    End Function

    ''' <summary>
    ''' The handle is the bitmap's own native image, which Image.FromHbitmap reads.
    ''' </summary>
    Friend Shared Function CreateCompatibleBitmap(ByVal hdc As IntPtr, ByVal nWidth As Integer, ByVal nHeight As Integer) As IntPtr
        Dim bmp As New Bitmap(nWidth, nHeight)
        Dim handle As IntPtr = CType(GetType(Image).GetField("nativeObject", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(bmp), IntPtr)
        SyncLock Bitmaps
            Bitmaps(handle) = bmp
        End SyncLock
        Return handle
    End Function

    Friend Shared Function SelectObject(ByVal hdc As IntPtr, ByVal hObject As IntPtr) As IntPtr
        Dim target As DeviceContext = Context(hdc)
        Dim previous As IntPtr = target.Selected
        target.Selected = hObject
        Return previous
    End Function

    ''' <summary>
    ''' Copies from the source context's part of the screen into the bitmap selected into the
    ''' destination (SRCCOPY, the only operation the program uses).
    ''' </summary>
    Friend Shared Function BitBlt(ByVal hdcDest As IntPtr, ByVal nXDest As Integer, ByVal nYDest As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hdcSrc As IntPtr, ByVal nXSrc As Integer, ByVal nYSrc As Integer, ByVal dwRop As Integer) As Boolean
        Dim origin As Point = WindowBounds(Context(hdcSrc).Window).Location
        Dim target As Bitmap = Nothing
        SyncLock Bitmaps
            If Not Bitmaps.TryGetValue(Context(hdcDest).Selected, target) Then Return False
        End SyncLock
        Using g As Graphics = Graphics.FromImage(target)
            g.CopyFromScreen(origin.X + nXSrc, origin.Y + nYSrc, nXDest, nYDest, New Size(nWidth, nHeight))
        End Using
        Return True
    End Function

    Friend Shared Function DeleteObject(ByVal hObject As IntPtr) As Boolean
        Dim bmp As Bitmap = Nothing
        SyncLock Bitmaps
            If Not Bitmaps.TryGetValue(hObject, bmp) Then Return False
            Bitmaps.Remove(hObject)
        End SyncLock
        bmp.Dispose()
        Return True
    End Function

    Private Shared Function AddContext(ByVal hWnd As IntPtr) As IntPtr
        SyncLock Contexts
            LastContext += 1
            Dim handle As New IntPtr(LastContext)
            Contexts(handle) = New DeviceContext With {.Window = hWnd}
            Return handle
        End SyncLock
    End Function

    Private Shared Function Context(ByVal hdc As IntPtr) As DeviceContext
        SyncLock Contexts
            Return Contexts(hdc)
        End SyncLock
    End Function

    ''' <summary>
    ''' The screen rectangle of a window: the primary screen for IntPtr.Zero, the desktop.
    ''' </summary>
    Private Shared Function WindowBounds(ByVal hWnd As IntPtr) As Rectangle
        If hWnd = IntPtr.Zero Then Return Screen.PrimaryScreen.Bounds
        Return Control.FromHandle(hWnd).Bounds
    End Function

End Class
