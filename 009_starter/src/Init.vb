' Reads the command-line switches and, depending on the mode and tool they name, starts a tool,
' mounts or links the work drive, asks Steam to validate an app, or shows a message box. Main
' checks the argument count and hands over to EvaluateArgs, which walks the arguments once, left
' to right, storing switch values in module fields and in Launcher.configuration. Because those
' fields carry state from one argument to the next, a /mode switch affects only the /tool and
' /appid switches that follow it. FSMEditor is launched only after the loop, so its /file switch
' may come after /tool.
Imports log4net

Module Init
    ''' <summary>
    ''' Assigned in Main after LibCommon.Main.Init, so EvaluateArgs must only run after that point.
    ''' </summary>
    Dim _logger As ILog

    ''' <summary>
    ''' All prefixes are lowercase and are matched against the lowercased argument, so switch names
    ''' ignore case while values keep theirs: "/MODE=Run" yields "Run".
    ''' </summary>
    Private ReadOnly _inputMode As String = "/mode="
    Private _inputName As String = ""
    ''' <summary>
    ''' Changed only by /mode: "run" sets run on and validate off, "validate" does the reverse, and
    ''' any other mode leaves both as they were.
    ''' </summary>
    Private _modeRun As Boolean = False
    Private _modeValidate As Boolean = True

    Private ReadOnly _inputAppId As String = "/appid="
    ''' <summary>
    ''' A numeric literal assigned to a String, so it holds "233800"; the validation branch uses it
    ''' only after /appid has replaced it.
    ''' </summary>
    Private _appId As String = 233800

    Private ReadOnly _inputTool As String = "/tool="
    Private _toolname As String = ""

    Private ReadOnly _fileInput As String = "/file="
    Private _fileName As String = ""

    Private ReadOnly _parentParam As String = "/parent="
    Private _parentName As String = ""

    ''' <summary>
    ''' Set during the loop by /tool=fsmeditor in run mode and tested after the loop, once any /file
    ''' switch has been read.
    ''' </summary>
    Private _specialCase As ToolCase = ToolCase.Generic
    Enum ToolCase
        Generic
        FsmEditor
    End Enum

    Sub Main()

        LibCommon.Main.Init("Starter")
        _logger = LibCommon.Logger.Log

        ' get the input parameter
        _logger.Info("Begin of ""Starter""")
        _logger.Info(My.Application.CommandLineArgs.Count.ToString & " argument(s) discovered")

        ' Only the count is checked, not which switches are present: none gives an error, one or
        ' two give "insufficient", three or more are parsed.
        If My.Application.CommandLineArgs.Count = 0 Then
            SharedResources.MessageBox.Show("No parameter detected.", "Arma3Tools: Starter")
            _logger.Fatal("No parameter detected.")
        ElseIf My.Application.CommandLineArgs.Count >= 3 Then
            EvaluateArgs(My.Application.CommandLineArgs)
        Else
            Dim sError = "Insufficient parameters, " & My.Application.CommandLineArgs.Count & " provided, 3 expected."
            SharedResources.MessageBox.Show(sError, "Arma3Tools: Starter")
            _logger.Fatal(sError)
        End If
        _logger.Info("End of ""Starter""")

    End Sub

    Sub EvaluateArgs(ByVal readOnlyCollection As System.Collections.ObjectModel.ReadOnlyCollection(Of String))
        ' A single in-order pass, so whichever switch comes earlier decides the state seen by the
        ' ones after it.
        For Each _itm In My.Application.CommandLineArgs

            _logger.Debug("Parsing: " & _itm)

            If _itm.ToLower.StartsWith(_parentParam) Then
                _parentName = _itm.Remove(0, _parentParam.Length)
                _logger.Info("Set parentName(" & _parentName & ")")
                ' In .NET an empty value removes the variable from this process's environment, and
                ' processes started later inherit that.
                Environment.SetEnvironmentVariable("SteamAppId", "")
                Launcher.configuration.parentName = _parentName
            End If

            '================================================================================
            ' evaluate inputMode
            '================================================================================
            If _itm.ToLower.StartsWith(_inputMode) Then
                _inputName = _itm.Remove(0, _inputMode.Length)
                _logger.Info("New mode(" & _inputName & ")")
                ' Every /mode switch sets doNotRun, whatever its value, including unknown modes.
                Launcher.configuration.doNotRun = True
                Launcher.configuration.mode = _inputName.ToLower

                Select Case _inputName.ToLower
                    Case "run"
                        _modeRun = True
                        _modeValidate = False
                    Case "validate"
                        SharedResources.MessageBox.Show("Steam is going to validate the local cached data to be sure that everything is in place. ", "Arma3Tools: force validation")
                        _modeRun = False
                        _modeValidate = True
                    ' Nothing happens here; "messagebox" is acted on in the /tool branch, where
                    ' the tool name becomes the caption.
                    Case "messagebox"
                    Case Else
                        ' An unknown mode only warns: parsing goes on and the run/validate flags
                        ' keep their earlier values.
                        SharedResources.MessageBox.Show("Unknown mode." & Environment.NewLine & _inputName, "Arma3Tools: Starter")
                End Select
            End If

            '================================================================================
            ' evaluate app Id
            '================================================================================
            If _itm.ToLower.StartsWith(_inputAppId) Then
                _appId = _itm.Remove(0, _inputAppId.Length)
                _logger.Info("Set inputAppID(" & _appId & ")")

                ' _modeValidate starts True and only the "run" case clears it, so an /appid switch
                ' not preceded by /mode=run starts validation. Exit For then leaves every later switch unparsed,
                ' although the FsmEditor block after the loop still runs.
                If _modeValidate Then
                    'steam://validate/<AppId>
                    'steam://validate/65800
                    Process.Start("steam://validate/" & _appId)
                    Exit For
                End If
            End If

            '================================================================================
            ' evaluate inputTool
            '================================================================================
            If _itm.ToLower.StartsWith(_inputTool) Then
                _toolname = _itm.Remove(0, _inputTool.Length)
                ' Underscores stand in for spaces, and the tests below compare the lowercased
                ' name, so "/tool=Publisher" matches "publisher" but "/tool=Object_Builder"
                ' becomes "object builder" and matches nothing.
                Launcher.configuration.tool = _toolname.Replace("_", " ")
                _toolname = _toolname.Replace("_", " ")

                _logger.Info("Set inputTool(" & _toolname & ")")

                ' Tools are acted on only when the latest /mode before this switch was "run".
                If _modeRun Then
                    ' are you doing a special tool ?
                    If _toolname.ToLower = "steam" Then
                        ' we do not manage this one
                        _logger.Info("Aborted")
                    ElseIf _toolname.ToLower = "objectbuilder" Or _toolname.ToLower = "terrainbuilder" Then
                        ' buldozer has to be checked/updated
                        Launcher.buldozer.check()

                        Launcher.runInternal.standard(_toolname.ToLower, True)
                    ElseIf _toolname.ToLower = "publisher" Then
                        Launcher.runInternal.standard(_toolname.ToLower, True)
                    ElseIf _toolname.ToLower = "fsmeditor" Then
                        ' do nothing
                        _specialCase = ToolCase.FsmEditor
                    ElseIf _toolname.ToLower = "devp" And Launcher.configuration.mode = "run" Then
                        'create and run mapDrive
                        Dim _workDriveOptions As New List(Of String)
                        ' WorkDrive.Run receives these options in this order: mount, install, then
                        ' the "/y" switch.
                        _workDriveOptions.Add("/mount")
                        _workDriveOptions.Add("/installBuldozer")
                        _workDriveOptions.Add("/y")
                        LibCommon.Modules.Tools.WorkDrive.Run(_workDriveOptions.ToArray)
                    ElseIf _toolname.ToLower = "mapfolders" And Launcher.configuration.mode = "run" Then
                        ' Here only folder linking is requested, without mounting.
                        Dim _workDriveOptions As New List(Of String) From {"/linkFolders"}
                        LibCommon.Modules.Tools.WorkDrive.Run(_workDriveOptions.ToArray)
                    ElseIf _toolname.ToLower = "mapdisk" Then
                        'create workdrive
                        Dim _workDriveOptions As New List(Of String) From {"/mount", " /y"}
                        LibCommon.Modules.Tools.WorkDrive.Run(_workDriveOptions.ToArray)

                        SharedResources.MessageBox.Show("Your P drive should appear in a few seconds. " & Environment.NewLine & "Otherwise, please, have a look at your Arma 3 Tools parameters.", "Arma3Tools: mapDisk")

                    Else
                        ' Every run-mode tool name not matched above, including names whose
                        ' underscores became spaces, ends here.
                        _logger.FatalFormat("Unknown input tool: {0}", _toolname)
                        _logger.Fatal("Aborted")
                        SharedResources.MessageBox.Show("Unknown input tool." & Environment.NewLine & _toolname, "Arma3Tools: Starter")
                        Windows.Forms.Application.Exit()
                    End If
                ElseIf _inputName.ToLower = "messagebox" AndAlso Not _modeRun Then
                    ' just display the message
                    Dim sMsg As String = ""
                    ' The message always starts at the fourth argument (index 3), whichever
                    ' switches fill the first three. With 5 arguments, "Hello" and "world" give
                    ' "Hello world " with a trailing space. With exactly 4, the single argument is
                    ' trimmed; with 3 the message is empty.
                    If My.Application.CommandLineArgs.Count > 4 Then
                        ' Each argument from index 3 on is appended with one trailing space.
                        For i = 3 To My.Application.CommandLineArgs.Count - 1
                            sMsg &= String.Format("{0} ", My.Application.CommandLineArgs.Item(i))
                        Next
                    ElseIf My.Application.CommandLineArgs.Count = 4 Then
                        sMsg &= My.Application.CommandLineArgs.Item(3).Trim
                    End If

                    ' Visual Basic does not interpret "\n" in strings, so the two-character
                    ' sequence typed in an argument is turned into a real line break here.
                    sMsg = Replace(sMsg, "\n", Environment.NewLine)
                    SharedResources.MessageBox.Show(sMsg, "Arma3Tools: " & _toolname)
                    _logger.Info("Message displayed:" & Environment.NewLine & sMsg)

                End If
            End If

            '================================================================================
            ' evaluate source file
            '================================================================================
            If _itm.ToLower.StartsWith(_fileInput) Then
                ' Stored as given, without quotes; the launch below adds them. Without this switch
                ' the name stays empty.
                _fileName = _itm.Remove(0, _fileInput.Length)
            End If

        Next

        '================================================================================
        ' start special tools
        '================================================================================
        If _specialCase = ToolCase.FsmEditor Then
            ' input file must exist
            If Not IO.File.Exists(_fileName) Then
                ' These "\n" sequences are literal text until the Replace below; the file name is
                ' appended after the last break, so an empty name leaves a blank final line.
                Dim sMsg As String = "Input file doesn't exist,\n"
                sMsg &= "FSMEditor will be opened with an empty file.\n"

                sMsg = Replace(sMsg, "\n", Environment.NewLine)
                SharedResources.MessageBox.Show(sMsg & _fileName, "Arma3Tools: " & _toolname)
            End If

            ' Runs whether or not the file exists; quoting keeps a path with spaces as one
            ' argument, and an empty name is passed as a pair of quotes.
            LibCommon.Modules.Tools.StartProcess("FSMEditor.exe", LibCommon.Config.InstallDir & "\FSMEditor", {"""" & _fileName & """"}, False, False, False, 0, True)
        End If

    End Sub


End Module
