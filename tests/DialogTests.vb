''' <summary>
''' The dialogs the ruler opens from its keys, answered as a user would, and what reaches the ruler.
''' </summary>
Public Class DialogTests
    Implements IDisposable

    Private ReadOnly Ruler As RulerForm = Ui.StartRuler()

    Public Sub Dispose() Implements IDisposable.Dispose
        Ui.Close(Ruler)
    End Sub

    Private ReadOnly Property PanelSize As Size
        Get
            Return Ui.Run(Function() Ruler.RulerPanel.Size)
        End Get
    End Property

    <Fact>
    Public Sub DecliningTheExitQuestionKeepsTheRuler()
        Ui.Answer(Of AboutForm)(Sub(dialog) dialog.ButtonNo.PerformClick())
        Ui.Press(Ruler, Keys.Escape)
        Assert.False(SkinManager.IsExitConfirmed)
        Assert.True(Ui.Run(Function() Ruler.Visible))
    End Sub

    <Fact>
    Public Sub TheLengthDialogSetsTheLengthAndCancelKeepsIt()
        Ui.Answer(Of ProgressForm)(Sub(dialog)
                                       dialog.NumericLength.Value = 420
                                       dialog.ButtonOK.PerformClick()
                                   End Sub)
        Ui.Press(Ruler, Keys.D3)
        Assert.Equal(420, PanelSize.Width)
        Ui.Answer(Of ProgressForm)(Sub(dialog)
                                       dialog.NumericLength.Value = 300
                                       dialog.ButtonCancel.PerformClick()
                                   End Sub)
        Ui.Press(Ruler, Keys.D3)
        Assert.Equal(420, PanelSize.Width)
    End Sub

    <Fact>
    Public Sub MagnifyingShowsTheDesktopMagnifiedAndHomeGoesBack()
        Dim size As Size = PanelSize
        Ui.Answer(Of RegionSelectDialog)(Sub(dialog)
                                             dialog.ComboFactor.SelectedIndex = 1
                                             dialog.ButtonOK.PerformClick()
                                         End Sub)
        Ui.Press(Ruler, Keys.Add)
        Assert.Equal(2, SkinManager.DrawMode)
        Assert.Equal(New Size(size.Width * 2, size.Height), PanelSize)
        Ui.Run(Sub()
                   Assert.True(Ruler.ZoomPanel.Visible)
                   Assert.Equal(New Size(Screen.PrimaryScreen.Bounds.Width * 2, Screen.PrimaryScreen.Bounds.Height * 2), Ruler.ZoomPanel.BackgroundImage.Size)
               End Sub)
        Ui.Press(Ruler, Keys.Home)
        Assert.Equal(1, SkinManager.DrawMode)
        Assert.False(Ui.Run(Function() Ruler.ZoomPanel.Visible))

        ' From one factor straight to another, then back to none: the ruler is where it was.
        Dim start As New Point(120, 60)
        Ui.Run(Sub() Ruler.RulerPanel.Location = start)
        For Each factor As Integer In {1, 2, 0}
            Ui.Answer(Of RegionSelectDialog)(Sub(dialog)
                                                 dialog.ComboFactor.SelectedIndex = factor
                                                 dialog.ButtonOK.PerformClick()
                                             End Sub)
            Ui.Press(Ruler, Keys.Add)
        Next
        Assert.Equal(start, Ui.Run(Function() Ruler.RulerPanel.Location))
    End Sub

    <Fact>
    Public Sub TheSettingsDialogChangesWhatTheRulerReadsAndSavesTheSkin()
        Ui.Answer(Of SettingsForm)(Sub(dialog)
                                       dialog.NumericBump.Value = 7
                                       dialog.NumericScale.Value = 2
                                       ' The colour dialog is closed unchanged: the button keeps the colour.
                                       dialog.ButtonMeasuring.BackColor = Color.FromArgb(255, 255, 128, 0)
                                       dialog.ButtonMeasuring.PerformClick()
                                       dialog.ButtonOK.PerformClick()
                                   End Sub)
        Ui.Press(Ruler, Keys.OemQuestion Or Keys.Shift)
        Assert.Equal(2.0F, galvorix.My.Settings.scale)
        Dim start As Point = Ui.Run(Function() Ruler.RulerPanel.Location)
        Ui.Press(Ruler, Keys.Right Or Keys.Shift)
        Assert.Equal(start.X + 7, Ui.Run(Function() Ruler.RulerPanel.Location.X))

        SkinManager.CurrentSkin.LineMeasuringColour = Color.Empty
        Assert.True(SkinManager.LoadSkin(SkinManager.CurrentSkin.SkinName))
        Assert.Equal(Color.FromArgb(255, 255, 128, 0).ToArgb(), SkinManager.CurrentSkin.MarkerColor.ToArgb())
        Assert.Equal(1.0F, SkinManager.CurrentSkin.OpacityLevel)
        galvorix.My.Settings.scale = 1
    End Sub

End Class
