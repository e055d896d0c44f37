' Draws the numeric labels of the ruler scale onto _canvas and drives the hover behaviour of the
' panel regions. DrawLabel is called per labelled segment: y picks the 100-unit segment,
' labelCount picks a layout of one to five labels, and mark picks the slot. Positions come from
' DrawMode, RulerWidth or RulerHeight, ScaleOnTop and the direction flags. ShowToolTip tests
' PanelBoundsM and PanelBoundsN to switch SkinManager.DpiSetting between 20 and 10, grows or
' shrinks the reading guide while counting steps in GrowSteps, manages RepaintTimer and composes
' the tooltip from resource strings. OnTick undoes that growth in auto-expand mode, and ArrowStep
' records the last applied DpiSetting so both handlers refresh the layout only on a change.
Partial Public NotInheritable Class RulerForm
    Inherits Form

    ''' <summary>
    ''' Hit area tested by ShowToolTip. While the pointer is inside this or PanelBoundsN in
    ''' auto-expand mode, DpiSetting is held at 20. It is tested before PanelBoundsN, so a point
    ''' inside both gets the texts of PanelBoundsE, C, H, I, K and G.
    ''' </summary>
    Private PanelBoundsM As Rectangle
    ''' <summary>
    ''' Second hit area. Its tooltip texts come from PanelBoundsD, B, F and J, and leaving both it
    ''' and PanelBoundsM clears the tooltip.
    ''' </summary>
    Private PanelBoundsN As Rectangle
    ''' <summary>
    ''' Last text passed to SetToolTip. VB string comparison treats Nothing as an empty string, so
    ''' before the first call an empty composed text counts as unchanged and SetToolTip is skipped.
    ''' </summary>
    Private LastToolTipText As String

    ''' <summary>
    ''' Draws one scale label. x is the value to print, y the index of the 100-unit segment it
    ''' belongs to, labelCount how many labels that segment carries, mark which of them this is, and
    ''' br the brush. Every branch formats x the same way, and only the font and position differ.
    ''' Positions along the ruler scale with DrawMode, but several fixed offsets across it do not.
    ''' </summary>
    Private Sub DrawLabel(ByVal x As Integer, ByVal y As Integer, ByVal labelCount As Integer, ByVal mark As Integer, ByVal br As Brush)
        Try
            ' With IsTracking set, x must lie in 1 to RulerWidth; otherwise it must lie in 0 to
            ' RulerHeight. So a label for 0 is drawn only in the non-tracking branch. Values past
            ' the ruler's end are dropped before any measuring.
            If SkinManager.IsTracking Then
                If x <= 0 OrElse x > RulerWidth Then
                    Exit Sub
                End If
            Else
                If x < 0 OrElse x > RulerHeight Then
                    Exit Sub
                End If
            End If

            Dim str_width As Integer
            Dim str_height As Integer
            Dim str As String = String.Empty
            Dim str_font As Font = SkinManager.TitleFont
            ' Start of segment y in drawn units: y = 2 with DrawMode 2 gives 2 * 100 * 2 = 400.
            ' Later formulas centre on str_ratio + 50 * DrawMode, the middle of the segment.
            Dim str_ratio As Integer = y * 100 * SkinManager.DrawMode

            Dim pos_y_text As Integer
            Dim pos_x_text_end As Integer
            Dim pos_x_cm As Integer

            Dim pos_y_cm_corr As Integer
            Dim pos_y_buff_corr As Integer
            Dim pos_y_mm_1_corr As Integer
            Dim pos_y_mm_end As Integer
            Dim pos_y_mm_2_corr As Integer
            Dim pos_y_mm_3_corr As Integer
            Dim pos_x_text As Integer
            Dim pos_4mm As Integer
            Dim pos_6mm As Integer
            Dim pos_8mm As Integer

            ' Cross-direction rows for the tracking layouts are fixed and not scaled by DrawMode.
            ' Each ScaleOnTop value is the other value plus 57 (67 vs 10, 58 vs 1, 84 vs 27), the
            ' same shift Case 5 applies.
            If SkinManager.IsTracking Then
                If ScaleOnTop Then
                    pos_y_cm_corr = 67
                    pos_y_buff_corr = 58
                    pos_y_mm_1_corr = 77
                    pos_y_mm_end = 60
                    pos_y_mm_2_corr = 72
                    pos_y_mm_3_corr = 84
                Else
                    pos_y_cm_corr = 10
                    pos_y_buff_corr = 1
                    pos_y_mm_1_corr = 20
                    pos_y_mm_end = 3
                    pos_y_mm_2_corr = 15
                    pos_y_mm_3_corr = 27
                End If
            Else
                ' Non-tracking rows run along the segment. With LeftToRightVer they are offsets
                ' from str_ratio; otherwise the segment is counted back from the far end,
                ' RulerHeight * DrawMode - (y + 1) * 100 * DrawMode. For RulerHeight 300, DrawMode
                ' 1 and y = 0, the cm row is 30 in the first case and 300 - 100 + 30 = 230 in the
                ' second.
                If LeftToRightVer Then
                    pos_y_cm_corr = str_ratio + 30 * SkinManager.DrawMode
                    pos_y_buff_corr = str_ratio + 10 * SkinManager.DrawMode
                    pos_y_mm_1_corr = pos_y_buff_corr + 40 * SkinManager.DrawMode
                    pos_y_mm_end = str_ratio + 15 * SkinManager.DrawMode
                    pos_y_mm_2_corr = pos_y_mm_end + 25 * SkinManager.DrawMode
                    pos_y_mm_3_corr = pos_y_mm_2_corr + 25 * SkinManager.DrawMode
                    pos_x_text = str_ratio + 30 * SkinManager.DrawMode
                    pos_4mm = str_ratio + 42 * SkinManager.DrawMode
                    pos_6mm = str_ratio + 54 * SkinManager.DrawMode
                    pos_8mm = str_ratio + 66 * SkinManager.DrawMode
                Else
                    pos_y_cm_corr = CInt(RulerHeight * SkinManager.DrawMode - (y + 1) * 100 * SkinManager.DrawMode + 30 * SkinManager.DrawMode)
                    pos_y_buff_corr = CInt(RulerHeight * SkinManager.DrawMode - (y + 1) * 100 * SkinManager.DrawMode + 10 * SkinManager.DrawMode)
                    pos_y_mm_1_corr = pos_y_buff_corr + 40 * SkinManager.DrawMode
                    pos_y_mm_end = CInt(RulerHeight * SkinManager.DrawMode - (y + 1) * 100 * SkinManager.DrawMode + 15 * SkinManager.DrawMode)
                    pos_y_mm_2_corr = pos_y_mm_end + 25 * SkinManager.DrawMode
                    pos_y_mm_3_corr = pos_y_mm_2_corr + 25 * SkinManager.DrawMode
                    ' In both directions pos_x_text and the 4, 6 and 8 mm rows stay measured from
                    ' str_ratio, 12 * DrawMode apart (30, 42, 54, 66). Case 4 replaces them when
                    ' LeftToRightVer is off.
                    pos_x_text = str_ratio + 30 * SkinManager.DrawMode
                    pos_4mm = str_ratio + 42 * SkinManager.DrawMode
                    pos_6mm = str_ratio + 54 * SkinManager.DrawMode
                    pos_8mm = str_ratio + 66 * SkinManager.DrawMode
                End If
            End If

            Dim pos_x_text_start As Integer
            Dim str_MeasureString As SizeF
            ' labelCount chooses the label layout. Counts 2 to 5 take mark to choose among up to five
            ' positions within a segment. Any other labelCount draws nothing.
            Select Case labelCount
                ' One label centred in the segment. For tracking with y = 1 and a RulerWidth of
                ' 101 to 187, the ruler ends inside the second segment, so the label is shifted by
                ' -10 or +40 before DrawMode scaling.
                Case 1
                    Dim cor_pos_y As Integer = 0
                    If SkinManager.IsTracking Then
                        If y = 1 AndAlso RulerWidth > 100 AndAlso RulerWidth <= 187 Then
                            If LeftToRightHor Then
                                cor_pos_y = -10
                            Else
                                cor_pos_y = 40
                            End If
                        End If
                    End If
                    ' Non-tracking labels sit in a fixed column, 81 with ScaleOnTop and 19
                    ' without. Values of 1000 and more switch to TextFont.
                    If SkinManager.IsNotTracking Then
                        If ScaleOnTop Then
                            pos_x_cm = 81
                        Else
                            pos_x_cm = 19
                        End If
                        If x >= 1000 Then
                            str_font = SkinManager.TextFont
                        End If
                    End If

                    ' Scales x and rounds to one decimal. CInt rounds half to even, so x = 5 with
                    ' ScaleFactor 0.25 gives 12.5, then 12, then "1.2". CStr uses the current
                    ' culture, so the decimal separator follows it.
                    str = CStr(CInt(CDbl(x) * SkinManager.ScaleFactor * 10) / 10)
                    str_MeasureString = _canvas.MeasureString(str, str_font)
                    str_width = CInt(str_MeasureString.Width)
                    str_height = CInt(str_MeasureString.Height)

                    ' Left to right, the left edge is str_ratio + 50 * DrawMode - width / 2: y =
                    ' 0, DrawMode 1 and a 20-wide string give 40. Right to left mirrors it from
                    ' RulerWidth * DrawMode: RulerWidth 300 gives 300 - 0 - (50 + 10) = 240.
                    If SkinManager.IsTracking Then
                        If LeftToRightHor Then
                            _canvas.DrawString(str, str_font, br, CSng(str_ratio + (100 * SkinManager.DrawMode) / 2 - str_width / 2 + cor_pos_y * SkinManager.DrawMode), pos_y_cm_corr)
                        Else
                            _canvas.DrawString(str, str_font, br, CSng(RulerWidth * SkinManager.DrawMode - str_ratio - ((100 * SkinManager.DrawMode) / 2 + str_width / 2) + cor_pos_y * SkinManager.DrawMode), pos_y_cm_corr)
                        End If
                    Else
                        ' Non-tracking text is pushed down by a quarter of its measured height
                        ' times DrawMode; a height of 16 at DrawMode 1 adds 4.
                        str_height = CInt(str_height * SkinManager.DrawMode / 4)
                        _canvas.DrawString(str, str_font, br, CSng(pos_x_cm - str_width / 2), pos_y_cm_corr + str_height)
                    End If
                ' Two labels per segment: mark 1 at the segment's start, any other mark at its
                ' end. In tracking mode, the first segment, and every segment on rulers up to 220
                ' wide, use TextFont and a 22-unit inset.
                Case 2
                    Dim cor_pos_y_start As Integer = 0
                    If SkinManager.IsTracking Then
                        If y = 0 OrElse RulerWidth <= 220 Then
                            str_font = SkinManager.TextFont
                            cor_pos_y_start = 22
                        End If

                        str = CStr(CInt(CDbl(x) * SkinManager.ScaleFactor * 10) / 10)
                        str_MeasureString = _canvas.MeasureString(str, str_font)
                        ' pos_x_text_start first holds the measured width, then is overwritten
                        ' with the left edge computed from it.
                        pos_x_text_start = CInt(str_MeasureString.Width)
                        If LeftToRightHor Then
                            If mark = 1 Then
                                pos_x_text_start = str_ratio + cor_pos_y_start * SkinManager.DrawMode
                            Else
                                ' Right-aligns against the segment end, with width and inset both
                                ' scaled by DrawMode: y = 0, DrawMode 1, width 18 and inset 22
                                ' give 100 - 18 - 22 = 60. The right-to-left branch mirrors both
                                ' cases from RulerWidth * DrawMode.
                                pos_x_text_start = (y + 1) * 100 * SkinManager.DrawMode - pos_x_text_start * SkinManager.DrawMode - cor_pos_y_start * SkinManager.DrawMode
                            End If
                        Else
                            If mark = 1 Then
                                pos_x_text_start = CInt(RulerWidth * SkinManager.DrawMode - (y + 1) * 100 * SkinManager.DrawMode + cor_pos_y_start * SkinManager.DrawMode)
                            Else
                                pos_x_text_start = CInt(RulerWidth * SkinManager.DrawMode - str_ratio - pos_x_text_start * SkinManager.DrawMode - cor_pos_y_start * SkinManager.DrawMode)
                            End If
                        End If
                        _canvas.DrawString(str, str_font, br, pos_x_text_start, pos_y_cm_corr)
                    Else
                        ' Uses the same columns as Case 1. Mark 1 goes on the cm row and the other
                        ' mark 25 * DrawMode lower.
                        If ScaleOnTop Then
                            pos_x_cm = 81
                        Else
                            pos_x_cm = 19
                        End If

                        Dim cor_pos_y As Integer = 0
                        Dim cor_pos_x As Integer = 0

                        ' Short rulers (RulerHeight 215 or less) use TextFont and push mark 1 down
                        ' by 8 * DrawMode and the other mark by 2 * DrawMode. With LeftToRightVer,
                        ' DrawMode 1, y = 0 and RulerHeight 200, mark 1 lands at 30 + 8 = 38 and
                        ' the other at 30 + 2 + 25 = 57.
                        If RulerHeight <= 215 Then
                            str_font = SkinManager.TextFont
                            cor_pos_y = 8 * SkinManager.DrawMode
                            cor_pos_x = 2 * SkinManager.DrawMode
                        End If

                        If x >= 1000 Then
                            str_font = SkinManager.TextFont
                        End If

                        ' In the reversed direction the second segment also uses TextFont,
                        ' whatever the height.
                        If y = 1 AndAlso Not LeftToRightVer Then
                            str_font = SkinManager.TextFont
                        End If

                        str = CStr(CInt(CDbl(x) * SkinManager.ScaleFactor * 10) / 10)
                        str_MeasureString = _canvas.MeasureString(str, str_font)
                        pos_x_text_start = CInt(str_MeasureString.Width)

                        If mark = 1 Then
                            _canvas.DrawString(str, str_font, br, CSng(pos_x_cm - pos_x_text_start / 2), pos_y_cm_corr + cor_pos_y)
                        Else
                            _canvas.DrawString(str, str_font, br, CSng(pos_x_cm - pos_x_text_start / 2), pos_y_cm_corr + cor_pos_x + 25 * SkinManager.DrawMode)
                        End If
                    End If
                ' Three labels per segment, always in TextFont. Mark 1 uses pos_y_mm_end, mark 2
                ' uses pos_y_mm_2_corr, and any other mark uses pos_y_mm_3_corr. Non-tracking
                ' columns are 77 or 23, four units nearer the middle than Case 1's 81 and 19.
                Case 3
                    str_font = SkinManager.TextFont
                    If SkinManager.IsNotTracking Then
                        If ScaleOnTop Then
                            pos_x_cm = 77
                        Else
                            pos_x_cm = 23
                        End If
                    End If

                    If SkinManager.IsTracking Then
                        str = CStr(CInt(CDbl(x) * SkinManager.ScaleFactor * 10) / 10)
                        str_MeasureString = _canvas.MeasureString(str, str_font)
                        pos_x_text_start = CInt(str_MeasureString.Width)
                        If mark = 1 Then
                            pos_y_text = pos_y_mm_end
                        ElseIf mark = 2 Then
                            pos_y_text = pos_y_mm_2_corr
                        Else
                            pos_y_text = pos_y_mm_3_corr
                        End If
                        If LeftToRightHor Then
                            ' Centred in the segment like Case 1; without ScaleOnTop the tracking
                            ' rows are 3, 15 and 27, 12 apart. The right-to-left branch centres
                            ' within the mirrored segment: RulerWidth * DrawMode - (y + 1) * 100 *
                            ' DrawMode + 50 * DrawMode - width / 2.
                            _canvas.DrawString(str, str_font, br, CSng(str_ratio + (100 * SkinManager.DrawMode) / 2 - pos_x_text_start / 2), pos_y_text)
                        Else
                            _canvas.DrawString(str, str_font, br, CSng(RulerWidth * SkinManager.DrawMode - (y + 1) * 100 * SkinManager.DrawMode + ((100 * SkinManager.DrawMode) / 2 - pos_x_text_start / 2)), pos_y_text)
                        End If
                    Else
                        str = CStr(CInt(CDbl(x) * SkinManager.ScaleFactor * 10) / 10)
                        ' Only local copies change, so the shift applies to this call alone. With
                        ' LeftToRightVer, DrawMode 1 and y = 0, the rows 15, 40 and 65 become 33,
                        ' 48 and 65.
                        If SkinManager.IsNotTracking AndAlso RulerHeight <= 215 Then
                            pos_y_mm_end = pos_y_mm_end + 18
                            pos_y_mm_2_corr = pos_y_mm_2_corr + 8
                        End If
                        If mark = 1 Then
                            str_MeasureString = _canvas.MeasureString(str, str_font)
                            pos_x_text_start = CInt(str_MeasureString.Width)
                            _canvas.DrawString(str, str_font, br, CSng(pos_x_cm - pos_x_text_start / 2), pos_y_mm_end)
                        ElseIf mark = 2 Then
                            str_MeasureString = _canvas.MeasureString(str, str_font)
                            pos_x_text_start = CInt(str_MeasureString.Width)
                            _canvas.DrawString(str, str_font, br, CSng(pos_x_cm - pos_x_text_start / 2), pos_y_mm_2_corr)
                        Else
                            str_MeasureString = _canvas.MeasureString(str, str_font)
                            pos_x_text_start = CInt(str_MeasureString.Width)
                            _canvas.DrawString(str, str_font, br, CSng(pos_x_cm - pos_x_text_start / 2), pos_y_mm_3_corr)
                        End If
                    End If
                ' Four labels per segment in a two-by-two grid. Marks 1 and 3 use the
                ' pos_y_buff_corr row, and marks 2 and 4 the pos_y_mm_1_corr row. A mark outside 1
                ' to 4 leaves both row and shift at zero.
                Case 4
                    If SkinManager.IsTracking Then
                        ' Narrow rulers use TextFont and lower both rows by 5, so without
                        ' ScaleOnTop the rows 1 and 20 become 6 and 25.
                        If RulerWidth <= 217 Then
                            str_font = SkinManager.TextFont
                            pos_y_buff_corr = pos_y_buff_corr + 5
                            pos_y_mm_1_corr = pos_y_mm_1_corr + 5
                        End If

                        str = CStr(CInt(CDbl(x) * SkinManager.ScaleFactor * 10) / 10)
                        str_MeasureString = _canvas.MeasureString(str, str_font)
                        pos_x_text_start = CInt(str_MeasureString.Width)

                        Dim cor_pos_x As Integer = 0

                        ' Marks 1 and 2 sit left of the segment centre and marks 3 and 4 right of
                        ' it. The offset is 25 * DrawMode on rulers wider than 215 and 20 *
                        ' DrawMode otherwise. For y = 0, DrawMode 1, RulerWidth 300 and a 16-wide
                        ' string, mark 3 starts at 0 + 50 - 8 + 25 = 67.
                        If LeftToRightHor Then
                            If mark = 1 Then
                                pos_x_text_end = pos_y_buff_corr
                                If RulerWidth > 215 Then
                                    cor_pos_x = -25 * SkinManager.DrawMode
                                Else
                                    cor_pos_x = -20 * SkinManager.DrawMode
                                End If
                            End If
                            If mark = 2 Then
                                pos_x_text_end = pos_y_mm_1_corr
                                If RulerWidth > 215 Then
                                    cor_pos_x = -25 * SkinManager.DrawMode
                                Else
                                    cor_pos_x = -20 * SkinManager.DrawMode
                                End If
                            End If
                            If mark = 3 Then
                                pos_x_text_end = pos_y_buff_corr
                                If RulerWidth > 215 Then
                                    cor_pos_x = 25 * SkinManager.DrawMode
                                Else
                                    cor_pos_x = 20 * SkinManager.DrawMode
                                End If
                            End If
                            If mark = 4 Then
                                pos_x_text_end = pos_y_mm_1_corr
                                If RulerWidth > 215 Then
                                    cor_pos_x = 25 * SkinManager.DrawMode
                                Else
                                    cor_pos_x = 20 * SkinManager.DrawMode
                                End If
                            End If

                            _canvas.DrawString(str, str_font, br, CSng(str_ratio + (100 * SkinManager.DrawMode) / 2 - pos_x_text_start / 2 + cor_pos_x), pos_x_text_end)
                        Else
                            ' Right to left uses a different threshold, 217. Wide rulers use
                            ' shifts of 0 and 50 * DrawMode; narrow ones use 20 and 65 * DrawMode,
                            ' with TextFont. The string width is not subtracted here.
                            If mark = 1 Then
                                pos_x_text_end = pos_y_buff_corr
                                If RulerWidth > 217 Then
                                    cor_pos_x = 0
                                Else
                                    str_font = SkinManager.TextFont
                                    cor_pos_x = 20 * SkinManager.DrawMode
                                End If
                            End If
                            If mark = 2 Then
                                pos_x_text_end = pos_y_mm_1_corr
                                If RulerWidth > 217 Then
                                    cor_pos_x = 0
                                Else
                                    cor_pos_x = 20 * SkinManager.DrawMode
                                    str_font = SkinManager.TextFont
                                End If
                            End If
                            If mark = 3 Then
                                pos_x_text_end = pos_y_buff_corr
                                If RulerWidth > 217 Then
                                    cor_pos_x = 50 * SkinManager.DrawMode
                                Else
                                    cor_pos_x = 65 * SkinManager.DrawMode
                                    str_font = SkinManager.TextFont
                                End If
                            End If
                            If mark = 4 Then
                                pos_x_text_end = pos_y_mm_1_corr
                                If RulerWidth > 217 Then
                                    cor_pos_x = 50 * SkinManager.DrawMode
                                Else
                                    cor_pos_x = 65 * SkinManager.DrawMode
                                    str_font = SkinManager.TextFont
                                End If
                            End If

                            ' cur_cm is the number of segments, rounded up: RulerWidth 250 gives
                            ' Truncate 2 and remainder 50, so 3. The left edge is RulerWidth *
                            ' DrawMode - (cur_cm - y) * 100 * DrawMode + shift. With DrawMode 1, y
                            ' = 2 and mark 3 on a wide ruler, it is 250 - 100 + 50 = 200.
                            Dim cur_cm As Object = Math.Truncate(RulerWidth / 100)
                            If RulerWidth Mod 100 > 0 Then
                                cur_cm += 1
                            End If

                            ' Rulers of 101 to 200 add a further 100, not scaled by DrawMode.
                            ' RulerWidth 150, y = 0, mark 1: cur_cm is 2, the shift is 20 + 100,
                            ' and the left edge is 150 - 200 + 120 = 70.
                            If RulerWidth <= 200 AndAlso RulerWidth > 100 Then
                                cor_pos_x = cor_pos_x + 100
                            End If
                            _canvas.DrawString(str, str_font, br, CSng(RulerWidth * SkinManager.DrawMode - (cur_cm - y) * 100 * SkinManager.DrawMode + cor_pos_x), pos_x_text_end)
                        End If
                    Else
                        ' Non-tracking Case 4 puts all four labels in one column at 10, or 70 with
                        ' ScaleOnTop. They are stacked on the rows pos_x_text, pos_4mm, pos_6mm
                        ' and pos_8mm, 12 apart, and pos_x_text_end carries the vertical position
                        ' here.
                        str_font = SkinManager.TextFont
                        str = CStr(CInt(CDbl(x) * SkinManager.ScaleFactor * 10) / 10)
                        str_MeasureString = _canvas.MeasureString(str, str_font)
                        pos_x_text_start = CInt(str_MeasureString.Width)
                        Dim cor_pos_x As Integer
                        If mark = 1 Then
                            pos_x_text_end = pos_x_text
                            cor_pos_x = 10
                        End If
                        If mark = 2 Then
                            pos_x_text_end = pos_4mm
                            cor_pos_x = 10
                        End If
                        If mark = 3 Then
                            pos_x_text_end = pos_6mm
                            cor_pos_x = 10
                        End If
                        If mark = 4 Then
                            pos_x_text_end = pos_8mm
                            cor_pos_x = 10
                        End If

                        ' With LeftToRightVer off, rulers taller than 199 drop the str_ratio rows
                        ' and count from the far end with a height-dependent offset. Marks are
                        ' spaced 15 unscaled units apart. RulerHeight 500, DrawMode 1 and mark 2
                        ' give 500 - 295 + 30 = 235.
                        If LeftToRightVer = False Then
                            If RulerHeight > 400 Then
                                pos_x_text_end = CInt(RulerHeight * SkinManager.DrawMode - 295 * SkinManager.DrawMode + mark * 15)
                            ElseIf RulerHeight > 215 Then
                                pos_x_text_end = CInt(RulerHeight * SkinManager.DrawMode - 195 * SkinManager.DrawMode + mark * 15)
                            ElseIf RulerHeight > 199 Then
                                pos_x_text_end = CInt(RulerHeight * SkinManager.DrawMode - 185 * SkinManager.DrawMode + mark * 15)
                            End If
                        End If

                        If ScaleOnTop Then
                            cor_pos_x = cor_pos_x + 60
                        End If

                        ' At RulerHeight 200 both this and the 185 branch apply: mark 1 gets 200 -
                        ' 185 + 15 = 30, then 30 + 100 = 130. Shorter rulers keep their str_ratio
                        ' row and add RulerHeight - 100, so 150 with y = 0 and mark 1 gives 30 +
                        ' 50 = 80.
                        If LeftToRightVer = False AndAlso RulerHeight <= 200 Then
                            pos_x_text_end = CInt(RulerHeight - 100 + pos_x_text_end)
                        End If

                        _canvas.DrawString(str, str_font, br, cor_pos_x, pos_x_text_end)
                    End If
                ' Five labels per segment in TextFont, at fixed offsets that use neither y nor
                ' str_ratio. A mark outside 1 to 5 leaves both offsets at zero.
                Case 5
                    Dim cor_pos_x As Integer
                    str_font = SkinManager.TextFont
                    str = CStr(CInt(CDbl(x) * SkinManager.ScaleFactor * 10) / 10)

                    ' Tracking grid: marks 1 and 2 are in the left column, 3 in the centre, and 4
                    ' and 5 on the right. Marks 1 and 4 are on the upper row (6), 2 and 5 on the
                    ' lower row (25), and 3 between them (17). Only the x offset is multiplied by
                    ' DrawMode.
                    If SkinManager.IsTracking Then
                        Select Case mark
                            Case 1
                                cor_pos_x = 20
                                pos_x_text_end = 6
                            Case 2
                                cor_pos_x = 20
                                pos_x_text_end = 25
                            Case 3
                                cor_pos_x = 42
                                pos_x_text_end = 17
                            Case 4
                                cor_pos_x = 65
                                pos_x_text_end = 6
                            Case 5
                                cor_pos_x = 65
                                pos_x_text_end = 25
                        End Select

                        ' Adds 57, the same shift as the ScaleOnTop rows above.
                        If ScaleOnTop Then
                            pos_x_text_end = pos_x_text_end + 57
                        End If

                        ' Left to right, the outer columns move inward, from 20 to 22 and from 65
                        ' to 62.
                        If LeftToRightHor Then
                            Select Case mark
                                Case 1
                                    cor_pos_x = cor_pos_x + 2
                                Case 2
                                    cor_pos_x = cor_pos_x + 2
                                Case 4
                                    cor_pos_x = cor_pos_x - 3
                                Case 5
                                    cor_pos_x = cor_pos_x - 3
                            End Select
                        End If

                        _canvas.DrawString(str, str_font, br, cor_pos_x * SkinManager.DrawMode, pos_x_text_end)
                    Else
                        ' The non-tracking grid differs. Marks 1 and 4 are in column 0, 3 at 12,
                        ' and 2 and 5 at 25; marks 1 and 2 are on row 35, 4 and 5 on row 60, and 3
                        ' on 47. Here only the row is multiplied by DrawMode, at the draw call.
                        Select Case mark
                            Case 1
                                cor_pos_x = 0
                                pos_x_text_end = 35
                            Case 4
                                cor_pos_x = 0
                                pos_x_text_end = 60
                            Case 3
                                cor_pos_x = 12
                                pos_x_text_end = 47
                            Case 2
                                cor_pos_x = 25
                                pos_x_text_end = 35
                            Case 5
                                cor_pos_x = 25
                                pos_x_text_end = 60
                        End Select

                        ' Reversed rulers up to 200 tall move rows by RulerHeight - 100, so mark 3
                        ' at height 150 moves from 47 to 97. A height of exactly 299 moves the
                        ' rows 100 lower and, with ScaleOnTop, 6 units left.
                        If LeftToRightVer = False Then
                            If RulerHeight <= 200 Then
                                pos_x_text_end = CInt(RulerHeight - 100 + pos_x_text_end)
                            End If
                            If RulerHeight = 299 Then
                                pos_x_text_end = pos_x_text_end + 100
                                If ScaleOnTop Then
                                    cor_pos_x = cor_pos_x - 6
                                End If
                            End If
                        End If

                        ' ScaleOnTop moves the whole grid 60 to the right, after the 299
                        ' adjustment.
                        If ScaleOnTop Then
                            cor_pos_x = cor_pos_x + 60
                        End If

                        _canvas.DrawString(str, str_font, br, cor_pos_x, pos_x_text_end * SkinManager.DrawMode)
                    End If
            End Select
        Catch ex As Exception
            ' Any exception during drawing is reported in a message box with its full text, and
            ' the rest of this call is skipped.
            MsgBox(ex.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' Undoes hover effects left by ShowToolTip. IsDragging is cleared whenever no mouse button is
    ''' held at the time of the call.
    ''' </summary>
    Private Sub OnTick(ByVal sender As Object, ByVal e As System.EventArgs)
        If MouseButtons = MouseButtons.None Then IsDragging = False
        ' All restoring happens only in auto-expand mode; otherwise ShowToolTip keeps DpiSetting
        ' at 10 itself.
        If SkinManager.IsAutoExpand Then

            Dim layoutChanged As Boolean = False
            If GrowSteps > 0 Then
                ' DecreaseReadingGuideThickness runs GrowSteps times, undoing each step of the growth.
                For i As Integer = 1 To GrowSteps
                    DecreaseReadingGuideThickness()
                Next
                ' Return counter to zero
                GrowSteps = 0
                layoutChanged = True
            End If
            ' DpiSetting 20 is the hovered state that ShowToolTip sets. Setting ArrowStep to the
            ' same 10 keeps ShowToolTip's DpiSetting <> ArrowStep check from running the shrink
            ' and relayout a second time.
            If SkinManager.DpiSetting = 20 Then
                SkinManager.DpiSetting = 10
                ArrowStep = SkinManager.DpiSetting
                layoutChanged = True
            End If
            ' The refresh sequence runs once even when both the guide and DpiSetting changed.
            If layoutChanged Then
                UpdateHandleRects()
                RefreshDisplay()
                RedrawCanvas()
            End If
            ' Restores the length label state saved when the hover began, in case the mouse left
            ' without ShowToolTip seeing it.
            If IsLengthShownSaved Then
                IsLengthShownSaved = False
                SkinManager.IsLengthShown = SavedLengthShown
            End If
        End If

    End Sub

    ''' <summary>
    ''' Mouse handler with three stages: it applies the auto-expand state from PanelBoundsM and
    ''' PanelBoundsN, adjusts RepaintTimer, then composes and sets the tooltip text. Exceptions are
    ''' caught and dropped, leaving the previous tooltip in place.
    ''' </summary>
    Private Sub ShowToolTip(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        Dim pos As Point
        Dim format_1_mark As String = String.Empty
        Dim format_2_mark As String = String.Empty
        Dim format_3_mark As String = String.Empty
        Dim format_4_mark As String = String.Empty

        Try

            If SkinManager.IsAutoExpand Then
                If ContainsPoint(e.Location, PanelBoundsM) OrElse ContainsPoint(e.Location, PanelBoundsN) Then
                    SkinManager.DpiSetting = 20
                    ' IsLengthShownSaved guards the saved length label state. Only the first hover stores
                    ' IsLengthShown in SavedLengthShown. Later moves inside the panel must not overwrite
                    ' it with the False set on the next line.
                    If IsLengthShownSaved Then
                    Else
                        IsLengthShownSaved = True
                        SavedLengthShown = SkinManager.IsLengthShown
                        SkinManager.IsLengthShown = False
                    End If
                Else
                    ' While GrowSteps is non-zero the guide is still grown, so DpiSetting stays at 20.
                    ' OnTick then shrinks the guide and resets the setting.
                    If GrowSteps = 0 Then
                        SkinManager.DpiSetting = 10
                    End If
                    ' Leaving the panels restores the length label state saved on entry, and clears the
                    ' flag so the next hover saves it again.
                    If IsLengthShownSaved Then
                        IsLengthShownSaved = False
                        SkinManager.IsLengthShown = SavedLengthShown
                    End If
                End If
            Else
                ' Outside auto-expand mode DpiSetting is always 10. A change from 20 still goes
                ' through the ArrowStep check below, which undoes any growth.
                SkinManager.DpiSetting = 10
            End If
            ' ArrowStep is the DpiSetting last applied, so the layout work runs only on a
            ' transition. Relayout calls run before the thickness change only when IsLoaded, and
            ' always after it.
            If SkinManager.DpiSetting <> ArrowStep Then
                If SkinManager.IsLoaded Then
                    UpdateHandleRects()
                    RefreshDisplay()
                    RedrawCanvas()
                    ' ArrowStep 10 here means the move is from 10 to 20, entering a panel;
                    ' otherwise it is from 20 to 10. If six IncreaseReadingGuideThickness calls
                    ' bring the thickness to 30, GrowSteps is 6 and leaving calls
                    ' DecreaseReadingGuideThickness six times. A thickness already at 30 or more
                    ' leaves GrowSteps at 0, so nothing is undone.
                    If ArrowStep = 10 Then
                        If GrowSteps = 0 Then
                            ' Grows the reading guide up to a thickness of 30 and counts each step
                            ' in GrowSteps, so the same number of steps can be undone later. If GrowSteps
                            ' is already non-zero, no further growth is added.
                            Do While ReadingGuideThickness < 30
                                IncreaseReadingGuideThickness()
                                GrowSteps += 1
                            Loop
                        End If
                    Else
                        ' Like the loop in OnTick, this runs GrowSteps times. GrowSteps is then
                        ' zeroed, so a later hover starts counting from scratch.
                        For i As Integer = 1 To GrowSteps
                            DecreaseReadingGuideThickness()
                        Next
                        GrowSteps = 0
                    End If
                End If
                UpdateHandleRects()
                RefreshDisplay()
                RedrawCanvas()
                ' Recording the applied setting closes the transition, so further moves inside the
                ' same region do nothing here.
                ArrowStep = SkinManager.DpiSetting
            End If
            ' Inside either panel, a set IsSaving flag is cleared, the form is refreshed, and
            ' RepaintTimer is started if it is not enabled. Outside them the timer is started only
            ' when IsSaving is False; while IsSaving is set, the timer is left as it is.
            If SkinManager.IsLoaded Then
                If ContainsPoint(e.Location, PanelBoundsM) OrElse ContainsPoint(e.Location, PanelBoundsN) Then
                    If SkinManager.IsSaving = True Then
                        SkinManager.IsSaving = False
                        Me.Refresh()
                        If RepaintTimer().Enabled Then
                        Else
                            RepaintTimer().Enabled = True
                            RepaintTimer().Start()
                        End If
                    End If
                Else
                    If SkinManager.IsSaving = False AndAlso RepaintTimer().Enabled = False Then
                        RepaintTimer().Enabled = True
                        RepaintTimer().Start()
                    End If
                End If
            End If

            ' Sub-panels are tested in a fixed order and the first hit wins: inside PanelBoundsM
            ' the order is E, C, H, I, K, then G; inside PanelBoundsN it is D, B, F, then J. A
            ' point in the parent but in no sub-panel leaves every part empty.
            pos = e.Location
            If ContainsPoint(pos, PanelBoundsM) Then
                pos = e.Location
                If ContainsPoint(pos, PanelBoundsE) Then
                    format_1_mark = SkinManager.Resources.GetString(StringDecoder.LookupString(-1266727067))
                Else
                    pos = e.Location
                    ' The C panel, like the D panel, fills three parts. Part 4 uses the same
                    ' resource in both tracking modes and in both panels.
                    If ContainsPoint(pos, PanelBoundsC) Then
                        If SkinManager.IsTracking Then
                            format_2_mark = SkinManager.Resources.GetString(StringDecoder.LookupString(-1266727833))
                            format_4_mark = SkinManager.Resources.GetString(StringDecoder.LookupString(-1266727848))
                            format_3_mark = SkinManager.Resources.GetString(StringDecoder.LookupString(-1266727859))
                        Else
                            format_2_mark = SkinManager.Resources.GetString(StringDecoder.LookupString(-1266727866))
                            format_4_mark = SkinManager.Resources.GetString(StringDecoder.LookupString(-1266727848))
                            format_3_mark = SkinManager.Resources.GetString(StringDecoder.LookupString(-1266713669))
                        End If
                    Else
                        pos = e.Location
                        If ContainsPoint(pos, PanelBoundsH) Then
                            ' With IsLoaded, the H panel has a single text. Otherwise part 2
                            ' varies with IsTracking and ScaleOnTop, and part 3 is fixed.
                            If SkinManager.IsLoaded Then
                                format_1_mark = SkinManager.Resources.GetString(StringDecoder.LookupString(-1266713684))
                            Else
                                If SkinManager.IsTracking Then
                                    If ScaleOnTop Then
                                        format_2_mark = SkinManager.Resources.GetString(StringDecoder.LookupString(-1266713695))
                                    Else
                                        format_2_mark = SkinManager.Resources.GetString(StringDecoder.LookupString(-1266713702))
                                    End If
                                Else
                                    If ScaleOnTop Then
                                        format_2_mark = SkinManager.Resources.GetString(StringDecoder.LookupString(-1266713713))
                                    Else
                                        format_2_mark = SkinManager.Resources.GetString(StringDecoder.LookupString(-1266713728))
                                    End If
                                End If
                                format_3_mark = SkinManager.Resources.GetString(StringDecoder.LookupString(-1266713611))
                            End If
                        Else
                            pos = e.Location
                            If ContainsPoint(pos, PanelBoundsI) Then

                                If SkinManager.IsTracking Then
                                    format_1_mark = SkinManager.Resources.GetString(StringDecoder.LookupString(-1266713618))
                                Else
                                    format_1_mark = SkinManager.Resources.GetString(StringDecoder.LookupString(-1266713629))
                                End If

                            Else
                                pos = e.Location
                                If ContainsPoint(pos, PanelBoundsK) Then

                                    ' The skin panel has three cases: the current skin equals the
                                    ' next one, the next equals the previous, or all differ. The
                                    ' first two fill part 1 alone, substituting one title for the
                                    ' same placeholder. The third also lists the previous and next
                                    ' titles in parts 2 and 3, each wrapped on both sides by the
                                    ' same lookup string.
                                    Dim currentSkinTitle As String = SkinManager.GetLocalizedSkinName(SkinManager.CurrentSkin.Name)
                                    Dim nextSkinTitle As String = SkinManager.GetLocalizedSkinName(SkinManager.NextSkinName)
                                    Dim previousSkinTitle As String = SkinManager.GetLocalizedSkinName(SkinManager.PreviousSkinName)
                                    If SkinManager.CurrentSkin.Name = SkinManager.NextSkinName Then
                                        format_1_mark = SkinManager.Resources.GetString(StringDecoder.LookupString(-1266713644)).Replace(StringDecoder.LookupString(-1266713655), nextSkinTitle)
                                    ElseIf SkinManager.NextSkinName = SkinManager.PreviousSkinName Then
                                        format_1_mark = SkinManager.Resources.GetString(StringDecoder.LookupString(-1266713661)).Replace(StringDecoder.LookupString(-1266713655), previousSkinTitle)
                                    Else
                                        format_1_mark = SkinManager.Resources.GetString(StringDecoder.LookupString(-1266713804)).Replace(StringDecoder.LookupString(-1266713655), currentSkinTitle)
                                        format_2_mark = StringDecoder.LookupString(-1266722270) & previousSkinTitle & StringDecoder.LookupString(-1266722270)
                                        format_3_mark = StringDecoder.LookupString(-1266722270) & nextSkinTitle & StringDecoder.LookupString(-1266722270)
                                    End If
                                Else
                                    pos = e.Location
                                    If ContainsPoint(pos, PanelBoundsG) Then
                                        format_1_mark = SkinManager.Resources.GetString(StringDecoder.LookupString(-1266713815))
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Else
                pos = e.Location
                If ContainsPoint(pos, PanelBoundsN) Then
                    pos = e.Location
                    If ContainsPoint(pos, PanelBoundsD) Then
                        If SkinManager.IsTracking Then
                            format_2_mark = SkinManager.Resources.GetString(StringDecoder.LookupString(-1266713822))
                            format_4_mark = SkinManager.Resources.GetString(StringDecoder.LookupString(-1266727848))
                            format_3_mark = SkinManager.Resources.GetString(StringDecoder.LookupString(-1266713833))
                        Else
                            format_2_mark = SkinManager.Resources.GetString(StringDecoder.LookupString(-1266713848))
                            format_4_mark = SkinManager.Resources.GetString(StringDecoder.LookupString(-1266727848))
                            format_3_mark = SkinManager.Resources.GetString(StringDecoder.LookupString(-1266713731))
                        End If
                    Else
                        pos = e.Location
                        If ContainsPoint(pos, PanelBoundsB) Then
                            format_1_mark = SkinManager.Resources.GetString(StringDecoder.LookupString(-1266713738))
                        Else
                            pos = e.Location
                            If ContainsPoint(pos, PanelBoundsF) Then
                                format_1_mark = SkinManager.Resources.GetString(StringDecoder.LookupString(-1266713749))
                            Else
                                pos = e.Location
                                If ContainsPoint(pos, PanelBoundsJ) Then
                                    format_1_mark = SkinManager.Resources.GetString(StringDecoder.LookupString(-1266713764))
                                End If
                            End If
                        End If
                    End If

                Else
                    ' Outside both panels the tooltip is cleared directly and LastToolTipText is
                    ' set to empty. The next text composed on entry then compares as changed
                    ' unless it is empty too.
                    format_1_mark = String.Empty
                    format_3_mark = String.Empty
                    format_2_mark = String.Empty
                    LastToolTipText = format_1_mark
                    RulerToolTip().SetToolTip(RulerCanvas(), format_1_mark)
                    Exit Sub
                End If
            End If


            ' While IsLoaded, parts 1 to 3 have one resource text replaced by another, unless part
            ' 1 equals a particular resource text. Part 4 is never changed here.
            If SkinManager.IsLoaded AndAlso format_1_mark <> SkinManager.Resources.GetString(StringDecoder.LookupString(-1266713775)) Then
                format_1_mark = format_1_mark.Replace(SkinManager.Resources.GetString(StringDecoder.LookupString(-1266713782)), SkinManager.Resources.GetString(StringDecoder.LookupString(-1266713921)))
                format_2_mark = format_2_mark.Replace(SkinManager.Resources.GetString(StringDecoder.LookupString(-1266713782)), SkinManager.Resources.GetString(StringDecoder.LookupString(-1266713921)))
                format_3_mark = format_3_mark.Replace(SkinManager.Resources.GetString(StringDecoder.LookupString(-1266713782)), SkinManager.Resources.GetString(StringDecoder.LookupString(-1266713921)))
            End If

            ' Each non-empty part gets the same separator plus a suffix resource of its own. Empty
            ' parts stay empty, so no suffix appears without its text.
            If format_2_mark <> String.Empty Then
                format_2_mark = format_2_mark & StringDecoder.LookupString(-1266727407) & SkinManager.Resources.GetString(StringDecoder.LookupString(-1266713936))
            End If

            If format_4_mark <> String.Empty Then
                format_4_mark = format_4_mark & StringDecoder.LookupString(-1266727407) & SkinManager.Resources.GetString(StringDecoder.LookupString(-1266713947))
            End If

            If format_3_mark <> String.Empty Then
                format_3_mark = format_3_mark & StringDecoder.LookupString(-1266727407) & SkinManager.Resources.GetString(StringDecoder.LookupString(-1266713954))
            End If

            ' Parts 1, 2 and 3 always get the terminating string, and part 4 only when non-empty.
            ' The parts are joined in the order 1, 2, 4, 3, so part 4 appears before part 3. Trim
            ' then removes white space at both ends of the whole text.
            format_1_mark = format_1_mark & StringDecoder.LookupString(-1266727503)
            format_2_mark = format_2_mark & StringDecoder.LookupString(-1266727503)
            If format_4_mark <> String.Empty Then
                format_4_mark = format_4_mark & StringDecoder.LookupString(-1266727503)
            End If
            format_3_mark = format_3_mark & StringDecoder.LookupString(-1266727503)
            format_1_mark = format_1_mark & format_2_mark & format_4_mark & format_3_mark
            format_1_mark = format_1_mark.Trim()
            ' LastToolTipText caches the shown text, so SetToolTip is called only when the text
            ' actually changes, not on every mouse move.
            If format_1_mark <> LastToolTipText Then
                RulerToolTip().SetToolTip(RulerCanvas(), format_1_mark)
                LastToolTipText = format_1_mark
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Asks for the process working set to be reduced, doing nothing below 5000 KB. A working set
    ''' of 12,582,912 bytes gives 12288 KB and proceeds. Any exception is dropped.
    ''' </summary>
    Private Sub TrimMemory()

        Try

            Dim workingSetKb As Integer = CType(Int(Process.GetCurrentProcess().WorkingSet64 / 1024), Int32)

            If workingSetKb < 5000 Then

                Exit Sub

            End If

            ' On Windows NT platforms, SetProcessWorkingSetSize with both sizes set to -1 is the
            ' Win32 request to trim the working set as far as possible. Elsewhere, a full garbage
            ' collection and a wait for pending finalizers run instead.
            If Environment.OSVersion.Platform = PlatformID.Win32NT Then

                Dim MyProcess As System.Diagnostics.Process = System.Diagnostics.Process.GetCurrentProcess()

                NativeMethods.SetProcessWorkingSetSize(MyProcess.Handle, New IntPtr(-1), New IntPtr(-1))
                MyProcess.Dispose()

            Else

                System.GC.Collect()
                System.GC.WaitForPendingFinalizers()

            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Redraws the canvas once with BlackPen swapped to Pens.Gray, then puts Pens.Black back. The
    ''' gray drawing remains until the next RedrawCanvas, which uses black again.
    ''' </summary>
    Private Sub FlashHighlight(ByVal sender As Object, ByVal e As System.EventArgs)
        SkinManager.BlackPen = Pens.Gray
        RedrawCanvas()
        SkinManager.BlackPen = Pens.Black
    End Sub

    ''' <summary>
    ''' Runs migration once per change of the executing assembly's version. The stored
    ''' ApplicationVersion is compared as a string, so any difference, higher or lower, triggers the
    ''' block. MigrateSettings runs first, then Settings.Upgrade, and finally the new version is
    ''' stored so the block does not run again until the version changes.
    ''' </summary>
    Private Sub CheckForUpgrade()

        Dim verNew As Version = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version
        If SettingsHolder.Settings.ApplicationVersion <> verNew.ToString() Then

            MigrateSettings()
            SettingsHolder.Settings.Upgrade()
            SettingsHolder.Settings.ApplicationVersion = verNew.ToString()

        End If

    End Sub

End Class
