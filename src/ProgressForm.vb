Partial Public NotInheritable Class ProgressForm

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub ProgressForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Location = SkinManager.Origin
        NumericLength.Value = SkinManager.TargetLength
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        SkinManager.TargetLength = NumericLength.Value
    End Sub

End Class
