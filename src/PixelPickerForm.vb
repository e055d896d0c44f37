' Shows the current skin's magnifier image in a small fixed-size window at the mouse offset; a
' click on it stores the screen pixel under the cursor in the skin's PickedColour and closes the
' form. On load, PickedColour is first set to an unused grey found in the magnifier image, so that
' value stays if the form closes without a click.
Partial Public NotInheritable Class PixelPickerForm

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub PixelPickerForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'do not show app name for brand free copy
        Dim caption As String = SkinManager.Resources.GetString(StringDecoder.LookupString(-1266727145))
        ' Keeps the first resource text up to two characters past its first "(", then appends the
        ' second; with no "(", IndexOf gives -1 and only the first character is kept.
        caption = caption.Remove(caption.IndexOf("(") + 2) + SkinManager.Resources.GetString(StringDecoder.LookupString(-1266727168))
        Me.Text = caption

        Me.Location = SkinManager.MouseOffset                                   'window position must be exactly under mouse pointer
        pbMagnifier.Image = SkinManager.CurrentSkin.MagnifierImage              'magnifier image
        Me.Size = New Size(SkinManager.CurrentSkin.MagnifierImage.Width + 10, SkinManager.CurrentSkin.MagnifierImage.Height + 35)
        ' Equal minimum and maximum sizes stop the user resizing the window.
        Me.MaximumSize = Me.Size
        Me.MinimumSize = Me.Size
        SkinManager.SetTopMost(CInt(Me.Handle.ToInt64()), True)

        SkinManager.CurrentSkin.PickedColour = SkinManager.FindUnusedGreyColour(CType(SkinManager.CurrentSkin.MagnifierImage, Bitmap))
        Application.DoEvents()
    End Sub

    Private Sub pbMagnifier_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbMagnifier.MouseDown
        Dim hDCDesktop As IntPtr = NativeMethods.GetDC(IntPtr.Zero)
        Dim pixel = NativeMethods.GetPixel(hDCDesktop, Cursor.Position.X, Cursor.Position.Y)
        ' The screen device context is released as soon as the single pixel is read.
        NativeMethods.ReleaseDC(IntPtr.Zero, hDCDesktop)
        ' GetPixel returns a COLORREF laid out as &H00BBGGRR, so &H00336699 gives r=&H99, g=&H66,
        ' b=&H33.
        Dim r As Integer = pixel And 255
        Dim g As Integer = (pixel And 65280) >> 8
        Dim b As Integer = (pixel And &HFF0000) >> 16
        SkinManager.CurrentSkin.PickedColour = Color.FromArgb(255, r, g, b)
        Me.Close()
    End Sub

End Class
