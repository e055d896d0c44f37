' Draws a skinned overlay of small icon buttons onto two panels, a bottom strip and a right strip.
' The Load handler makes the window topmost through SkinManager and then clears the loading flag.
' Only after that does a resize apply the skin's transparency key, opacity, background layout and
' fresh panel bitmaps, and then call RepaintOverlay. RepaintOverlay gives each panel's Graphics in
' turn to DrawButtons. DrawButtons lays out 10-pixel cells at the panel corners, stores the chosen
' button rectangles in the form-level fields, and asks SkinManager to draw each icon.
Partial Public NotInheritable Class OverlayForm
    Dim g As Graphics
    ''' <summary>
    ''' Stays True until the Load handler finishes, so Resize events raised before then do no skin
    ''' work.
    ''' </summary>
    Dim m_bLoading As Boolean = True

    ''' <summary>
    ''' Button areas in panel coordinates, rewritten by DrawButtons on every repaint; they hold the
    ''' layout of whichever panel was drawn last.
    ''' </summary>
    Dim RctSpare As Rectangle, RctEyedrop As Rectangle, RctWindow As Rectangle, RctWindow2 As Rectangle
    Dim RctGrid As Rectangle, RctMinimize As Rectangle, RctPlus As Rectangle, RctAlign As Rectangle
    Dim RctSlash As Rectangle, RctClose As Rectangle, RctCircle As Rectangle, RctSpare2 As Rectangle
    Dim RctCover As Rectangle, RctCorner As Rectangle

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub OverlayForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The window handle is narrowed to Int32 for SetTopMost, and the loading flag is cleared
        ' only after this call, so later resizes apply the skin.
        SkinManager.SetTopMost(CInt(Me.Handle.ToInt64), True)
        m_bLoading = False
    End Sub

    Private Sub OverlayForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try
            If m_bLoading Then
                Exit Sub
            End If

            ' Pixels drawn in SkinManager.DefaultBackColour are shown as transparent.
            Me.TransparencyKey = SkinManager.DefaultBackColour

            Me.Opacity = SkinManager.CurrentSkin.Opacity
            If SkinManager.CurrentSkin.TileBackground Then
                'Tiles the Background
                BottomPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Tile
                RightPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Tile
            Else
                'Stretches the Background
                BottomPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
                RightPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
            End If

            ' Each panel gets its own bitmap copy of the skin image, in place of the last one.
            If BottomPanel.BackgroundImage IsNot Nothing Then BottomPanel.BackgroundImage.Dispose()
            ' Old images are disposed before replacement because every resize allocates two new
            ' bitmaps.
            If RightPanel.BackgroundImage IsNot Nothing Then RightPanel.BackgroundImage.Dispose()
            BottomPanel.BackgroundImage = New Bitmap(SkinManager.CurrentSkin.BottomImage)
            RightPanel.BackgroundImage = New Bitmap(SkinManager.CurrentSkin.RightImage)
            ' Pumps pending messages so the panels paint their new backgrounds before the icons
            ' are drawn over them through CreateGraphics; that drawing is not retained and is lost
            ' on a panel's next repaint.
            Application.DoEvents()
            Call RepaintOverlay()

        Catch ex As Exception
            ' Any failure while applying the skin is shown in a modal message box and not
            ' propagated out of the event.
            MsgBox("Error: " & ex.Message, MsgBoxStyle.Critical, "Error")

        End Try
    End Sub

    Private Sub OverlayForm_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged

        ' Restoring at once keeps the overlay from staying minimized; setting WindowState raises
        ' SizeChanged again, which then finds Normal and stops.
        If Me.WindowState = FormWindowState.Minimized Then Me.WindowState = FormWindowState.Normal

    End Sub


    ''' <summary>
    ''' Builds a block of 10-pixel cells, two columns by three rows, at each corner of a panel of
    ''' the given size, assigns cells to buttons by orientation, and draws each icon. Example for a
    ''' horizontal panel 300 wide and 40 high: the bottom-left block starts at (0,10), so RctPlus is
    ''' (0,10), RctCircle (10,10) and RctAlign (10,30); the bottom-right block starts at (280,10),
    ''' so RctClose is (290,30).
    ''' </summary>
    Private Sub DrawButtons(ByVal gr As Graphics, ByVal width As Integer, ByVal height As Integer, ByVal horizontal As Boolean)
        ' Static locals keep their values between calls, but each one is reassigned on every call
        ' before it is read.
        Static RctTL1 As Rectangle, RctTL2 As Rectangle, RctTL3 As Rectangle, RctTL4 As Rectangle, RctTL5 As Rectangle, RctTL6 As Rectangle
        Static RctTR1 As Rectangle, RctTR2 As Rectangle, RctTR3 As Rectangle, RctTR4 As Rectangle, RctTR5 As Rectangle, RctTR6 As Rectangle
        Static RctBL1 As Rectangle, RctBL2 As Rectangle, RctBL3 As Rectangle, RctBL4 As Rectangle, RctBL5 As Rectangle, RctBL6 As Rectangle
        Static RctBR1 As Rectangle, RctBR2 As Rectangle, RctBR3 As Rectangle, RctBR4 As Rectangle, RctBR5 As Rectangle, RctBR6 As Rectangle
        Static pOpacity As Int32, pAdditionPx As Int32
        Try

            If horizontal = True Then
                Dim temp As Integer = height
                height = temp
            Else
                Dim temp2 As Integer = width
                width = temp2
            End If
            'TRIANGLES TOP LEFT 
            RctTL1 = New Rectangle(0, 0, 10, 10)
            RctTL2 = New Rectangle(RctTL1.X + 10, RctTL1.Y, 10, 10)
            RctTL3 = New Rectangle(RctTL1.X, RctTL1.Y + 10, 10, 10)
            RctTL4 = New Rectangle(RctTL1.X + 10, RctTL1.Y + 10, 10, 10)
            RctTL5 = New Rectangle(RctTL1.X, RctTL1.Y + 20, 10, 10)
            RctTL6 = New Rectangle(RctTL1.X + 10, RctTL1.Y + 20, 10, 10)

            'TRIANGLES TOP RIGHT 
            RctTR1 = New Rectangle(width - 20, 0, 10, 10)
            RctTR2 = New Rectangle(RctTR1.X + 10, RctTR1.Y, 10, 10)
            RctTR3 = New Rectangle(RctTR1.X, RctTR1.Y + 10, 10, 10)
            RctTR4 = New Rectangle(RctTR1.X + 10, RctTR1.Y + 10, 10, 10)
            RctTR5 = New Rectangle(RctTR1.X, RctTR1.Y + 20, 10, 10)
            RctTR6 = New Rectangle(RctTR1.X + 10, RctTR1.Y + 20, 10, 10)

            'TRIANGLES BOTTOM LEFT 
            RctBL1 = New Rectangle(0, height - 30, 10, 10)
            RctBL2 = New Rectangle(RctBL1.X + 10, RctBL1.Y, 10, 10)
            RctBL3 = New Rectangle(RctBL1.X, RctBL1.Y + 10, 10, 10)
            RctBL4 = New Rectangle(RctBL1.X + 10, RctBL1.Y + 10, 10, 10)
            RctBL5 = New Rectangle(RctBL1.X, RctBL1.Y + 20, 10, 10)
            RctBL6 = New Rectangle(RctBL1.X + 10, RctBL1.Y + 20, 10, 10)

            'TRIANGLES BOTTOM Right 
            RctBR1 = New Rectangle(width - 20, height - 30, 10, 10)
            RctBR2 = New Rectangle(RctBR1.X + 10, RctBR1.Y, 10, 10)
            RctBR3 = New Rectangle(RctBR1.X, RctBR1.Y + 10, 10, 10)
            RctBR4 = New Rectangle(RctBR1.X + 10, RctBR1.Y + 10, 10, 10)
            RctBR5 = New Rectangle(RctBR1.X, RctBR1.Y + 20, 10, 10)
            RctBR6 = New Rectangle(RctBR1.X + 10, RctBR1.Y + 20, 10, 10)

            ' In the horizontal layout, all six bottom-left cells and the lower four bottom-right
            ' cells are used; RctCover spans the whole 20x30 left block and RctCorner the lower
            ' 20x20 of the right block.
            If horizontal = True Then

                'Horizontal
                'LEFT
                RctPlus = RctBL1
                RctCircle = RctBL2
                RctWindow = RctBL3
                RctGrid = RctBL4
                RctSlash = RctBL5
                RctAlign = RctBL6
                'RIGHT
                RctEyedrop = RctBR3
                RctWindow2 = RctBR4
                RctMinimize = RctBR5
                RctClose = RctBR6
                RctCover = New Rectangle(RctBL1.X, RctBL1.Y, 20, 30)
                RctCorner = New Rectangle(RctBR3.X, RctBR3.Y, 20, 20)

            Else

                'Vertical
                'LEFT
                RctWindow = RctTR1
                RctSlash = RctTR2
                RctGrid = RctTR3
                RctAlign = RctTR4
                RctCircle = RctTR5
                RctPlus = RctTR6
                'RIGHT
                RctEyedrop = RctBR3
                RctMinimize = RctBR4
                RctWindow2 = RctBR5
                RctClose = RctBR6
                RctCover = New Rectangle(RctTR1.X, RctTR1.Y, 20, 30)
                RctCorner = New Rectangle(RctBR3.X, RctBR3.Y, 20, 20)

            End If

            ' DrawWindowIcon is called twice, once for RctWindow and once for RctWindow2, and only
            ' the align icon is told the orientation.
            SkinManager.DrawEyedropIcon(gr, RctEyedrop)
            SkinManager.DrawPlusIcon(gr, RctPlus)
            SkinManager.DrawGridIcon(gr, RctGrid)
            SkinManager.DrawWindowIcon(gr, RctWindow)
            SkinManager.DrawSlashIcon(gr, RctSlash)
            SkinManager.DrawAlignIcon(gr, RctAlign, horizontal, True)
            SkinManager.DrawCircleIcon(gr, RctCircle)
            SkinManager.DrawWindowIcon(gr, RctWindow2)
            SkinManager.DrawMinimizeIcon(gr, RctMinimize)
            SkinManager.DrawCloseIcon(gr, RctClose)

        Catch ex As Exception


            Exit Sub

        End Try

    End Sub



    ''' <summary>
    ''' Draws the bottom panel first and the right panel second, so the shared button fields end up
    ''' holding the right panel's layout; each Graphics is disposed right after its panel is drawn.
    ''' </summary>
    Private Sub RepaintOverlay()
        g = BottomPanel.CreateGraphics()
        DrawButtons(g, BottomPanel.Width, BottomPanel.Height, True)
        g.Dispose()
        g = RightPanel.CreateGraphics()
        DrawButtons(g, RightPanel.Width, RightPanel.Height, False)
        g.Dispose()
    End Sub

End Class
