' Hosts a draggable ruler panel on a form that spans the whole desktop, with its back colour set
' as the transparency key. At load it measures every screen, then reads saved settings and
' command-line options to place and size the ruler. It then sets fonts, topmost state and timers.
' Command-line use also arms a temp-folder watcher that saves and exits when a given file appears.
' The first activation tries to install a skin file named on the command line. Wheel and scroll
' events are turned into calls to keyboard-style handlers and into stored scroll offsets.
Imports System.IO

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public NotInheritable Class RulerForm
    Inherits System.Windows.Forms.Form

    Private ZoomLevel As Integer = 1
    Private ScaleOnTop As Boolean = True
    Private _canvas As System.Drawing.Graphics
    Private _lastMousePoint As New Point
    Dim PanelBoundsA As Rectangle
    Dim IsDragging As Boolean = False
    Dim IsResizing As Boolean = False
    Dim IsMoving As Boolean = False
    Dim DragOffsetX As Integer = 0
    Dim DragOffsetY As Integer = 0
    Dim LastX, LastY As Integer
    Dim HoveredGuide As Integer = -1
    Dim SelectedGuide As Integer = -1
    Dim LeftGuideIndex As Integer = -1
    Dim RightGuideIndex As Integer = -1
    Dim TopGuideIndex As Integer = -1
    Dim BottomGuideIndex As Integer = -1
    Dim HotSpotIndex As Integer = -1
    Dim ActiveIndex As Integer = -1
    Dim RulerWidth As Single
    Dim RulerHeight As Single
    Dim ReadingGuideThickness As Integer
    Dim PrevScrollX As Integer
    ''' <summary>
    ''' ScrollX and ScrollY hold the negated offsets that HandleScroll reads from the sender, so a
    ''' position of 120 is stored as -120.
    ''' </summary>
    Dim PrevScrollY, ScrollX, ScrollY As Integer
    Dim LeftToRightHor As Boolean = True
    Private LeftToRightVer As Boolean = True
    Dim ShowCentreLine As Boolean = False
    Private ShowThirdLines As Boolean = False
    Private ShowGoldenLine As Boolean = False
    Private SavedShowCentreLine As Boolean = False

    Private SnapX As Integer = -1
    Private SnapY As Integer = -1
    Private SnapWidth As Integer = -1
    Private SnapHeight As Integer = -1

    Private IsFirstActivation As Boolean = True

    Private ArrowStep As Object = 10
    Private GrowSteps As Integer = 0
    Private SavedLengthShown As Boolean
    Dim IsLengthShownSaved As Boolean = False
    Private HasCommandArguments As Boolean = False
    Private HasCompanion As Boolean
    Private CompanionPath As String = String.Empty
    ''' <summary>
    ''' ResolveCompanionPath checks these two paths, primary first, and copies the first one that
    ''' exists into CompanionPath.
    ''' </summary>
    Private SecondaryCompanionPath As String = StringDecoder.LookupString(-1266727074)
    Private PrimaryCompanionPath As String = StringDecoder.LookupString(-1266727244)
    ''' <summary>
    ''' WatchExitSignal fills in these values; ExitSignalCreated becomes True only inside the
    ''' watcher's Created handler.
    ''' </summary>
    Private ExitSignalFolder As String = String.Empty
    Private ExitSignalPath As String = String.Empty
    Private ExitSignalCreated As Boolean = False
    Private OriginPoint As Point = New Point(0, 0)
    ''' <summary>
    ''' Field initializers run before the constructor calls InitializeComponent, so this holds the
    ''' form's size at that earlier moment.
    ''' </summary>
    Private FormSize As Size = Me.Size
    Private ResetZoomInvoker As MethodInvoker = AddressOf ResetZoom
    Private PreviousWindowState As FormWindowState

    Private IsInPaint As Boolean = False

    Friend IsRefreshSuspended As Boolean = False

    Private SkinIndex As Integer = 0
    ''' <summary>
    ''' The bound 6 gives seven elements, indexed 0 to 6.
    ''' </summary>
    Private RulerSegments(6) As Band

    Private SegmentCount As Integer

    Friend IsReady As Boolean = True
    Friend ExitRequested As Boolean = False

    Private _components As System.ComponentModel.IContainer
    Private HorizontalRulerPanel As Panel
    Private VerticalRulerPanel As Panel
    Private HelpToolTip As ToolTip
    Private ReadingGuidePanel As Panel
    Private AutoExpandTimer As Timer
    Private ScrollTimer As Timer

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' A KeyEventArgs for Keys.B is built only to fill the shared handlers' parameter. The Shift
    ''' state and the sign of Delta then pick one of four handlers.
    ''' </summary>
    Private Sub HandleMouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseWheel
        Dim keyArgs As New KeyEventArgs(Keys.B)
        NativeMethods.GetAsyncKeyState(Keys.ShiftKey)
        ' A nonzero result routes the wheel to the Shift
        ' variants.
        If NativeMethods.GetAsyncKeyState(Keys.ShiftKey) <> 0 Then
            If e.Delta > 0 Then
                WheelUpShift(keyArgs)
            Else
                WheelDownShift(keyArgs)
            End If
        Else
            ' A Delta of exactly zero falls to the Else branch and counts as a downward step.
            If e.Delta > 0 Then
                WheelUp(keyArgs)
            Else
                WheelDown(keyArgs)
            End If
        End If
    End Sub

    ''' <summary>
    ''' CallByName reads a property of the sender by name, and then two properties of that result,
    ''' late bound. Each value is negated before it is stored.
    ''' </summary>
    Private Sub HandleScroll(ByVal sender As Object, ByVal e As ScrollEventArgs) Handles Me.Scroll
        ScrollX = CInt(CallByName(CallByName(sender, StringDecoder.LookupString(-1266727924), CallType.Get), StringDecoder.LookupString(-1266727817), CallType.Get) * -1)
        ScrollY = CInt(CallByName(CallByName(sender, StringDecoder.LookupString(-1266727924), CallType.Get), StringDecoder.LookupString(-1266727825), CallType.Get) * -1)
    End Sub

    ''' <summary>
    ''' Runs the whole startup in one Try. Upgrade check and language come first, then screen
    ''' geometry, position, saved settings, command-line options, skin, panel size, fonts, topmost
    ''' state and timers. Any exception stops the remaining steps and shows the failing method's
    ''' name with the message.
    ''' </summary>
    Private Sub HandleFormLoad(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Try
            CheckForUpgrade()
            SkinManager.InitializeLanguage()

            ' Each option below is found with Contains on this trimmed, lowered copy, so its place
            ' on the command line does not matter.
            Dim cmd_str As String = Command().Trim.ToLower

            SkinManager.Screens = Screen.AllScreens

            ' With no screens the loop body never runs, and the offsets and window origin keep
            ' their earlier values.
            Dim lastScreenIndex As Short = CShort(SkinManager.Screens.Length - 1)
            Dim screenIndex As Short

            ' Widths and heights of all screens are added to LineOffsetX and LineOffsetY, and the
            ' smallest working-area X and Y become the window origin. Two 1920x1080 screens side
            ' by side add 3840 and 2160 to these sums, because heights are summed too.
            For screenIndex = 0 To lastScreenIndex
                SkinManager.LineOffsetX = SkinManager.LineOffsetX + SkinManager.Screens(screenIndex).Bounds.Width
                SkinManager.LineOffsetY = SkinManager.LineOffsetY + SkinManager.Screens(screenIndex).Bounds.Height

                SkinManager.WindowLeft = Math.Min(SkinManager.WindowLeft, SkinManager.Screens(screenIndex).WorkingArea.X)
                SkinManager.WindowTop = Math.Min(SkinManager.WindowTop, SkinManager.Screens(screenIndex).WorkingArea.Y)
            Next

            ' The form sits at WindowLeft/WindowTop, so screen X 0 is form X -WindowLeft.
            ' With WindowLeft -1920 the anchor X is 1920.
            SkinManager.MouseAnchor = New Point(-SkinManager.WindowLeft, -SkinManager.WindowTop)

            ' This counts other running processes with the same module name. Each one shifts the
            ' default position by 20 pixels, so two running copies put this one 40 pixels right
            ' and down.
            Dim otherInstanceCount As Integer = Process.GetProcessesByName(System.IO.Path.GetFileNameWithoutExtension(Process.GetCurrentProcess.MainModule.ModuleName)).Length - 1

            Dim int_posx As Integer = My.Settings.LocationX + (otherInstanceCount * 20)
            Dim int_posy As Integer = CInt(My.Settings.LocationY + (otherInstanceCount * 20))

            Dim dpiFactor As Single = 1.0!

            ' With this option dpiFactor is the window DPI over 96, for example 144 / 96 = 1.5.
            ' Only the command-line position, width and height are scaled by it.
            If cmd_str.Contains(StringDecoder.LookupString(-1266727283)) Then
                HasCommandArguments = True
                dpiFactor = NativeMethods.GetDpiForWindow(Me.Handle) / 96.0!
            End If

            ' A malformed position option is ignored: both X and Y keep the saved values.
            Try
                ' X is read from after the option up to a separator, and Y from after that
                ' separator up to a second one. Both are then moved from screen to form
                ' coordinates. X 100 with WindowLeft -1920 gives 2020; with dpiFactor 1.5 it gives
                ' 150 + 1920 = 2070.
                If cmd_str.Contains(StringDecoder.LookupString(-1266727172)) Then
                    HasCommandArguments = True
                    Dim str_tmp_s = cmd_str
                    str_tmp_s = str_tmp_s.Remove(0, str_tmp_s.IndexOf(StringDecoder.LookupString(-1266727172)) + 10)
                    int_posx = CInt(str_tmp_s.Remove(str_tmp_s.IndexOf(StringDecoder.LookupString(-1266727185))))
                    str_tmp_s = str_tmp_s.Remove(0, str_tmp_s.IndexOf(StringDecoder.LookupString(-1266727185)) + 1)
                    int_posy = CInt(str_tmp_s.Remove(str_tmp_s.IndexOf(StringDecoder.LookupString(-1266722333))))

                    If dpiFactor = 1 Then
                        int_posx = int_posx - SkinManager.WindowLeft
                        int_posy = int_posy - SkinManager.WindowTop
                    Else
                        int_posx = CInt(int_posx * dpiFactor) - SkinManager.WindowLeft
                        int_posy = CInt(int_posy * dpiFactor) - SkinManager.WindowTop
                    End If
                End If
            Catch
                int_posx = My.Settings.LocationX + (otherInstanceCount * 20)
            End Try

            ' A position beyond the summed screen extent falls back to the per-instance stagger.
            ' The saved size stands for the ruler's, which is set further down.
            If int_posx > SkinManager.LineOffsetX - My.Settings.Width Then
                int_posx = otherInstanceCount * 20
            End If
            If int_posy > SkinManager.LineOffsetY - My.Settings.Height Then
                int_posy = otherInstanceCount * 20
            End If

            Dim pnl1 As Panel = RulerPanel

            pnl1.Location = New Point(int_posx, int_posy)

            ' When CanPlaceAt rejects the location, the saved settings are reset to the anchor
            ' point, horizontal, width 250 and saved. The panel then goes to the anchor, which is
            ' screen point 0,0 in form coordinates.
            If CanPlaceAt(pnl1.Location) = False Then
                My.Settings.LocationX = SkinManager.MouseAnchor.X
                My.Settings.LocationY = SkinManager.MouseAnchor.Y
                My.Settings.Horizontal = True
                My.Settings.Width = 250
                My.Settings.Save()

                pnl1.Location = New Point(SkinManager.MouseAnchor.X, SkinManager.MouseAnchor.Y)
            End If

            ' 0.0625 is exempt from the range check. Any other scale outside 0.5 to 5 is reset to
            ' 1 and saved, so 0.25 becomes 1.
            If My.Settings.scale <> 0.0625 Then
                If My.Settings.scale > 5 OrElse My.Settings.scale < 0.5 OrElse My.Settings.scale = 0 Then
                    My.Settings.scale = 1
                    My.Settings.Save()
                End If
            End If

            Me.AutoScroll = False

            ' Back colour and TransparencyKey are the same, so any area painted in that colour is
            ' see-through and the desktop shows around the ruler.
            Me.BackColor = SkinManager.DefaultBackColour
            TransparencyKey = SkinManager.DefaultBackColour

            SkinManager.IsHelpShown = My.Settings.ShowHelpBalloonsOnRuler
            SkinManager.IsQuickStartup = My.Settings.QuickStartup
            SkinManager.IsFencedOnScreen = My.Settings.FenceRulerOnScreen
            SkinManager.IsAutoExpand = My.Settings.AutoExpand
            SkinManager.BumpStep = My.Settings.Bump
            SkinManager.IsLengthShown = My.Settings.ShowLength
            SkinManager.IsLoaded = My.Settings.ShowReadingGuide
            SkinManager.ScaleFactor = My.Settings.scale

            ' IsTracking is set from the Horizontal setting and picks the horizontal layout
            ' further down; the options below can override it.
            SkinManager.IsTracking = My.Settings.Horizontal
            SkinManager.IsNotTracking = Not SkinManager.IsTracking
            ScaleOnTop = My.Settings.ScaleOnTop
            LeftToRightHor = My.Settings.LeftToRightHor
            LeftToRightVer = My.Settings.LeftToRightVer
            ReadingGuideThickness = My.Settings.AdjustReadingGuideThickness

            ' Each pair of options is checked with ElseIf, so when both are present the first one
            ' checked wins.
            If cmd_str.Contains(StringDecoder.LookupString(-1266727193)) Then
                SkinManager.IsLoaded = True
                HasCommandArguments = True
            ElseIf cmd_str.Contains(StringDecoder.LookupString(-1266727211)) Then
                SkinManager.IsLoaded = False
                HasCommandArguments = True
            End If
            If cmd_str.Contains(StringDecoder.LookupString(-1266727228)) Then
                SkinManager.IsTracking = True
                HasCommandArguments = True
            ElseIf cmd_str.Contains(StringDecoder.LookupString(-1266727376)) Then
                SkinManager.IsTracking = False
                HasCommandArguments = True
            End If

            Dim int_wid As Integer = My.Settings.Width
            ' The width is the text after the option, cut at the next separator if there is one,
            ' then converted and scaled by dpiFactor. "300" at factor 1.5 gives 450. Text that
            ' does not convert keeps the saved width.
            If cmd_str.Contains(StringDecoder.LookupString(-1266727390)) Then
                HasCommandArguments = True
                Dim str_tmp_s = cmd_str
                str_tmp_s = str_tmp_s.Remove(0, str_tmp_s.IndexOf(StringDecoder.LookupString(-1266727390)) + 6)
                Dim int_idx As Integer
                int_idx = str_tmp_s.IndexOf(StringDecoder.LookupString(-1266727407))
                If int_idx > -1 Then
                    str_tmp_s = str_tmp_s.Remove(str_tmp_s.IndexOf(StringDecoder.LookupString(-1266727407))).Trim
                End If
                Try
                    int_wid = CInt(CInt(str_tmp_s) * dpiFactor)
                Catch
                    int_wid = My.Settings.Width
                End Try
            End If

            Dim int_hei As Integer = My.Settings.Height

            ' The height is parsed the same way as the width, with the same fallback to the saved
            ' height.
            If cmd_str.Contains(StringDecoder.LookupString(-1266727415)) Then
                HasCommandArguments = True
                Dim str_tmp_s = cmd_str

                str_tmp_s = str_tmp_s.Remove(0, str_tmp_s.IndexOf(StringDecoder.LookupString(-1266727415)) + 7)
                If str_tmp_s.IndexOf(StringDecoder.LookupString(-1266727407)) > -1 Then
                    str_tmp_s = str_tmp_s.Remove(str_tmp_s.IndexOf(StringDecoder.LookupString(-1266727407))).Trim
                End If
                Try
                    int_hei = CInt(CInt(str_tmp_s) * dpiFactor)
                Catch
                    int_hei = My.Settings.Height
                End Try
            End If

            ' Unlike the other options, this one does not set HasCommandArguments, so on its own
            ' it does not arm the exit watcher.
            If cmd_str.Contains(StringDecoder.LookupString(-1266727297)) Then
                SkinManager.IsInitialized = True
            End If

            ' Skins live in a folder under the roaming application-data path. LoadSkinSettings
            ' runs only after that folder is known.
            SkinManager.SkinDirectory = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & StringDecoder.LookupString(-1266727317)
            LoadSkinSettings()

            ' The form's origin is the leftmost, topmost working-area corner found above, so it
            ' may have negative coordinates.
            Me.Location = New Point(SkinManager.WindowLeft, SkinManager.WindowTop)

            ' The form reaches from the leftmost, topmost screen to the primary's working area end.
            Me.Width = My.Computer.Screen.WorkingArea.Right - SkinManager.WindowLeft
            Me.Height = My.Computer.Screen.WorkingArea.Bottom - SkinManager.WindowTop

            ' Both panels stay hidden until the size and guides are set. The ruler is shown again
            ' further down.
            RulerPanel.Visible = False
            OverlayPanel.Visible = False

            ' A horizontal ruler of width 0 becomes half the primary working-area width. Any other
            ' width is capped at that width, so 3000 on a 1920-wide area gives 1920. Height is
            ' fixed at 100. The vertical case mirrors this with height.
            If SkinManager.IsTracking = True Then
                If int_wid = 0 Then
                    RulerWidth = My.Computer.Screen.WorkingArea.Width / 2
                Else
                    RulerWidth = Math.Min(int_wid, My.Computer.Screen.WorkingArea.Width)
                End If

                RulerHeight = 100
            Else

                If int_hei = 0 Then
                    RulerHeight = My.Computer.Screen.WorkingArea.Height / 2
                Else
                    RulerHeight = Math.Min(int_hei, My.Computer.Screen.WorkingArea.Height)
                End If

                RulerWidth = 100
            End If

            ' This Graphics gives the panel's DPI. At 120 DPI DpiScale is 1.25, and a 10-point
            ' font becomes 8 points.
            _canvas = RulerPanel.CreateGraphics

            SkinManager.DpiScale = _canvas.DpiX / 96.0F

            SkinManager.TitleFont = New Font(SkinManager.TitleFont.FontFamily, (SkinManager.TitleFont.Size / SkinManager.DpiScale))
            SkinManager.TextFont = New Font(SkinManager.TextFont.FontFamily, (SkinManager.TextFont.Size / SkinManager.DpiScale))

            ' SetTopMost receives the handle narrowed to an Integer by CInt.
            SkinManager.SetTopMost(CInt(Me.Handle.ToInt64), True)

            ' Guides are refreshed while the ruler is hidden, and the display is refreshed after
            ' it is shown again.
            RefreshGuides()

            RulerPanel.Visible = True

            RefreshDisplay()

            ' The overlay covers the primary working area from the form's origin and stays hidden
            ' here.
            OverlayPanel.Location = New Point(0, 0)
            OverlayPanel.Width = Screen.PrimaryScreen.WorkingArea.Width
            OverlayPanel.Height = Screen.PrimaryScreen.WorkingArea.Height

            RefreshTimer.Enabled = True
            RefreshTimer.Start()

            If SkinManager.IsQuickStartup Then
                SkinManager.ManageStartupShortcut(StringDecoder.LookupString(-1266727341))
            End If

            ' This test uses the raw command line in upper case, unlike the lowered copy above.
            ' When the option is present the form shrinks to 1x1, moves off screen and the
            ' application exits; otherwise startup finishes and memory is trimmed.
            If Command().ToUpper.Contains(StringDecoder.LookupString(-1266727354)) Then
                Me.Size = New Size(1, 1)
                Me.Location = New Point(-500, -500)
                Application.Exit()
            Else
                FinishStartup()

                TrimMemory()
            End If

            ' Only the first instance, with no other copies running, starts the 500 ms startup
            ' timer.
            If otherInstanceCount = 0 Then
                StartupTimer.Interval = 500
                StartupTimer.Enabled = True
                StartupTimer.Start()
            End If

            ' The exit watcher is armed only if some command-line option set HasCommandArguments.
            If HasCommandArguments = True Then
                WatchExitSignal()
            End If

            ResolveCompanionPath()

        Catch ex As Exception
            MsgBox(ex.TargetSite.Name & StringDecoder.LookupString(-1266727503) & ex.Message,
                   MsgBoxStyle.Critical, SkinManager.Resources.GetString(StringDecoder.LookupString(-1266727145)))
            Me.DialogResult = DialogResult.None
        End Try
    End Sub

    Private Sub ResolveCompanionPath()
        ' The primary path wins over the secondary. If neither exists, CompanionPath keeps its
        ' earlier value.
        If File.Exists(PrimaryCompanionPath) Then
            CompanionPath = PrimaryCompanionPath
        ElseIf File.Exists(SecondaryCompanionPath) Then
            CompanionPath = SecondaryCompanionPath
        End If
        ' HasCompanion follows CompanionPath rather than the File.Exists results.
        HasCompanion = CompanionPath.Length > 0
    End Sub

    ''' <summary>
    ''' Watches the temp folder, not its subfolders, for a file with one set name. Its creation sets
    ''' ExitSignalCreated and calls SaveAndExit. The watcher is referenced only by this local and by
    ''' the handler. If setup throws, the empty Catch leaves the form running with no watcher.
    ''' </summary>
    Private Sub WatchExitSignal()

        Try
            Me.ExitSignalFolder = System.IO.Path.GetTempPath
            Me.ExitSignalPath = ExitSignalFolder & StringDecoder.LookupString(-1266727512)
            Dim fileWatcher As New FileSystemWatcher With {
                .Path = ExitSignalFolder,
                .IncludeSubdirectories = False,
                .Filter = StringDecoder.LookupString(-1266727512),
                .SynchronizingObject = Me
            }
            ' SynchronizingObject runs this on the UI thread, which owns the window it hides.
            AddHandler fileWatcher.Created, Sub(sender As Object, e As System.IO.FileSystemEventArgs)
                                                Me.ExitSignalCreated = True
                                                SaveAndExit()
                                            End Sub
            ' Events are switched on only after the handler is attached, so no early Created event
            ' is missed.
            fileWatcher.EnableRaisingEvents = True
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Turns a command line that names a skin file into an installed, current skin. The text must
    ''' begin and end with the same delimiter, and one character is stripped from each end. The file
    ''' name is cut out, numbered suffixes are removed, and the file is copied into the skin folder.
    ''' The skin is then loaded and saved as current.
    ''' </summary>
    Private Sub InstallSkinFromCommand()

        ' True means "report failure". Returns through Exit Sub show nothing, while each GoTo
        ' ShowInstallError shows the error message.
        Dim reportFailure As Boolean = True
        Dim str_tmpsel_s As String
        Dim sourcePath As String
        Try
            sourcePath = Command().Trim
            ' An empty command line, the exit option, or text without the skin extension string
            ' leaves silently.
            If sourcePath.Length = 0 Then Exit Sub

            str_tmpsel_s = sourcePath

            If str_tmpsel_s.ToUpper.Contains(StringDecoder.LookupString(-1266727354)) Then Exit Sub

            If str_tmpsel_s.ToLower.Contains(StringDecoder.LookupString(-1266727529)) = False Then Exit Sub

            ' Text too short or lacking a required string jumps to the error message.
            If str_tmpsel_s.Length <= Len(StringDecoder.LookupString(-1266727541)) + 2 Then GoTo ShowInstallError
            If str_tmpsel_s.Contains(StringDecoder.LookupString(-1266722317)) = False Then GoTo ShowInstallError

            If str_tmpsel_s.StartsWith(StringDecoder.LookupString(-1266725701)) Then
                Dim tmp_s = str_tmpsel_s.Remove(0, 1)
                str_tmpsel_s = tmp_s
            Else
                GoTo ShowInstallError
            End If

            If str_tmpsel_s.EndsWith(StringDecoder.LookupString(-1266725701)) Then
                Dim tmp_s = str_tmpsel_s.Remove(str_tmpsel_s.Length - 1, 1)
                str_tmpsel_s = tmp_s
            Else
                GoTo ShowInstallError
            End If

            sourcePath = str_tmpsel_s
            ' The third argument makes the extension comparison ignore case.
            If String.Compare(System.IO.Path.GetExtension(str_tmpsel_s), StringDecoder.LookupString(-1266727529), True) <> 0 Then
                GoTo ShowInstallError
            End If

            ' This drops the last five characters from the path.
            If str_tmpsel_s.ToUpper.EndsWith(StringDecoder.LookupString(-1266727529).ToUpper) Then
                Dim tmp_s = str_tmpsel_s.Remove(str_tmpsel_s.Length - 5)
                str_tmpsel_s = tmp_s
            Else
                GoTo ShowInstallError
            End If

            If str_tmpsel_s.ToUpper.Contains(StringDecoder.LookupString(-1266727442)) = False Then
                GoTo ShowInstallError
            End If

            ' The index comes from the raw Command() string, which still has the leading delimiter
            ' removed above, so the -1 lines it up with this shortened string.
            str_tmpsel_s = str_tmpsel_s.Remove(0, Command().LastIndexOf(StringDecoder.LookupString(-1266727466)) + Len(StringDecoder.LookupString(-1266727466)) - 1)
            str_tmpsel_s = str_tmpsel_s.Replace(StringDecoder.LookupString(-1266727618), StringDecoder.LookupString(-1266727407))

            ' Passes 1 to 25 each test two suffix patterns built around the pass number and strip
            ' whichever one ends the name. A name ending in the pattern for 12 loses it on pass
            ' 12. A later pass can then strip a lower-numbered pattern that was exposed.
            Dim int_loop As Integer = 1
            Do
                Dim tmp_s = StringDecoder.LookupString(-1266727632) & CStr(int_loop).Trim & StringDecoder.LookupString(-1266727640)
                If str_tmpsel_s.EndsWith(tmp_s) Then
                    str_tmpsel_s = str_tmpsel_s.Remove(str_tmpsel_s.LastIndexOf(tmp_s))
                End If
                Dim tmp_s1n = StringDecoder.LookupString(-1266722325) & CStr(int_loop).Trim & StringDecoder.LookupString(-1266722333)
                If str_tmpsel_s.EndsWith(tmp_s1n) Then
                    str_tmpsel_s = str_tmpsel_s.Remove(str_tmpsel_s.LastIndexOf(tmp_s1n))
                End If

                int_loop = int_loop + 1
            Loop While int_loop <= 25

            str_tmpsel_s = str_tmpsel_s.Trim

            ' The destination is the skin folder, a separator, the cleaned name and the extension.
            Dim Str_Dest As String = SkinManager.SkinDirectory & StringDecoder.LookupString(-1266727466) & str_tmpsel_s & StringDecoder.LookupString(-1266727529)

            ' From here on, failure is reported only through a False LoadSkin result or the Catch.
            reportFailure = False
            Dim bln_LoadSkin As Boolean = False

            ' For an existing skin, No leaves everything as is and shows no message. Yes removes
            ' the old skin before the copy.
            If File.Exists(Str_Dest) Then
                Dim replaceAnswer As MsgBoxResult = MsgBox(SkinManager.Resources.GetString(StringDecoder.LookupString(-1266727648)) _
                        & StringDecoder.LookupString(-1266727503) & SkinManager.Resources.GetString(StringDecoder.LookupString(-1266727659)),
                        MsgBoxStyle.YesNo Or MsgBoxStyle.Question, SkinManager.Resources.GetString(StringDecoder.LookupString(-1266727145)))
                If replaceAnswer = MsgBoxResult.Yes Then
                    SkinManager.RemoveSkin(str_tmpsel_s)
                    bln_LoadSkin = True
                End If
            Else
                bln_LoadSkin = True
            End If

            If bln_LoadSkin = True Then

                ' File.Copy does not overwrite, so an existing destination makes it throw, and the
                ' Catch shows the error.
                File.Copy(sourcePath, Str_Dest)

                SkinManager.ClearReadOnlyAttribute(Str_Dest)
                ' A False result from LoadSkin is treated as failure and reported at ShowInstallError.
                reportFailure = Not SkinManager.LoadSkin(str_tmpsel_s)

                If reportFailure = False Then
                    ' On success the name is stored in memory and in saved settings. The skin
                    ' lists are rebuilt, and the skin's key colour and opacity are applied before
                    ' redrawing.
                    SkinManager.CurrentSkin.Name = str_tmpsel_s
                    My.Settings.CurrentSkinName = str_tmpsel_s
                    My.Settings.Save()
                    SkinManager.LoadSkinNames()
                    SkinManager.ComputeAdjacentSkins()

                    Me.BackColor = SkinManager.CurrentSkin.KeyColour
                    TransparencyKey = SkinManager.CurrentSkin.KeyColour

                    Me.Opacity = SkinManager.CurrentSkin.Opacity
                    RefreshDisplay()
                Else
                    reportFailure = True
                End If
            End If

        Catch
            MsgBox(SkinManager.Resources.GetString(StringDecoder.LookupString(-1266727666)),
            MsgBoxStyle.Critical, SkinManager.Resources.GetString(StringDecoder.LookupString(-1266727145)))
            Me.DialogResult = DialogResult.None
            ' Reported here already, so not again below.
            reportFailure = False
        End Try

' Reached both by GoTo and by falling through after the Try, so reportFailure alone decides
' whether the message shows.
ShowInstallError:
        If reportFailure = True Then
            MsgBox(SkinManager.Resources.GetString(StringDecoder.LookupString(-1266727666)),
            MsgBoxStyle.Critical, SkinManager.Resources.GetString(StringDecoder.LookupString(-1266727145)))

            Me.DialogResult = DialogResult.None
        End If

    End Sub

    ''' <summary>
    ''' The flag is cleared before the install runs, so a message box that reactivates the form does
    ''' not start a second install.
    ''' </summary>
    Private Sub HandleActivated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If IsFirstActivation = True Then
            IsFirstActivation = False
            InstallSkinFromCommand()
        End If

    End Sub
End Class
