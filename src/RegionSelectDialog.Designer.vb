<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RegionSelectDialog
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Friend WithEvents LabelFactor As System.Windows.Forms.Label
    Friend WithEvents ComboFactor As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LabelFactor = New System.Windows.Forms.Label()
        Me.ComboFactor = New System.Windows.Forms.ComboBox()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LabelFactor
        '
        Me.LabelFactor.AutoSize = True
        Me.LabelFactor.Location = New System.Drawing.Point(12, 17)
        Me.LabelFactor.Name = "LabelFactor"
        Me.LabelFactor.TabIndex = 0
        Me.LabelFactor.Text = "Magnify"
        '
        'ComboFactor
        '
        Me.ComboFactor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboFactor.Items.AddRange(New Object() {"None", "2x", "3x", "4x"})
        Me.ComboFactor.Location = New System.Drawing.Point(82, 14)
        Me.ComboFactor.Name = "ComboFactor"
        Me.ComboFactor.Size = New System.Drawing.Size(120, 21)
        Me.ComboFactor.TabIndex = 1
        '
        'ButtonOK
        '
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOK.Location = New System.Drawing.Point(46, 50)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOK.TabIndex = 2
        Me.ButtonOK.Text = "OK"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(127, 50)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.TabIndex = 3
        Me.ButtonCancel.Text = "Cancel"
        '
        'RegionSelectDialog
        '
        Me.AcceptButton = Me.ButtonOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(216, 86)
        Me.Controls.Add(Me.LabelFactor)
        Me.Controls.Add(Me.ComboFactor)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ButtonCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RegionSelectDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Magnify"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
