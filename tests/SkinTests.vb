''' <summary>
''' Skin files: saved, loaded back, enabled, chosen in turn and removed.
''' </summary>
Public Class SkinTests

    Public Sub New()
        SkinManager.InitializeLanguage()
        SkinManager.SkinDirectory = IO.Path.Combine(IO.Path.GetTempPath(), "skins")
        SkinManager.EnsureDirectoryExists(SkinManager.SkinDirectory)
    End Sub

    Private Shared Sub SaveAs(ByVal name As String, ByVal enabled As Boolean)
        SkinManager.CurrentSkin.SkinName = name
        SkinManager.ResetSkinDefaults()
        SkinManager.CurrentSkin.SkinEnabled = enabled
        SkinManager.SaveSkin(name)
    End Sub

    <Fact>
    Public Sub ASavedSkinLoadsBackWithItsColoursFlagsAndImages()
        SkinManager.CurrentSkin.SkinName = "own"
        SkinManager.ResetSkinDefaults()
        Dim image As New Bitmap(30, 10)
        image.SetPixel(4, 5, Color.FromArgb(255, 200, 10, 20))
        With SkinManager.CurrentSkin
            .LineMeasuringColour = Color.FromArgb(255, 1, 2, 3)
            .TransparencyColour = Color.FromArgb(255, 4, 5, 6)
            .Tiled = True
            .Opacity = 0.75F
            .HorizontalBackground = image
        End With
        SkinManager.SaveSkin("own")

        SkinManager.ResetSkinDefaults()
        Assert.True(SkinManager.LoadSkin("own"))
        With SkinManager.CurrentSkin
            Assert.Equal("own", .Name)
            Assert.Equal(Color.FromArgb(255, 1, 2, 3).ToArgb(), .MarkerColor.ToArgb())
            Assert.Equal(Color.FromArgb(255, 4, 5, 6).ToArgb(), .KeyColour.ToArgb())
            Assert.True(.TileBackground)
            Assert.Equal(0.75F, .OpacityLevel)
            Assert.Equal(New Size(30, 10), .HorizontalImage.Size)
            Assert.Equal(Color.FromArgb(255, 200, 10, 20).ToArgb(), CType(.HorizontalImage, Bitmap).GetPixel(4, 5).ToArgb())
        End With
        Assert.False(SkinManager.LoadSkin("none such"))
    End Sub

    <Fact>
    Public Sub NextAndPreviousSkipDisabledSkinsAndWrapAround()
        SaveAs("a", True)
        SaveAs("b", False)
        SaveAs("c", True)
        Assert.False(SkinManager.IsSkinEnabled("b"))
        SkinManager.SkinNames = {"a", "b", "c"}
        SkinManager.CurrentSkin.SkinName = "a"
        SkinManager.ComputeAdjacentSkins()
        Assert.Equal({"c", "c"}, {SkinManager.NextSkinName, SkinManager.PreviousSkinName})
        SkinManager.CurrentSkin.SkinName = "c"
        SkinManager.ComputeAdjacentSkins()
        Assert.Equal({"a", "a"}, {SkinManager.NextSkinName, SkinManager.PreviousSkinName})
        ' With none enabled the search ends on the current skin.
        SkinManager.SkinNames = {"b"}
        SkinManager.CurrentSkin.SkinName = "b"
        Assert.True(Threading.Tasks.Task.Run(AddressOf SkinManager.ComputeAdjacentSkins).Wait(5000))
        Assert.Equal({"b", "b"}, {SkinManager.NextSkinName, SkinManager.PreviousSkinName})
        ' The next skin of the settings dialog, when the folder lists no skin file.
        SkinManager.SelectNextSkin()
        Assert.Equal("b", SkinManager.NextSkinName)
        SkinManager.SkinNames = Nothing
    End Sub

    <Fact>
    Public Sub ARemovedSkinNoLongerLoads()
        SaveAs("gone", True)
        SkinManager.RemoveSkin("gone")
        Assert.False(SkinManager.LoadSkin("gone"))
    End Sub

    <Fact>
    Public Sub TheTransparencyGreyIsOneTheImageDoesNotUse()
        Dim image As New Bitmap(3, 1)
        Assert.Equal(Color.FromArgb(255, 1, 1, 1), SkinManager.FindUnusedGreyColour(image))
        image.SetPixel(0, 0, Color.FromArgb(255, 250, 250, 250))
        image.SetPixel(1, 0, Color.FromArgb(255, 2, 2, 2))
        Assert.Equal(Color.FromArgb(255, 3, 3, 3), SkinManager.FindUnusedGreyColour(image))
    End Sub

End Class
