Partial Public NotInheritable Class SettingsForm

    Dim OriginalSkin As SkinManager.SkinSettings

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub SettingsForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Location = SkinManager.Origin
        Me.Size = SkinManager.ScaleSize(New Size(SkinManager.DefaultWidth, SkinManager.DefaultHeight))
        OriginalSkin = SkinManager.CurrentSkin

        CheckHelp.Checked = SkinManager.IsHelpShown
        CheckFence.Checked = SkinManager.IsFencedOnScreen
        CheckAutoExpand.Checked = SkinManager.IsAutoExpand
        CheckShowLength.Checked = SkinManager.IsLengthShown
        CheckStartup.Checked = SkinManager.IsQuickStartup
        CheckConfirm.Checked = My.Settings.ConfirmOnExit
        NumericBump.Value = SkinManager.BumpStep
        NumericScale.Value = SkinManager.ScaleFactor

        With SkinManager.CurrentSkin
            LabelSkinName.Text = .SkinName
            CheckSkinEnabled.Checked = .SkinEnabled
            ButtonBoxes.BackColor = .LineBoxesColour
            ButtonTicks.BackColor = .LineTicksAndSidesColour
            ButtonNumbers.BackColor = .NumbersColour
            ButtonLength.BackColor = .LineLengthColour
            ButtonMeasuring.BackColor = .LineMeasuringColour
            ButtonMidpoint.BackColor = .LineMidpointColour
            ButtonThirds.BackColor = .LineThirdsColour
            ButtonGolden.BackColor = .LineGoldenRatioColour
            ButtonTransparency.BackColor = .TransparencyColour
            NumericOpacity.Value = .Opacity
            CheckTiled.Checked = .Tiled
        End With

        ButtonNextSkin.Enabled = SkinManager.SkinNames IsNot Nothing AndAlso SkinManager.SkinNames.Length > 1
        ButtonDeleteSkin.Enabled = ButtonNextSkin.Enabled
    End Sub

    Private Sub SettingsForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        My.Forms.OverlayForm.StartPosition = FormStartPosition.Manual
        PlacePreview()
        My.Forms.OverlayForm.Show(Me)
        ShowPreview()
    End Sub

    Private Sub SettingsForm_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
        PlacePreview()
    End Sub

    Private Sub PlacePreview()
        My.Forms.OverlayForm.Location = Me.PointToScreen(New Point(Me.ClientSize.Width \ 2, 0))
    End Sub

    Private Sub ShowPreview()
        PictureBackground.Image = SkinManager.ApplyOpacity(SkinManager.CurrentSkin.HorizontalBackground, SkinManager.CurrentSkin.Opacity)
        My.Forms.OverlayForm.Width += 1
        My.Forms.OverlayForm.Width -= 1
    End Sub

    Private Sub ColourButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonBoxes.Click, ButtonTicks.Click, ButtonNumbers.Click, ButtonLength.Click, ButtonMeasuring.Click, ButtonMidpoint.Click, ButtonThirds.Click, ButtonGolden.Click
        Dim button As Button = CType(sender, Button)
        Using dialog As New ColorDialog
            dialog.FullOpen = True
            dialog.Color = button.BackColor
            If My.Settings.CustomColours <> "" Then
                dialog.CustomColors = My.Settings.CustomColours.Split(","c).Select(Function(s) CInt(s)).ToArray()
            End If
            If dialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                button.BackColor = dialog.Color
            End If
            My.Settings.CustomColours = String.Join(",", dialog.CustomColors)
        End Using

        With SkinManager.CurrentSkin
            .LineBoxesColour = ButtonBoxes.BackColor
            .LineTicksAndSidesColour = ButtonTicks.BackColor
            .NumbersColour = ButtonNumbers.BackColor
            .LineLengthColour = ButtonLength.BackColor
            .LineMeasuringColour = ButtonMeasuring.BackColor
            .LineMidpointColour = ButtonMidpoint.BackColor
            .LineThirdsColour = ButtonThirds.BackColor
            .LineGoldenRatioColour = ButtonGolden.BackColor
        End With
    End Sub

    Private Sub ButtonTransparency_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonTransparency.Click
        Dim capture As New Bitmap(160, 90)
        Using gr As Graphics = Graphics.FromImage(capture)
            gr.CopyFromScreen(Cursor.Position.X - 80, Cursor.Position.Y - 45, 0, 0, capture.Size)
        End Using
        Dim magnified As New Bitmap(480, 270)
        Using gr As Graphics = Graphics.FromImage(magnified)
            gr.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
            gr.PixelOffsetMode = Drawing2D.PixelOffsetMode.Half
            gr.DrawImage(capture, 0, 0, magnified.Width, magnified.Height)
        End Using

        SkinManager.MouseOffset = Cursor.Position
        SkinManager.CurrentSkin.MagnifierImage = magnified
        Using p As New PixelPickerForm
            p.ShowDialog()
        End Using
        SkinManager.CurrentSkin.TransparencyColour = SkinManager.CurrentSkin.PickedColour
        ButtonTransparency.BackColor = SkinManager.CurrentSkin.TransparencyColour
    End Sub

    Private Sub NumericOpacity_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericOpacity.ValueChanged
        ' The designer's minimum changes the value before the dialog is loaded: that is no edit.
        If Not Me.IsHandleCreated Then Exit Sub
        SkinManager.CurrentSkin.Opacity = NumericOpacity.Value
        Me.BeginInvoke(New MethodInvoker(AddressOf ShowPreview))
    End Sub

    Private Sub CheckTiled_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckTiled.CheckedChanged
        SkinManager.CurrentSkin.Tiled = CheckTiled.Checked
        ShowPreview()
    End Sub

    Private Sub ButtonBackground_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonBackground.Click
        Using dialog As New OpenFileDialog
            dialog.InitialDirectory = My.Settings.LastDirectoryLocation
            dialog.Filter = "Images|*.bmp;*.gif;*.jpg;*.jpeg;*.png"
            If dialog.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
            My.Settings.LastDirectoryLocation = IO.Path.GetDirectoryName(dialog.FileName)
            SkinManager.CurrentSkin.HorizontalBackground = New Bitmap(dialog.FileName)
            SkinManager.CurrentSkin.VerticalBackground = New Bitmap(dialog.FileName)
            SkinManager.CurrentSkin.BackgroundImageFileName = IO.Path.GetFileName(dialog.FileName)
        End Using
        ShowPreview()
    End Sub

    Private Sub ButtonNextSkin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonNextSkin.Click
        SkinManager.CurrentSkin = OriginalSkin
        SkinManager.SelectNextSkin()
        SkinManager.IsResizing = True
        Me.Close()
    End Sub

    Private Sub ButtonDeleteSkin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonDeleteSkin.Click
        Dim name As String = SkinManager.CurrentSkin.SkinName
        SkinManager.SelectNextSkin()
        SkinManager.RemoveSkin(name)
        SkinManager.LoadSkinNames()
        SkinManager.ComputeAdjacentSkins()
        SkinManager.IsResizing = True
        Me.Close()
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        SkinManager.IsHelpShown = CheckHelp.Checked
        SkinManager.IsFencedOnScreen = CheckFence.Checked
        SkinManager.IsAutoExpand = CheckAutoExpand.Checked
        SkinManager.IsLengthShown = CheckShowLength.Checked
        SkinManager.IsQuickStartup = CheckStartup.Checked
        SkinManager.BumpStep = NumericBump.Value
        SkinManager.ScaleFactor = NumericScale.Value

        My.Settings.scale = SkinManager.ScaleFactor
        My.Settings.QuickStartup = SkinManager.IsQuickStartup
        My.Settings.ConfirmOnExit = CheckConfirm.Checked
        My.Settings.Save()

        SkinManager.CurrentSkin.SkinEnabled = CheckSkinEnabled.Checked
        SkinManager.SaveSkin(SkinManager.CurrentSkin.SkinName)
    End Sub

    Private Sub SettingsForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        SkinManager.IsMoving = False
        If Me.DialogResult <> System.Windows.Forms.DialogResult.OK AndAlso Not SkinManager.IsResizing Then
            SkinManager.CurrentSkin = OriginalSkin
        End If
    End Sub

End Class
