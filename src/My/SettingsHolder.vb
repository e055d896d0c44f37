Namespace My

    ''' <summary>
    ''' Gives My.Settings: the one MySettings instance.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module SettingsHolder

        Friend ReadOnly Property Settings() As Global.galvorix.My.MySettings
            Get
                Return Global.galvorix.My.MySettings.GetInstance()
            End Get
        End Property

    End Module

End Namespace
