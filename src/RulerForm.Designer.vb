Partial Public NotInheritable Class RulerForm

    Friend StartupTimer As Timer
    Friend GuideTimer As Timer
    Friend ZoomPanel As Panel
    Friend ScrollAnchor As Label

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso _components IsNot Nothing Then
            _components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Me.HorizontalRulerPanel = New Panel()
        Me.ReadingGuidePanel = New Panel()
        Me.ZoomPanel = New Panel()
        Me.ScrollAnchor = New Label()
        Me.HelpToolTip = New ToolTip(Me._components)
        Me.AutoExpandTimer = New Timer(Me._components)
        Me.StartupTimer = New Timer(Me._components)
        Me.GuideTimer = New Timer(Me._components)
        Me.SuspendLayout()
        '
        'HorizontalRulerPanel: the ruler, in either orientation
        '
        Me.HorizontalRulerPanel.BackgroundImageLayout = ImageLayout.Stretch
        Me.HorizontalRulerPanel.Location = New Point(300, 200)
        Me.HorizontalRulerPanel.Size = New Size(250, 100)
        AddHandler Me.HorizontalRulerPanel.MouseDown, AddressOf Me.HandleMouseDown
        AddHandler Me.HorizontalRulerPanel.MouseUp, AddressOf Me.HandleMouseUp
        AddHandler Me.HorizontalRulerPanel.MouseMove, AddressOf Me.HandleMouseDrag
        AddHandler Me.HorizontalRulerPanel.MouseMove, AddressOf Me.ShowToolTip
        AddHandler Me.HorizontalRulerPanel.Paint, AddressOf Me.HandlePaint
        '
        'ReadingGuidePanel
        '
        Me.ReadingGuidePanel.Visible = False
        '
        'ZoomPanel: the magnified desktop
        '
        Me.ZoomPanel.Location = New Point(0, 0)
        Me.ZoomPanel.Visible = False
        '
        'ScrollAnchor: scrolled into view to bring the magnified ruler on screen
        '
        Me.ScrollAnchor.Size = New Size(1, 1)
        '
        'Timers
        '
        Me.AutoExpandTimer.Interval = 1000
        AddHandler Me.AutoExpandTimer.Tick, AddressOf Me.OnTick
        AddHandler Me.StartupTimer.Tick, AddressOf Me.FlashHighlight
        Me.GuideTimer.Interval = 3000
        AddHandler Me.GuideTimer.Tick, AddressOf Me.HideGuideIcons
        '
        'RulerForm
        '
        Me.AutoScaleMode = AutoScaleMode.None
        Me.FormBorderStyle = FormBorderStyle.None
        Me.StartPosition = FormStartPosition.Manual
        Me.KeyPreview = True
        Me.ShowInTaskbar = True
        Me.Text = "galvorix"
        Me.Controls.Add(Me.HorizontalRulerPanel)
        Me.Controls.Add(Me.ScrollAnchor)
        Me.Controls.Add(Me.ZoomPanel)
        Me.Controls.Add(Me.ReadingGuidePanel)
        AddHandler Me.KeyDown, AddressOf Me.HandleKeyDown
        AddHandler Me.Paint, AddressOf Me.HandleWindowPaint
        AddHandler Me.Shown, AddressOf Me.OnFormShown
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' The one panel the ruler is drawn on, under the names its callers use.
    ''' </summary>
    Friend ReadOnly Property RulerPanel As Panel
        Get
            Return HorizontalRulerPanel
        End Get
    End Property

    Friend ReadOnly Property RulerPicture As Panel
        Get
            Return HorizontalRulerPanel
        End Get
    End Property

    Private Function RulerCanvas() As Panel
        Return HorizontalRulerPanel
    End Function

    Private Function GetDrawingSurface() As Panel
        Return HorizontalRulerPanel
    End Function

    Friend ReadOnly Property OverlayPanel As Panel
        Get
            Return ReadingGuidePanel
        End Get
    End Property

    Friend ReadOnly Property RulerToolTip As ToolTip
        Get
            Return HelpToolTip
        End Get
    End Property

    Friend ReadOnly Property RefreshTimer As Timer
        Get
            Return AutoExpandTimer
        End Get
    End Property

    ''' <summary>
    ''' The reading guide's icons hide when this timer, the guide timer, runs out.
    ''' </summary>
    Friend ReadOnly Property RepaintTimer As Timer
        Get
            Return GuideTimer
        End Get
    End Property

    Friend ReadOnly Property ZoomPicture As Panel
        Get
            Return ZoomPanel
        End Get
    End Property

End Class
