Partial Public NotInheritable Class RulerForm
    Inherits System.Windows.Forms.Form

    Private PanelBoundsB As Rectangle
    Private PanelBoundsC As Rectangle
    Private PanelBoundsD As Rectangle
    Private PanelBoundsE As Rectangle
    Private PanelBoundsF As Rectangle
    Private PanelBoundsG As Rectangle
    Private PanelBoundsH As Rectangle
    Private PanelBoundsI As Rectangle
    Private PanelBoundsJ As Rectangle
    Private PanelBoundsK As Rectangle
    Private PanelBoundsL As Rectangle

#Region "Mouse Events"

    ' Deal with pushing on the screen.
    Private Sub HandleMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)

        Try

            IsDragging = False

            Dim pt As Point = e.Location

            If ContainsPoint(pt, PanelBoundsB) = True Then
                ApplySettings()
                Return
            End If

            pt = e.Location
            If ContainsPoint(pt, PanelBoundsI) = True Then
                ShowHelp()
                Return
            End If

            pt = e.Location
            If ContainsPoint(pt, PanelBoundsH) = True Then

                If SkinManager.IsLoaded = True OrElse e.Button = System.Windows.Forms.MouseButtons.Right Then

                    SkinManager.IsLoaded = Not SkinManager.IsLoaded

                    RefreshGuides()
                    SkinManager.IsSaving = False
                    RefreshTimer.Enabled = True
                    RefreshTimer.Start()

                    RefreshDisplay()

                Else
                    FlipScaleSide()
                End If

                Return
            End If


            pt = e.Location
            If ContainsPoint(pt, PanelBoundsE) = True Then
                ShowResizeDialog()
                Return
            End If

            pt = e.Location
            If ContainsPoint(pt, PanelBoundsK) = True Then
                SelectAdjacentSkin(True)
                Return
            End If

            pt = e.Location
            If ContainsPoint(pt, PanelBoundsG) = True Then
                Magnify()
                Return
            End If

            pt = e.Location
            If ContainsPoint(pt, PanelBoundsJ) = True Then
                ExitRequested = True
                SaveAndExit()
                Return
            End If

            pt = e.Location
            If ContainsPoint(pt, PanelBoundsF) = True Then
                MinimizeWindow()
                Return
            End If

            If SkinManager.IsLoaded = False Then
                pt = e.Location
                If ContainsPoint(pt, PanelBoundsL) = True Then
                    DragOffsetX = e.X / SkinManager.DrawMode
                    DragOffsetY = e.Y / SkinManager.DrawMode
                    LastX = DragOffsetX
                    LastY = DragOffsetY

                    If SkinManager.IsTracking = True Then

                        If LeftToRightHor = True Then
                            HoveredGuide = LastX + 1
                            LeftGuideIndex = RulerWidth - HoveredGuide
                        Else
                            HoveredGuide = LastX
                            LeftGuideIndex = RulerWidth - HoveredGuide
                        End If

                    Else

                        If LeftToRightVer = True Then
                            SelectedGuide = LastY + 1
                            RightGuideIndex = RulerHeight - SelectedGuide
                        Else
                            SelectedGuide = LastY
                            RightGuideIndex = RulerHeight - SelectedGuide
                        End If

                    End If

                    RefreshDisplay()
                    Return
                End If
            End If

            If e.Button = System.Windows.Forms.MouseButtons.Left Then

                Dim tmp As Point = e.Location
                If ContainsPoint(tmp, PanelBoundsD) = True Then
                    IsResizing = True
                    If SkinManager.IsTracking = True Then
                        Cursor = Cursors.SizeWE
                    Else
                        Cursor = Cursors.SizeNS
                    End If
                    Return
                End If

                tmp = e.Location
                If ContainsPoint(tmp, PanelBoundsC) = True Then
                    IsMoving = True
                    If SkinManager.IsTracking = True Then
                        Cursor = Cursors.SizeWE
                    Else
                        Cursor = Cursors.SizeNS
                    End If
                    Return
                End If


                tmp = e.Location
                If ContainsPoint(tmp, PanelBoundsK) = True Then
                    SelectAdjacentSkin(False)
                    Return
                End If

            ElseIf e.Button = System.Windows.Forms.MouseButtons.Right Then

                Dim tmp As Point = e.Location
                If ContainsPoint(tmp, PanelBoundsD) = True Then

                    If SkinManager.IsTracking = True Then
                        SkinManager.IsHorizontalEndLocked = Not SkinManager.IsHorizontalEndLocked ' sets the hash mark to visible or not.
                    Else
                        SkinManager.IsVerticalEndLocked = Not SkinManager.IsVerticalEndLocked ' sets the hash mark to visible or not.
                    End If

                Else

                    tmp = e.Location
                    If ContainsPoint(tmp, PanelBoundsC) = True Then

                        If SkinManager.IsTracking = True Then
                            SkinManager.IsHorizontalStartLocked = Not SkinManager.IsHorizontalStartLocked ' sets the hash mark to visible or not.
                        Else
                            SkinManager.IsVerticalStartLocked = Not SkinManager.IsVerticalStartLocked ' sets the hash mark to visible or not.
                        End If

                    End If

                End If

                UpdateHandleRects()

                ' update on screen regardless if visible or not.
                RefreshDisplay()

            ElseIf e.Button = System.Windows.Forms.MouseButtons.Middle Then

                Dim tmp As Point = e.Location
                If ContainsPoint(tmp, PanelBoundsC) = False Then
                    tmp = e.Location
                    If ContainsPoint(tmp, PanelBoundsD) = False Then
                        GoTo BeginDrag
                    End If
                End If

                ' Getting muli monitor displayable.
                Dim totalWidth As Integer
                Dim totalHeight As Integer
                totalWidth = System.Windows.Forms.Screen.AllScreens.Sum(Function(den) den.Bounds.Width)
                totalHeight = System.Windows.Forms.Screen.AllScreens.Sum(Function(dep) dep.Bounds.Height)

                Dim screenImage As New Bitmap(totalWidth, totalHeight)

                Dim screenGraphics As Graphics = Graphics.FromImage(screenImage)
                Try
                    screenGraphics.CopyFromScreen(SystemInformation.VirtualScreen.X, SystemInformation.VirtualScreen.Y, 0, 0, SystemInformation.VirtualScreen.Size)

                    Dim ptTemp As Point = RulerPicture.Location
                    Dim xx As Integer = ptTemp.X
                    ptTemp = RulerPicture.Location
                    Dim yy As Integer = ptTemp.Y

                    Dim change As Boolean = False

                    ' Changing.
                    Dim direction As Integer
                    Dim hb As Integer
                    Dim hc As Integer
                    Dim hd As Integer
                    Dim hf As Integer

                    ptTemp = e.Location
                    If ContainsPoint(ptTemp, PanelBoundsD) = True Then
                        If SkinManager.IsTracking = True Then
                            direction = 1
                            ptTemp = RulerPicture.Location
                            hb = ptTemp.X + RulerWidth + 1
                            ptTemp = RulerPicture.Location
                            hc = ptTemp.Y
                            hd = screenImage.Width
                            hf = hc
                        Else
                            direction = 1
                            ptTemp = RulerPicture.Location
                            hb = ptTemp.X
                            ptTemp = RulerPicture.Location
                            hc = ptTemp.Y + RulerHeight + 1
                            hd = hb
                            hf = screenImage.Height
                        End If
                    End If

                    ptTemp = e.Location
                    If ContainsPoint(ptTemp, PanelBoundsC) = True Then
                        If SkinManager.IsTracking = True Then
                            direction = -1
                            ptTemp = RulerPicture.Location
                            hb = ptTemp.X - 1
                            ptTemp = RulerPicture.Location
                            hc = ptTemp.Y
                            hd = 0
                            hf = hc
                        Else
                            direction = -1
                            ptTemp = RulerPicture.Location
                            hb = ptTemp.X
                            ptTemp = RulerPicture.Location
                            hc = ptTemp.Y - 1
                            hd = hb
                            hf = 0
                        End If
                    End If

                    ' FUDGE FACTOR!
                    If ScaleOnTop = False AndAlso SkinManager.IsLoaded = False Then
                        If SkinManager.IsTracking = True Then
                            hc = hc + 100
                            hf = hc
                        Else
                            hb = hb + 100
                            hd = hb
                        End If
                    End If
                    ' FUDGE FACTOR!


                    ' Get initial point's colors.
                    Dim startColour As Color

                    startColour = screenImage.GetPixel(hb, hc)

                    If SkinManager.IsTracking = True Then

                        For he As Integer = hb To hd - direction Step direction

                            If startColour <> screenImage.GetPixel(he, hc) Then

                                If hb > he Then
                                    xx = he + 1
                                    SkinManager.TargetLength = RulerWidth + (hb - he)
                                Else
                                    SkinManager.TargetLength = RulerWidth + (he - hb) + 1
                                End If

                                change = True
                                Exit For

                            End If

                        Next he

                        If change = False Then

                            If direction = -1 Then
                                xx = 0
                                SkinManager.TargetLength = RulerWidth + hb + 1
                            Else
                                SkinManager.TargetLength = RulerWidth + hd - hb + 1
                            End If

                        End If
                    Else

                        For he As Integer = hc To hf - direction Step direction

                            If startColour <> screenImage.GetPixel(hb, he) Then

                                If hc > he Then
                                    yy = he + 1
                                    SkinManager.TargetLength = RulerHeight + (hc - he)
                                Else
                                    SkinManager.TargetLength = RulerHeight + (he - hc) + 1
                                End If

                                change = True
                                Exit For

                            End If

                        Next

                        If change = False Then

                            If direction = -1 Then
                                yy = 0
                                SkinManager.TargetLength = RulerHeight + hc + 1
                            Else
                                SkinManager.TargetLength = RulerHeight + hf - hc + 1
                            End If

                        End If

                    End If

                    _lastMousePoint = New Point(xx, yy)

                    If SkinManager.IsPointOnScreen(_lastMousePoint) = True Then
                        RulerPicture.Location = _lastMousePoint
                    Else
                        SkinManager.TargetLength = 0
                    End If
                Catch
                    ' Mouse lost off screen.
                End Try

                screenImage.Dispose()
                screenGraphics.Dispose()

                Dim savedFence As Boolean = SkinManager.IsFencedOnScreen

                SkinManager.IsFencedOnScreen = True
                ApplySize()
                SkinManager.IsFencedOnScreen = savedFence

                Return

            End If

