''' <summary>
''' The backdrop form's settings, answered from the program's own state: the current skin.
''' </summary>
Friend Module BackdropSettings

    Friend ReadOnly Property Ghost_TaskBarOpacity As Double
        Get
            Return SkinManager.CurrentSkin.Opacity
        End Get
    End Property

    Friend ReadOnly Property Ghost_SteadOfImage As Boolean
        Get
            Return SkinManager.CurrentSkin.Tiled
        End Get
    End Property

    Friend ReadOnly Property Ghost_ImageFile As String
        Get
            Return SkinManager.CurrentSkin.BackgroundImageFileName
        End Get
    End Property

    Friend ReadOnly Property Ghost_GhostImage As Image
        Get
            Return If(SkinManager.IsTracking, SkinManager.CurrentSkin.HorizontalImage, SkinManager.CurrentSkin.VerticalImage)
        End Get
    End Property

End Module
