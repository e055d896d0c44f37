' Lays out and paints the ruler window's frame: a grid of square button cells, a drag strip,
' icons, a border and a length label. RedrawCanvas, run from the Paint handler, sizes the frame
' from RulerWidth, RulerHeight and SkinManager.DrawMode. It stretches the width when
' SkinManager.IsTracking is set and the height otherwise, then passes the size to DrawFrame.
' DrawFrame recreates the shared _canvas Graphics and refreshes the cell rectangles through
' UpdateHandleRects when DrawMode exceeds 1. It then draws into the PanelBounds fields those cells
' were mapped to. DrawLengthLabel also draws on _canvas, so DrawFrame must have created it first.
Imports System.Math

Partial Public NotInheritable Class RulerForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a grid of square cells, each SkinManager.DpiSetting pixels on a side, in four blocks
    ''' of 2 columns by 3 rows at the frame's corners. It then maps ten of them onto the lettered
    ''' PanelBounds fields that DrawFrame draws icons into. With DpiSetting 16 and a 400-pixel-wide
    ''' frame, the top-left block covers x 0 to 31 and the top-right block starts at x 368.
    ''' </summary>
    Private Sub UpdateHandleRects()
        Dim totalWidth As Integer
        Dim totalHeight As Integer
        'ВЫЧИСЛЯЕМ ОБЩИЕ РАЗМЕРЫ КОМПОНЕНТОВ ШКАЛЫ
        If SkinManager.IsTracking Then
            ' Matches RedrawCanvas, so the right-hand blocks follow the stretched edge; RulerWidth
            ' 200 with DrawMode 2 gives 400 in tracking mode.
            totalWidth = RulerWidth * SkinManager.DrawMode
            totalHeight = RulerHeight
        Else
            totalWidth = RulerWidth
            totalHeight = RulerHeight * SkinManager.DrawMode
        End If
        'ВЫЧИСЛЯЕМ РАЗМЕРЫ ВСЕХ ЭЛЕМЕНТОВ ЛИНЕЙКИ
        'ВЛЕВО ОТ 0
        HorizontalRulerBounds = New Rectangle(0, 0, SkinManager.DpiSetting, SkinManager.DpiSetting)
        ' Every other cell of the top-left block is offset from HorizontalRulerBounds by one
        ' DpiSetting to the right and one or two down, so moving that first rectangle moves the
        ' whole block.
        VerticalRulerBounds = New Rectangle(HorizontalRulerBounds.X + SkinManager.DpiSetting, HorizontalRulerBounds.Y, SkinManager.DpiSetting, SkinManager.DpiSetting)
        ReadingGuideBounds = New Rectangle(HorizontalRulerBounds.X, HorizontalRulerBounds.Y + SkinManager.DpiSetting, SkinManager.DpiSetting, SkinManager.DpiSetting)
        ScaleButtonBounds = New Rectangle(HorizontalRulerBounds.X + SkinManager.DpiSetting, HorizontalRulerBounds.Y + SkinManager.DpiSetting, SkinManager.DpiSetting, SkinManager.DpiSetting)
        CloseButtonBounds = New Rectangle(HorizontalRulerBounds.X, HorizontalRulerBounds.Y + 2 * SkinManager.DpiSetting, SkinManager.DpiSetting, SkinManager.DpiSetting)
        MinimizeButtonBounds = New Rectangle(HorizontalRulerBounds.X + SkinManager.DpiSetting, HorizontalRulerBounds.Y + 2 * SkinManager.DpiSetting, SkinManager.DpiSetting, SkinManager.DpiSetting)
        'ВПРАВО ОТ 0, ПЕРЕД ОТМЕТКОЙ САНТИМЕТРОВ
        MenuButtonBounds = New Rectangle(totalWidth - 2 * SkinManager.DpiSetting, 0, SkinManager.DpiSetting, SkinManager.DpiSetting)
        HelpButtonBounds = New Rectangle(MenuButtonBounds.X + SkinManager.DpiSetting, MenuButtonBounds.Y, SkinManager.DpiSetting, SkinManager.DpiSetting)
        SettingsButtonBounds = New Rectangle(MenuButtonBounds.X, MenuButtonBounds.Y + SkinManager.DpiSetting, SkinManager.DpiSetting, SkinManager.DpiSetting)
        ZoomInBounds = New Rectangle(MenuButtonBounds.X + SkinManager.DpiSetting, MenuButtonBounds.Y + SkinManager.DpiSetting, SkinManager.DpiSetting, SkinManager.DpiSetting)
        ZoomOutBounds = New Rectangle(MenuButtonBounds.X, MenuButtonBounds.Y + 2 * SkinManager.DpiSetting, SkinManager.DpiSetting, SkinManager.DpiSetting)
        LockButtonBounds = New Rectangle(MenuButtonBounds.X + SkinManager.DpiSetting, MenuButtonBounds.Y + 2 * SkinManager.DpiSetting, SkinManager.DpiSetting, SkinManager.DpiSetting)
        'ВЛЕВО ОТ НУЛЯ
        RotateButtonBounds = New Rectangle(0, totalHeight - 3 * SkinManager.DpiSetting, SkinManager.DpiSetting, SkinManager.DpiSetting)
        ExpandButtonBounds = New Rectangle(RotateButtonBounds.X + SkinManager.DpiSetting, RotateButtonBounds.Y, SkinManager.DpiSetting, SkinManager.DpiSetting)
        ShrinkButtonBounds = New Rectangle(RotateButtonBounds.X, RotateButtonBounds.Y + SkinManager.DpiSetting, SkinManager.DpiSetting, SkinManager.DpiSetting)
        TopHandleBounds = New Rectangle(RotateButtonBounds.X + SkinManager.DpiSetting, RotateButtonBounds.Y + SkinManager.DpiSetting, SkinManager.DpiSetting, SkinManager.DpiSetting)
        BottomHandleBounds = New Rectangle(RotateButtonBounds.X, RotateButtonBounds.Y + 2 * SkinManager.DpiSetting, SkinManager.DpiSetting, SkinManager.DpiSetting)
        LeftHandleBounds = New Rectangle(RotateButtonBounds.X + SkinManager.DpiSetting, RotateButtonBounds.Y + 2 * SkinManager.DpiSetting, SkinManager.DpiSetting, SkinManager.DpiSetting)
        'ВПРАВО ОТ НУЛЯ, ПЕРЕД ОТМЕТКОЙ САНТИМЕТРОВ
        RightHandleBounds = New Rectangle(totalWidth - 2 * SkinManager.DpiSetting, totalHeight - 3 * SkinManager.DpiSetting, SkinManager.DpiSetting, SkinManager.DpiSetting)
        SkinPreviewBounds = New Rectangle(RightHandleBounds.X + SkinManager.DpiSetting, RightHandleBounds.Y, SkinManager.DpiSetting, SkinManager.DpiSetting)
        BalloonBounds = New Rectangle(RightHandleBounds.X, RightHandleBounds.Y + SkinManager.DpiSetting, SkinManager.DpiSetting, SkinManager.DpiSetting)
        TooltipBounds = New Rectangle(RightHandleBounds.X + SkinManager.DpiSetting, RightHandleBounds.Y + SkinManager.DpiSetting, SkinManager.DpiSetting, SkinManager.DpiSetting)
        DragBounds = New Rectangle(RightHandleBounds.X, RightHandleBounds.Y + 2 * SkinManager.DpiSetting, SkinManager.DpiSetting, SkinManager.DpiSetting)
        ResizeBounds = New Rectangle(RightHandleBounds.X + SkinManager.DpiSetting, RightHandleBounds.Y + 2 * SkinManager.DpiSetting, SkinManager.DpiSetting, SkinManager.DpiSetting)
        'ЗАДАЕМ РАЗМЕРЫ И ПОРЯДОК ЭЛЕМЕНТОВ
        If Not IsDragging Then
            If SkinManager.IsTracking Then
                ' The scale-on-top layout is also chosen whenever SkinManager.IsLoaded is set,
                ' whatever ScaleOnTop holds.
                If ScaleOnTop Or SkinManager.IsLoaded Then
                    'ШКАЛА СВЕРХУ
                    PanelBoundsG = RotateButtonBounds
                    ' Tracking with the scale on top uses the two bottom blocks: all six cells of
                    ' the bottom-left block and the lower two rows of the bottom-right block.
                    PanelBoundsK = ExpandButtonBounds
                    PanelBoundsC = ShrinkButtonBounds
                    PanelBoundsE = TopHandleBounds
                    PanelBoundsI = BottomHandleBounds
                    PanelBoundsH = LeftHandleBounds
                    PanelBoundsB = BalloonBounds
                    PanelBoundsD = TooltipBounds
                    PanelBoundsF = DragBounds
                    PanelBoundsJ = ResizeBounds
                    'ВЕРХНЯЯ ЛЕГЕНДА
                    PanelBoundsM = New Rectangle(RotateButtonBounds.X, RotateButtonBounds.Y, 2 * SkinManager.DpiSetting, 3 * SkinManager.DpiSetting)
                    ' PanelBoundsN spans the two lower rows of the bottom-right block, which are
                    ' exactly the cells given to B, D, F and J.
                    PanelBoundsN = New Rectangle(BalloonBounds.X, BalloonBounds.Y, 2 * SkinManager.DpiSetting, 2 * SkinManager.DpiSetting)
                Else
                    ' Here the ten cells are the whole top-left block plus the upper two rows of
                    ' the top-right block, which PanelBoundsN then covers.
                    PanelBoundsI = HorizontalRulerBounds
                    PanelBoundsH = VerticalRulerBounds
                    PanelBoundsC = ReadingGuideBounds
                    PanelBoundsE = ScaleButtonBounds
                    PanelBoundsG = CloseButtonBounds
                    PanelBoundsK = MinimizeButtonBounds
                    PanelBoundsF = MenuButtonBounds
                    PanelBoundsJ = HelpButtonBounds
                    PanelBoundsB = SettingsButtonBounds
                    PanelBoundsD = ZoomInBounds
                    'ВЕРХНЯЯ ЛЕГЕНДА
                    PanelBoundsM = New Rectangle(HorizontalRulerBounds.X, HorizontalRulerBounds.Y, 2 * SkinManager.DpiSetting, 3 * SkinManager.DpiSetting)
                    PanelBoundsN = New Rectangle(MenuButtonBounds.X, MenuButtonBounds.Y, 2 * SkinManager.DpiSetting, 2 * SkinManager.DpiSetting)
                End If
            Else
                ' Outside tracking, the scale-on-top case uses the whole top-right block and the
                ' lower two rows of the bottom-right block. F and D take Tooltip and Drag in the
                ' reverse order from the tracking case.
                If ScaleOnTop Or SkinManager.IsLoaded Then
                    'ШКАЛА СВЕРХУ
                    PanelBoundsC = MenuButtonBounds
                    PanelBoundsI = HelpButtonBounds
                    PanelBoundsE = SettingsButtonBounds
                    PanelBoundsH = ZoomInBounds
                    PanelBoundsK = ZoomOutBounds
                    PanelBoundsG = LockButtonBounds
                    PanelBoundsB = BalloonBounds
                    PanelBoundsF = TooltipBounds
                    PanelBoundsD = DragBounds
                    PanelBoundsJ = ResizeBounds
                    'ВЕРХНЯЯ ЛЕГЕНДА
                    PanelBoundsM = New Rectangle(MenuButtonBounds.X, MenuButtonBounds.Y, 2 * SkinManager.DpiSetting, 3 * SkinManager.DpiSetting)
                    PanelBoundsN = New Rectangle(BalloonBounds.X, BalloonBounds.Y, 2 * SkinManager.DpiSetting, 2 * SkinManager.DpiSetting)
                Else
                    ' The last case uses the whole top-left block plus the lower two rows of the
                    ' bottom-left block, starting at ShrinkButtonBounds, where PanelBoundsN is
                    ' anchored.
                    PanelBoundsI = HorizontalRulerBounds
                    PanelBoundsC = VerticalRulerBounds
                    PanelBoundsH = ReadingGuideBounds
                    PanelBoundsE = ScaleButtonBounds
                    PanelBoundsG = CloseButtonBounds
                    PanelBoundsK = MinimizeButtonBounds
                    PanelBoundsF = ShrinkButtonBounds
                    PanelBoundsB = TopHandleBounds
                    PanelBoundsJ = BottomHandleBounds
                    PanelBoundsD = LeftHandleBounds
                    'ВЕРХНЯЯ ЛЕГЕНДА
                    PanelBoundsM = New Rectangle(HorizontalRulerBounds.X, HorizontalRulerBounds.Y, 2 * SkinManager.DpiSetting, 3 * SkinManager.DpiSetting)
                    PanelBoundsN = New Rectangle(ShrinkButtonBounds.X, ShrinkButtonBounds.Y, 2 * SkinManager.DpiSetting, 2 * SkinManager.DpiSetting)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Ignores e.Graphics; all drawing goes through the _canvas Graphics that DrawFrame creates
    ''' from GetDrawingSurface.
    ''' </summary>
    Private Sub HandlePaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        RedrawCanvas()
    End Sub
    ''' <summary>
    ''' Uses the same width and height choice as UpdateHandleRects, so the frame size and the cell
    ''' layout agree.
    ''' </summary>
    Private Sub RedrawCanvas()
        If SkinManager.IsTracking Then
            DrawFrame(RulerWidth * SkinManager.DrawMode, RulerHeight)
        Else
            DrawFrame(RulerWidth, RulerHeight * SkinManager.DrawMode)
        End If
    End Sub
    ''' <summary>
    ''' Steps run in order: new canvas, full-frame rectangle, cell layout, reading-guide minimum,
    ''' drag strip, icons, lock markers, border, then tick marks and guides. Later steps read the
    ''' PanelBounds fields set earlier.
    ''' </summary>
    Private Sub DrawFrame(ByVal frameWidth As Integer, ByVal frameHeight As Integer)
        Try
            'СОЗДАЕМ РИСУНОК
            If _canvas IsNot Nothing Then _canvas.Dispose()
            _canvas = GetDrawingSurface().CreateGraphics
            ' PanelBoundsA is the whole frame at the origin; the drag strip below is cut from it.
            PanelBoundsA = New Rectangle(0, 0, frameWidth, frameHeight)
            ' When DrawMode is 1 or less, the cells are not recomputed and the icons use whatever
            ' PanelBounds values were set by an earlier layout.
            If SkinManager.DrawMode > 1 Then
                UpdateHandleRects()
            End If
            ' Enforces a minimum ReadingGuideThickness of 50 when tracking with auto-expand, 21
            ' when tracking without it and 10 otherwise. For example, a thickness of 30 becomes 50
            ' only under auto-expand. When raised, SkinIndex takes the ruler's cross dimension
            ' before RefreshGuides and RefreshDisplay run. Because the thickness is raised first,
            ' later paints skip this until it falls below the minimum again.
            If SkinManager.IsLoaded And Not SkinManager.IsSaving Then
                If SkinManager.IsTracking Then
                    If SkinManager.IsAutoExpand Then
                        If ReadingGuideThickness < 50 Then
                            SkinIndex = CInt(RulerHeight)
                            ReadingGuideThickness = 50
                            RefreshGuides()
                            'ПЕРЕЙТИ К ФОРМИРОВАНИЮ ШКАЛЫ
                            RefreshDisplay()
                        End If
                    Else
                        If ReadingGuideThickness < 21 Then
                            SkinIndex = CInt(RulerHeight)
                            ReadingGuideThickness = 21
                            RefreshGuides()
                            'ПЕРЕЙТИ К ФОРМИРОВАНИЮ ШКАЛЫ
                            RefreshDisplay()
                        End If
                    End If
                Else
                    If ReadingGuideThickness < 10 Then
                        SkinIndex = CInt(RulerWidth)
                        ReadingGuideThickness = 10
                        RefreshGuides()
                        'ПЕРЕЙТИ К ФОРМИРОВАНИЮ ШКАЛЫ
                        RefreshDisplay()
                    End If
                End If
            End If
            ' The drag strip is a 45-pixel band along one edge: top or bottom in tracking mode,
            ' left or right otherwise. In a 400 by 60 tracking frame with the scale below, it is
            ' the rectangle 0, 15, 400, 45.
            Const dragBand As Integer = 45
            'ЗАДАЕМ РАМЕР ПРОЗРАЧНОГО РЕТАНГЛА НАДЕЖНО УДЕРЖАЮЩЕГО ПЕРЕТАСКИВАНИЕ
            If SkinManager.IsTracking Then
                If ScaleOnTop Then
                    PanelBoundsL = New Rectangle(PanelBoundsA.X, PanelBoundsA.Y, PanelBoundsA.Width, dragBand)
                Else
                    PanelBoundsL = New Rectangle(PanelBoundsA.X, PanelBoundsA.Y + PanelBoundsA.Height - dragBand, PanelBoundsA.Width, dragBand)
                End If
            Else
                If ScaleOnTop Then
                    PanelBoundsL = New Rectangle(PanelBoundsA.X, PanelBoundsA.Y, dragBand, PanelBoundsA.Height)
                Else
                    ' This case measures from RulerWidth rather than the frame width, so
                    ' RulerWidth 100 puts the strip at x 55.
                    PanelBoundsL = New Rectangle(RulerWidth - dragBand, PanelBoundsA.Y, dragBand, PanelBoundsA.Height)
                End If
            End If
            ' Icons are skipped only when IsLoaded and IsSaving are both set; the window icon is
            ' drawn into both C and D.
            If Not SkinManager.IsLoaded Or Not SkinManager.IsSaving Then
                SkinManager.DrawEyedropIcon(_canvas, PanelBoundsB)
                SkinManager.DrawPlusIcon(_canvas, PanelBoundsG)
                SkinManager.DrawGridIcon(_canvas, PanelBoundsE)
                SkinManager.DrawWindowIcon(_canvas, PanelBoundsC)
                SkinManager.DrawSlashIcon(_canvas, PanelBoundsI)
                SkinManager.DrawAlignIcon(_canvas, PanelBoundsH, SkinManager.IsTracking, ScaleOnTop)
                SkinManager.DrawCircleIcon(_canvas, PanelBoundsK)
                SkinManager.DrawWindowIcon(_canvas, PanelBoundsD)
                SkinManager.DrawMinimizeIcon(_canvas, PanelBoundsF)
                SkinManager.DrawCloseIcon(_canvas, PanelBoundsJ)
            End If
            ' Record icons are drawn over the C and D cells after their normal icons, marking the
            ' start and end locks for the current orientation.
            If SkinManager.IsTracking Then
                If SkinManager.IsHorizontalStartLocked Then SkinManager.DrawRecordIcon(_canvas, PanelBoundsC)
                If SkinManager.IsHorizontalEndLocked Then SkinManager.DrawRecordIcon(_canvas, PanelBoundsD)
            Else
                If SkinManager.IsVerticalStartLocked Then SkinManager.DrawRecordIcon(_canvas, PanelBoundsC)
                If SkinManager.IsVerticalEndLocked Then SkinManager.DrawRecordIcon(_canvas, PanelBoundsD)
            End If
            'ДЕЛАЕМ КРАСИВУЮ РАМКУ ВОКРУГ ШКАЛЫ
            If Not SkinManager.IsLoaded Or Not SkinManager.IsInitialized Then
                If SkinManager.IsTracking Then
                    If ScaleOnTop Then
                        _canvas.DrawLine(New Pen(SkinManager.CurrentSkin.BorderColor), 0, frameHeight - 1, frameWidth, frameHeight - 1)
                        If SkinManager.IsLoaded Then _canvas.DrawLine(New Pen(SkinManager.CurrentSkin.BorderColor), 0, 0, frameWidth, 0)
                    Else
                        _canvas.DrawLine(New Pen(SkinManager.CurrentSkin.BorderColor), 0, 0, frameWidth, 0)
                        If SkinManager.IsLoaded Then _canvas.DrawLine(New Pen(SkinManager.CurrentSkin.BorderColor), 0, frameHeight - 1, frameWidth, frameHeight - 1)
                    End If
                    _canvas.DrawLine(New Pen(SkinManager.CurrentSkin.BorderColor), 0, 0, 0, frameHeight)
                    _canvas.DrawLine(New Pen(SkinManager.CurrentSkin.BorderColor), frameWidth - 1, 0, frameWidth - 1, frameHeight)
                Else
                    _canvas.DrawLine(New Pen(SkinManager.CurrentSkin.BorderColor), 0, 0, frameWidth, 0)
                    _canvas.DrawLine(New Pen(SkinManager.CurrentSkin.BorderColor), 0, frameHeight - 1, frameWidth, frameHeight - 1)
                    If ScaleOnTop Then
                        If SkinManager.IsLoaded Then _canvas.DrawLine(New Pen(SkinManager.CurrentSkin.BorderColor), 0, 0, 0, frameHeight)
                        _canvas.DrawLine(New Pen(SkinManager.CurrentSkin.BorderColor), frameWidth - 1, 0, frameWidth - 1, frameHeight)
                    Else
                        _canvas.DrawLine(New Pen(SkinManager.CurrentSkin.BorderColor), 0, 0, 0, frameHeight)
                        If SkinManager.IsLoaded Then
                            _canvas.DrawLine(New Pen(SkinManager.CurrentSkin.BorderColor), frameWidth - 1, 0, frameWidth - 1, frameHeight)
                        End If
                    End If
                End If
            End If
            ' Tick marks and guide lines are drawn only while no skin is loaded.
            If Not SkinManager.IsLoaded Then
                ' IsInPaint is True only during these two calls. If either call throws, the
                ' reset is skipped and the flag stays True.
                IsInPaint = True
                DrawTickMarks()
                DrawGuideLines()
                IsInPaint = False
            End If
        Catch ex As Exception
            ' Any failure in the steps above shows the failing method's name and message in a
            ' critical message box and sets DialogResult to None, so the error does not leave the
            ' paint handler.
            MsgBox(ex.TargetSite.Name + StringDecoder.LookupString(-1266727503) + ex.Message, MsgBoxStyle.Critical, StringDecoder.LookupString(-1266727746))
            Me.DialogResult = Windows.Forms.DialogResult.None
        End Try
    End Sub
    ''' <summary>
    ''' Stores half the ruler length along the current orientation into two fields at once, using
    ''' HalfRoundedByDigit for the halving.
    ''' </summary>
    Private Sub ComputeSizes()
        'ЗДЕСЬ РАСЧИТЫВАЕМ МАКСИМАЛЬНУЮ ВЫСОТУ/ШИРИНУ ОТМЕТОК-ТИК В ПИКСЕЛЯХ
        'ПО ДИЛИНЕ ШКАЛЫ
        If SkinManager.IsTracking Then
            TopGuideIndex = HalfRoundedByDigit(RulerWidth)
            HotSpotIndex = TopGuideIndex
        Else
            BottomGuideIndex = HalfRoundedByDigit(RulerHeight)
            ActiveIndex = BottomGuideIndex
        End If
    End Sub
    ''' <summary>
    ''' Halves value toward zero and adds one when the last character of its decimal text equals one
    ''' of five strings from StringDecoder. For example, 7 gives Truncate(3.5) = 3, or 4 on a match.
    ''' </summary>
    Private Function HalfRoundedByDigit(ByVal value As Integer) As Integer
        Dim result As Integer = 0
        ' The Integer is converted to text implicitly; only the final character is compared, so
        ' the sign of a negative value plays no part.
        Dim lastDigit As String = Strings.Right(value, 1)
        If lastDigit = StringDecoder.LookupString(-1266728842) OrElse lastDigit = StringDecoder.LookupString(-1266728884) _
            OrElse lastDigit = StringDecoder.LookupString(-1266727789) OrElse lastDigit = StringDecoder.LookupString(-1266727797) _
            OrElse lastDigit = StringDecoder.LookupString(-1266727805) Then

            ' Truncate rounds toward zero, so for a negative value the added one moves the result
            ' further toward zero.
            result = Truncate(value / 2) + 1
        Else
            result = Truncate(value / 2)
        End If
        Return result
    End Function
    ''' <summary>
    ''' Draws the ruler length, scaled by ScaleFactor and rounded to one decimal, at a fixed
    ''' position that depends on orientation, reading direction and ScaleOnTop.
    ''' </summary>
    Private Sub DrawLengthLabel()
        ' Any exception silently skips the label, so a failed measure or draw leaves the rest of
        ' the frame unaffected.
        Try
            Dim textHeight As Integer, textOffset As Integer, label As String
            Dim textSize As SizeF
            If SkinManager.IsTracking Then
                ' With RulerWidth 123 and ScaleFactor 0.1, 123 * 0.1 * 10 = 123, CInt keeps 123,
                ' and dividing by 10 gives the label 12.3. CInt rounds halves to even.
                label = CInt(CStr(RulerWidth) * SkinManager.ScaleFactor * 10) / 10
                ' Left-to-right labels are right-aligned to the stretched frame width by
                ' subtracting the measured text width; otherwise they start at x 0. The Y
                ' positions are fixed per ScaleOnTop.
                If LeftToRightHor Then
                    textSize = _canvas.MeasureString(label, SkinManager.TextFont)
                    textOffset = textSize.Width
                    If ScaleOnTop Then
                        _canvas.DrawString(label, SkinManager.TextFont, New SolidBrush(SkinManager.CurrentSkin.TextColor), RulerWidth * SkinManager.DrawMode - textOffset, 67)
                    Else
                        _canvas.DrawString(label, SkinManager.TextFont, New SolidBrush(SkinManager.CurrentSkin.TextColor), RulerWidth * SkinManager.DrawMode - textOffset, 21)
                    End If
                Else
                    If ScaleOnTop Then
                        _canvas.DrawString(label, SkinManager.TextFont, New SolidBrush(SkinManager.CurrentSkin.TextColor), 0, 59)
                    Else
                        _canvas.DrawString(label, SkinManager.TextFont, New SolidBrush(SkinManager.CurrentSkin.TextColor), 0, 30)
                    End If
                End If
            Else
                label = CInt(CStr(RulerHeight) * SkinManager.ScaleFactor * 10) / 10
                ' Vertical labels are bottom-aligned to the stretched height when LeftToRightVer
                ' is set and sit at y 5 otherwise.
                If LeftToRightVer Then
                    textSize = _canvas.MeasureString(label, SkinManager.TextFont)
                    textHeight = textSize.Height
                    If ScaleOnTop Then
                        Dim rightEdge As Single = 81
                        ' With the scale on top the label is right-aligned to x 81; a
                        ' 30-pixel-wide label starts at x 51. Otherwise it starts at x 19.
                        textOffset = rightEdge - textSize.Width
                        _canvas.DrawString(label, SkinManager.TextFont, New SolidBrush(SkinManager.CurrentSkin.TextColor), textOffset, RulerHeight * SkinManager.DrawMode - textHeight)
                    Else
                        textOffset = 19
                        _canvas.DrawString(label, SkinManager.TextFont, New SolidBrush(SkinManager.CurrentSkin.TextColor), textOffset, RulerHeight * SkinManager.DrawMode - textHeight)
                    End If
                Else
                    If ScaleOnTop Then
                        Dim rightEdge As Single = 81
                        textSize = _canvas.MeasureString(label, SkinManager.TextFont)
                        textOffset = rightEdge - textSize.Width
                        _canvas.DrawString(label, SkinManager.TextFont, New SolidBrush(SkinManager.CurrentSkin.TextColor), textOffset, 5)
                    Else
                        textOffset = 19
                        _canvas.DrawString(label, SkinManager.TextFont, New SolidBrush(SkinManager.CurrentSkin.TextColor), textOffset, 5)
                    End If
                End If
            End If
        Catch
        End Try
    End Sub
End Class
