' Draws the ruler's guide lines (a position marker, a centre line, a golden-ratio line and two
' third lines) and stacks their colour labels in 100-pixel bands along the active axis.
' DrawGuideLines uses SkinManager.IsTracking to pick the axis: RulerWidth with LeftToRightHor when
' it is set, RulerHeight with LeftToRightVer otherwise. It works out each guide's position and
' band and draws each line through DrawGridLine. Then, for each band, it fills RulerSegments
' through ClearLevels and AddLevel and empties it in position order with ExtractSmallest or
' ExtractLargest. Those helpers share RulerSegments and SegmentCount, so a band must be cleared
' before it is filled, and each extraction removes exactly one entry.
Partial Public NotInheritable Class RulerForm
    Inherits Form

    Private Sub DrawGuideLines()
        Dim markerPos As Integer
        Dim markerLevel As Integer
        Dim canvasPos As Integer
        Dim goldenPos As Integer
        Dim secondThird As Integer
        Dim firstThird As Integer
        Dim secondThirdLevel As Integer
        Dim goldenLevel As Integer
        Dim firstThirdLevel As Integer
        Dim bandIndex As Integer
        Dim showCanvas As Boolean
        Dim showGolden As Boolean
        Dim showThirds As Boolean
        Dim canvasLevel As Integer
        Dim rulerLength As Integer
        Dim hideCanvas As Boolean
        Dim hideGolden As Boolean
        Dim hideThirds As Boolean
        Dim level As Integer
        Dim bandCount As Integer
        Dim bandColor As System.Drawing.Color
        Dim bandPos As Integer

        ' The marker counts only while its source index lies within 0 to the ruler length,
        ' inclusive, on the active axis; otherwise it gets no band and no label entry.
        Dim inRange As Boolean = True
        If SkinManager.IsTracking Then
            If LeftToRightHor Then
                If HoveredGuide < 0 OrElse HoveredGuide > RulerWidth Then inRange = False
            Else
                If LeftGuideIndex < 0 OrElse LeftGuideIndex > RulerWidth Then inRange = False
            End If
        Else
            If LeftToRightVer Then
                If SelectedGuide < 0 OrElse SelectedGuide > RulerHeight Then inRange = False
            Else
                If RightGuideIndex < 0 OrElse RightGuideIndex > RulerHeight Then inRange = False
            End If
        End If
        showCanvas = ShowCentreLine
        hideCanvas = Not showCanvas
        showGolden = ShowGoldenLine
        hideGolden = Not showGolden
        showThirds = ShowThirdLines
        hideThirds = Not ShowThirdLines

        ' Nothing is drawn when the marker is out of range and all three kinds of guide are
        ' hidden.
        If Not inRange AndAlso hideCanvas AndAlso hideGolden AndAlso hideThirds Then Exit Sub

        If inRange Then
            If SkinManager.IsTracking Then
                If LeftToRightHor Then
                    markerPos = HoveredGuide
                Else
                    markerPos = LeftGuideIndex
                End If
                ' Bands are 100 pixels wide. If a band starts less than 98 pixels before the
                ' ruler's end, the marker moves back one band: RulerWidth 450 with marker 430
                ' gives 430\100 = 4, and 450 - 400 = 50 < 98, so the marker goes to band 3.
                markerLevel = markerPos \ 100
                If RulerWidth - (markerLevel * 100) < 98 Then markerLevel -= 1
            Else
                If LeftToRightVer Then
                    markerPos = SelectedGuide
                Else
                    markerPos = RightGuideIndex
                End If
                markerLevel = markerPos \ 100
                If RulerHeight - (markerLevel * 100) < 98 Then markerLevel -= 1
            End If
        End If
        If showCanvas Then
            ' ComputeSizes runs before TopGuideIndex or BottomGuideIndex is read here; keep that
            ' order if this block moves.
            ComputeSizes()
            If SkinManager.IsTracking Then
                canvasPos = TopGuideIndex
            Else
                canvasPos = BottomGuideIndex
            End If
            canvasLevel = canvasPos \ 100
        End If

        If showGolden Then
            goldenPos = GoldenRatioSize()
            ' When the active axis runs left to right, a golden position below 121 goes to band 0
            ' instead of band 1. For example, width 180 gives CInt(111.2) = 111, and 111\100 would
            ' give band 1, so it is set to 0.
            If goldenPos < 121 AndAlso ((LeftToRightHor AndAlso SkinManager.IsTracking) OrElse (LeftToRightVer AndAlso SkinManager.IsNotTracking)) Then
                goldenLevel = 0
            Else
                goldenLevel = goldenPos \ 100
            End If
        End If

        If showThirds Then
            ' Example: width 500 gives first = CInt(166.67) = 167 and second = 333, which fall in
            ' bands 1 and 3.
            SplitIntoThirds(firstThird, secondThird)
            If firstThird < 121 AndAlso ((LeftToRightHor AndAlso SkinManager.IsTracking) OrElse (LeftToRightVer AndAlso SkinManager.IsNotTracking)) Then
                firstThirdLevel = 0
            Else
                firstThirdLevel = firstThird \ 100
            End If
            ' The second third uses a threshold of 121 when tracking and 132 otherwise, whatever
            ' the direction.
            If secondThird < 121 AndAlso SkinManager.IsTracking Then
                secondThirdLevel = 0
            ElseIf secondThird < 132 AndAlso SkinManager.IsNotTracking Then
                secondThirdLevel = 0
            Else
                secondThirdLevel = secondThird \ 100
            End If
        End If
        ' On a right-to-left ruler of 200 pixels or less, every guide shares band 0.
        If SkinManager.IsTracking AndAlso Not LeftToRightHor AndAlso RulerWidth <= 200 Then
            markerLevel = 0
            canvasLevel = 0
            firstThirdLevel = 0
            secondThirdLevel = 0
            goldenLevel = 0
        End If
        If SkinManager.IsNotTracking AndAlso Not LeftToRightVer AndAlso RulerHeight <= 200 Then
            markerLevel = 0
            canvasLevel = 0
            firstThirdLevel = 0
            secondThirdLevel = 0
            goldenLevel = 0
        End If

        ' A guide at the marker's position is not drawn here, so the marker line drawn below is
        ' the only line at that spot. Hidden guides keep position 0 and still pass through this
        ' check.
        If markerPos <> canvasPos Then DrawGridLine(canvasPos, New System.Drawing.SolidBrush(SkinManager.CurrentSkin.CanvasColor), New System.Drawing.Pen(SkinManager.CurrentSkin.CanvasColor))
        If markerPos <> goldenPos Then DrawGridLine(goldenPos, New System.Drawing.SolidBrush(SkinManager.CurrentSkin.GoldenColor), New System.Drawing.Pen(SkinManager.CurrentSkin.GoldenColor))
        If markerPos <> firstThird Then DrawGridLine(firstThird, New System.Drawing.SolidBrush(SkinManager.CurrentSkin.ThirdsColor), New System.Drawing.Pen(SkinManager.CurrentSkin.ThirdsColor))
        If markerPos <> secondThird Then DrawGridLine(secondThird, New System.Drawing.SolidBrush(SkinManager.CurrentSkin.ThirdsColor), New System.Drawing.Pen(SkinManager.CurrentSkin.ThirdsColor))
        'if another marker is at the same position as the edge marker draw it in a third colour
        If markerPos = canvasPos OrElse markerPos = goldenPos OrElse markerPos = firstThird OrElse markerPos = secondThird Then
            DrawGridLine(markerPos, New System.Drawing.SolidBrush(Color.Purple), New System.Drawing.Pen(Color.Purple))
        Else
            DrawGridLine(markerPos, New System.Drawing.SolidBrush(SkinManager.CurrentSkin.MarkerColor), New System.Drawing.Pen(SkinManager.CurrentSkin.MarkerColor))
        End If

        If SkinManager.IsTracking Then
            rulerLength = CInt(RulerWidth)
        Else
            rulerLength = CInt(RulerHeight)
        End If
        ' Bands run from 0 to one past the truncated length divided by 100. For example, length
        ' 450 loops over bands 0 to 5.
        For level = 0 To CInt(Math.Truncate(rulerLength / 100) + 1)
            ClearLevels()
            bandCount = 0
            ' Every visible guide whose band matches this pass is added, so several guides can
            ' share a band. bandCount tells DrawLabel how many labels are stacked in it.
            If inRange = True And level = markerLevel Then
                AddLevel(markerPos, SkinManager.CurrentSkin.MarkerColor)
                bandCount += 1
            End If
            If showCanvas = True And level = canvasLevel Then
                AddLevel(canvasPos, SkinManager.CurrentSkin.CanvasColor)
                bandCount += 1
            End If
            If showGolden = True And level = goldenLevel Then
                AddLevel(goldenPos, SkinManager.CurrentSkin.GoldenColor)
                bandCount += 1
            End If
            If showThirds = True And level = firstThirdLevel Then
                AddLevel(firstThird, SkinManager.CurrentSkin.ThirdsColor)
                bandCount += 1
            End If
            If showThirds = True And level = secondThirdLevel Then
                AddLevel(secondThird, SkinManager.CurrentSkin.ThirdsColor)
                bandCount += 1
            End If
            For bandIndex = 1 To bandCount
                ' Labels are taken in ascending position when the axis runs left to right and in
                ' descending position otherwise. bandIndex, from 1 to bandCount, gives each label
                ' its slot in the band.
                If (SkinManager.IsTracking AndAlso LeftToRightHor) OrElse (SkinManager.IsNotTracking AndAlso LeftToRightVer) Then
                    ExtractSmallest(bandPos, bandColor)
                Else
                    ExtractLargest(bandPos, bandColor)
                End If
                DrawLabel(bandPos, level, bandCount, bandIndex, New System.Drawing.SolidBrush(bandColor))
            Next
        Next
    End Sub

    ''' <summary>
    ''' Resets the per-band segment list by zeroing SegmentCount and clearing every element of
    ''' RulerSegments.
    ''' </summary>
    Private Sub ClearLevels()
        SegmentCount = 0
        System.Array.Clear(RulerSegments, 0, RulerSegments.Length)
    End Sub

    ''' <summary>
    ''' Returns, through its ByRef arguments, the largest Position and its colour. It marks the
    ''' first slot holding that value (searched from index 1) with -1, calls CompactLevels to close
    ''' the gap, and then reduces SegmentCount by one.
    ''' </summary>
    Private Sub ExtractLargest(ByRef position As Integer, ByRef color As Color)
        Dim i As Integer
        Dim j As Integer

        Dim extreme As Integer = Integer.MinValue
        For i = 0 To SegmentCount
            If RulerSegments(i).Position > extreme Then
                extreme = RulerSegments(i).Position
            End If
        Next

        For j = 1 To SegmentCount
            If RulerSegments(j).Position = extreme Then
                position = RulerSegments(j).Position
                color = RulerSegments(j).BandColor
                RulerSegments(j).Position = -1
                Exit For
            End If
        Next
        CompactLevels()
        SegmentCount -= 1

    End Sub

    ''' <summary>
    ''' Returns the smallest Position among slots 1 to SegmentCount. When positions tie, the lowest
    ''' index wins. Removal works as in ExtractLargest: mark the slot with -1, compact, decrement.
    ''' </summary>
    Private Sub ExtractSmallest(ByRef position As Integer, ByRef color As Color)
        Dim i As Integer
        Dim j As Integer
        Dim extreme As Integer = Integer.MaxValue
        For j = 1 To SegmentCount
            If RulerSegments(j).Position < extreme Then
                extreme = RulerSegments(j).Position
            End If
        Next

        For i = 1 To SegmentCount
            If RulerSegments(i).Position = extreme Then
                position = RulerSegments(i).Position
                color = RulerSegments(i).BandColor
                RulerSegments(i).Position = -1
                Exit For
            End If
        Next
        CompactLevels()
        SegmentCount -= 1

    End Sub

    ''' <summary>
    ''' Shifts every slot not marked -1 down so the kept entries start again at index 1 in their
    ''' original order. SegmentCount is left for the caller to reduce. The slot just past the new
    ''' end keeps a stale copy but lies outside the counted range. A stored position of -1 would
    ''' also be dropped.
    ''' </summary>
    Private Sub CompactLevels()
        Dim source As Integer

        Dim target As Integer = 1
        For source = 1 To SegmentCount
            If RulerSegments(source).Position <> -1 Then
                RulerSegments(target).Position = RulerSegments(source).Position
                RulerSegments(target).BandColor = RulerSegments(source).BandColor
                target += 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' CInt rounds to the nearest integer (ties to even). The second third is taken as length minus
    ''' first, so the two thirds always sit symmetrically from the two ends.
    ''' </summary>
    Private Sub SplitIntoThirds(ByRef first As Integer, ByRef second As Integer)
        If SkinManager.IsTracking Then
            first = CInt(RulerWidth / 3)
            second = CInt(RulerWidth - first)
        Else
            first = CInt(RulerHeight / 3)
            second = CInt(RulerHeight - first)
        End If
    End Sub

    ''' <summary>
    ''' Divides the active length by the golden ratio and rounds it. For example, width 500 gives
    ''' 309.02, which rounds to 309.
    ''' </summary>
    Private Function GoldenRatioSize() As Integer
        If SkinManager.IsTracking Then
            Return CInt(RulerWidth / 1.6180339887)
        Else
            Return CInt(RulerHeight / 1.6180339887)
        End If
    End Function

    Private Sub OnFormShown(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The form is made topmost except in debug mode, unless the exit-at-once switch has closed it.
        If Not SkinManager.IsDebugMode AndAlso Not IsDisposed Then
            ' The window handle reaches SetTopMost as an Integer through CInt.
            Call SkinManager.SetTopMost(CInt(Me.Handle.ToInt64()), True)
        End If
    End Sub

    ''' <summary>
    ''' Draws one guide as DrawMode adjacent one-pixel lines, so the line's thickness scales with
    ''' DrawMode. Positions outside the accepted range are ignored silently.
    ''' </summary>
    Private Sub DrawGridLine(ByVal position As Integer, ByVal fillBrush As Brush, ByVal linePen As Pen)

        Try
            Dim i As Integer
            Dim guide As Integer
            If SkinManager.IsTracking Then
                If LeftToRightHor Then
                    If position < 0 Or position > RulerWidth Then
                        Exit Sub
                    End If

                    ' Left-to-right positions 0 to length are accepted and shifted down by one, so
                    ' position 1 lands on column 0. With DrawMode 2, position 10 draws at x 18 and
                    ' 19.
                    position -= 1
                    ' With the scale on top, the line spans y 0 to 60; otherwise it runs from y 40
                    ' to RulerHeight.
                    If ScaleOnTop = True Then
                        For i = 0 To SkinManager.DrawMode - 1
                            _canvas.DrawLine(linePen, position * SkinManager.DrawMode + i, 0, position * SkinManager.DrawMode + i, 60)
                        Next
                    Else
                        For i = 0 To SkinManager.DrawMode - 1
                            _canvas.DrawLine(linePen, position * SkinManager.DrawMode + i, 40, position * SkinManager.DrawMode + i, CInt(RulerHeight))
                        Next
                    End If
                Else
                    guide = position
                    ' Right-to-left guides must lie between 1 and RulerWidth and are mirrored as
                    ' (RulerWidth - guide) * DrawMode. With width 300, guide 100 and DrawMode 1,
                    ' the line is at x 200, and guide 300 lands at x 0.
                    If guide <= 0 Or guide > RulerWidth Then
                        Exit Sub
                    End If

                    If ScaleOnTop = True Then
                        For i = 0 To SkinManager.DrawMode - 1
                            _canvas.DrawLine(linePen, RulerWidth * SkinManager.DrawMode - (guide * SkinManager.DrawMode) + i, 0, (RulerWidth - guide) * SkinManager.DrawMode + i, 60)
                        Next
                    Else
                        For i = 0 To SkinManager.DrawMode - 1
                            _canvas.DrawLine(linePen, (RulerWidth - guide) * SkinManager.DrawMode + i, 40, (RulerWidth - guide) * SkinManager.DrawMode + i, CInt(RulerHeight))
                        Next
                    End If
                End If
            Else
                If LeftToRightVer Then
                    ' On the vertical axis each guide is a horizontal stroke 60 pixels long, at
                    ' the left edge when ScaleOnTop is set and at the right edge otherwise.
                    If position < 0 Or position > RulerHeight Then
                        Exit Sub
                    End If
                    position -= 1
                    If ScaleOnTop = True Then
                        For i = 0 To SkinManager.DrawMode - 1
                            _canvas.DrawLine(linePen, 0, position * SkinManager.DrawMode + i, 60, position * SkinManager.DrawMode + i)
                        Next
                    Else
                        For i = 0 To SkinManager.DrawMode - 1
                            _canvas.DrawLine(linePen, RulerWidth - 60, position * SkinManager.DrawMode + i, RulerWidth, position * SkinManager.DrawMode + i)
                        Next
                    End If
                Else
                    guide = position
                    ' Right-to-left vertical guides must lie between 1 and RulerHeight and are
                    ' mirrored from RulerHeight, as on the horizontal branch.
                    If guide <= 0 Or guide > RulerHeight Then
                        Exit Sub
                    End If
                    If ScaleOnTop = True Then
                        For i = 0 To SkinManager.DrawMode - 1
                            _canvas.DrawLine(linePen, 0, (RulerHeight - guide) * SkinManager.DrawMode + i, 60, (RulerHeight - guide) * SkinManager.DrawMode + i)
                        Next
                    Else
                        For i = 0 To SkinManager.DrawMode - 1
                            _canvas.DrawLine(linePen, RulerWidth - 60, (RulerHeight - guide) * SkinManager.DrawMode + i, RulerWidth, (RulerHeight - guide) * SkinManager.DrawMode + i)
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any drawing error is shown in a critical message box with the failing method's name
            ' and message, and DialogResult is then reset to None.
            MsgBox(ex.TargetSite.Name & StringDecoder.LookupString(-1266727503) & ex.Message, MsgBoxStyle.Critical, StringDecoder.LookupString(-1266727746))
            Me.DialogResult = DialogResult.None
        End Try

    End Sub

End Class
