''' <summary>
''' 009 starter: the tools it opens for Steam. Its command line is followed in Init.vb, whose messages are WPF
''' windows that Mono cannot show, so the tests start at the Launcher it drives.
''' </summary>
Public Class StarterTests

    <Fact>
    Public Sub RunInternal_StartsTheToolFromItsFolderAndWaitsForIt()
        Dim installDir = LibCommon.Config.InstallDir
        Using dir As New TempDir
            Dim folder = Path.Combine(dir.Path, "ObjectBuilder")
            Directory.CreateDirectory(folder)
            File.Copy(Path.Combine(BinDir, "launched.exe"), Path.Combine(folder, "ObjectBuilder.exe"))
            LibCommon.Config.InstallDir = dir.Path
            Try
                Assert.Equal(0, starter.Launcher.runInternal.standard("objectbuilder", True))
            Finally
                LibCommon.Config.InstallDir = installDir
            End Try
            ' Waited for: the tool has written its log, from its own folder.
            Assert.Equal(folder & "|", File.ReadAllText(Path.Combine(folder, "ObjectBuilder.log")).TrimEnd())
        End Using
    End Sub

    <Fact>
    Public Sub BuldozerCheck_RunsTheViewerPatchAndWaitsForIt()
        Dim installDir = LibCommon.Config.InstallDir
        Const toolsKey = "Software\Bohemia Interactive\arma 3 tools"
        Using dir As New TempDir
            Dim patches = Path.Combine(dir.Path, "Patches")
            Directory.CreateDirectory(patches)
            For Each f In {"buldozer_x64.exe", "LibCommon.dll", "log4net.dll"}
                File.Copy(Path.Combine(BinDir, f), Path.Combine(patches, f))
            Next
            ' The patch reads the install folder from the registry, as the suite's installer leaves it.
            Using k = Registry.CurrentUser.CreateSubKey(toolsKey)
                k.SetValue("path", dir.Path)
                k.Flush()
            End Using
            LibCommon.Config.InstallDir = dir.Path
            Try
                Assert.Equal(0, starter.Launcher.buldozer.check())
            Finally
                LibCommon.Config.InstallDir = installDir
                Registry.CurrentUser.DeleteSubKeyTree(toolsKey, False)
            End Try
            ' Waited for: its log is complete (no project folder here, so nothing to patch).
            Dim log = File.ReadAllText(Directory.GetFiles(Path.Combine(dir.Path, "logs"), "patch.*.rpt").Single())
            Assert.Contains("Project Drive source not found", log)
            Assert.Contains("end of patch", log)
        End Using
    End Sub

End Class
