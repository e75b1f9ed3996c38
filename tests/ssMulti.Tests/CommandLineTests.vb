''' <summary>
''' Checks how ssMain.MainProc turns a command line into screen saver, preview, test or settings
''' mode. It uses a recording ssBase subclass and a form that closes itself as soon as it is shown,
''' so no window stays open. Accepted lines must return 0 and run exactly one part. Rejected lines
''' must return 255 and run nothing. The last test starts the built assembly under mono with
''' XDG_DATA_HOME pointed at a fresh temporary folder and checks the process exit code.
''' </summary>
Public Class CommandLineTests

    ''' <summary>Records which mode the command line ran.</summary>
    Private Class RecordingSaver
        Inherits ssBase
        Public Ran As String = ""
        Public Overrides Sub ScreenSaver()
            Ran = "s"
        End Sub
        Public Overrides Sub Preview(h As IntPtr)
            Ran = "p" & h.ToString()
        End Sub
        Public Overrides Sub Test()
            Ran = "t"
        End Sub
    End Class

    ''' <summary>A settings dialog that closes as soon as it is shown.</summary>
    Private Class ClosingDialog
        Inherits Form
        Public WasShown As Boolean
        Protected Overrides Sub OnShown(e As EventArgs)
            MyBase.OnShown(e)
            WasShown = True
            Close()
        End Sub
    End Class

    Private Shared Function Args(cmd As String) As String()
        ' Empty entries are removed so an empty string gives zero arguments, which is the settings
        ' case.
        Return cmd.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    <Theory>
    <InlineData("/S", "s")>
    <InlineData("/p 4242", "p4242")>
    <InlineData("/P:4242", "p4242")>
    <InlineData("/t", "t")>
    Public Sub EachModeRunsItsPartOfTheScreenSaver(cmd As String, ran As String)
        Dim ss As New RecordingSaver
        Dim cnf As New ClosingDialog
        Assert.Equal(0, New ssMain(ss, cnf).MainProc(Args(cmd).Length, Args(cmd)))
        Assert.Equal(ran, ss.Ran)
        Assert.False(cnf.WasShown)
    End Sub

    <Theory>
    <InlineData("")>
    <InlineData("/C")>
    <InlineData("/c:4242")>
    Public Sub ConfigModeShowsTheSettingsDialog(cmd As String)
        Dim ss As New RecordingSaver
        Dim cnf As New ClosingDialog
        Assert.Equal(0, New ssMain(ss, cnf).MainProc(Args(cmd).Length, Args(cmd)))
        Assert.True(cnf.WasShown)
        Assert.Equal("", ss.Ran)
    End Sub

    <Theory>
    <InlineData("/x")>
    <InlineData("/p")>
    <InlineData("/p:abc")>
    <InlineData("/c:")>
    <InlineData("/sx")>
    Public Sub ARejectedCommandLineReturns255AndRunsNothing(cmd As String)
        Dim ss As New RecordingSaver
        Dim cnf As New ClosingDialog
        Assert.Equal(255, New ssMain(ss, cnf).MainProc(Args(cmd).Length, Args(cmd)))
        Assert.Equal("", ss.Ran)
        Assert.False(cnf.WasShown)
    End Sub

    <Fact>
    Public Sub TheProgramExitsWith255OnARejectedCommandLine()
        ' The quotes keep an assembly path containing spaces as a single argument.
        Dim psi As New ProcessStartInfo("mono", """" & GetType(ssMain).Assembly.Location & """ /x")
        psi.UseShellExecute = False
        ' Main reads its settings from here, not from the user's own.
        psi.EnvironmentVariables("XDG_DATA_HOME") = NewTempDir()
        Using p As Process = Process.Start(psi)
            ' Waits at most a minute; WaitForExit returns False and the test fails if the process
            ' is still running.
            Assert.True(p.WaitForExit(60000))
            Assert.Equal(255, p.ExitCode)
        End Using
    End Sub

End Class
