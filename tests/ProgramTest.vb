''' <summary>
''' Runs the built program three times against a local stub server, checking that each served
''' picture is saved to the working directory and reported, and that a missing picture makes the run
''' fail silently.
''' </summary>
Public Class ProgramTest
    <Fact>
    Sub SetsEachPictureOfTheDayAndKeepsTheLastOnAnError()
        Dim root = Path.GetFullPath(AppContext.BaseDirectory & "../../../../")
        Dim dir = Directory.CreateTempSubdirectory().FullName
        Dim served = Path.GetTempFileName()
        Dim saved = dir & "/PictureOfTheDay.jpg"
        Dim start = Function(file As String, args As String) Process.Start(
            New ProcessStartInfo(file, args) With {.WorkingDirectory = dir, .RedirectStandardOutput = True})
        Dim server = start("python3", $"{root}stubs/picture_server.py 0 {served}")
        Try
            ' Processes started afterwards inherit this variable, so the program's requests go
            ' through the stub, whose port is the first line it prints.
            Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:" & server.StandardOutput.ReadLine())
            For Each picture In {New Byte() {1, 2}, New Byte() {3}, Nothing}
                If picture Is Nothing Then File.Delete(served) Else File.WriteAllBytes(served, picture)
                Dim program = start("mono", root & "src/bin/Debug/net48/Project1.exe")
                program.WaitForExit()
                Assert.Equal(picture Is Nothing, program.ExitCode <> 0)
                Assert.Equal(If(picture Is Nothing, "", $"wallpaper: {saved}{vbLf}"), program.StandardOutput.ReadToEnd())
                ' On the failing third run, If falls back to {3}, so the second run's saved
                ' picture must be left unchanged.
                Assert.Equal(If(picture, {3}), File.ReadAllBytes(saved))
            Next
        Finally
            server.Kill()
            Directory.Delete(dir, True)
        End Try
    End Sub
End Class
