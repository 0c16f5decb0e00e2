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

End Class
