''' <summary>
''' The program started as a user starts it, in its own process: switches, the exit signal file
''' and the exit that saves the settings. xdotool types what the user would.
''' </summary>
Public Class ProcessTests
    Implements IDisposable

    Private ReadOnly Home As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())).FullName
    Private ReadOnly Temp As String = IO.Directory.CreateDirectory(IO.Path.Combine(Home, "tmp")).FullName & "/"
    Private Program As Process

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Program.HasExited Then Program.Kill()
    End Sub

    ''' <summary>
    ''' Starts the program and closes the error box of its start, once the skins are written.
    ''' </summary>
    Private Sub Launch(ByVal switches As String)
        Dim start As New ProcessStartInfo("mono", """" & GetType(RulerForm).Assembly.Location & """ " & switches) With {.UseShellExecute = False}
        start.EnvironmentVariables("HOME") = Home
        start.EnvironmentVariables("TMPDIR") = Temp
        Program = Process.Start(start)
        Dim deadline As Date = Now.AddSeconds(30)
        Do Until IO.Directory.GetFiles(Home, "*-1266727585-1266727529").Length > 0 OrElse Now > deadline
            Threading.Thread.Sleep(200)
        Loop
        Threading.Thread.Sleep(1500)
        Type("mousemove 640 400 key Return")
        Threading.Thread.Sleep(1500)
    End Sub

    Private Shared Sub Type(ByVal keys As String)
        Process.Start("xdotool", keys).WaitForExit()
    End Sub

    Private Function Saved(ByVal name As String) As String
        Dim config As String = IO.Directory.GetFiles(Home, "user.config", IO.SearchOption.AllDirectories).Single()
        Return XDocument.Load(config).Descendants("setting").Single(Function(s) s.Attribute("name").Value = name).Value.Trim()
    End Function

    <Fact>
    Public Sub TheVerticalSwitchHoldsUntilTheExitSignalSavesIt()
        Launch("-1266727376")
        IO.File.WriteAllText(Temp & "-1266727512", "")
        Assert.True(Program.WaitForExit(20000))
        Assert.Equal("False", Saved("Horizontal"))
    End Sub

    <Fact>
    Public Sub TheExitSwitchEndsTheProgramWithoutAnError()
        Launch("-1266727354")
        Assert.True(Program.WaitForExit(20000))
        Assert.Equal(0, Program.ExitCode)
    End Sub

    <Fact>
    Public Sub ConfirmingTheExitQuestionSavesWhereTheRulerWas()
        Launch("")
        Type("key Right")
        Threading.Thread.Sleep(500)
        Type("key Escape")
        Threading.Thread.Sleep(1500)
        ' The question opens at the ruler, at its saved place 300, 200.
        Type("mousemove 340 240 key Return")
        Assert.True(Program.WaitForExit(20000))
        Assert.Equal("301", Saved("LocationX"))
    End Sub

End Class
