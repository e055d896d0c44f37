<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PixelPickerForm
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    Friend WithEvents pbMagnifier As System.Windows.Forms.PictureBox

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pbMagnifier = New System.Windows.Forms.PictureBox()
        CType(Me.pbMagnifier, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pbMagnifier
        '
        Me.pbMagnifier.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbMagnifier.Cursor = System.Windows.Forms.Cursors.Cross
        Me.pbMagnifier.Location = New System.Drawing.Point(-2, -1)
        Me.pbMagnifier.Name = "pbMagnifier"
        Me.pbMagnifier.Size = New System.Drawing.Size(479, 264)
        Me.pbMagnifier.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pbMagnifier.TabIndex = 0
        Me.pbMagnifier.TabStop = False
        '
        'frmMagnifier
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(477, 261)
        Me.Controls.Add(Me.pbMagnifier)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmMagnifier"
        Me.Text = "frmMagnifier"
        CType(Me.pbMagnifier, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
