<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AboutForm
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Friend WithEvents LabelQuestion As System.Windows.Forms.Label
    Friend WithEvents ButtonYes As System.Windows.Forms.Button
    Friend WithEvents ButtonNo As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LabelQuestion = New System.Windows.Forms.Label()
        Me.ButtonYes = New System.Windows.Forms.Button()
        Me.ButtonNo = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LabelQuestion
        '
        Me.LabelQuestion.AutoSize = True
        Me.LabelQuestion.Location = New System.Drawing.Point(12, 15)
        Me.LabelQuestion.Name = "LabelQuestion"
        Me.LabelQuestion.TabIndex = 0
        Me.LabelQuestion.Text = "Exit the ruler?"
        '
        'ButtonYes
        '
        Me.ButtonYes.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.ButtonYes.Location = New System.Drawing.Point(42, 48)
        Me.ButtonYes.Name = "ButtonYes"
        Me.ButtonYes.Size = New System.Drawing.Size(75, 23)
        Me.ButtonYes.TabIndex = 1
        Me.ButtonYes.Text = "Yes"
        '
        'ButtonNo
        '
        Me.ButtonNo.DialogResult = System.Windows.Forms.DialogResult.No
        Me.ButtonNo.Location = New System.Drawing.Point(127, 48)
        Me.ButtonNo.Name = "ButtonNo"
        Me.ButtonNo.Size = New System.Drawing.Size(75, 23)
        Me.ButtonNo.TabIndex = 2
        Me.ButtonNo.Text = "No"
        '
        'AboutForm
        '
        Me.AcceptButton = Me.ButtonYes
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.ButtonNo
        Me.ClientSize = New System.Drawing.Size(244, 84)
        Me.Controls.Add(Me.LabelQuestion)
        Me.Controls.Add(Me.ButtonYes)
        Me.Controls.Add(Me.ButtonNo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AboutForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Exit"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
