Friend Module KeyInput

    Friend Sub SendKeystrokes(ByVal text As String)
        SendKeys.SendWait(text)
    End Sub

End Module
