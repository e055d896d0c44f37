''' <summary>
''' Copies the pixels of a window, or of the whole desktop, into a managed Bitmap using GDI calls
''' through NativeMethods. CaptureWindow copies from the window's device context into a compatible
''' memory bitmap, then releases the DCs and returns an Image built from that bitmap. CaptureDesktop
''' runs CaptureWindow on the desktop window handle.
''' </summary>
Friend NotInheritable Class ScreenCapture

    Public Function CaptureDesktop() As Image
        Dim img As Image = CaptureWindow(NativeMethods.GetDesktopWindow())
        Application.DoEvents()
        Return img
    End Function

    Public Function CaptureWindow(ByVal handle As IntPtr) As Image
        Dim hdcSrc As IntPtr = NativeMethods.GetWindowDC(handle)
        Dim windowRect As New NativeMethods.NativeRect
        NativeMethods.GetWindowRect(handle, windowRect)
        Dim hBitmap As IntPtr
        Dim width As Integer = windowRect.right - windowRect.left
        Dim height As Integer = windowRect.bottom - windowRect.top
        Dim hdcDest As IntPtr = NativeMethods.CreateCompatibleDC(hdcSrc)
        hBitmap = NativeMethods.CreateCompatibleBitmap(hdcSrc, width, height)
        Dim hOld As IntPtr = NativeMethods.SelectObject(hdcDest, hBitmap)
        NativeMethods.BitBlt(hdcDest, 0, 0, width, height, hdcSrc, 0, 0, NativeMethods.SRCCOPY)
        NativeMethods.SelectObject(hdcDest, hOld)
        NativeMethods.DeleteDC(hdcDest)
        NativeMethods.ReleaseDC(handle, hdcSrc)
        ' FromHbitmap copies the pixels into a managed Bitmap, which is why hBitmap can be deleted
        ' right after.
        Dim img As Bitmap = Image.FromHbitmap(hBitmap)
        NativeMethods.DeleteObject(hBitmap)
        Return img
    End Function

End Class
