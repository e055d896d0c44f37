Partial Public NotInheritable Class AboutForm

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub AboutForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Location = SkinManager.Origin
    End Sub

    Private Sub AboutForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        SkinManager.IsExitConfirmed = (Me.DialogResult = System.Windows.Forms.DialogResult.Yes)
    End Sub

End Class
