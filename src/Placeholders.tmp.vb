Friend Class AboutForm
    Inherits Form
End Class
Friend Class ProgressForm
    Inherits Form
End Class
Friend Class RegionSelectDialog
    Inherits Form
End Class
Friend Class SettingsForm
    Inherits Form
End Class
Friend Module KeyInput
    Friend Sub WriteLogEntry(ByVal text As String)
    End Sub
End Module
Partial Class OverlayForm
    Private Sub RepaintOverlay()
    End Sub
End Class
