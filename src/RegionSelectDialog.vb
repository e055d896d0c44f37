Partial Public NotInheritable Class RegionSelectDialog

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub RegionSelectDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Location = SkinManager.Origin
        ComboFactor.SelectedIndex = SkinManager.DrawMode - 1
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        SkinManager.DrawMode = ComboFactor.SelectedIndex + 1
    End Sub

End Class
