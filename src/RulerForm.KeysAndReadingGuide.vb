Imports System.Threading

Partial Public NotInheritable Class RulerForm
    Inherits System.Windows.Forms.Form 'Ruler

    ''' <summary>
    ''' Errors are shown in a message box and not rethrown, so loading carries on with whatever skin
    ''' state was reached.
    ''' </summary>
    Private Sub LoadSkinSettings()
        Try

            SkinManager.EnsureDirectoryExists(SkinManager.SkinDirectory)
            SkinManager.CurrentSkin.SkinName = String.Empty
            SkinManager.LoadSkinNames()

            ' When no skins are found, four are created and saved. Then the list is read again so
            ' that SkinNames is filled for the loop below.
            If SkinManager.SkinNames Is Nothing Then
                CreateDefaultSkin(StringDecoder.LookupString(-1266725726))
                CreateDefaultSkin(StringDecoder.LookupString(-1266727677))
                CreateDefaultSkin(StringDecoder.LookupString(-1266727576))
                CreateDefaultSkin(StringDecoder.LookupString(-1266727585))
                SkinManager.CurrentSkin.SkinName = StringDecoder.LookupString(-1266725726)
                SkinManager.NextSkinName = StringDecoder.LookupString(-1266727576)
                SkinManager.LoadSkinNames()
            End If

            ' Finds the skin named in the saved settings. If none matches, the name stays empty
            ' from the reset above.
            For i As Integer = 0 To SkinManager.SkinNames.Length - 1
                If SkinManager.SkinNames(i) = SettingsHolder.Settings.CurrentSkinName Then
                    SkinManager.CurrentSkin.SkinName = SkinManager.SkinNames(i)

                    'Load chosen values.
                    SkinManager.ComputeAdjacentSkins()
                End If
            Next

            ' The fallback is the first skin. The next skin is the second one, or the same skin
            ' when only one exists.
            If SkinManager.CurrentSkin.SkinName.Length = 0 Then
                SkinManager.CurrentSkin.SkinName = SkinManager.SkinNames(0)
                If SkinManager.SkinNames.Length = 1 Then
                    SkinManager.NextSkinName = SkinManager.CurrentSkin.SkinName
                Else
                    SkinManager.NextSkinName = SkinManager.SkinNames(1)
                End If
            End If

            SkinManager.LoadSkin(SkinManager.CurrentSkin.SkinName)
            SkinManager.ComputeAdjacentSkins()

            ' Using the same colour for BackColor and TransparencyKey makes the form background
            ' see-through.
            BackColor = SkinManager.CurrentSkin.TransparencyColour
            TransparencyKey = SkinManager.CurrentSkin.TransparencyColour
            Opacity = SkinManager.CurrentSkin.Opacity

        Catch ex As Exception

            'Error during working of 'Load ruler'
            MsgBox(SkinManager.Resources.GetString(StringDecoder.LookupString(-1266727611)) & ex.ToString())

        End Try

    End Sub

    Private Sub CreateDefaultSkin(ByVal skinName As String)
        ' The name is cleared before the defaults are reset, then set again. The skin is written
        ' to disk as soon as its images are loaded.
        SkinManager.CurrentSkin.SkinName = String.Empty
        SkinManager.ResetSkinDefaults()

        SkinManager.CurrentSkin.SkinName = skinName

        SkinManager.CurrentSkin.SkinEnabled = True
        SkinManager.LoadSkinImages(SkinManager.CurrentSkin.SkinName)

        SkinManager.SaveSkin(SkinManager.CurrentSkin.SkinName)

    End Sub

    Private Sub SaveAndExit()

        'Save ruler state.
        If IsReady = True Or ExitRequested = True Then

            ' Both flags are cleared first, so this body runs only once per request, even if the
            ' exit is re-entered through DoEvents.
            IsReady = False
            ExitRequested = False

            If ExitSignalCreated = False Then
                If SettingsHolder.Settings.ConfirmOnExit Then

                    If 1 = SkinManager.DrawMode Then
                        ' The origin is worked out before the dialog opens, so the dialog sees the
                        ' ruler's screen position.
                        SkinManager.Origin = New Point(RulerPanel.Location.X + SkinManager.WindowLeft, RulerPanel.Location.Y + SkinManager.WindowTop)
                    Else
                        SkinManager.Origin = New Point(RulerPanel.Location.X + SkinManager.WindowLeft + SkinManager.MouseAnchor.X, RulerPanel.Location.Y + SkinManager.WindowTop + SkinManager.MouseAnchor.Y)
                    End If

                    'Ask a question
                    Dim dialog As New AboutForm

                    dialog.ShowDialog()
                    dialog.Dispose()

                    'Cancel?
                    If False = SkinManager.IsExitConfirmed Then
                        RefreshDisplay()
                        Exit Sub
                    End If
                End If
            End If

            ' The window is hidden first, and DoEvents lets that take effect before the settings
            ' are written.
            Hide()
            Application.DoEvents()

            'Save values to registration
            SettingsHolder.Settings.Horizontal = SkinManager.IsTracking
            SettingsHolder.Settings.LeftToRightHor = LeftToRightHor
            SettingsHolder.Settings.LeftToRightVer = LeftToRightVer
            SettingsHolder.Settings.ScaleOnTop = ScaleOnTop
            SettingsHolder.Settings.LocationX = RulerPanel.Location.X
            SettingsHolder.Settings.LocationY = RulerPanel.Location.Y
            SettingsHolder.Settings.Width = RulerPanel.Width
            SettingsHolder.Settings.Height = RulerPanel.Height
            SettingsHolder.Settings.ShowHelpBalloonsOnRuler = SkinManager.IsHelpShown
            SettingsHolder.Settings.FenceRulerOnScreen = SkinManager.IsFencedOnScreen
            SettingsHolder.Settings.AutoExpand = SkinManager.IsAutoExpand

            SettingsHolder.Settings.Bump = SkinManager.BumpStep
            SettingsHolder.Settings.ShowLength = SkinManager.IsLengthShown
            SettingsHolder.Settings.ShowReadingGuide = SkinManager.IsLoaded

            SettingsHolder.Settings.AdjustReadingGuideThickness = ReadingGuideThickness
            SettingsHolder.Settings.CurrentSkinName = SkinManager.CurrentSkin.SkinName
            ' The settings must be saved before End, because End stops the process at once and
            ' runs no further form events.
            SettingsHolder.Settings.Save()

            Application.DoEvents()
            SkinManager.SetTopMost(CInt(Handle.ToInt64), False)
            Application.DoEvents()
            ' The process waits 1.5 seconds before Close and End.
            Thread.Sleep(1500)
            Close()
            Application.DoEvents()
            End

        End If
    End Sub

    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Maintainability", "CA1502")>
    Private Sub HandleKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            ' IsDragging is cleared on entry and again after the Try, so it is False after every
            ' key, even when an exception occurs.
            IsDragging = False
            ' Stays True unless the key is unmapped or the guide thickness could not change, so
            ' most keys end with RefreshDisplay.
            Dim needsRefresh As Boolean = True        'Recalculate display values?

            Select Case e.KeyCode
                Case Keys.Left
                    MoveLeft(e)

                Case Keys.Right
                    MoveRight(e)

                Case Keys.Up
                    MoveUp(e)

                Case Keys.Down, Keys.Space
                    MoveDown(e)

                Case Keys.ControlKey

                    'Help balloons
                    If NativeMethods.GetAsyncKeyState(Keys.LControlKey) <> 0 Then
                        If SkinManager.IsTracking Then
                            SkinManager.IsHorizontalStartLocked = Not SkinManager.IsHorizontalStartLocked
                        Else
                            SkinManager.IsVerticalStartLocked = Not SkinManager.IsVerticalStartLocked
                        End If
                    Else
                        If SkinManager.IsTracking Then
                            SkinManager.IsHorizontalEndLocked = Not SkinManager.IsHorizontalEndLocked
                        Else
                            SkinManager.IsVerticalEndLocked = Not SkinManager.IsVerticalEndLocked
                        End If
                    End If

                    'Recalculate values for the reading guide.
                    UpdateHandleRects()

                Case Keys.Home

                    If 1 < SkinManager.DrawMode Then
                        ResetZoom()
                    End If
                    ' SaveGuidePositions overwrites the stored positions that
                    ' RestoreGuidePositions would bring back.
                    SaveGuidePositions()
                    ShowCentreLine = False
                    SkinManager.IsLengthShown = True
                    RulerPanel.Location = SkinManager.MouseAnchor
                    SkinManager.IsLoaded = False
                    RefreshGuides()
                    SkinManager.IsSaving = False
                    SkinManager.IsTracking = True
                    SkinManager.IsNotTracking = False
                    ScaleOnTop = True
                    RulerWidth = 250
                    RulerHeight = 100
                    HoveredGuide = -1
                    LeftGuideIndex = -1
                    SelectedGuide = -1
                    RightGuideIndex = -1
                    ShowCentreLine = False

                    LeftToRightHor = True
                    LeftToRightVer = True

                    'Return to initial values
                    UpdateHandleRects()

                Case Keys.Escape
                    'If the ruler is rotated, straighten it up before closing.
                    If 1 < SkinManager.DrawMode Then
                        ResetZoom()
                    End If

                    'Close the ruler.
                    ExitRequested = True
                    SaveAndExit()

                Case Keys.D3
                    'Hook the extras.
                    ShowResizeDialog()

                Case Keys.I
                    'Switch the reading guide on and off.
                    If e.Shift = False And SkinManager.IsLoaded = False Then
                        FlipScaleSide()
                    Else
                        SkinManager.IsLoaded = Not SkinManager.IsLoaded
                        RefreshGuides()
                    End If

                Case Keys.PageUp
                    If SkinManager.IsLoaded Then
                        ' The meaning of the key depends on orientation. In one orientation PageUp
                        ' thins the guide, in the other it thickens it.
                        If SkinManager.IsTracking Then
                            needsRefresh = DecreaseReadingGuideThickness()
                        Else
                            needsRefresh = IncreaseReadingGuideThickness()
                        End If
                    End If

                Case Keys.PageDown
                    If SkinManager.IsLoaded Then
                        If SkinManager.IsTracking Then
                            needsRefresh = IncreaseReadingGuideThickness()
                        Else
                            needsRefresh = DecreaseReadingGuideThickness()
                        End If
                    End If

                Case Keys.O
                    If e.Shift Then
                        SelectAdjacentSkin(True)
                    Else
                        SelectAdjacentSkin(False)
                    End If

                Case Keys.X
                    ExitRequested = True
                    SaveAndExit()

                Case Keys.Add, Keys.Oemplus
                    Magnify()

                Case Keys.Subtract
                    MinimizeWindow()

                Case Keys.Divide
                    RotateRuler()
                    If SkinManager.IsLoaded Then
                        RefreshGuides()
                    End If

                Case Keys.OemMinus
                    If Not e.Shift Then
                        MinimizeWindow()
                    End If

                Case Keys.OemQuestion
                    ' The slash and comma keys act differently when the language name starts with
                    ' this prefix. Only Shift with those keys does anything then.
                    If SettingsHolder.Settings.Language.StartsWith(StringDecoder.LookupString(-1266726662)) Then
                        If e.Shift Then
                            RotateRuler()
                            If SkinManager.IsLoaded Then
                                RefreshGuides()
                            End If
                        End If
                    Else
                        If e.Shift Then
                            ApplySettings()
                        Else
                            RotateRuler()
                            If SkinManager.IsLoaded Then
                                RefreshGuides()
                            End If
                        End If
                    End If

                Case Keys.Oemcomma
                    If SettingsHolder.Settings.Language.StartsWith(StringDecoder.LookupString(-1266726662)) AndAlso e.Shift Then
                        ApplySettings()
                    End If

                Case Else
                    ' Letter keys are matched by their upper-case name against the localized
                    ' texts, so these bindings change with the language. Keys handled above take
                    ' precedence.
                    Select Case UCase(e.KeyCode.ToString)
                        Case SkinManager.LocalizedText1
                            'Reset the ruler's scales
                            SaveGuidePositions()

                        Case SkinManager.LocalizedText5
                            ShowGoldenLine = Not ShowGoldenLine

                        Case SkinManager.LocalizedText2
                            'Display human-readable length of the ruler
                            SkinManager.IsLengthShown = Not SkinManager.IsLengthShown

                            'Dark shades of color?
                        Case SkinManager.LocalizedText3
                            ShowCentreLine = Not ShowCentreLine

                            'Are tick marks to be thin lines?
                        Case SkinManager.LocalizedText4
                            ShowThirdLines = Not ShowThirdLines

                            'Zero at the sides or at the center?
                        Case SkinManager.LocalizedText6
                            ' Reversing the zero swaps the index pairs for the current orientation
                            ' and flips its direction flag.
                            If SkinManager.IsTracking Then
                                SwapInts(HoveredGuide, LeftGuideIndex)
                                SwapInts(TopGuideIndex, HotSpotIndex)
                                LeftToRightHor = Not LeftToRightHor
                            Else
                                SwapInts(SelectedGuide, RightGuideIndex)
                                SwapInts(BottomGuideIndex, ActiveIndex)
                                LeftToRightVer = Not LeftToRightVer
                            End If

                            'Activate the Reading Guide
                        Case SkinManager.LocalizedText7
                            SkinManager.IsLoaded = Not SkinManager.IsLoaded
                            RefreshGuides()
                            SkinManager.IsSaving = False

                            ' The guide timer is enabled and started each time this key toggles
                            ' the guide.
                            GuideTimer.Enabled = True
                            GuideTimer.Start()

                        Case Else
                            ' Nothing to do.
                            needsRefresh = False
                    End Select


            End Select

            'Recalculate values for display.
            If needsRefresh Then
                RefreshDisplay()
            End If

        Catch ex As Exception

            ' Shows the failing method and the message. The key press is then ignored, with no
            ' rethrow.
            MsgBox(ex.TargetSite.Name & StringDecoder.LookupString(-1266727503) & ex.Message, MsgBoxStyle.Critical,
             StringDecoder.LookupString(-1266727746))

            Me.DialogResult = DialogResult.None

        End Try
        IsDragging = False

    End Sub

    'Bump into a a shade.
    Private Function IncreaseReadingGuideThickness() As Boolean
        'Did a bump occur.
        Dim bumped As Boolean = False

        Static LastIncreaseTime As DateTime = Now()
        Static IncreaseStep As Double = 1
        Dim limit As Integer

        ' The limit is half the height (the width on a vertical ruler) of the screen that contains
        ' the ruler. If the ruler is on no screen, the limit is 0 and the thickness cannot grow.
        limit = CInt(GetBoundsHeightAt(RulerPanel.Location) / 2)

        'Is there space to bump into?
        If ReadingGuideThickness < limit Then
            ' Presses less than 100 ms apart grow the step by 0.5 each time, and a slower press
            ' resets it to 1. The Double sum is rounded back to Integer with ties to even, so from
            ' 10 a step of 1.5 gives 12, but from 11 it also gives 12.
            If CInt(Int((Now - LastIncreaseTime).TotalMilliseconds)) < 100 Then
                IncreaseStep = IncreaseStep + 0.5
            Else
                IncreaseStep = 1
            End If

            ReadingGuideThickness += IncreaseStep

            LastIncreaseTime = Now
            ' A fast step can overshoot, so the thickness is clamped to the limit.
            If ReadingGuideThickness > limit Then
                ReadingGuideThickness = limit
            End If
            RefreshGuides()

            'Notify that a bump has occued.
            bumped = True
        Else
            'Notify that a bump didn't take place because
            'the reading guide has reached the end its available space.
            bumped = False
        End If

        'Notify whether the reading guide's thickness
        'was adjusted.
        Return bumped

    End Function

    'Bump into a a shade.
    Private Function DecreaseReadingGuideThickness() As Boolean
        'Did a bump occur.
        Dim bumped As Boolean = False

        Static LastDecreaseTime As DateTime = Now()
        Static DecreaseStep As Double = 1

        'Is there space to bump into?
        If 0 < ReadingGuideThickness Then
            ' This uses the same acceleration as the increase: repeats under 100 ms add 0.5 to the
            ' step, and a slower press resets it to 1.
            If CInt(Int((Now - LastDecreaseTime).TotalMilliseconds)) < 100 Then
                DecreaseStep = DecreaseStep + 0.5
            Else
                DecreaseStep = 1
            End If

            ReadingGuideThickness -= DecreaseStep

            LastDecreaseTime = Now
            ' An accelerated step can go below zero, so the thickness is clamped to 0.
            If ReadingGuideThickness < 0 Then
                ReadingGuideThickness = 0
            End If
            RefreshGuides()

            'Notify that a bump has occued.
            bumped = True
        Else
            'Notify that a bump didn't take place because
            'the reading guide has reached the end its available space.
            bumped = False
        End If

        'Notify whether the reading guide's thickness
        'was adjusted.
        Return bumped

    End Function

    'Return the height (horizontal mode) or width (vertical mode) of the display
    Friend Function GetBoundsHeightAt(ByVal location As Point) As Integer
        Dim index As Integer
        Dim bounds As Rectangle
        Dim point As Point


        'Convert the given point to ruler terms
        point.X = SkinManager.WindowLeft + location.X
        ' The location is relative to the window, so the window offset is added to get screen
        ' coordinates before testing each monitor.
        point.Y = SkinManager.WindowTop + location.Y

        'Check each screen.
        For index = 0 To SkinManager.Screens.Length - 1
            bounds = SkinManager.Screens(index).Bounds
            'Is the point within this monitor?
            If bounds.Contains(point) Then
                bounds = SkinManager.Screens(index).Bounds
                ' Returns the first monitor whose bounds contain the point, and 0 if none does.
                Return If(SkinManager.IsTracking, bounds.Height, bounds.Width)
            End If
        Next

        'Not inside any screen?
        Return 0
    End Function

    'Recalculate values for display of zones.
    Private Sub RefreshGuides()
        ' Static, so it remembers whether the guide was already shown. EnterReadingGuide and
        ' LeaveReadingGuide then run only when the guide is switched on or off, not on every
        ' refresh.
        Static WasGuideShown As Boolean = False     'Have the shades been darkened in order to calculate area?

        'Measuring area?
        If SkinManager.IsLoaded Then
            'Going into area measure
            If WasGuideShown = False Then
                'Darken shades
                EnterReadingGuide()
            End If

            WasGuideShown = True

            'Make sure the reading guide will be as extensive
            'as possible.
            If SkinManager.IsTracking Then
                ' The ruler's thickness follows the guide plus 10 pixels. Turning the guide off
                ' resets it to 100.
                RulerHeight = ReadingGuideThickness + 10
            Else
                RulerWidth = ReadingGuideThickness + 10
            End If
        Else
            If WasGuideShown Then
                WasGuideShown = False
                LeaveReadingGuide()
            End If

            If SkinManager.IsTracking Then
                RulerHeight = 100
            Else
                RulerWidth = 100
            End If

        End If

        UpdateHandleRects()
    End Sub

    'Darken both shades of color
    Private Sub EnterReadingGuide()
        'Store the current position of zero in
        'case the user wants to return to the
        'original position before leaving the
        'area function.
        SaveGuidePositions()

        'Darken zero.
        SavedShowCentreLine = ShowCentreLine
        ' SavedShowCentreLine keeps the previous ShowCentreLine value so that LeaveReadingGuide can put it back.
        ShowCentreLine = False

    End Sub

    'Lighten both shades of color
    Private Sub LeaveReadingGuide()
        'Restore original shade of color
        RestoreGuidePositions()
        ShowCentreLine = SavedShowCentreLine

    End Sub

    'Store the current placement of the zero
    Private Sub SaveGuidePositions()
        ' All four indices are stored, but only the pair for the current orientation is reset to
        ' -1. RestoreGuidePositions brings back all four.
        SnapX = HoveredGuide
        SnapY = LeftGuideIndex

        SnapWidth = SelectedGuide
        SnapHeight = RightGuideIndex

        If SkinManager.IsTracking Then
            HoveredGuide = -1
            LeftGuideIndex = -1
        Else
            SelectedGuide = -1
            RightGuideIndex = -1
        End If
    End Sub

    'Return the placement of the zero to its original setting
    Private Sub RestoreGuidePositions()
        HoveredGuide = SnapX
        LeftGuideIndex = SnapY

        SelectedGuide = SnapWidth
        RightGuideIndex = SnapHeight

    End Sub

End Class
