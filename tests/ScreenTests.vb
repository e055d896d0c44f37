''' <summary>
''' What goes through the stand-in for the Windows API: the Shift key, the screen's pixels and its
''' capture.
''' </summary>
Public Class ScreenTests

    Private Shared ReadOnly Marked As Color = Color.FromArgb(255, 10, 200, 30)

    ''' <summary>
    ''' A small window of one colour at 100, 100 on screen.
    ''' </summary>
    Private Shared Function ShowMark() As Form
        Return Ui.Run(Function()
                          Dim mark As New Form With {.FormBorderStyle = FormBorderStyle.None, .StartPosition = FormStartPosition.Manual,
                                                     .Bounds = New Rectangle(100, 100, 40, 40), .BackColor = Marked, .ShowInTaskbar = False}
                          mark.Show()
                          mark.Refresh()
                          Application.DoEvents()
                          Threading.Thread.Sleep(300)
                          Application.DoEvents()
                          Return mark
                      End Function)
    End Function

    <Fact>
    Public Sub TheWheelMovesTheRulerUpOrWithShiftLeft()
        Dim ruler As RulerForm = Ui.StartRuler()
        Try
            Dim start As Point = Ui.Run(Function() ruler.RulerPanel.Location)
            Ui.Run(Sub() Ui.Call_(ruler, "OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, 0, 0, 120)))
            Assert.Equal(New Point(start.X, start.Y - 1), Ui.Run(Function() ruler.RulerPanel.Location))
            Ui.Run(Sub() ruler.Activate())
            Process.Start("xdotool", "keydown shift").WaitForExit()
            Try
                Ui.Run(Sub()
                           Application.DoEvents()
                           Ui.Call_(ruler, "OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, 0, 0, -120))
                       End Sub)
            Finally
                Process.Start("xdotool", "keyup shift").WaitForExit()
            End Try
            Assert.Equal(New Point(start.X + 1, start.Y - 1), Ui.Run(Function() ruler.RulerPanel.Location))
        Finally
            Ui.Close(ruler)
        End Try
    End Sub

    <Fact>
    Public Sub AWindowIsKeptOnTopAndLetGo()
        Dim mark As Form = ShowMark()
        Try
            Dim handle As Integer = Ui.Run(Function() CInt(mark.Handle.ToInt64()))
            Ui.Run(Sub() SkinManager.SetTopMost(handle, True))
            Assert.True(Ui.Run(Function() mark.TopMost))
            Ui.Run(Sub() SkinManager.SetTopMost(handle, False))
            Assert.False(Ui.Run(Function() mark.TopMost))
        Finally
            Ui.Run(Sub() mark.Dispose())
        End Try
    End Sub

    <Fact>
    Public Sub TheDesktopCaptureIsTheScreenWithWhatIsOnIt()
        Dim mark As Form = ShowMark()
        Try
            Dim shot As Bitmap = Ui.Run(Function() CType(New ScreenCapture().CaptureDesktop(), Bitmap))
            Assert.Equal(Screen.PrimaryScreen.Bounds.Size, shot.Size)
            Assert.Equal(Marked.ToArgb(), shot.GetPixel(120, 120).ToArgb())
        Finally
            Ui.Run(Sub() mark.Dispose())
        End Try
    End Sub

    <Fact>
    Public Sub ThePickerTakesTheColourUnderTheMouse()
        Dim mark As Form = ShowMark()
        Try
            SkinManager.InitializeLanguage()
            SkinManager.MouseOffset = New Point(600, 400)
            SkinManager.CurrentSkin.MagnifierImage = New Bitmap(60, 30)
            Dim picked As Color = Ui.Run(Function()
                                             Using picker As New PixelPickerForm
                                                 picker.Show()
                                                 Application.DoEvents()
                                                 Cursor.Position = New Point(115, 125)
                                                 Ui.Call_(picker.pbMagnifier, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
                                             End Using
                                             Return SkinManager.CurrentSkin.PickedColour
                                         End Function)
            Assert.Equal(Marked.ToArgb(), picked.ToArgb())
        Finally
            Ui.Run(Sub() mark.Dispose())
        End Try
    End Sub

End Class
