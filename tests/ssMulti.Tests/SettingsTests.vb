''' <summary>
''' Round-trips a clsConfig through clsXmlFile and checks the failure paths. Non-default values are
''' saved (EveryDisplay False, Index -1, six regions and two savers) so the reload proves each is
''' really stored, including saver order. The second test checks that a failed Load leaves Item
''' untouched and that Save reports failure when its folder cannot be created.
''' </summary>
Public Class SettingsTests

    <Fact>
    Public Sub SavedSettingsLoadBackWithTheSameDisplaysDivisionsAndSavers()
        ' The ssMulti folder does not exist yet, so Save must create it.
        Dim pth As String = Path.Combine(NewTempDir(), "ssMulti", "user.config")
        Dim file As New clsXmlFile(Of clsConfig)(pth)
        file.Item = New clsConfig With {.EveryDisplay = False}
        Dim info As New clsDisplayInfo With {.Index = -1, .Divide = DIVIDE_SCREEN_MODE.SIX, .Saver = New clsSSList}
        info.Saver.List.Add(New clsSSInfo With {.FilePath = "/savers/galaxy.scr", .Name = "galaxy"})
        info.Saver.List.Add(New clsSSInfo With {.FilePath = "/savers/deco.scr", .Name = "deco"})
        file.Item.DisplayList.Add(info)
        Assert.True(file.Save())

        Dim loaded As New clsXmlFile(Of clsConfig)(pth)
        Assert.True(loaded.Load())
        Assert.False(loaded.Item.EveryDisplay)
        Dim d As clsDisplayInfo = loaded.Item.DisplayList.Single()
        Assert.Equal(-1, d.Index)
        Assert.Equal(DIVIDE_SCREEN_MODE.SIX, d.Divide)
        Assert.Equal({"galaxy", "deco"}, d.Saver.List.Select(Function(s) s.Name))
        Assert.Equal({"/savers/galaxy.scr", "/savers/deco.scr"}, d.Saver.List.Select(Function(s) s.FilePath))
    End Sub

    <Fact>
    Public Sub LoadKeepsTheItemAndSaveFailsWhenTheFileCannotBeUsed()
        Dim dir As String = NewTempDir()
        Dim notXml As String = Path.Combine(dir, "broken.config")
        File.WriteAllText(notXml, "not a settings file")
        ' Covers both a missing file and one that is not XML; in each case Load returns False and
        ' Item stays the same object.
        For Each pth As String In {Path.Combine(dir, "missing.config"), notXml}
            Dim file As New clsXmlFile(Of clsConfig)(pth)
            Dim item As New clsConfig
            file.Item = item
            Assert.False(file.Load())
            Assert.Same(item, file.Item)
        Next

        ' Its folder cannot be made where a file already stands.
        Dim blocked As New clsXmlFile(Of clsConfig)(Path.Combine(notXml, "user.config"))
        blocked.Item = New clsConfig
        ' CreateDirectory fails because broken.config is a file, so Save returns False.
        Assert.False(blocked.Save())
    End Sub

End Class
