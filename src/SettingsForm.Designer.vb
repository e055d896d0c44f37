<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SettingsForm
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupRuler As System.Windows.Forms.GroupBox
    Friend WithEvents CheckHelp As System.Windows.Forms.CheckBox
    Friend WithEvents CheckFence As System.Windows.Forms.CheckBox
    Friend WithEvents CheckAutoExpand As System.Windows.Forms.CheckBox
    Friend WithEvents CheckShowLength As System.Windows.Forms.CheckBox
    Friend WithEvents CheckStartup As System.Windows.Forms.CheckBox
    Friend WithEvents CheckConfirm As System.Windows.Forms.CheckBox
    Friend WithEvents LabelBump As System.Windows.Forms.Label
    Friend WithEvents NumericBump As System.Windows.Forms.NumericUpDown
    Friend WithEvents LabelScale As System.Windows.Forms.Label
    Friend WithEvents NumericScale As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupSkin As System.Windows.Forms.GroupBox
    Friend WithEvents LabelSkinName As System.Windows.Forms.Label
    Friend WithEvents CheckSkinEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents LabelBoxes As System.Windows.Forms.Label
    Friend WithEvents ButtonBoxes As System.Windows.Forms.Button
    Friend WithEvents LabelTicks As System.Windows.Forms.Label
    Friend WithEvents ButtonTicks As System.Windows.Forms.Button
    Friend WithEvents LabelNumbers As System.Windows.Forms.Label
    Friend WithEvents ButtonNumbers As System.Windows.Forms.Button
    Friend WithEvents LabelLength As System.Windows.Forms.Label
    Friend WithEvents ButtonLength As System.Windows.Forms.Button
    Friend WithEvents LabelMeasuring As System.Windows.Forms.Label
    Friend WithEvents ButtonMeasuring As System.Windows.Forms.Button
    Friend WithEvents LabelMidpoint As System.Windows.Forms.Label
    Friend WithEvents ButtonMidpoint As System.Windows.Forms.Button
    Friend WithEvents LabelThirds As System.Windows.Forms.Label
    Friend WithEvents ButtonThirds As System.Windows.Forms.Button
    Friend WithEvents LabelGolden As System.Windows.Forms.Label
    Friend WithEvents ButtonGolden As System.Windows.Forms.Button
    Friend WithEvents LabelTransparency As System.Windows.Forms.Label
    Friend WithEvents ButtonTransparency As System.Windows.Forms.Button
    Friend WithEvents LabelOpacity As System.Windows.Forms.Label
    Friend WithEvents NumericOpacity As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckTiled As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonBackground As System.Windows.Forms.Button
    Friend WithEvents PictureBackground As System.Windows.Forms.PictureBox
    Friend WithEvents ButtonNextSkin As System.Windows.Forms.Button
    Friend WithEvents ButtonDeleteSkin As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupRuler = New System.Windows.Forms.GroupBox()
        Me.CheckHelp = New System.Windows.Forms.CheckBox()
        Me.CheckFence = New System.Windows.Forms.CheckBox()
        Me.CheckAutoExpand = New System.Windows.Forms.CheckBox()
        Me.CheckShowLength = New System.Windows.Forms.CheckBox()
        Me.CheckStartup = New System.Windows.Forms.CheckBox()
        Me.CheckConfirm = New System.Windows.Forms.CheckBox()
        Me.LabelBump = New System.Windows.Forms.Label()
        Me.NumericBump = New System.Windows.Forms.NumericUpDown()
        Me.LabelScale = New System.Windows.Forms.Label()
        Me.NumericScale = New System.Windows.Forms.NumericUpDown()
        Me.GroupSkin = New System.Windows.Forms.GroupBox()
        Me.LabelSkinName = New System.Windows.Forms.Label()
        Me.CheckSkinEnabled = New System.Windows.Forms.CheckBox()
        Me.LabelBoxes = New System.Windows.Forms.Label()
        Me.ButtonBoxes = New System.Windows.Forms.Button()
        Me.LabelTicks = New System.Windows.Forms.Label()
        Me.ButtonTicks = New System.Windows.Forms.Button()
        Me.LabelNumbers = New System.Windows.Forms.Label()
        Me.ButtonNumbers = New System.Windows.Forms.Button()
        Me.LabelLength = New System.Windows.Forms.Label()
        Me.ButtonLength = New System.Windows.Forms.Button()
        Me.LabelMeasuring = New System.Windows.Forms.Label()
        Me.ButtonMeasuring = New System.Windows.Forms.Button()
        Me.LabelMidpoint = New System.Windows.Forms.Label()
        Me.ButtonMidpoint = New System.Windows.Forms.Button()
        Me.LabelThirds = New System.Windows.Forms.Label()
        Me.ButtonThirds = New System.Windows.Forms.Button()
        Me.LabelGolden = New System.Windows.Forms.Label()
        Me.ButtonGolden = New System.Windows.Forms.Button()
        Me.LabelTransparency = New System.Windows.Forms.Label()
        Me.ButtonTransparency = New System.Windows.Forms.Button()
        Me.LabelOpacity = New System.Windows.Forms.Label()
        Me.NumericOpacity = New System.Windows.Forms.NumericUpDown()
        Me.CheckTiled = New System.Windows.Forms.CheckBox()
        Me.ButtonBackground = New System.Windows.Forms.Button()
        Me.PictureBackground = New System.Windows.Forms.PictureBox()
        Me.ButtonNextSkin = New System.Windows.Forms.Button()
        Me.ButtonDeleteSkin = New System.Windows.Forms.Button()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.GroupRuler.SuspendLayout()
        Me.GroupSkin.SuspendLayout()
        CType(Me.NumericBump, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericScale, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericOpacity, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBackground, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupRuler
        '
        Me.GroupRuler.Controls.Add(Me.CheckHelp)
        Me.GroupRuler.Controls.Add(Me.CheckFence)
        Me.GroupRuler.Controls.Add(Me.CheckAutoExpand)
        Me.GroupRuler.Controls.Add(Me.CheckShowLength)
        Me.GroupRuler.Controls.Add(Me.CheckStartup)
        Me.GroupRuler.Controls.Add(Me.CheckConfirm)
        Me.GroupRuler.Controls.Add(Me.LabelBump)
        Me.GroupRuler.Controls.Add(Me.NumericBump)
        Me.GroupRuler.Controls.Add(Me.LabelScale)
        Me.GroupRuler.Controls.Add(Me.NumericScale)
        Me.GroupRuler.Location = New System.Drawing.Point(12, 12)
        Me.GroupRuler.Name = "GroupRuler"
        Me.GroupRuler.Size = New System.Drawing.Size(220, 232)
        Me.GroupRuler.TabIndex = 0
        Me.GroupRuler.Text = "Ruler"
        '
        'CheckHelp
        '
        Me.CheckHelp.AutoSize = True
        Me.CheckHelp.Location = New System.Drawing.Point(12, 22)
        Me.CheckHelp.Name = "CheckHelp"
        Me.CheckHelp.TabIndex = 1
        Me.CheckHelp.Text = "Help balloons"
        '
        'CheckFence
        '
        Me.CheckFence.AutoSize = True
        Me.CheckFence.Location = New System.Drawing.Point(12, 45)
        Me.CheckFence.Name = "CheckFence"
        Me.CheckFence.TabIndex = 2
        Me.CheckFence.Text = "Keep on screen"
        '
        'CheckAutoExpand
        '
        Me.CheckAutoExpand.AutoSize = True
        Me.CheckAutoExpand.Location = New System.Drawing.Point(12, 68)
        Me.CheckAutoExpand.Name = "CheckAutoExpand"
        Me.CheckAutoExpand.TabIndex = 3
        Me.CheckAutoExpand.Text = "Auto-expand guide"
        '
        'CheckShowLength
        '
        Me.CheckShowLength.AutoSize = True
        Me.CheckShowLength.Location = New System.Drawing.Point(12, 91)
        Me.CheckShowLength.Name = "CheckShowLength"
        Me.CheckShowLength.TabIndex = 4
        Me.CheckShowLength.Text = "Show length"
        '
        'CheckStartup
        '
        Me.CheckStartup.AutoSize = True
        Me.CheckStartup.Location = New System.Drawing.Point(12, 114)
        Me.CheckStartup.Name = "CheckStartup"
        Me.CheckStartup.TabIndex = 5
        Me.CheckStartup.Text = "Start with Windows"
        '
        'CheckConfirm
        '
        Me.CheckConfirm.AutoSize = True
        Me.CheckConfirm.Location = New System.Drawing.Point(12, 137)
        Me.CheckConfirm.Name = "CheckConfirm"
        Me.CheckConfirm.TabIndex = 6
        Me.CheckConfirm.Text = "Confirm exit"
        '
        'LabelBump
        '
        Me.LabelBump.AutoSize = True
        Me.LabelBump.Location = New System.Drawing.Point(12, 172)
        Me.LabelBump.Name = "LabelBump"
        Me.LabelBump.TabIndex = 7
        Me.LabelBump.Text = "Bump step"
        '
        'NumericBump
        '
        Me.NumericBump.Location = New System.Drawing.Point(120, 169)
        Me.NumericBump.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.NumericBump.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericBump.Name = "NumericBump"
        Me.NumericBump.Size = New System.Drawing.Size(80, 20)
        Me.NumericBump.TabIndex = 8
        '
        'LabelScale
        '
        Me.LabelScale.AutoSize = True
        Me.LabelScale.Location = New System.Drawing.Point(12, 200)
        Me.LabelScale.Name = "LabelScale"
        Me.LabelScale.TabIndex = 9
        Me.LabelScale.Text = "Scale"
        '
        'NumericScale
        '
        Me.NumericScale.DecimalPlaces = 4
        Me.NumericScale.Increment = New Decimal(New Integer() {625, 0, 0, 262144})
        Me.NumericScale.Location = New System.Drawing.Point(120, 197)
        Me.NumericScale.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.NumericScale.Minimum = New Decimal(New Integer() {625, 0, 0, 262144})
        Me.NumericScale.Name = "NumericScale"
        Me.NumericScale.Size = New System.Drawing.Size(80, 20)
        Me.NumericScale.TabIndex = 10
        '
        'GroupSkin
        '
        Me.GroupSkin.Controls.Add(Me.LabelSkinName)
        Me.GroupSkin.Controls.Add(Me.CheckSkinEnabled)
        Me.GroupSkin.Controls.Add(Me.LabelBoxes)
        Me.GroupSkin.Controls.Add(Me.ButtonBoxes)
        Me.GroupSkin.Controls.Add(Me.LabelTicks)
        Me.GroupSkin.Controls.Add(Me.ButtonTicks)
        Me.GroupSkin.Controls.Add(Me.LabelNumbers)
        Me.GroupSkin.Controls.Add(Me.ButtonNumbers)
        Me.GroupSkin.Controls.Add(Me.LabelLength)
        Me.GroupSkin.Controls.Add(Me.ButtonLength)
        Me.GroupSkin.Controls.Add(Me.LabelMeasuring)
        Me.GroupSkin.Controls.Add(Me.ButtonMeasuring)
        Me.GroupSkin.Controls.Add(Me.LabelMidpoint)
        Me.GroupSkin.Controls.Add(Me.ButtonMidpoint)
        Me.GroupSkin.Controls.Add(Me.LabelThirds)
        Me.GroupSkin.Controls.Add(Me.ButtonThirds)
        Me.GroupSkin.Controls.Add(Me.LabelGolden)
        Me.GroupSkin.Controls.Add(Me.ButtonGolden)
        Me.GroupSkin.Controls.Add(Me.LabelTransparency)
        Me.GroupSkin.Controls.Add(Me.ButtonTransparency)
        Me.GroupSkin.Controls.Add(Me.LabelOpacity)
        Me.GroupSkin.Controls.Add(Me.NumericOpacity)
        Me.GroupSkin.Controls.Add(Me.CheckTiled)
        Me.GroupSkin.Controls.Add(Me.ButtonBackground)
        Me.GroupSkin.Controls.Add(Me.PictureBackground)
        Me.GroupSkin.Controls.Add(Me.ButtonNextSkin)
        Me.GroupSkin.Controls.Add(Me.ButtonDeleteSkin)
        Me.GroupSkin.Location = New System.Drawing.Point(242, 12)
        Me.GroupSkin.Name = "GroupSkin"
        Me.GroupSkin.Size = New System.Drawing.Size(220, 440)
        Me.GroupSkin.TabIndex = 11
        Me.GroupSkin.Text = "Skin"
        '
        'LabelSkinName
        '
        Me.LabelSkinName.AutoSize = True
        Me.LabelSkinName.Location = New System.Drawing.Point(12, 22)
        Me.LabelSkinName.Name = "LabelSkinName"
        Me.LabelSkinName.TabIndex = 12
        '
        'CheckSkinEnabled
        '
        Me.CheckSkinEnabled.AutoSize = True
        Me.CheckSkinEnabled.Location = New System.Drawing.Point(12, 44)
        Me.CheckSkinEnabled.Name = "CheckSkinEnabled"
        Me.CheckSkinEnabled.TabIndex = 13
        Me.CheckSkinEnabled.Text = "Enabled"
        '
        'LabelBoxes
        '
        Me.LabelBoxes.AutoSize = True
        Me.LabelBoxes.Location = New System.Drawing.Point(12, 76)
        Me.LabelBoxes.Name = "LabelBoxes"
        Me.LabelBoxes.TabIndex = 14
        Me.LabelBoxes.Text = "Boxes"
        '
        'ButtonBoxes
        '
        Me.ButtonBoxes.Location = New System.Drawing.Point(140, 72)
        Me.ButtonBoxes.Name = "ButtonBoxes"
        Me.ButtonBoxes.Size = New System.Drawing.Size(66, 23)
        Me.ButtonBoxes.TabIndex = 15
        Me.ButtonBoxes.UseVisualStyleBackColor = False
        '
        'LabelTicks
        '
        Me.LabelTicks.AutoSize = True
        Me.LabelTicks.Location = New System.Drawing.Point(12, 102)
        Me.LabelTicks.Name = "LabelTicks"
        Me.LabelTicks.TabIndex = 16
        Me.LabelTicks.Text = "Ticks and sides"
        '
        'ButtonTicks
        '
        Me.ButtonTicks.Location = New System.Drawing.Point(140, 98)
        Me.ButtonTicks.Name = "ButtonTicks"
        Me.ButtonTicks.Size = New System.Drawing.Size(66, 23)
        Me.ButtonTicks.TabIndex = 17
        Me.ButtonTicks.UseVisualStyleBackColor = False
        '
        'LabelNumbers
        '
        Me.LabelNumbers.AutoSize = True
        Me.LabelNumbers.Location = New System.Drawing.Point(12, 128)
        Me.LabelNumbers.Name = "LabelNumbers"
        Me.LabelNumbers.TabIndex = 18
        Me.LabelNumbers.Text = "Numbers"
        '
        'ButtonNumbers
        '
        Me.ButtonNumbers.Location = New System.Drawing.Point(140, 124)
        Me.ButtonNumbers.Name = "ButtonNumbers"
        Me.ButtonNumbers.Size = New System.Drawing.Size(66, 23)
        Me.ButtonNumbers.TabIndex = 19
        Me.ButtonNumbers.UseVisualStyleBackColor = False
        '
        'LabelLength
        '
        Me.LabelLength.AutoSize = True
        Me.LabelLength.Location = New System.Drawing.Point(12, 154)
        Me.LabelLength.Name = "LabelLength"
        Me.LabelLength.TabIndex = 20
        Me.LabelLength.Text = "Length line"
        '
        'ButtonLength
        '
        Me.ButtonLength.Location = New System.Drawing.Point(140, 150)
        Me.ButtonLength.Name = "ButtonLength"
        Me.ButtonLength.Size = New System.Drawing.Size(66, 23)
        Me.ButtonLength.TabIndex = 21
        Me.ButtonLength.UseVisualStyleBackColor = False
        '
        'LabelMeasuring
        '
        Me.LabelMeasuring.AutoSize = True
        Me.LabelMeasuring.Location = New System.Drawing.Point(12, 180)
        Me.LabelMeasuring.Name = "LabelMeasuring"
        Me.LabelMeasuring.TabIndex = 22
        Me.LabelMeasuring.Text = "Measuring line"
        '
        'ButtonMeasuring
        '
        Me.ButtonMeasuring.Location = New System.Drawing.Point(140, 176)
        Me.ButtonMeasuring.Name = "ButtonMeasuring"
        Me.ButtonMeasuring.Size = New System.Drawing.Size(66, 23)
        Me.ButtonMeasuring.TabIndex = 23
        Me.ButtonMeasuring.UseVisualStyleBackColor = False
        '
        'LabelMidpoint
        '
        Me.LabelMidpoint.AutoSize = True
        Me.LabelMidpoint.Location = New System.Drawing.Point(12, 206)
        Me.LabelMidpoint.Name = "LabelMidpoint"
        Me.LabelMidpoint.TabIndex = 24
        Me.LabelMidpoint.Text = "Midpoint"
        '
        'ButtonMidpoint
        '
        Me.ButtonMidpoint.Location = New System.Drawing.Point(140, 202)
        Me.ButtonMidpoint.Name = "ButtonMidpoint"
        Me.ButtonMidpoint.Size = New System.Drawing.Size(66, 23)
        Me.ButtonMidpoint.TabIndex = 25
        Me.ButtonMidpoint.UseVisualStyleBackColor = False
        '
        'LabelThirds
        '
        Me.LabelThirds.AutoSize = True
        Me.LabelThirds.Location = New System.Drawing.Point(12, 232)
        Me.LabelThirds.Name = "LabelThirds"
        Me.LabelThirds.TabIndex = 26
        Me.LabelThirds.Text = "Thirds"
        '
        'ButtonThirds
        '
        Me.ButtonThirds.Location = New System.Drawing.Point(140, 228)
        Me.ButtonThirds.Name = "ButtonThirds"
        Me.ButtonThirds.Size = New System.Drawing.Size(66, 23)
        Me.ButtonThirds.TabIndex = 27
        Me.ButtonThirds.UseVisualStyleBackColor = False
        '
        'LabelGolden
        '
        Me.LabelGolden.AutoSize = True
        Me.LabelGolden.Location = New System.Drawing.Point(12, 258)
        Me.LabelGolden.Name = "LabelGolden"
        Me.LabelGolden.TabIndex = 28
        Me.LabelGolden.Text = "Golden ratio"
        '
        'ButtonGolden
        '
        Me.ButtonGolden.Location = New System.Drawing.Point(140, 254)
        Me.ButtonGolden.Name = "ButtonGolden"
        Me.ButtonGolden.Size = New System.Drawing.Size(66, 23)
        Me.ButtonGolden.TabIndex = 29
        Me.ButtonGolden.UseVisualStyleBackColor = False
        '
        'LabelTransparency
        '
        Me.LabelTransparency.AutoSize = True
        Me.LabelTransparency.Location = New System.Drawing.Point(12, 284)
        Me.LabelTransparency.Name = "LabelTransparency"
        Me.LabelTransparency.TabIndex = 30
        Me.LabelTransparency.Text = "Transparency"
        '
        'ButtonTransparency
        '
        Me.ButtonTransparency.Location = New System.Drawing.Point(140, 280)
        Me.ButtonTransparency.Name = "ButtonTransparency"
        Me.ButtonTransparency.Size = New System.Drawing.Size(66, 23)
        Me.ButtonTransparency.TabIndex = 31
        Me.ButtonTransparency.UseVisualStyleBackColor = False
        '
        'LabelOpacity
        '
        Me.LabelOpacity.AutoSize = True
        Me.LabelOpacity.Location = New System.Drawing.Point(12, 310)
        Me.LabelOpacity.Name = "LabelOpacity"
        Me.LabelOpacity.TabIndex = 32
        Me.LabelOpacity.Text = "Opacity"
        '
        'NumericOpacity
        '
        Me.NumericOpacity.DecimalPlaces = 2
        Me.NumericOpacity.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        Me.NumericOpacity.Location = New System.Drawing.Point(140, 307)
        Me.NumericOpacity.Maximum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericOpacity.Minimum = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.NumericOpacity.Name = "NumericOpacity"
        Me.NumericOpacity.Size = New System.Drawing.Size(66, 20)
        Me.NumericOpacity.TabIndex = 33
        '
        'CheckTiled
        '
        Me.CheckTiled.AutoSize = True
        Me.CheckTiled.Location = New System.Drawing.Point(12, 335)
        Me.CheckTiled.Name = "CheckTiled"
        Me.CheckTiled.TabIndex = 34
        Me.CheckTiled.Text = "Tile background"
        '
        'ButtonBackground
        '
        Me.ButtonBackground.Location = New System.Drawing.Point(12, 362)
        Me.ButtonBackground.Name = "ButtonBackground"
        Me.ButtonBackground.Size = New System.Drawing.Size(110, 23)
        Me.ButtonBackground.TabIndex = 35
        Me.ButtonBackground.Text = "Background..."
        '
        'PictureBackground
        '
        Me.PictureBackground.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBackground.Location = New System.Drawing.Point(140, 362)
        Me.PictureBackground.Name = "PictureBackground"
        Me.PictureBackground.Size = New System.Drawing.Size(66, 32)
        Me.PictureBackground.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'ButtonNextSkin
        '
        Me.ButtonNextSkin.Location = New System.Drawing.Point(12, 405)
        Me.ButtonNextSkin.Name = "ButtonNextSkin"
        Me.ButtonNextSkin.Size = New System.Drawing.Size(94, 23)
        Me.ButtonNextSkin.TabIndex = 37
        Me.ButtonNextSkin.Text = "Next skin"
        '
        'ButtonDeleteSkin
        '
        Me.ButtonDeleteSkin.Location = New System.Drawing.Point(112, 405)
        Me.ButtonDeleteSkin.Name = "ButtonDeleteSkin"
        Me.ButtonDeleteSkin.Size = New System.Drawing.Size(94, 23)
        Me.ButtonDeleteSkin.TabIndex = 38
        Me.ButtonDeleteSkin.Text = "Delete skin"
        '
        'ButtonOK
        '
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOK.Location = New System.Drawing.Point(306, 466)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOK.TabIndex = 39
        Me.ButtonOK.Text = "OK"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(387, 466)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.TabIndex = 40
        Me.ButtonCancel.Text = "Cancel"
        '
        'SettingsForm
        '
        Me.AcceptButton = Me.ButtonOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(940, 501)
        Me.Controls.Add(Me.GroupRuler)
        Me.Controls.Add(Me.GroupSkin)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ButtonCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SettingsForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Settings"
        CType(Me.NumericBump, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericScale, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericOpacity, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBackground, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupRuler.ResumeLayout(False)
        Me.GroupRuler.PerformLayout()
        Me.GroupSkin.ResumeLayout(False)
        Me.GroupSkin.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
