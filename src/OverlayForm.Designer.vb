<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OverlayForm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents BottomPanel As System.Windows.Forms.Panel
    Friend WithEvents RightPanel As System.Windows.Forms.Panel

    'REQUIRED FOR DESIGNER
    '     Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.RightPanel = New System.Windows.Forms.Panel()
        Me.BottomPanel = New System.Windows.Forms.Panel()
        Me.SuspendLayout()
        '
        'RightPanel
        '
        Me.RightPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RightPanel.AutoSize = True
        Me.RightPanel.BackColor = System.Drawing.Color.LavenderBlush
        Me.RightPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.RightPanel.Location = New System.Drawing.Point(370, 12)
        Me.RightPanel.Name = "Panel14"
        Me.RightPanel.Size = New System.Drawing.Size(100, 350)
        Me.RightPanel.TabIndex = 8
        '
        'BottomPanel
        '
        Me.BottomPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BottomPanel.AutoSize = True
        Me.BottomPanel.BackColor = System.Drawing.Color.LavenderBlush
        Me.BottomPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.BottomPanel.Location = New System.Drawing.Point(14, 343)
        Me.BottomPanel.Name = "Panel12"
        Me.BottomPanel.Size = New System.Drawing.Size(350, 100)
        Me.BottomPanel.TabIndex = 7
        '
        'OverlayForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(474, 446)
        Me.Controls.Add(Me.RightPanel)
        Me.Controls.Add(Me.BottomPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "FormRuler"
        Me.ShowInTaskbar = False
        Me.Text = "FormRuler"
        Me.TransparencyKey = System.Drawing.Color.LavenderBlush
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
