<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class SettingsTests
    <Fact>
    Sub IniRoundTrip()
        Dim ini = Path.GetTempFileName()
        ' GetTempFileName creates an empty file, so the INI starts with no sections.
        Assert.True(INIFILES.WPPS(ini, "A", "x", 1.5))
        Assert.True(INIFILES.WPPS(ini, "B", "y", "texto"))
        Assert.Equal(1.5, INIFILES.GPPS(ini, "A", "x", 0.0))
        ' Section "b" and key "Y" find what was written as "B" and "y", so lookups ignore case. A
        ' missing key returns the given default.
        Assert.Equal("texto", INIFILES.GPPS(ini, "b", "Y", "d"))
        Assert.Equal("d", INIFILES.GPPS(ini, "B", "z", "d"))
        Assert.Equal({"x"}, INIFILES.IniGetKeys(ini, "A").ToArray())
        Assert.Equal({"A", "B"}, INIFILES.GetIniSectionList(ini).Cast(Of String).ToArray())
    End Sub

    <Fact>
    Sub FileInUseGetsTheNextFreeNameAndAMissingFolderThrows()
        Dim pasta = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim f = Path.Combine(pasta, "a.dwg")
        ' FileShare.None keeps the file locked, so the next free name, "a(1).dwg", is returned.
        Using File.Open(f, FileMode.Create, FileAccess.ReadWrite, FileShare.None)
            Assert.Equal(Path.Combine(pasta, "a(1).dwg"), GERAL.GetFileNameIfOpen(f))
        End Using
        Assert.Throws(Of DirectoryNotFoundException)(Function() GERAL.GetFileNameIfOpen(Path.Combine(pasta, "nada", "a.dwg")))
    End Sub

    <Fact>
    Sub NameKeepsNoLineBreak()
        ' The CR LF pair becomes the single marker "_quebralinha_".
        Assert.Equal("linha1_quebralinha_linha2", GERAL.ValidaNome("linha1" & vbCrLf & "linha2"))
    End Sub
End Class
