Friend Module KeyInput

    Friend Sub WriteLogEntry(ByVal text As String)
        SendKeys.SendWait(text)
    End Sub

End Module
