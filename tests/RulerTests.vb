''' <summary>
''' The ruler's own jobs, driven through its key, mouse and paint events as the program wires them.
''' </summary>
Public Class RulerTests
    Implements IDisposable

    Private ReadOnly Ruler As RulerForm = Ui.StartRuler()

    Public Sub Dispose() Implements IDisposable.Dispose
        Ui.Close(Ruler)
    End Sub

    Private ReadOnly Property Location As Point
        Get
            Return Ui.Run(Function() Ruler.RulerPanel.Location)
        End Get
    End Property

    Private Function Value(ByVal name As String) As Object
        Return Ui.Run(Function() Ui.Field(Ruler, name))
    End Function

    ''' <summary>
    ''' The colour on screen at a point of the ruler panel, once its paint has run.
    ''' </summary>
    Private Function PixelAt(ByVal x As Integer, ByVal y As Integer) As Color
        Return Ui.Run(Function()
                          Ruler.RulerPanel.Refresh()
                          Application.DoEvents()
                          Dim onScreen As Point = Ruler.RulerPanel.PointToScreen(New Point(x, y))
                          Using pixel As New Bitmap(1, 1)
                              Using g As Graphics = Graphics.FromImage(pixel)
                                  g.CopyFromScreen(onScreen, Point.Empty, New Size(1, 1))
                              End Using
                              Return pixel.GetPixel(0, 0)
                          End Using
                      End Function)
    End Function

    <Fact>
    Public Sub ArrowKeysMoveTheRulerAndShiftMovesItByTheBumpStep()
        Dim start As Point = Location
        Ui.Press(Ruler, Keys.Right)
        Ui.Press(Ruler, Keys.Down)
        Ui.Press(Ruler, Keys.Left Or Keys.Shift)
        Assert.Equal(New Point(start.X + 1 - SkinManager.BumpStep, start.Y + 1), Location)
    End Sub

    <Fact>
    Public Sub DraggingTheBodyMovesTheRuler()
        Dim start As Point = Location
        Ui.Mouse(Ruler, "OnMouseDown", MouseButtons.Left, 300, 60)
        Ui.Mouse(Ruler, "OnMouseMove", MouseButtons.Left, 340, 30)
        ' A tick of the auto-expand timer while the button is held does not end the drag: the
        ' button is held in the X driver's state, which Control.MouseButtons reads under Mono.
        Dim buttonState As Reflection.FieldInfo = GetType(Control).Assembly.GetType("System.Windows.Forms.XplatUIX11").GetField("MouseState", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        buttonState.SetValue(Nothing, MouseButtons.Left)
        Ui.Run(Sub() Ui.Call_(Ruler, "OnTick", Nothing, EventArgs.Empty))
        buttonState.SetValue(Nothing, MouseButtons.None)
        Ui.Mouse(Ruler, "OnMouseMove", MouseButtons.Left, 310, 70)
        Assert.Equal(New Point(start.X + 50, start.Y - 20), Location)
        ' A tick once the button is up ends it, though its release was not seen.
        Ui.Run(Sub() Ui.Call_(Ruler, "OnTick", Nothing, EventArgs.Empty))
        Ui.Mouse(Ruler, "OnMouseMove", MouseButtons.Left, 320, 80)
        Ui.Mouse(Ruler, "OnMouseUp", MouseButtons.Left, 320, 80)
        Assert.Equal(New Point(start.X + 50, start.Y - 20), Location)
    End Sub

    <Fact>
    Public Sub TheFenceKeepsTheRulerOnScreenOnlyWhenOn()
        Ui.Run(Sub() Ruler.RulerPanel.Location = New Point(0, 0))
        SkinManager.IsFencedOnScreen = True
        Ui.Press(Ruler, Keys.Left)
        Assert.Equal(New Point(0, 0), Location)
        SkinManager.IsFencedOnScreen = False
        Ui.Press(Ruler, Keys.Left)
        Assert.Equal(New Point(-1, 0), Location)
    End Sub

    <Fact>
    Public Sub DraggingTheEndHandleSetsTheLengthNotBelow100()
        Dim width As Integer = Ui.Run(Function() Ruler.RulerPanel.Width)
        Ui.Mouse(Ruler, "OnMouseDown", MouseButtons.Left, width - 5, 85)
        Ui.Mouse(Ruler, "OnMouseMove", MouseButtons.Left, 499, 85)
        Assert.Equal(500, Ui.Run(Function() Ruler.RulerPanel.Width))
        Ui.Mouse(Ruler, "OnMouseMove", MouseButtons.Left, 20, 85)
        Ui.Mouse(Ruler, "OnMouseUp", MouseButtons.Left, 20, 85)
        Assert.Equal(100, Ui.Run(Function() Ruler.RulerPanel.Width))
    End Sub

    <Fact>
    Public Sub MiddleClickOnTheEndStretchesToTheNextColourEdge()
        ' Right of the ruler the screen is one colour up to its edge.
        Dim width As Integer = Ui.Run(Function() Ruler.RulerPanel.Width)
        Ui.Mouse(Ruler, "OnMouseDown", MouseButtons.Middle, width - 5, 85)
        Assert.Equal(Screen.PrimaryScreen.Bounds.Width, Ui.Run(Function() Ruler.RulerPanel.Right))
    End Sub

    <Fact>
    Public Sub AClickOnTheScaleSetsTheMarkerFromEitherZero()
        Dim width As Integer = Ui.Run(Function() Ruler.RulerPanel.Width)
        Ui.Mouse(Ruler, "OnMouseDown", MouseButtons.Left, 99, 10)
        Assert.Equal(100, Value("HoveredGuide"))
        Assert.Equal(width - 100, Value("LeftGuideIndex"))
        Assert.Equal(SkinManager.CurrentSkin.MarkerColor.ToArgb(), PixelAt(99, 50).ToArgb())

        Ui.Run(Sub() Ui.SetField(Ruler, "LeftToRightHor", False))
        Ui.Mouse(Ruler, "OnMouseDown", MouseButtons.Left, 99, 10)
        Assert.Equal(width - 99, Value("LeftGuideIndex"))
    End Sub

    <Fact>
    Public Sub TheScaleHasItsTicksAndTheLengthLabel()
        ' The tick of 100 is 20 long, the one of 105 is 5 long; 102 has none.
        Dim tick As Integer = SkinManager.CurrentSkin.BorderColor.ToArgb()
        Assert.Equal(tick, PixelAt(99, 18).ToArgb())
        Assert.Equal(tick, PixelAt(104, 3).ToArgb())
        Assert.NotEqual(tick, PixelAt(104, 8).ToArgb())
        Assert.NotEqual(tick, PixelAt(101, 3).ToArgb())
        Dim width As Integer = Ui.Run(Function() Ruler.RulerPanel.Width)
        Dim label As Integer = SkinManager.CurrentSkin.TextColor.ToArgb()
        Assert.Contains(Enumerable.Range(width - 30, 30).SelectMany(Function(x) Enumerable.Range(67, 12).Select(Function(y) New Point(x, y))),
                        Function(p) PixelAt(p.X, p.Y).ToArgb() = label)
    End Sub

    <Fact>
    Public Sub TheGuidesSitAtHalfThirdsAndTheGoldenRatio()
        Ui.Run(Sub() Ui.SetField(Ruler, "RulerWidth", 500.0F))
        Assert.Equal(18, Ui.Run(Function() Ui.Call_(Ruler, "HalfRoundedByDigit", 37)))
        Assert.Equal(309, Ui.Run(Function() Ui.Call_(Ruler, "GoldenRatioSize")))
        Dim thirds() As Object = {0, 0}
        Ui.Run(Sub() Ui.Call_(Ruler, "SplitIntoThirds", thirds))
        Assert.Equal({167, 333}, thirds.Cast(Of Integer)())
    End Sub

    <Fact>
    Public Sub LabelsOfASegmentComeOutInOrderAlongTheScale()
        Dim taken As New List(Of Integer)
        Ui.Run(Sub()
                   For Each name As String In {"ExtractSmallest", "ExtractLargest"}
                       Ui.Call_(Ruler, "ClearLevels")
                       Ui.Call_(Ruler, "AddLevel", 250, Color.Red)
                       Ui.Call_(Ruler, "AddLevel", 120, Color.Blue)
                       Ui.Call_(Ruler, "AddLevel", 300, Color.Green)
                       For i As Integer = 1 To 3
                           Dim band() As Object = {0, Color.Empty}
                           Ui.Call_(Ruler, name, band)
                           taken.Add(CInt(band(0)))
                       Next
                   Next
               End Sub)
        Assert.Equal({120, 250, 300, 300, 250, 120}, taken)
    End Sub

    <Fact>
    Public Sub RotateFlipAndHomeReset()
        Dim width As Single = CSng(Value("RulerWidth"))
        Ui.Mouse(Ruler, "OnMouseDown", MouseButtons.Left, 99, 10)
        Ui.Press(Ruler, Keys.Divide)
        Assert.False(SkinManager.IsTracking)
        Assert.Equal(New Size(100, CInt(width)), Ui.Run(Function() Ruler.RulerPanel.Size))
        Ui.Press(Ruler, Keys.I)
        Assert.False(CBool(Value("ScaleOnTop")))

        Ui.Press(Ruler, Keys.Home)
        Assert.True(SkinManager.IsTracking)
        Assert.True(CBool(Value("ScaleOnTop")))
        Assert.Equal(New Size(250, 100), Ui.Run(Function() Ruler.RulerPanel.Size))
        Assert.Equal(SkinManager.MouseAnchor, Location)
        ' The marker set before the turn is cleared, however often Home is pressed.
        Ui.Press(Ruler, Keys.Home)
        Assert.Equal({-1, -1, -1, -1}, {"HoveredGuide", "LeftGuideIndex", "SelectedGuide", "RightGuideIndex"}.Select(Function(name) CInt(Value(name))))
    End Sub

    <Fact>
    Public Sub TheReadingGuideTurnsOnGrowsShrinksAndHidesItsIcons()
        Ui.Press(Ruler, Keys.I Or Keys.Shift)
        Assert.True(SkinManager.IsLoaded)
        ' Its first paint gives the guide its least thickness, 21 on a horizontal ruler.
        Ui.Run(Sub() Ruler.RulerPanel.Refresh())
        Assert.Equal(21, Value("ReadingGuideThickness"))
        ' Quick presses take longer steps, so only the direction of each step is certain.
        Dim thickness As Integer = CInt(Value("ReadingGuideThickness"))
        Ui.Press(Ruler, Keys.PageDown)
        Dim thicker As Integer = CInt(Value("ReadingGuideThickness"))
        Assert.True(thicker > thickness)
        Assert.Equal(thicker + 10, Ui.Run(Function() Ruler.RulerPanel.Height))
        Ui.Press(Ruler, Keys.PageUp)
        Assert.True(CInt(Value("ReadingGuideThickness")) < thicker)

        ' The mouse away from the icons starts the timer that hides them.
        Ui.Mouse(Ruler, "OnMouseMove", MouseButtons.None, 300, 5)
        Dim deadline As Date = Now.AddSeconds(10)
        Do Until SkinManager.IsSaving OrElse Now > deadline
            Threading.Thread.Sleep(100)
        Loop
        Assert.True(SkinManager.IsSaving)
        Ui.Press(Ruler, Keys.I Or Keys.Shift)
    End Sub

    <Fact>
    Public Sub AutoExpandTakesBackJustTheStepsItGrewTheGuideBy()
        SkinManager.IsAutoExpand = True
        Ui.Press(Ruler, Keys.Divide)
        Ui.Press(Ruler, Keys.I Or Keys.Shift)
        Dim hover As Action = Sub()
                                  Dim icons As Rectangle = CType(Value("PanelBoundsM"), Rectangle)
                                  Ui.Mouse(Ruler, "OnMouseMove", MouseButtons.None, icons.X + 2, icons.Y + 2)
                              End Sub
        Try
            ' Over the icons a thinner guide grows to 30; the timer's tick takes the steps back.
            Ui.Run(Sub() Ui.SetField(Ruler, "ReadingGuideThickness", 20))
            Threading.Thread.Sleep(200)
            hover()
            Assert.True(CInt(Value("ReadingGuideThickness")) >= 30)
            Ui.Run(Sub() Ui.Call_(Ruler, "OnTick", Ruler, EventArgs.Empty))
            Assert.Equal(20, Value("ReadingGuideThickness"))
            ' A thicker guide does not grow, and the mouse leaving takes nothing off.
            Ui.Run(Sub()
                       Ui.SetField(Ruler, "ReadingGuideThickness", 40)
                       Ruler.RepaintTimer.Stop()
                   End Sub)
            hover()
            Ui.Mouse(Ruler, "OnMouseMove", MouseButtons.None, 50, 300)
            Assert.Equal(40, Value("ReadingGuideThickness"))
        Finally
            SkinManager.IsAutoExpand = False
            Ui.Press(Ruler, Keys.I Or Keys.Shift)
        End Try
    End Sub

    <Fact>
    Public Sub AZoomedLabelIsInsetFromItsSegmentOnceByTheFactor()
        ' The first segment's label of the second layout starts 22 in, 44 at a factor of 2.
        Dim left As Integer = Ui.Run(Function()
                                         Using drawn As New Bitmap(400, 100), g As Graphics = Graphics.FromImage(drawn)
                                             Ui.SetField(Ruler, "_canvas", g)
                                             SkinManager.DrawMode = 2
                                             Ui.Call_(Ruler, "DrawLabel", 50, 0, 2, 1, Brushes.Black)
                                             SkinManager.DrawMode = 1
                                             Return Enumerable.Range(0, 400).First(Function(x) Enumerable.Range(0, 100).Any(Function(y) drawn.GetPixel(x, y).A > 0))
                                         End Using
                                     End Function)
        Assert.InRange(left, 44, 50)
    End Sub

    <Fact>
    Public Sub TheGuideStopsAtZeroAndAtHalfTheScreen()
        Ui.Run(Sub() Ui.SetField(Ruler, "ReadingGuideThickness", 0))
        Assert.False(CBool(Ui.Run(Function() Ui.Call_(Ruler, "DecreaseReadingGuideThickness"))))
        Dim half As Integer = Screen.PrimaryScreen.Bounds.Height \ 2
        Ui.Run(Sub() Ui.SetField(Ruler, "ReadingGuideThickness", half - 1))
        Assert.True(CBool(Ui.Run(Function() Ui.Call_(Ruler, "IncreaseReadingGuideThickness"))))
        Assert.False(CBool(Ui.Run(Function() Ui.Call_(Ruler, "IncreaseReadingGuideThickness"))))
        Assert.Equal(half, Value("ReadingGuideThickness"))
    End Sub

    <Fact>
    Public Sub TheNextSkinIsLoadedOntoTheRuler()
        ' The listing stands in for the skin folder's, whose pattern is hidden.
        SkinManager.SkinNames = {"-1266725726", "-1266727576", "-1266727585", "-1266727677"}
        SkinManager.ComputeAdjacentSkins()
        Ui.Press(Ruler, Keys.O)
        Assert.Equal("-1266727677", SkinManager.CurrentSkin.SkinName)
        Assert.Equal(0.5, Ui.Run(Function() Ruler.Opacity), 2)
        SkinManager.SkinNames = Nothing
    End Sub

    <Fact>
    Public Sub HoveringAnIconShowsItsTipAndTheHelpIconTurnsTipsOff()
        Ui.Mouse(Ruler, "OnMouseMove", MouseButtons.None, 5, 75)
        Assert.StartsWith("-1266713815", Ui.Run(Function() Ruler.RulerToolTip.GetToolTip(Ruler.RulerPanel)))
        Dim shown As Boolean = SkinManager.IsHelpShown
        Ui.Mouse(Ruler, "OnMouseDown", MouseButtons.Left, 5, 95)
        Assert.Equal(Not shown, SkinManager.IsHelpShown)
        Assert.Equal(Not shown, Ui.Run(Function() Ruler.RulerToolTip.Active))
    End Sub

End Class
