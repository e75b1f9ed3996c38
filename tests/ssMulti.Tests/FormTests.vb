''' <summary>
''' The forms as Main joins them, run with the stand-ins of stubs/ on an X display.
''' </summary>
Public Class FormTests

    ''' <summary>
    ''' Builds a clsSSList holding the given savers in argument order; called with no arguments it
    ''' gives an empty list.
    ''' </summary>
    Private Shared Function SaverList(ParamArray savers() As clsSSInfo) As clsSSList
        Dim ssList As New clsSSList
        ssList.List.AddRange(savers)
        Return ssList
    End Function

    ''' <summary>Runs dialog with a timer that closes every other open form, and returns their titles.</summary>
    Private Shared Function CloseOthersWhile(dialog As Form, action As Action) As List(Of String)
        Dim titles As New List(Of String)
        ' The timer ticks only while a message loop pumps, so it acts during action, for example a
        ' message box or a modal run. Each tick records and closes every open form except dialog.
        Using t As New Timer With {.Interval = 200}
            AddHandler t.Tick, Sub()
                                   ' ToArray takes a snapshot because closing a form changes
                                   ' Application.OpenForms during the loop.
                                   For Each frm As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                       If frm IsNot dialog Then
                                           titles.Add(frm.Text)
                                           frm.Close()
                                       End If
                                   Next
                               End Sub
            t.Start()
            action()
        End Using
        Return titles
    End Function

    <Fact>
    Public Sub TheSettingsDialogSavesWhatItsControlsHold()
        Dim dir As String = NewTempDir()
        FakeSaver(dir, "alpha")
        FakeSaver(dir, "beta")
        Dim old As String = Environment.GetEnvironmentVariable("PATH")
        ' PATH points only at dir while the form is being shown and is restored right after, so
        ' the alpha and beta assertions depend on the saver list being read from PATH during Show.
        Environment.SetEnvironmentVariable("PATH", dir)
        Dim pth As String = UseSettings(New clsConfig)
        Dim f As New frmConfig
        Try
            f.Show()
        Finally
            Environment.SetEnvironmentVariable("PATH", old)
        End Try
        ' With EveryDisplay left True and one screen, the first tab's first control is expected to
        ' be the ucConfig for display 0.
        Dim uc As ucConfig = CType(f.tabctrlDisplays.TabPages(0).Controls(0), ucConfig)
        uc.cboScreens.SelectedItem = DIVIDE_SCREEN_MODE.FOUR
        ' Picks the first two listed savers, which are alpha then beta in PATH order, and adds
        ' them to the region list.
        uc.lstAll.SetSelected(0, True)
        uc.lstAll.SetSelected(1, True)
        uc.cmdAdd.PerformClick()
        ' OK is expected to write through gSetting and close the form; the file is then read back
        ' with a fresh clsXmlFile.
        f.cmdOk.PerformClick()

        Assert.True(f.IsDisposed)
        Dim saved As New clsXmlFile(Of clsConfig)(pth)
        Assert.True(saved.Load())
        Assert.True(saved.Item.EveryDisplay)
        Dim d As clsDisplayInfo = saved.Item.DisplayList.Single()
        Assert.Equal(0, d.Index)
        Assert.Equal(DIVIDE_SCREEN_MODE.FOUR, d.Divide)
        Assert.Equal({"alpha", "beta"}, d.Saver.List.Select(Function(s) s.Name))
    End Sub

    <Fact>
    Public Sub TheSettingsDialogStaysOpenAndSavesNothingWithoutADivision()
        Dim pth As String = UseSettings(New clsConfig)
        Dim f As New frmConfig
        f.Show()
        ' No division was chosen, so OK should raise a message box titled "エラー". The timer closes
        ' it and records that it was the only other window.
        Dim titles As List(Of String) = CloseOthersWhile(f, Sub() f.cmdOk.PerformClick())
        Assert.Equal({"エラー"}, titles)
        Assert.False(f.IsDisposed)
        ' The settings file must not exist, proving nothing was saved.
        Assert.False(File.Exists(pth))
        f.Close()
    End Sub

    <Fact>
    Public Sub TheSaverOrderCanBeChangedAndEntriesDeleted()
        Dim dir As String = NewTempDir()
        Dim uc As New ucConfig
        Using host As New Form
            host.Controls.Add(uc)
            host.Show()
            uc.List = SaverList(FakeSaver(dir, "A"), FakeSaver(dir, "B"), FakeSaver(dir, "C"))
            ' Clears any earlier selection first so exactly one row is selected before each button
            ' press.
            Dim pick = Sub(i As Integer)
                           uc.lstScreens.ClearSelected()
                           uc.lstScreens.SetSelected(i, True)
                       End Sub
            pick(2)
            ' Moving up swaps index 2 with index 1: A,B,C becomes A,C,B. Moving down from index 0
            ' then gives C,A,B.
            uc.cmdUp.PerformClick()
            Assert.Equal({"A", "C", "B"}, uc.List.List.Select(Function(s) s.Name))
            pick(0)
            uc.cmdDown.PerformClick()
            Assert.Equal({"C", "A", "B"}, uc.List.List.Select(Function(s) s.Name))
            pick(0)
            ' Up at the top and down at the bottom must leave C,A,B unchanged.
            uc.cmdUp.PerformClick()
            pick(2)
            uc.cmdDown.PerformClick()
            Assert.Equal({"C", "A", "B"}, uc.List.List.Select(Function(s) s.Name))
            pick(1)
            ' Deleting index 1 removes A, leaving C,B.
            uc.cmdDelete.PerformClick()
            Assert.Equal({"C", "B"}, uc.List.List.Select(Function(s) s.Name))
        End Using
    End Sub

    <Fact>
    Public Sub TheDivisionListNamesEachSplitAndZeroIsNoSelection()
        Dim uc As New ucConfig
        ' Reads each item's display text through GetItemText, so the labels are checked in the
        ' order the items were added.
        Assert.Equal({"分割しない", "2分割", "4分割", "6分割", "9分割", "13分割", "16分割"},
                     uc.cboScreens.Items.Cast(Of Object).Select(Function(i) uc.cboScreens.GetItemText(i)))
        uc.Divide = DIVIDE_SCREEN_MODE.SIX
        Assert.Equal(DIVIDE_SCREEN_MODE.SIX, uc.Divide)
        ' ZERO has no entry. Setting it must clear the selection, and reading with nothing
        ' selected must give ZERO back.
        uc.Divide = DIVIDE_SCREEN_MODE.ZERO
        Assert.Null(uc.cboScreens.SelectedItem)
        Assert.Equal(DIVIDE_SCREEN_MODE.ZERO, uc.Divide)
    End Sub

    <Fact>
    Public Sub TheScreenSaverRunsASaverInEachRegionAndClosesWhenTheMouseMoves()
        Dim dir As String = NewTempDir()
        Dim savers() As clsSSInfo = Enumerable.Range(0, 4).Select(Function(i) FakeSaver(dir, "s" & i)).ToArray()
        Dim cnf As New clsConfig
        ' An entry for a second screen, listed first, must not take the first screen's box.
        cnf.DisplayList.Add(New clsDisplayInfo With {.Index = 1, .Divide = DIVIDE_SCREEN_MODE.ONE, .Saver = SaverList()})
        ' Display 0 is split into four regions with one saver each.
        cnf.DisplayList.Add(New clsDisplayInfo With {.Index = 0, .Divide = DIVIDE_SCREEN_MODE.FOUR, .Saver = SaverList(savers)})
        UseSettings(cnf)
        Dim f As New frmMulti
        Dim regions(3) As Rectangle
        Dim hwnds(3) As String
        Dim running As Boolean
        ' Shown fires once the region boxes exist. Each box's Tag holds its region number 0 to 3,
        ' which indexes the recorded bounds and window handles.
        AddHandler f.Shown, Sub()
                                For Each box As Control In f.Controls(0).Controls
                                    regions(CInt(box.Tag)) = box.Bounds
                                    hwnds(CInt(box.Tag)) = box.Handle.ToString()
                                Next
                                ' Every saver process must already have a window while the screen
                                ' saver is showing.
                                running = savers.All(Function(s) s.IsWindow())
                                ' Process.Start does not wait, so the mouse moves arrive while
                                ' ScreenSaver is still running its loop.
                                Process.Start("xdotool", "mousemove 10 10 sleep 0.5 mousemove 20 20 sleep 1 mousemove 10 10 sleep 2 mousemove 20 20")
                            End Sub
        ' Returns only after the form has closed, which the IsDisposed assertion below confirms.
        f.ScreenSaver()

        Dim scr As Rectangle = Screen.AllScreens(0).Bounds
        ' Expected quarters of the first screen. For a 1920x1080 screen, w=960 and h=540, giving
        ' boxes at (0,0), (960,0), (0,540) and (960,540), each 960x540. Integer division drops an
        ' odd pixel.
        Dim w As Integer = scr.Width \ 2
        Dim h As Integer = scr.Height \ 2
        Assert.Equal({New Rectangle(0, 0, w, h), New Rectangle(w, 0, w, h), New Rectangle(0, h, w, h), New Rectangle(w, h, w, h)}, regions)
        Assert.True(running)
        ' Saver i must have been started as "/p <handle of box i>", so each saver previews inside
        ' its own region.
        Assert.Equal(hwnds.Select(Function(hwnd) "/p " & hwnd), savers.Select(Function(s) ArgsOf(s)))
        Assert.True(f.IsDisposed)
        ' Closing the form must also end every saver process.
        Assert.DoesNotContain(savers, Function(s) s.IsWindow())
    End Sub

    <Fact>
    Public Sub ThePreviewShowsTheDescriptionInsideTheGivenWindow()
        UseSettings(New clsConfig)
        Using host As New Form With {.FormBorderStyle = FormBorderStyle.None, .ClientSize = New Size(320, 200)}
            host.Show()
            Dim size As Size
            Dim titles As List(Of String) = CloseOthersWhile(host, Sub()
                                                                       ' Records the client size of the first open
                                                                       ' frmPreview on each idle pass; FirstOrDefault gives
                                                                       ' Size.Empty when none is open. Preview runs until
                                                                       ' the timer closes the preview form, which must be
                                                                       ' the only other window.
                                                                       AddHandler Application.Idle, Sub() size = Application.OpenForms.OfType(Of frmPreview).Select(Function(p) p.ClientSize).FirstOrDefault()
                                                                       Call New frmMulti().Preview(host.Handle)
                                                                   End Sub)
            Assert.Single(titles)
            Assert.Equal(host.ClientSize, size)
        End Using
    End Sub

    <Fact>
    Public Sub TheMouseHookReportsButtonsAndTheWheelUntilItQuits()
        ' GetInstance is shared, so the handlers are removed in Finally to keep later tests from
        ' receiving events.
        Dim hook As LLMouseHook = LLMouseHook.GetInstance()
        Dim seen As New Concurrent.ConcurrentQueue(Of String)
        Dim down As MouseEventHandler = Sub(s, e) seen.Enqueue("down " & e.Button.ToString())
        Dim up As MouseEventHandler = Sub(s, e) seen.Enqueue("up " & e.Button.ToString())
        Dim wheel As MouseEventHandler = Sub(s, e) seen.Enqueue("wheel " & e.Delta)
        AddHandler hook.MouseDown, down
        AddHandler hook.MouseUp, up
        AddHandler hook.MouseWheel, wheel
        Try
            hook.Start()
            ' Gives the hook time to start before input is sent.
            Threading.Thread.Sleep(1000)
            ' In X, button 3 is the right button, while 4 and 5 are wheel up and down; they should
            ' arrive as +120 and -120.
            Run("xdotool", "click 3 click 4 click 5")
            WaitFor(Function() seen.Count >= 4)
            hook.Quit()
            Threading.Thread.Sleep(300)
            ' A click after Quit must not be reported. The sleeps give any late event time to
            ' arrive, so the exact-sequence assertion would catch it.
            Run("xdotool", "click 1")
            Threading.Thread.Sleep(300)
            Assert.Equal({"down Right", "up Right", "wheel 120", "wheel -120"}, seen)
        Finally
            RemoveHandler hook.MouseDown, down
            RemoveHandler hook.MouseUp, up
            RemoveHandler hook.MouseWheel, wheel
        End Try
    End Sub

End Class
