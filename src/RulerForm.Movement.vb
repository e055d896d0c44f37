Partial Public NotInheritable Class RulerForm
    Inherits Form

    ''' <summary>
    ''' A label waiting to be drawn in one segment of the scale: where it is and its colour.
    ''' </summary>
    Private Structure Band
        Dim Position As Integer
        Dim BandColor As Color
    End Structure

    ' The button squares that UpdateHandleRects lays out at the ruler's four corners.
    Private HorizontalRulerBounds, VerticalRulerBounds, ReadingGuideBounds, ScaleButtonBounds,
        CloseButtonBounds, MinimizeButtonBounds, MenuButtonBounds, HelpButtonBounds,
        SettingsButtonBounds, ZoomInBounds, ZoomOutBounds, LockButtonBounds, RotateButtonBounds,
        ExpandButtonBounds, ShrinkButtonBounds, TopHandleBounds, BottomHandleBounds,
        LeftHandleBounds, RightHandleBounds, SkinPreviewBounds, BalloonBounds, TooltipBounds,
        DragBounds, ResizeBounds As Rectangle

    ''' <summary>
    ''' Adds a label to the segment being drawn. Slots are 1-based and counted in SegmentCount.
    ''' </summary>
    Private Sub AddLevel(ByVal position As Integer, ByVal color As Color)
        SegmentCount += 1
        RulerSegments(SegmentCount).Position = position
        RulerSegments(SegmentCount).BandColor = color
    End Sub

    ' The arrow keys move the ruler one pixel, or the Bump step with Shift.
    Private Sub MoveLeft(ByVal e As KeyEventArgs)
        MoveBy(-KeyStep(e), 0)
    End Sub

    Private Sub MoveRight(ByVal e As KeyEventArgs)
        MoveBy(KeyStep(e), 0)
    End Sub

    Private Sub MoveUp(ByVal e As KeyEventArgs)
        MoveBy(0, -KeyStep(e))
    End Sub

    Private Sub MoveDown(ByVal e As KeyEventArgs)
        MoveBy(0, KeyStep(e))
    End Sub

    Private Function KeyStep(ByVal e As KeyEventArgs) As Integer
        Return If(e.Shift, SkinManager.BumpStep, 1)
    End Function

    ''' <summary>
    ''' Moves the ruler only where it can be placed. MovePanelTo keeps the locked axis.
    ''' </summary>
    Private Sub MoveBy(ByVal dx As Integer, ByVal dy As Integer)
        Dim target As New Point(RulerPanel.Location.X + dx, RulerPanel.Location.Y + dy)
        If CanPlaceAt(target) Then
            MovePanelTo(target)
        End If
    End Sub

    ' The wheel moves the ruler up and down, and with Shift left and right.
    Private Sub WheelUp(ByVal e As KeyEventArgs)
        MoveUp(e)
        RedrawCanvas()
    End Sub

    Private Sub WheelDown(ByVal e As KeyEventArgs)
        MoveDown(e)
        RedrawCanvas()
    End Sub

    Private Sub WheelUpShift(ByVal e As KeyEventArgs)
        MoveLeft(e)
        RedrawCanvas()
    End Sub

    Private Sub WheelDownShift(ByVal e As KeyEventArgs)
        MoveRight(e)
        RedrawCanvas()
    End Sub

    ''' <summary>
    ''' Turns the ruler between horizontal and vertical: its length and thickness swap, and the
    ''' length shrinks where the ruler would no longer fit.
    ''' </summary>
    Private Sub RotateRuler()
        SkinManager.IsTracking = Not SkinManager.IsTracking
        SkinManager.IsNotTracking = Not SkinManager.IsTracking
        Dim length As Single = RulerWidth
        RulerWidth = RulerHeight
        RulerHeight = length
        GrowToLimit()
        UpdateHandleRects()
        RefreshDisplay()
    End Sub

    ''' <summary>
    ''' Help balloons on and off, as the settings dialog sets them.
    ''' </summary>
    Private Sub ShowHelp()
        SkinManager.IsHelpShown = Not SkinManager.IsHelpShown
        If SkinManager.IsHelpShown = False Then
            RulerToolTip.SetToolTip(RulerPicture, "")
        End If
        RulerToolTip.Active = SkinManager.IsHelpShown
    End Sub

    ''' <summary>
    ''' The help balloons follow the saved setting, as after the settings dialog.
    ''' </summary>
    Private Sub FinishStartup()
        RulerToolTip.Active = SkinManager.IsHelpShown
    End Sub

    Private Sub MigrateSettings()
        ' No earlier layout of the settings is known: Upgrade brings the previous version's values.
    End Sub

    ''' <summary>
    ''' Grows or shrinks the length one step at a time while the ruler can be placed, as
    ''' StepPanelHorizontal moves it, never below 100.
    ''' </summary>
    Private Sub StepRulerWidth(ByVal stepX As Integer)
        For attempt As Integer = 1 To 250
            RulerWidth += stepX
            If RulerWidth < 100 OrElse CanPlaceAt(RulerPanel.Location) = False Then
                RulerWidth -= stepX
                Exit For
            End If
        Next
    End Sub

    Private Sub StepRulerHeight(ByVal stepY As Integer)
        For attempt As Integer = 1 To 250
            RulerHeight += stepY
            If RulerHeight < 100 OrElse CanPlaceAt(RulerPanel.Location) = False Then
                RulerHeight -= stepY
                Exit For
            End If
        Next
    End Sub

    Private Sub HideGuideIcons(ByVal sender As Object, ByVal e As EventArgs)
        GuideTimer.Stop()
        If SkinManager.IsLoaded Then
            SkinManager.IsSaving = True
            RulerPanel.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Draws the scale along its side: a tick every 5, longer every 10, 50 and 100, and the
    ''' number of each 100, counted from the zero end and magnified by DrawMode. A value sits on
    ''' the pixel that a click sets it with. The length label follows when IsLengthShown is on.
    ''' </summary>
    Private Sub DrawTickMarks()
        Dim tickPen As New Pen(SkinManager.CurrentSkin.BorderColor)
        Dim numberBrush As New SolidBrush(SkinManager.CurrentSkin.NumbersColour)
        Dim length As Integer = CInt(If(SkinManager.IsTracking, RulerWidth, RulerHeight))
        Dim fromZero As Boolean = If(SkinManager.IsTracking, LeftToRightHor, LeftToRightVer)
        Dim thickness As Integer = CInt(If(SkinManager.IsTracking, RulerHeight, RulerWidth))
        Dim last As Integer = length * SkinManager.DrawMode - 1

        For value As Integer = 0 To length Step 5
            Dim tick As Integer = 5
            If value Mod 100 = 0 Then
                tick = 20
            ElseIf value Mod 50 = 0 Then
                tick = 15
            ElseIf value Mod 10 = 0 Then
                tick = 10
            End If
            Dim along As Integer = Math.Max(0, Math.Min(last, If(fromZero, value - 1, length - value) * SkinManager.DrawMode))
            ' The tick starts at the scale's edge: top or bottom, left or right.
            Dim edge As Integer = If(ScaleOnTop, 0, thickness - 1)
            Dim tip As Integer = If(ScaleOnTop, tick, thickness - 1 - tick)
            If SkinManager.IsTracking Then
                _canvas.DrawLine(tickPen, along, edge, along, tip)
            Else
                _canvas.DrawLine(tickPen, edge, along, tip, along)
            End If

            If value Mod 100 = 0 AndAlso value > 0 Then
                Dim text As String = CStr(CInt(value * SkinManager.ScaleFactor * 10) / 10)
                Dim size As SizeF = _canvas.MeasureString(text, SkinManager.TextFont)
                If SkinManager.IsTracking Then
                    Dim x As Single = Math.Max(0, Math.Min(last - size.Width, along - size.Width / 2))
                    Dim y As Single = If(ScaleOnTop, 22, thickness - 22 - size.Height)
                    _canvas.DrawString(text, SkinManager.TextFont, numberBrush, x, y)
                Else
                    Dim x As Single = If(ScaleOnTop, 22, thickness - 22 - size.Width)
                    Dim y As Single = Math.Max(0, Math.Min(last - size.Height, along - size.Height / 2))
                    _canvas.DrawString(text, SkinManager.TextFont, numberBrush, x, y)
                End If
            End If
        Next

        If SkinManager.IsLengthShown Then
            DrawLengthLabel()
        End If
    End Sub

End Class