BeginDrag:

            LastX = e.X
            LastY = e.Y
            Cursor = Cursors.Hand
            IsDragging = True

        Catch ex As Exception
            MsgBox(ex.TargetSite.Name & StringDecoder.LookupString(-1266727503) & ex.Message, MsgBoxStyle.Critical, StringDecoder.LookupString(-1266727746))
            DialogResult = System.Windows.Forms.DialogResult.None
        End Try

    End Sub

    ' Need this telling easy whether or not you clicked on the icon or not.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Function ContainsPoint(ByRef pt As System.Drawing.Point, ByVal rect As System.Drawing.Rectangle) As Boolean

        Return pt.X > rect.X AndAlso pt.Y > rect.Y AndAlso pt.X < rect.X + rect.Width AndAlso pt.Y < rect.Y + rect.Height

    End Function

    ' Minimize button.
    Private Sub MinimizeWindow()
        Me.WindowState = FormWindowState.Minimized
        My.Forms.BackdropForm.Hide()
    End Sub

    ' Configuration Box.
    Private Sub ApplySettings()

        Try

            SkinManager.IsMoving = True

            Do While SkinManager.IsMoving = True

                If SkinManager.IsFencedOnScreen = True Then
                End If

                Do
                    SkinManager.IsResizing = False
                    Dim dialog As New SettingsForm
                    dialog.ShowDialog()
                    dialog.Dispose()
                Loop While SkinManager.IsResizing = True

                ' add/remove tooltip.
                If SkinManager.IsHelpShown = False Then
                    RulerToolTip.SetToolTip(RulerPicture, "")
                End If
                RulerToolTip.Active = SkinManager.IsHelpShown

                My.Forms.OverlayForm.Dispose()

                Opacity = SkinManager.CurrentSkin.OpacityLevel
                SkinManager.DefaultBackColour = SkinManager.CurrentSkin.BackColour
                TransparencyKey = SkinManager.DefaultBackColour
                BackColor = SkinManager.DefaultBackColour
                Refresh()
                RefreshDisplay()

                Application.DoEvents()

            Loop

        Catch ex As Exception
            MsgBox(ex.TargetSite.Name & StringDecoder.LookupString(-1266727503) & ex.Message, MsgBoxStyle.Critical, SkinManager.Resources.GetString(StringDecoder.LookupString(-1266727145)))
            DialogResult = System.Windows.Forms.DialogResult.None
        End Try

    End Sub

    Private Sub FlipScaleSide()

        ScaleOnTop = Not ScaleOnTop

        UpdateHandleRects()
        RefreshDisplay()

    End Sub

    Private Sub ApplySize()

        If SkinManager.IsTracking = True Then

            If SkinManager.IsFencedOnScreen = True Then
                For he As Integer = 100 To SkinManager.TargetLength
                    _lastMousePoint = New Point(RulerPicture.Location.X + he - 1, RulerPicture.Location.Y)
                    If SkinManager.IsPointOnScreen(_lastMousePoint) = True Then
                        RulerWidth = he
                    Else
                        Exit For
                    End If
                Next
            Else
                RulerWidth = SkinManager.TargetLength
            End If

            RulerPicture.Width = RulerWidth
        Else
            If SkinManager.IsFencedOnScreen = True Then
                For he As Integer = 100 To SkinManager.TargetLength
                    _lastMousePoint = New Point(RulerPicture.Location.X, RulerPicture.Location.Y + he - 1)
                    If SkinManager.IsPointOnScreen(_lastMousePoint) = True Then
                        RulerHeight = he
                    Else
                        Exit For
                    End If
                Next
            Else
                RulerHeight = SkinManager.TargetLength
            End If

            RulerPicture.Height = RulerHeight

        End If

        UpdateHandleRects()
        RefreshDisplay()

    End Sub

    Private Sub ShowResizeDialog()

        Dim pt As Point

        Try

            If SkinManager.DrawMode = 1 Then
                pt = RulerPicture.Location
                SkinManager.Origin = New Point(pt.X + SkinManager.WindowLeft, pt.Y + SkinManager.WindowTop)

            Else
                pt = RulerPicture.Location
                SkinManager.Origin = New Point(pt.X + SkinManager.WindowLeft + SkinManager.MouseAnchor.X, pt.Y + SkinManager.WindowTop + SkinManager.MouseAnchor.Y)

            End If

            Dim oldLength As Integer

            If SkinManager.IsTracking = True Then
                oldLength = RulerWidth
                SkinManager.TargetLength = RulerWidth
            Else
                oldLength = RulerHeight
                SkinManager.TargetLength = RulerHeight
            End If

            Dim dialog As New ProgressForm
            dialog.ShowDialog()
            dialog.Dispose()

            Application.DoEvents()

            ' Comparing helps keep it from constantly coming up and going away.
            If SkinManager.TargetLength <> oldLength Then
                ApplySize()
            Else
                RefreshDisplay()
            End If

        Catch
        End Try

    End Sub

    ' does a point have every corner on the screen.
    Private Function CanPlaceAt(ByVal pt As Point) As Boolean

        Static fits As Boolean

        If SkinManager.IsFencedOnScreen = True Then

            fits = False

            If SkinManager.IsPointOnScreen(pt) = True AndAlso _
                    SkinManager.IsPointOnScreen(New Point(pt.X + RulerWidth - 1, pt.Y)) = True AndAlso _
                    SkinManager.IsPointOnScreen(New Point(pt.X, pt.Y + RulerHeight - 1)) = True AndAlso _
                    SkinManager.IsPointOnScreen(New Point(pt.X + RulerWidth - 1, pt.Y + RulerHeight - 1)) = True Then
                fits = True
            End If
        Else
            fits = True
        End If

        Return fits

    End Function

    Private Sub GrowToLimit()

        If CanPlaceAt(RulerPicture.Location) = False Then

            If SkinManager.IsTracking = True Then

                If CanPlaceAt(RulerPicture.Location) = False Then

                    Dim oldWidth As Single
                    oldWidth = RulerWidth
                    RulerWidth = 100
                    Do Until RulerWidth > oldWidth
                        If CanPlaceAt(RulerPicture.Location) = False Then
                            Exit Do
                        Else
                            RulerWidth = RulerWidth + 1
                        End If
                    Loop
                    RulerWidth = RulerWidth - 1

                End If
            Else

                If CanPlaceAt(RulerPicture.Location) = False Then

                    Dim oldHeight As Single
                    oldHeight = RulerHeight
                    RulerHeight = 100
                    Do Until RulerHeight > oldHeight
                        If CanPlaceAt(RulerPicture.Location) = False Then
                            Exit Do
                        Else
                            RulerHeight = RulerHeight + 1
                        End If
                    Loop
                    RulerHeight = RulerHeight - 1

                End If

            End If

            RedrawCanvas()
        End If

    End Sub

