''' <summary>
''' 010 fileAssoc: registers (/add, /addonly) and deletes (/remove, /removeonly) the file types and
''' open commands under HKEY_CLASSES_ROOT (Mono keeps it under MONO_REGISTRY_PATH).
''' </summary>
Public Class FileAssocTests
    Private Shared ReadOnly Extensions As String() = {".wss", ".fsm", ".bifsm", ".sqf", ".sqs", ".cpp", ".hpp", ".h", ".ext", ".p3d", ".paa", ".pac", ".pbo"}
    Private Shared ReadOnly Types As String() = {"BI_Audio WSS", "BI_FSM", "BI_Script", "BI_Config", "BI_3D", "BI_Image", "BI_PBO", "BI.Script", "BI 3D", "Other.Type"}

    Private Shared Sub ClearClasses()
        For Each name In Extensions.Concat(Types)
            Registry.ClassesRoot.DeleteSubKeyTree(name, False)
        Next
    End Sub

    ''' <summary>
    ''' fileAssoc.exe in its own folder, with the applications it registers except the image viewer
    ''' and the PBO tool.
    ''' </summary>
    Private Shared Function Install(dir As TempDir) As String
        For Each f In {"fileAssoc.exe", "arma3tools_common.dll", "LibCommon.dll", "log4net.dll"}
            File.Copy(Path.Combine(BinDir, f), Path.Combine(dir.Path, f))
        Next
        For Each app In {"Audio/WAVToWSS.exe", "FSMEditor/FSMEditor.exe", "ObjectBuilder/ObjectBuilder.exe", "Poseidon/Poseidon.exe"}
            dir.File(app)
        Next
        Return Path.Combine(dir.Path, "fileAssoc.exe")
    End Function

    <Fact>
    Public Sub Add_RegistersTheFileTypesAndOpenCommands()
        ClearClasses()
        Using dir As New TempDir
            Try
                Dim output = RunProgram(Install(dir), dir.Path, "/add")

                Assert.Equal("BI_FSM", ReadValue(Registry.ClassesRoot, ".bifsm", ""))
                Assert.Equal("None", ReadValue(Registry.ClassesRoot, ".fsm", "PerceivedType"))
                Assert.Equal("", ReadValue(Registry.ClassesRoot, "BI_FSM", "AlwaysShowExt"))
                Dim open = CStr(ReadValue(Registry.ClassesRoot, "BI_FSM\shell\open\command", ""))
                Assert.StartsWith("""" & dir.Path, open)
                Assert.EndsWith("\FSMEditor\FSMEditor.exe"" ""%l""", open)
                Assert.Equal("BI_Config", ReadValue(Registry.ClassesRoot, ".hpp", ""))
                ' The sound player's command carries its switch after the quoted program.
                Assert.Equal("BI_Audio WSS", ReadValue(Registry.ClassesRoot, ".wss", ""))
                Assert.EndsWith("\Audio\WAVToWSS.exe"" -play ""%l""", CStr(ReadValue(Registry.ClassesRoot, "BI_Audio WSS\shell\open\command", "")))
                ' A missing application is reported, and its extensions are left alone.
                Assert.Contains("Extension '.paa' as 'Image': [APP NO FOUND]", output)
                Assert.False(KeyExists(Registry.ClassesRoot, ".paa"))
                Assert.False(KeyExists(Registry.ClassesRoot, "BI_Image"))
            Finally
                ClearClasses()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub RemoveOnly_DeletesTheSuitesTypesAndKeepsOthers()
        Const ExplorerExts As String = "Software\Microsoft\Windows\CurrentVersion\Explorer\FileExts\"
        ClearClasses()
        Using dir As New TempDir
            Try
                For Each pair In {({".fsm", "BI_FSM"}), ({".p3d", "Other.Type"}), ({".cpp", "BI_Config"})}
                    Using k = Registry.ClassesRoot.CreateSubKey(pair(0)) : k.SetValue("", pair(1)) : End Using
                    Using k = Registry.ClassesRoot.CreateSubKey(pair(1) & "\shell\open\command") : k.SetValue("", "app ""%l""") : End Using
                Next
                Registry.ClassesRoot.CreateSubKey("BI.Script").Close()
                ' An extension that names no type is removed too, and the run goes on past it.
                Registry.ClassesRoot.CreateSubKey(".sqf").Close()
                Registry.ClassesRoot.CreateSubKey("BI 3D").Close()
                Registry.CurrentUser.CreateSubKey(ExplorerExts & ".fsm\OpenWithList").Close()

                RunProgram(Install(dir), dir.Path, "/removeonly")

                Assert.False(KeyExists(Registry.ClassesRoot, ".fsm"))
                Assert.False(KeyExists(Registry.ClassesRoot, ".sqf"))
                Assert.False(KeyExists(Registry.ClassesRoot, "BI_FSM"))
                Assert.False(KeyExists(Registry.CurrentUser, ExplorerExts & ".fsm"))
                ' Old names of the suite's types go too.
                Assert.False(KeyExists(Registry.ClassesRoot, "BI.Script"))
                Assert.False(KeyExists(Registry.ClassesRoot, "BI 3D"))
                ' A type without the suite's prefix stays, though its extension goes.
                Assert.False(KeyExists(Registry.ClassesRoot, ".p3d"))
                Assert.True(KeyExists(Registry.ClassesRoot, "Other.Type"))
                ' The .cpp and .hpp keys are never removed (their type goes with the old names).
                Assert.Equal("BI_Config", ReadValue(Registry.ClassesRoot, ".cpp", ""))
                ' Nothing is added back.
                Assert.False(KeyExists(Registry.ClassesRoot, ".bifsm"))
            Finally
                ClearClasses()
                Registry.CurrentUser.DeleteSubKeyTree(ExplorerExts & ".fsm", False)
            End Try
        End Using
    End Sub
End Class
