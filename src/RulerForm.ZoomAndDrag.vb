' Handles zooming and mouse interaction for the ruler panel on this form. SelectRegionAndZoom runs
' a modal region dialog. When the chosen DrawMode is above 1, it captures the desktop, enlarges it
' by that factor into ZoomPanel, fills the primary screen with a scrollable form and rescales the
' ruler's position. ResetZoom reverses this using OriginPoint and FormSize, which are saved while
' the mode is 1. Drag events resize the ruler, move its start edge or drag the whole panel; each
' move is checked with CanPlaceAt and falls back to single-pixel steps when a placement is
' refused.
Option Explicit On

Partial Public NotInheritable Class RulerForm
    Inherits Form

    Private Sub SelectRegionAndZoom()
        Try
            Dim panelLocation As Point
            ' The unzoomed form bounds are saved only while DrawMode is 1, so ResetZoom can later
            ' restore them even after several zooms in a row.
            If SkinManager.DrawMode = 1 Then
                Me.OriginPoint = Me.Location
                Me.FormSize = Me.Size
            End If
            ' ZoomLevel keeps the mode in force before the dialog. It is compared with DrawMode
            ' afterwards to tell whether the dialog changed it.
            Me.ZoomLevel = SkinManager.DrawMode
            ' Origin is the panel's screen position. When zoomed, MouseAnchor is also added to
            ' account for the scrolled, enlarged view.
            If SkinManager.DrawMode = 1 Then
                panelLocation = Me.RulerPanel.Location
                SkinManager.Origin = New Point(panelLocation.X + SkinManager.WindowLeft, panelLocation.Y + SkinManager.WindowTop)
            Else
                panelLocation = Me.RulerPanel.Location
                SkinManager.Origin = New Point(panelLocation.X + SkinManager.WindowLeft + SkinManager.MouseAnchor.X, panelLocation.Y + SkinManager.WindowTop + SkinManager.MouseAnchor.Y)
            End If
            Dim panelBounds As Rectangle = Me.RulerPanel.Bounds
            SkinManager.WorkingArea = panelBounds
            Dim dialog As New RegionSelectDialog
            dialog.ShowDialog()
            dialog.Dispose()
            Me.Activate()
            ' An unchanged mode only needs a redraw. Every other branch below rebuilds or tears
            ' down the zoomed view.
            If Me.ZoomLevel = SkinManager.DrawMode Then
                Me.RedrawCanvas()
            Else
                If SkinManager.DrawMode > 1 Then
                    ' Pumping messages and pausing lets the dialog's window vanish from the screen
                    ' before anything else happens.
                    Application.DoEvents()
                    Threading.Thread.Sleep(500)
                    Application.DoEvents()
                    ' Zooming from one enlarged level to another first returns the ruler to
                    ' unzoomed coordinates, so the scaling below always starts from mode-1
                    ' positions.
                    If Me.ZoomLevel > 1 Then
                        ' ResetZoom unscales by DrawMode and forces it back to 1, so it runs with
                        ' the old factor and the newly chosen mode is saved around the call.
                        Dim savedMode As Integer = SkinManager.DrawMode
                        SkinManager.DrawMode = Me.ZoomLevel
                        Me.ResetZoom()
                        SkinManager.DrawMode = savedMode
                    End If
                    Me.RulerPanel.Visible = False
                    My.Forms.BackdropForm.Hide()
                    Me.ZoomPanel.Visible = False
                    ' Waits until the ruler, the backdrop and the zoom panel are all hidden, so
                    ' none of them appears in the desktop capture.
                    Do While Me.RulerPanel.Visible OrElse My.Forms.BackdropForm.Visible OrElse Me.ZoomPanel.Visible
                        Application.DoEvents()
                        Threading.Thread.Sleep(100)
                    Loop
                    Dim capture As New ScreenCapture
                    ' The thumbnail is the primary screen size times DrawMode. For example,
                    ' 1920x1080 at mode 2 gives 3840x2160. It is copied into a new Bitmap because
                    ' both source images are disposed when the Using block ends.
                    Using desktop As Image = capture.CaptureDesktop(), thumbnail As Image = desktop.GetThumbnailImage(Screen.PrimaryScreen.Bounds.Width * SkinManager.DrawMode, Screen.PrimaryScreen.Bounds.Height * SkinManager.DrawMode, Nothing, Nothing)
                        SkinManager.CurrentImage = New Bitmap(thumbnail)
                    End Using
                    Me.RulerPanel.Visible = True
                    Me.Location = New Point(Screen.PrimaryScreen.Bounds.X, Screen.PrimaryScreen.Bounds.Y)
                    ' The form now covers the primary screen, and AutoScroll lets the user scroll
                    ' across the enlarged image held by ZoomPanel.
                    Me.TransparencyKey = SkinManager.DefaultBackColour
                    Me.Size = New Size(Screen.PrimaryScreen.Bounds.Width, Screen.PrimaryScreen.Bounds.Height)
                    Me.AutoScroll = True
                    Me.ZoomPanel.Width = SkinManager.CurrentImage.Width
                    Me.ZoomPanel.Height = SkinManager.CurrentImage.Height
                    Me.ZoomPanel.BackgroundImageLayout = ImageLayout.None
                    Me.ZoomPanel.BackgroundImage = SkinManager.CurrentImage
                    Me.ZoomPanel.Visible = True
                    ' SelectedIndex and HoverIndex are given the zoom panel's X and Y location.
                    SkinManager.SelectedIndex = Me.ZoomPanel.Location.X
                    SkinManager.HoverIndex = Me.ZoomPanel.Location.Y
                    ' A translucent skin needs the backdrop form behind the zoomed view.
                    If SkinManager.CurrentSkin.Opacity < 1 Then
                        My.Forms.BackdropForm.Show()
                    End If
                    ' The panel's unzoomed position, offset by the window origin, is scaled into
                    ' image coordinates. For example, WindowLeft 0, X 300 and mode 2 give 600.
                    ' ResetZoom divides by the mode and subtracts WindowLeft again, which returns
                    ' 300.
                    Me.RulerPanel.Location = New Point((SkinManager.WindowLeft + Me.RulerPanel.Location.X) * SkinManager.DrawMode, (SkinManager.WindowTop + Me.RulerPanel.Location.Y) * SkinManager.DrawMode)
                    Me.UpdateHandleRects()
                    ' The anchor sits 400 pixels right of and below the ruler, so scrolling it
                    ' into view leaves the ruler inside the visible area with a margin.
                    Me.ScrollAnchor.Location = New Point(Me.RulerPanel.Location.X + 400, Me.RulerPanel.Location.Y + 400)
                    Me.ScrollControlIntoView(Me.ScrollAnchor)
                    Me.RulerPanel.Visible = True
                    Me.Size = New Size(Screen.PrimaryScreen.Bounds.Width, Screen.PrimaryScreen.Bounds.Height)
                    Me.AutoScroll = True
                Else
                    ' Returning to mode 1 restores the old factor first, because ResetZoom divides
                    ' the panel position by DrawMode before setting it to 1.
                    SkinManager.DrawMode = Me.ZoomLevel
                    Me.ResetZoom()
                End If
                Me.BringToFront()
                Me.RefreshDisplay()
                Application.DoEvents()
                Me.Activate()
                Me.TrimMemory()
            End If
        Catch ex As Exception
            ' Errors are reported with the failing method's name, and the gesture is abandoned
            ' without closing the form.
            MsgBox(ex.TargetSite.Name & ": " & ex.Message, MsgBoxStyle.Critical, SkinManager.Resources.GetString("MESSAGE_ERROR"))
            Me.DialogResult = DialogResult.None
        End Try
    End Sub

    Public Sub RequestRefresh()
        ' Queues ResetZoomInvoker asynchronously on the form's UI thread, so the caller does not
        ' wait for it.
        Me.BeginInvoke(Me.ResetZoomInvoker)
    End Sub

    Private Sub ResetZoom()
        Try
            ' OriginPoint and FormSize are the bounds saved by SelectRegionAndZoom while the mode
            ' was still 1.
            Me.Location = Me.OriginPoint
            Me.Size = Me.FormSize
            Me.AutoScroll = False
            ' IsRefreshSuspended makes RefreshDisplay return immediately, so the many property changes
            ' below do not each trigger a redraw. It is cleared before the final refresh.
            Me.IsRefreshSuspended = True
            Me.BackColor = SkinManager.DefaultBackColour
            Me.TransparencyKey = SkinManager.DefaultBackColour
            Me.ZoomPanel.BackgroundImageLayout = ImageLayout.Stretch
            ' The zoom panel's background is the enlarged desktop capture, which can be several
            ' times the screen size, so it is disposed here.
            If Me.ZoomPanel.BackgroundImage IsNot Nothing Then
                Me.ZoomPanel.BackgroundImage.Dispose()
            End If
            Me.ZoomPanel.Visible = False
            My.Forms.BackdropForm.Hide()
            Me.RulerPanel.Visible = True
            ' Reverses the scaling done when zooming in: the position is divided by the current
            ' factor and the window offset is removed. CInt rounds any fractional result to the
            ' nearest integer.
            Me.RulerPanel.Location = New Point(CInt(Me.RulerPanel.Location.X / SkinManager.DrawMode - SkinManager.WindowLeft), CInt(Me.RulerPanel.Location.Y / SkinManager.DrawMode - SkinManager.WindowTop))
            Me.ZoomLevel = 1
            SkinManager.DrawMode = 1
            Me.BringToFront()
            Me.UpdateHandleRects()
            ' The flag is cleared before the refresh, otherwise RefreshDisplay would return
            ' without doing anything.
            Me.IsRefreshSuspended = False
            Me.RefreshDisplay()
            ' The backdrop is hidden a second time after the refresh.
            My.Forms.BackdropForm.Hide()
            Me.RulerPanel.BringToFront()
            Application.DoEvents()
        Catch ex As Exception
            MsgBox(ex.TargetSite.Name & ": " & ex.Message, MsgBoxStyle.Critical, SkinManager.Resources.GetString("MESSAGE_ERROR"))
            Me.DialogResult = DialogResult.None
        End Try
    End Sub

    Private Sub SwapInts(ByRef first As Integer, ByRef second As Integer)
        Dim temp As Integer = first
        first = second
        second = temp
    End Sub

    Private Sub HandleMouseUp(sender As Object, e As MouseEventArgs)
        ' Both branches clear all three gesture flags. Handle rectangles are recomputed and the
        ' panel redrawn only when a gesture was actually in progress.
        If Me.IsDragging OrElse Me.IsResizing OrElse Me.IsMoving Then
            Me.IsDragging = False
            Me.IsResizing = False
            Me.IsMoving = False
            Me.UpdateHandleRects()
            Me.RefreshDisplay()
        Else
            Me.IsDragging = False
            Me.IsResizing = False
            Me.IsMoving = False
        End If
        Me.Cursor = Cursors.Default
        Me.TrimMemory()
    End Sub

    Private Sub HandleMouseDrag(sender As Object, e As MouseEventArgs)

        ' IsBusy drops drag events that arrive while an earlier one is still being processed, for
        ' example when DoEvents inside RefreshDisplay dispatches another mouse move.
        Static IsBusy As Boolean = False

        If IsBusy Then
            Return
        End If

        If e.Button <> MouseButtons.Left AndAlso e.Button <> MouseButtons.Right Then
            Return
        End If

        IsBusy = True

        Try
            ' With IsTracking set, the ruler runs along X. A locked end edge blocks resizing, and
            ' a locked start edge blocks moving that edge; otherwise the vertical locks apply.
            ' Exit Try jumps straight to clearing IsBusy.
            If SkinManager.IsTracking Then
                If (Me.IsResizing And SkinManager.IsHorizontalEndLocked) OrElse (Me.IsMoving And SkinManager.IsHorizontalStartLocked) Then
                    Exit Try
                End If
            Else
                If (Me.IsResizing And SkinManager.IsVerticalEndLocked) OrElse (Me.IsMoving And SkinManager.IsVerticalStartLocked) Then
                    Exit Try
                End If
            End If

            ' The pre-drag length is kept as an integer so that a refused change can be reverted
            ' and its direction worked out.
            Dim oldWidth As Integer = CInt(Me.RulerWidth)
            Dim oldHeight As Integer = CInt(Me.RulerHeight)

            If Me.IsResizing Then
                If SkinManager.IsTracking Then
                    ' The drawn panel is enlarged by DrawMode, so the cursor offset is divided
                    ' back into unzoomed units. For example, e.X 399 at mode 2 gives a width of
                    ' 200. Widths below 100 are raised to 100.
                    Me.RulerWidth = (e.X + 1) / SkinManager.DrawMode
                    If Me.RulerWidth < 100 Then
                        Me.RulerWidth = 100
                    End If

                    ' A rejected width is reverted, and StepRulerWidth is called with the sign of
                    ' the wanted change.
                    If Me.CanPlaceAt(Me.RulerPanel.Location) = False Then
                        Dim newWidth As Integer = CInt(Me.RulerWidth)
                        Me.RulerWidth = oldWidth

                        If oldWidth < newWidth Then
                            Me.StepRulerWidth(+1)

                        ElseIf oldWidth > newWidth Then
                            Me.StepRulerWidth(-1)
                        End If
                    End If
                Else
                    ' Same as the width case, but for a ruler running along Y.
                    Me.RulerHeight = (e.Y + 1) / SkinManager.DrawMode
                    If Me.RulerHeight < 100 Then
                        Me.RulerHeight = 100
                    End If

                    If Me.CanPlaceAt(Me.RulerPanel.Location) = False Then
                        Dim newHeight As Integer = CInt(Me.RulerHeight)
                        Me.RulerHeight = oldHeight
                        If oldHeight < newHeight Then
                            Me.StepRulerHeight(+1)

                        ElseIf oldHeight > newHeight Then
                            Me.StepRulerHeight(-1)
                        End If
                    End If
                End If

                Me.UpdateHandleRects()
                Me.RefreshDisplay()

            ElseIf Me.IsMoving Then
                ' An event with e.Y of zero is ignored in both orientations.
                If e.Y = 0 Then
                    Exit Try
                End If

                If SkinManager.IsTracking Then
                    ' minX is where the start edge sits when the ruler is 100 long and its far end
                    ' is fixed. For example, X 500, width 300 and mode 1 give 700, and the end
                    ' stays at 800.
                    Dim minX As Integer = CInt(Me.RulerPanel.Location.X + (Me.RulerWidth - 100) * SkinManager.DrawMode)

                    ' Dragging the start edge shortens the ruler by the cursor offset and shifts
                    ' the panel by the same offset, so the far end stays in place.
                    Me.RulerWidth -= e.X / SkinManager.DrawMode
                    If Me.RulerWidth < 100 Then
                        Me.RulerWidth = 100
                        Me.RulerPanel.Location = New Point(minX, Me.RulerPanel.Location.Y)

                    Else
                        Dim target As New Point(Me.RulerPanel.Location.X + e.X, Me.RulerPanel.Location.Y)
                        If Me.CanPlaceAt(target) Then
                            Me.RulerPanel.Location = target
                        Else
                            ' When the shifted position is refused, the length has already been
                            ' changed, and stepping follows the difference from the old width.
                            If oldWidth < Me.RulerWidth Then
                                Me.StepRulerWidth(+1)

                            ElseIf oldWidth > Me.RulerWidth Then
                                Me.StepRulerWidth(-1)
                            End If
                        End If
                    End If
                Else
                    ' Vertical counterpart of the start-edge move, using height and Y.
                    Dim minY As Integer = CInt(Me.RulerPanel.Location.Y + (Me.RulerHeight - 100) * SkinManager.DrawMode)

                    Me.RulerHeight -= e.Y / SkinManager.DrawMode
                    If Me.RulerHeight < 100 Then
                        Me.RulerHeight = 100
                        Me.RulerPanel.Location = New Point(Me.RulerPanel.Location.X, minY)

                    Else
                        Dim target As New Point(Me.RulerPanel.Location.X, Me.RulerPanel.Location.Y + e.Y)
                        If Me.CanPlaceAt(target) Then
                            Me.RulerPanel.Location = target
                        Else
                            If oldHeight < Me.RulerHeight Then
                                Me.StepRulerHeight(+1)

                            ElseIf oldHeight > Me.RulerHeight Then
                                Me.StepRulerHeight(-1)
                            End If
                        End If
                    End If
                End If

                Me.UpdateHandleRects()
                Me.RefreshDisplay()

            ElseIf Me.IsDragging Then
                ' The target offsets the panel by the cursor's position relative to LastX and
                ' LastY.
                Me._lastMousePoint = New Point(Me.RulerPanel.Location.X + e.X - Me.LastX, Me.RulerPanel.Location.Y + e.Y - Me.LastY)
                If Me.CanPlaceAt(Me._lastMousePoint) Then
                    ' The panel is moved and redrawn only when the position really changes, which
                    ' avoids repaints on zero-distance events.
                    If Me.RulerPanel.Location <> Me._lastMousePoint Then
                        Me.MovePanelTo(Me._lastMousePoint)
                        Me.RedrawCanvas()
                    End If

                Else
                    ' When the full move is refused, each axis is tested on its own. A blocked
                    ' axis is stepped pixel by pixel in the wanted direction until it touches the
                    ' obstacle, and an axis that is not blocked is not moved during this event.
                    Dim dx As Integer = Me._lastMousePoint.X - Me.RulerPanel.Location.X
                    Dim dy As Integer = Me._lastMousePoint.Y - Me.RulerPanel.Location.Y
                    Dim blockedX As Boolean = False
                    Dim blockedY As Boolean = False
                    If Me.CanPlaceAt(New Point(Me.RulerPanel.Location.X + e.X - Me.LastX, Me.RulerPanel.Location.Y)) Then
                        blockedX = False
                    Else
                        blockedX = True
                    End If
                    If Me.CanPlaceAt(New Point(Me.RulerPanel.Location.X, Me.RulerPanel.Location.Y + e.Y - Me.LastY)) Then
                        blockedY = False
                    Else
                        blockedY = True
                    End If
                    If blockedX Then
                        If dx > 0 Then
                            Me.StepPanelHorizontal(+1)

                        ElseIf dx < 0 Then
                            Me.StepPanelHorizontal(-1)
                        End If
                    End If
                    If blockedY Then
                        If dy > 0 Then
                            Me.StepPanelVertical(+1)

                        ElseIf dy < 0 Then
                            Me.StepPanelVertical(-1)
                        End If
                    End If
                    Me.RedrawCanvas()
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.TargetSite.Name & ": " & ex.Message, MsgBoxStyle.Critical, SkinManager.Resources.GetString("MESSAGE_ERROR"))
            Me.DialogResult = DialogResult.None
        End Try

        IsBusy = False
    End Sub

    Private Sub StepPanelHorizontal(stepX As Integer)
        ' Starts at the current location and advances one step at a time, up to 250 steps. On the
        ' first refused position it backs off one step. For example, starting at X 100 with a step
        ' of +1, if 104 is refused the panel ends at 103. _lastMousePoint serves as the scratch
        ' point, overwriting the drag target.
        Me._lastMousePoint = Me.RulerPanel.Location
        For attempt As Integer = 1 To 250
            Me._lastMousePoint = New Point(Me._lastMousePoint.X + stepX, Me._lastMousePoint.Y)
            If Me.CanPlaceAt(Me._lastMousePoint) = False Then
                Me._lastMousePoint = New Point(Me._lastMousePoint.X - stepX, Me._lastMousePoint.Y)
                Exit For
            End If
        Next
        Me.RulerPanel.Location = Me._lastMousePoint
    End Sub

    Private Sub StepPanelVertical(stepY As Integer)
        ' Vertical counterpart of StepPanelHorizontal, with the same 250-step limit and one-step
        ' back-off.
        Me._lastMousePoint = Me.RulerPanel.Location
        For attempt As Integer = 1 To 250
            Me._lastMousePoint = New Point(Me._lastMousePoint.X, Me._lastMousePoint.Y + stepY)
            If Me.CanPlaceAt(Me._lastMousePoint) = False Then
                Me._lastMousePoint = New Point(Me._lastMousePoint.X, Me._lastMousePoint.Y - stepY)
                Exit For
            End If
        Next
        Me.RulerPanel.Location = Me._lastMousePoint
    End Sub

    Private Sub MovePanelTo(target As Point)
        ' A locked ruler can still move across its own axis. In horizontal mode with either lock
        ' set, X is kept and only Y follows the target; vertical mode keeps Y instead.
        If SkinManager.IsTracking Then
            If SkinManager.IsHorizontalStartLocked Or SkinManager.IsHorizontalEndLocked Then
                Me.RulerPanel.Location = New Point(Me.RulerPanel.Location.X, target.Y)
            Else
                Me.RulerPanel.Location = target
            End If
        Else
            If SkinManager.IsVerticalStartLocked Or SkinManager.IsVerticalEndLocked Then
                Me.RulerPanel.Location = New Point(target.X, Me.RulerPanel.Location.Y)
            Else
                Me.RulerPanel.Location = target
            End If
        End If
    End Sub

    Private Sub HandleWindowPaint(sender As Object, e As PaintEventArgs)
        ' IsInPaint stops re-entry, because setting Size inside the paint handler can raise
        ' another paint.
        If Me.IsInPaint Then
            Return
        End If
        ' Paint handling is skipped during an unzoomed drag.
        If SkinManager.DrawMode = 1 AndAlso Me.IsDragging Then
            Return
        End If
        Me.IsInPaint = True
        Me.PreviousWindowState = Me.WindowState
        ' In the normal window state, a zoomed, translucent skin shows the backdrop, and the form
        ' is sized to LineOffsetX by LineOffsetY. Minimizing hides the backdrop instead.
        If Me.PreviousWindowState = FormWindowState.Normal Then
            If SkinManager.DrawMode > 1 Then
                If SkinManager.CurrentSkin.Opacity < 1 Then
                    My.Forms.BackdropForm.Show()
                End If
            End If
            Me.Size = New Size(SkinManager.LineOffsetX, SkinManager.LineOffsetY)
        ElseIf Me.PreviousWindowState = FormWindowState.Minimized Then
            My.Forms.BackdropForm.Hide()
        End If
        Me.IsInPaint = False
    End Sub

    Private Sub RefreshDisplay()
        Try
            ' IsRefreshSuspended also serves as a re-entry guard, because DoEvents below can dispatch
            ' events that call back into this method.
            If Me.IsRefreshSuspended Then
                Return
            End If
            ' An unzoomed drag moves the panel without a full refresh.
            If Me.IsDragging AndAlso SkinManager.DrawMode = 1 Then
                Return
            End If
            Me.IsRefreshSuspended = True

            Static PreviousWidth As Integer = -1
            Static PreviousHeight As Integer = -1

            If Me.RulerWidth <> PreviousWidth Or Me.RulerHeight <> PreviousHeight Then
                ' Only the length along the ruler's axis is scaled by DrawMode, and the thickness
                ' is left as is. For example, width 300 and height 60 at mode 2 give a 600 by 60
                ' panel.
                If SkinManager.IsTracking Then
                    Me.RulerPanel.Size = New Size(CInt(Me.RulerWidth * SkinManager.DrawMode), CInt(Me.RulerHeight))
                Else
                    Me.RulerPanel.Size = New Size(CInt(Me.RulerWidth), CInt(Me.RulerHeight * SkinManager.DrawMode))
                End If
            End If
            ' Clearing the image first means the assignment below is always a change of value,
            ' even when the same skin image is set again.
            Me.RulerPanel.BackgroundImage = Nothing
            If SkinManager.CurrentSkin.TileBackground Then
                If Me.RulerPanel.BackgroundImageLayout <> ImageLayout.Tile Then
                    Me.RulerPanel.BackgroundImageLayout = ImageLayout.Tile
                End If
            Else
                If Me.RulerPanel.BackgroundImageLayout <> ImageLayout.Stretch Then
                    Me.RulerPanel.BackgroundImageLayout = ImageLayout.Stretch
                End If
            End If
            ' When zoomed, pending messages are pumped around the image change, so the large form
            ' can repaint between steps.
            If SkinManager.DrawMode > 1 Then
                Application.DoEvents()
            End If
            If SkinManager.IsTracking Then
                Me.RulerPanel.BackgroundImage = SkinManager.CurrentSkin.HorizontalImage
            Else
                Me.RulerPanel.BackgroundImage = SkinManager.CurrentSkin.VerticalImage
            End If
            If SkinManager.DrawMode > 1 Then
                Application.DoEvents()
            End If
        Catch
        End Try
        ' The early returns skip this line, so a suspension set elsewhere, such as by ResetZoom,
        ' survives them. An exception swallowed by the empty Catch still reaches this line, so the
        ' flag is cleared.
        Me.IsRefreshSuspended = False
    End Sub
End Class
