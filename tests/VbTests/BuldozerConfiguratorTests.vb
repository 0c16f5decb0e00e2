''' <summary>
''' 007 BuldozerConfigurator: applies a quality preset to the viewer's folder (buldozer.cfg), to
''' Object Builder (registry) and to Terrain Builder (its .opt file), from the window or with /noui.
''' </summary>
Public Class BuldozerConfiguratorTests
    Private Const ToolsKey As String = "Software\Bohemia Interactive\arma 3 tools"
    Private Const ViewerKey As String = "Software\Bohemia Interactive\Object Builder\CConfig"

    ''' <summary>
    ''' The suite's install folder (registered as the installer does) with Terrain Builder's options,
    ''' and a project folder holding the viewer, chosen in settings.ini as the launcher (004) writes it.
    ''' </summary>
    Private Shared Function Prepare(dir As TempDir) As String
        Dim tools = Path.Combine(dir.Path, "tools")
        Dim project = Path.Combine(dir.Path, "project")
        dir.File("tools/TerrainBuilder/TerrainBuilder.opt", "<options><exeFilePath/><launchCommand/></options>")
        dir.File("tools/settings.ini", "[ProjectDrive]" & vbLf & "User=1" & vbLf & "Path=" & project & vbLf)
        dir.File("project/buldozer.exe")
        Directory.CreateDirectory(Path.Combine(dir.Path, "cwd"))
        Using k = Registry.CurrentUser.CreateSubKey(ToolsKey)
            ' Mono's value names are case-sensitive; Windows reads "Path" and "path" alike.
            k.SetValue("path", tools)
            k.SetValue("Path", tools)
        End Using
        ' Object Builder keeps its settings there once installed.
        Registry.CurrentUser.CreateSubKey(ViewerKey).Close()
        Return tools
    End Function

    Private Shared Sub CleanRegistry()
        Registry.CurrentUser.DeleteSubKeyTree(ToolsKey, False)
        Registry.CurrentUser.DeleteSubKeyTree("Software\Bohemia Interactive\Object Builder", False)
    End Sub

    Private Shared Function OptValue(tools As String, element As String) As String
        Dim doc = XDocument.Load(Path.Combine(tools, "TerrainBuilder", "TerrainBuilder.opt"))
        Return doc.Descendants(element).Single().Value
    End Function

    <Fact>
    Public Sub Save_AppliesTheChosenPresetFromTheWindow()
        Dim installDir = LibCommon.Config.InstallDir
        Using dir As New TempDir
            Try
                Dim tools = Prepare(dir)
                ' No tools key: both editors are then found under LibCommon's install folder, which
                ' is set once the form is made, as Load's initialisation of LibCommon does.
                Registry.CurrentUser.DeleteSubKeyTree(ToolsKey)
                LibCommon.Main.Init("BuldozerConfigurator")
                Dim messages As List(Of String) = Nothing
                InDirectory(Path.Combine(dir.Path, "cwd"), Sub() OnWindowThread(
                    Sub()
                        Using form As New BuldozerConfigurator.Main, closer As New DialogCloser(form)
                            SetCommandLine(form)
                            LibCommon.Config.InstallDir = tools
                            form.Show()
                            FindControl(Of RadioButton)(form, "opt_low").Checked = True
                            FindControl(Of Button)(form, "btn_save").PerformClick()
                            messages = closer.Texts
                        End Using
                    End Sub))

                Assert.Equal({": Buldozer configuration applied."}, messages.Select(Function(m) m.Substring(m.IndexOf(":"c))))
                Assert.Contains("preset=""Low"";", File.ReadAllText(Path.Combine(dir.Path, "project", "buldozer.cfg")))
                Dim viewer = CStr(ReadValue(Registry.CurrentUser, ViewerKey, "%External Viewer"))
                Assert.StartsWith("P:\buldozer.exe  -buldozer -name=Buldozer", viewer)
                Assert.EndsWith(" -cfg=buldozer.cfg ", viewer)
                Assert.Equal(tools & "\ObjectBuilder", ReadValue(Registry.CurrentUser, ViewerKey, "\DLL Folder"))
                Assert.Equal("P:\Buldozer.exe", OptValue(tools, "exeFilePath"))
                Assert.StartsWith("-buldozer -name=Buldozer -window", OptValue(tools, "launchCommand"))
            Finally
                LibCommon.Config.InstallDir = installDir
                CleanRegistry()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Save_WithUseGamePath_TargetsTheRegisteredGameFolder()
        Const GameKey As String = "SOFTWARE\Bohemia Interactive\Arma 3"
        Dim installDir = LibCommon.Config.InstallDir
        Using dir As New TempDir
            Try
                Dim tools = Prepare(dir)
                LibCommon.Config.InstallDir = tools
                Dim game = Path.GetDirectoryName(dir.File("game/arma3.exe"))
                Using k = Registry.LocalMachine.CreateSubKey(GameKey) : k.SetValue("main", game) : End Using
                InDirectory(Path.Combine(dir.Path, "cwd"), Sub() OnWindowThread(
                    Sub()
                        Using form As New BuldozerConfigurator.Main, closer As New DialogCloser(form)
                            SetCommandLine(form)
                            form.Show()
                            FindControl(Of CheckBox)(form, "UseGamePath").Checked = True
                            FindControl(Of Button)(form, "btn_save").PerformClick()
                        End Using
                    End Sub))

                Assert.True(File.Exists(Path.Combine(game, "buldozer.cfg")))
                Assert.StartsWith(game & "\arma3.exe  -buldozer", CStr(ReadValue(Registry.CurrentUser, ViewerKey, "%External Viewer")))
                Assert.Equal(Path.Combine(game, "arma3.exe"), OptValue(tools, "exeFilePath"))
            Finally
                LibCommon.Config.InstallDir = installDir
                Registry.LocalMachine.DeleteSubKeyTree(GameKey, False)
                CleanRegistry()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub NoUi_AppliesTheDefaultPresetWithoutAWindow()
        Using dir As New TempDir
            Try
                Dim tools = Prepare(dir)
                Dim project = Path.Combine(dir.Path, "project")

                ' With the switches LibCommon's Tools.BuldozerConfigurator.ApplyDefault passes.
                RunProgram(Path.Combine(BinDir, "BuldozerConfigurator.exe"), Path.Combine(dir.Path, "cwd"), "/APEX", "/NoUI", project)

                Assert.Contains("preset=""Default"";", File.ReadAllText(Path.Combine(project, "buldozer.cfg")))
                Dim viewer = CStr(ReadValue(Registry.CurrentUser, ViewerKey, "%External Viewer"))
                Assert.StartsWith("P:\buldozer.exe ", viewer)
                Assert.EndsWith(" -cfg=buldozer.cfg  -disableSteam -worldCfg=Tanoa -dta=A3", viewer)
                Assert.Equal(tools & "\ObjectBuilder", ReadValue(Registry.CurrentUser, ViewerKey, "\DLL Folder"))
                Assert.EndsWith("-showScriptErrors  -disableSteam -worldCfg=Tanoa -dta=A3", OptValue(tools, "launchCommand"))
            Finally
                CleanRegistry()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub NoUi_WithoutObjectBuilder_ConfiguresTerrainBuilderOnly()
        Using dir As New TempDir
            Try
                Dim tools = Prepare(dir)
                Registry.CurrentUser.DeleteSubKeyTree("Software\Bohemia Interactive\Object Builder")

                RunProgram(Path.Combine(BinDir, "BuldozerConfigurator.exe"), Path.Combine(dir.Path, "cwd"), "/NoUI", Path.Combine(dir.Path, "project"))

                Assert.False(KeyExists(Registry.CurrentUser, ViewerKey))
                Assert.StartsWith("-buldozer -name=Buldozer -window", OptValue(tools, "launchCommand"))
            Finally
                CleanRegistry()
            End Try
        End Using
    End Sub
End Class