#End Region

#Region "Alter Opacity"

    Private Sub SelectAdjacentSkin(ByVal forward As Boolean)

        Static LastOpacity As Integer = -1
        If LastOpacity = -1 Then
            LastOpacity = SkinManager.CurrentSkin.OpacityLevel
        End If
        If LastOpacity < 1 Then
            LastOpacity = 0
        End If
        If forward = True AndAlso SkinManager.CurrentSkin.SkinName = SkinManager.NextSkinName Then
            Return
        ElseIf forward = False AndAlso SkinManager.CurrentSkin.SkinName = SkinManager.PreviousSkinName Then
            Return
        End If

        Try

            If forward = True Then
                SkinManager.CurrentSkin.SkinName = SkinManager.NextSkinName
            Else
                SkinManager.CurrentSkin.SkinName = SkinManager.PreviousSkinName
            End If

            SkinManager.LoadSkin(SkinManager.CurrentSkin.SkinName)
            SkinManager.ComputeAdjacentSkins()

            Opacity = SkinManager.CurrentSkin.OpacityLevel

            If Opacity = 1 Then
                My.Forms.BackdropForm.Hide()
            Else
                If SkinManager.DrawMode > 1 Then
                    My.Forms.BackdropForm.Show()
                Else
                    My.Forms.BackdropForm.Hide()
                End If
            End If

            BackColor = SkinManager.CurrentSkin.BackColour

            ' Sets the color on the rulers to be transparent.
            TransparencyKey = BackColor

            RefreshDisplay()

            If SkinManager.DrawMode > 1 AndAlso SkinManager.CurrentSkin.OpacityLevel <> LastOpacity Then
                If SkinManager.CurrentSkin.OpacityLevel = 1.0 Then
                    My.Forms.BackdropForm.Hide()
                Else
                    SkinManager.SelectedIndex = ZoomPicture.Location.X
                    SkinManager.HoverIndex = ZoomPicture.Location.Y
                    My.Forms.BackdropForm.Show()
                End If
            End If

            LastOpacity = SkinManager.CurrentSkin.OpacityLevel

        Catch ex As Exception
            MsgBox(ex.TargetSite.Name & StringDecoder.LookupString(-1266727503) & ex.Message, MsgBoxStyle.Critical, SkinManager.Resources.GetString(StringDecoder.LookupString(-1266727145)))
            DialogResult = System.Windows.Forms.DialogResult.None
        End Try

    End Sub

#End Region

#Region "Use a Second Ruler"

#Region "Using Built-in Ruler"

    Private Sub Magnify()

        If HasCompanion = True Then
            StartOrFocusTarget()
        Else
            SelectRegionAndZoom()
        End If

    End Sub

    Private Sub StartOrFocusTarget()

        If Process.GetProcessesByName(StringDecoder.LookupString(-1266727758)).Length > 0 Then
            SetProcessPriority(ProcessPriorityClass.High)
            KeyInput.SendKeystrokes(StringDecoder.LookupString(-1266727776))
            SetProcessPriority(ProcessPriorityClass.Normal)
        Else
            Process.Start(CompanionPath)
            Threading.Thread.Sleep(250)
        End If

    End Sub

    Private Sub SetProcessPriority(ByVal priority As ProcessPriorityClass)

        Static CurrentProcess As Process = Process.GetCurrentProcess()
        CurrentProcess.PriorityClass = priority

    End Sub

#End Region

#End Region

End Class
