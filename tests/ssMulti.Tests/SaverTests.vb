''' <summary>
''' Exercises clsSSList and clsSSInfo. The first test checks which .scr files are found along PATH.
''' The second checks that a saver is launched with the expected command-line options and that Close
''' ends it.
''' </summary>
Public Class SaverTests

    <Fact>
    Public Sub TheScrFilesOfEachPathFolderAreListed()
        Dim dir1 As String = NewTempDir()
        Dim dir2 As String = NewTempDir()
        File.WriteAllText(Path.Combine(dir1, "beta.scr"), "")
        File.WriteAllText(Path.Combine(dir1, "notes.txt"), "")
        File.WriteAllText(Path.Combine(dir2, "alpha.scr"), "")
        Dim old As String = Environment.GetEnvironmentVariable("PATH")
        ' The missing middle folder must be skipped without error. The order follows PATH rather
        ' than the alphabet, so beta comes before alpha, and notes.txt is ignored.
        Environment.SetEnvironmentVariable("PATH", String.Join(Path.PathSeparator, {dir1, "/no/such/folder", dir2}))
        Try
            Dim ssList As New clsSSList
            ssList.GetScreenSavers()
            Assert.Equal({"beta", "alpha"}, ssList.List.Select(Function(s) s.ToString()))
            Assert.Equal({Path.Combine(dir1, "beta.scr"), Path.Combine(dir2, "alpha.scr")}, ssList.List.Select(Function(s) s.FilePath))
        Finally
            Environment.SetEnvironmentVariable("PATH", old)
        End Try
    End Sub

    <Theory>
    <InlineData("Preview", "/p 4242")>
    <InlineData("Config", "/c:4242")>
    <InlineData("ScreenSaver", "/s")>
    Public Sub ASaverStartsWithWindowsOptionsAndEndsWhenClosed(method As String, options As String)
        Dim ss As clsSSInfo = FakeSaver(NewTempDir(), "fake")
        Assert.False(ss.IsWindow())
        ' Closing a saver that was never started must do nothing harmful.
        ss.Close(1)
        Select Case method
            Case "Preview"
                ss.Preview(New IntPtr(4242))
            Case "Config"
                ss.Config(New IntPtr(4242))
            Case "ScreenSaver"
                ss.ScreenSaver()
        End Select
        ' ArgsOf waits for the script to write its arguments, because the launch does not block.
        Assert.Equal(options, ArgsOf(ss))
        Assert.True(ss.IsWindow())
        ss.Close(1)
        Assert.False(ss.IsWindow())
    End Sub

End Class
