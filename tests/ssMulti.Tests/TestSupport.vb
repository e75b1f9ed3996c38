<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Temporary folders, fake screen savers and X input for the tests.
''' </summary>
Friend Module TestSupport

    Function NewTempDir() As String
        ' A new GUID-named folder on each call keeps tests from sharing files; the folders are not
        ' deleted afterwards.
        Dim dir As String = Path.Combine(Path.GetTempPath(), "ssMulti.Tests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    ''' <summary>A NAME.scr script that writes its options to NAME.scr.args and then stays running.</summary>
    Function FakeSaver(dir As String, name As String) As clsSSInfo
        Dim pth As String = Path.Combine(dir, name & ".scr")
        ' The script writes all its arguments to NAME.scr.args and then replaces itself with a
        ' 30-second sleep, so the process stays alive until it is closed.
        File.WriteAllText(pth, "#!/bin/sh" & vbLf & "echo ""$@"" > ""$0.args""" & vbLf & "exec sleep 30" & vbLf)
        ' The script needs execute permission to be launched directly.
        Run("chmod", "+x " & pth)
        Return New clsSSInfo With {.FilePath = pth, .Name = name}
    End Function

    Function ArgsOf(ss As clsSSInfo) As String
        ' The script runs asynchronously, so this waits for a non-empty args file. If it is still
        ' missing after the timeout, ReadAllText throws.
        WaitFor(Function() File.Exists(ss.FilePath & ".args") AndAlso File.ReadAllText(ss.FilePath & ".args") <> "")
        Return File.ReadAllText(ss.FilePath & ".args").Trim()
    End Function

    Sub WaitFor(cond As Func(Of Boolean))
        Dim sw As Stopwatch = Stopwatch.StartNew()
        ' Polls every 20 ms while pumping messages so forms and timers keep working. After 10
        ' seconds it returns silently and leaves the check to the caller.
        Do Until cond() OrElse sw.Elapsed.TotalSeconds > 10
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    Sub Run(cmd As String, args As String)
        Using p As Process = Process.Start(New ProcessStartInfo(cmd, args) With {.UseShellExecute = False})
            p.WaitForExit()
        End Using
    End Sub

    ''' <summary>Points mdlMain.gSetting at a temporary file holding cnf.</summary>
    Function UseSettings(cnf As clsConfig) As String
        Dim pth As String = Path.Combine(NewTempDir(), "user.config")
        ' Replaces the global settings file. Nothing is written until something calls Save, so the
        ' returned path may not exist yet.
        gSetting = New clsXmlFile(Of clsConfig)(pth)
        gSetting.Item = cnf
        Return pth
    End Function

End Module
