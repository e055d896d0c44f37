<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class StartTests

    <Fact>
    Public Sub FirstStartSavesTheFourSkinsAndShowsTheRuler()
        Dim boxes As Integer = Ui.Boxes.Count
        Dim ruler As RulerForm = Ui.StartRuler()
        Try
            For Each name As String In {"-1266725726", "-1266727677", "-1266727576", "-1266727585"}
                Assert.True(IO.File.Exists(SkinManager.SkinDirectory & "-1266727466" & name & "-1266727529"), name)
            Next
            ' The skin files can't be listed under the hidden pattern: one error box, then the ruler.
            Assert.Equal(boxes + 1, Ui.Boxes.Count)
            Ui.Run(Sub()
                       Assert.True(ruler.Visible AndAlso ruler.RulerPanel.Visible)
                       Assert.Equal(New Size(Screen.PrimaryScreen.WorkingArea.Width \ 2, 100), ruler.RulerPanel.Size)
                       Assert.Equal("-1266725726", SkinManager.CurrentSkin.SkinName)
                   End Sub)
        Finally
            Ui.Close(ruler)
        End Try
    End Sub

End Class
