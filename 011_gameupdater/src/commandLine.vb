''' <summary>
''' Runs a steamcmd update in the background when the tool is started with command-line switches.
''' The constructor hides and disables main, reads login, password and guard code from the arguments
''' into main's fields, then builds the steamcmd argument string from them, the form's folder and
''' app id, and stored settings, and starts the process with redirected output. Each output line
''' goes through GotData to SetText, which logs it and ends the application on the first
''' login-failure text. When the process exits, endUpdate marks the job done once and plays a sound.
''' </summary>
<Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1001:TypesThatOwnDisposableFieldsShouldBeDisposable")>
Class commandLine

    Dim handle As System.IntPtr = handle
    Dim component As System.ComponentModel.Component
    Public logger As log4net.ILog = log4net.LogManager.GetLogger("default")
    Public loggerDL As log4net.ILog = log4net.LogManager.GetLogger("download")

    Dim AppKey As String = "GameUpdater"

    ''' <summary>
    ''' Stored Branch setting, read with 0 as the fallback argument; 0 adds -beta development to the
    ''' update command.
    ''' </summary>
    Dim setting_Branch As String = CStr(CInt(arma3tools_common.functions.application.readParameter(AppKey, "Branch", 0)))

    Dim setting_Validate As Boolean = CBool(arma3tools_common.functions.application.readParameter(AppKey, "validate", "True"))

    Dim _process As New System.Diagnostics.Process()

    Private Shared hasEnded As Boolean = False

    ''' <summary>
    ''' Set once a login failure has been reported, so it is reported only once.
    ''' </summary>
    Private loginFailed As Boolean = False

    Public Sub New()
        logger.Debug("New commandLine")


        main.Close()
        main.Visible = False
        main.Enabled = False

        Me.parseArguments()
        ' parseArguments does not return when arguments are missing, so this check is what stops
        ' the process from being built.
        If My.Application.CommandLineArgs.Count < 2 Then
            Return
        End If


        Dim cmdParams, guardParam As String
        guardParam = ""
        If main.v_steam_guard.Length > 3 Then
            guardParam = " +set_steam_guard_code " + main.v_steam_guard + " "
        End If


        steamcmd.steamcmdProcess = _process
        _process.StartInfo.FileName = "steamcmd.exe"
        _process.StartInfo.WorkingDirectory = arma3tools_common.configuration.currentPath
        ' With login bob, password pw, no guard code, folder D:\game, app id 1234, Branch 0 and
        ' validate True, the final arguments are +login "bob" "pw" +force_install_dir "D:\game"
        ' +app_update 1234 -beta development validate +quit.
        cmdParams = "+login """ + main.v_steam_login + """ """ + main.v_steam_passw + """" + guardParam + " +force_install_dir """ + main.tb_d_dir.Text + """ +app_update " + main.l_d_appid.Text + " "
        If setting_Branch = 0 Then
            cmdParams = cmdParams + "-beta development "
        End If
        If setting_Validate Then
            cmdParams = cmdParams + "validate"
        End If
        cmdParams = cmdParams + " +quit"

        _process.StartInfo.Arguments = cmdParams
        SetText("Parameters validated")
        ' Shell execution must be off for the redirected streams read by BeginOutputReadLine and
        ' BeginErrorReadLine.
        _process.StartInfo.UseShellExecute = False
        _process.StartInfo.RedirectStandardOutput = True
        _process.StartInfo.RedirectStandardError = True
        _process.StartInfo.RedirectStandardInput = True
        SetText("stdout ready")

        _process.StartInfo.CreateNoWindow = True

        ' Without this the Exited event, and so endUpdate, is not raised.
        _process.EnableRaisingEvents = True
        ' OutputDataReceived fires for each line on a background thread, so GotData and SetText
        ' run off the UI thread.
        AddHandler _process.OutputDataReceived, AddressOf GotData
        AddHandler _process.Exited, AddressOf endUpdate
        SetText("Delegate to the subsystem")


        _process.Start()
        SetText("New ProcessThread")

        For Each t As ProcessThread In _process.Threads
            If t Is Nothing Then Continue For
            SetText("ProcessThread.id is " + t.Id.ToString())
            SetText("ProcessThread.state = " + t.ThreadState.ToString())
            SetText("ProcessThread.priority = " + t.CurrentPriority.ToString())
        Next
        SetText("Update started at " + Now.ToShortTimeString)
        _process.BeginOutputReadLine()
        _process.BeginErrorReadLine()

    End Sub

    Public Overridable Property insufficientParameters As Exception
    Private Sub GotData(ByVal sendingProcess As Object, ByVal outLine As DataReceivedEventArgs)
        loggerDL.Debug("GotData")
        If Not String.IsNullOrEmpty(outLine.Data) Then
            ' Prompt and stderr echo lines are dropped before logging and before the login-failure
            ' check.
            If ((outLine.Data.IndexOf("type 'quit'") >= 0) Or (outLine.Data.IndexOf("stderr") >= 0)) Then
                Return
            End If

            SetText(outLine.Data)
        End If
    End Sub

    ''' <summary>
    ''' This is the Jobdone method
    ''' </summary>
    ''' <remarks>This method is called when the update finished</remarks>
    Private Sub endUpdate()
        ' hasEnded is Shared, so the finish steps run once for all instances in the process.
        If Not hasEnded Then
            hasEnded = True
            logger.Info("merge manifests")


            logger.Warn("merge manifests [Failed]")
            steamcmd.jobDone = True
            My.Computer.Audio.Play(My.Resources.notify, AudioPlayMode.Background)

            SetText("Update done")
        End If


    End Sub

    Private Sub parseArguments()
        logger.Debug("parseArguments")

        Dim userMask As String = "/username="
        Dim passwMask As String = "/password="
        Dim steamCode As String = "/guardCode="
        If My.Application.CommandLineArgs.Count < 2 Then
            logger.Fatal("Aborted")
            logger.Fatal("Not enough parameters")
            Windows.Forms.Application.ExitThread()
        End If

        For Each arguments As String In My.Application.CommandLineArgs
            ' Read Username
            If arguments.StartsWith(userMask.ToLower) Then
                main.v_steam_login = arguments.Remove(0, userMask.Length)
            End If

            ' Read Password
            If arguments.StartsWith(passwMask.ToLower) Then
                main.v_steam_passw = arguments.Remove(0, passwMask.Length)
            End If

            ' Read GuardCode
            If arguments.StartsWith(steamCode, StringComparison.OrdinalIgnoreCase) Then
                main.v_steam_guard = arguments.Remove(0, steamCode.Length)
            End If
        Next

    End Sub

    Private Sub SetText(ByVal value As String)
        Console.WriteLine(value)
        If value.ToLower.IndexOf("progress") <> 0 Then
            loggerDL.Info(value)

        Else
            logger.Info(value)
        End If

        ' InStr returns a nonzero position when found, so either text (case-sensitive) starts the
        ' failure path.
        If InStr(value, "Invalid Password") Or InStr(value, "guard") Then
            ' Several output lines can match, so loginFailed keeps the message box and exit to one
            ' time.
            If loginFailed Then
                Return
            End If
            loginFailed = True
            MsgBox("Login Failure: Invalid Steam Password, please retry.", vbCritical)
            logger.Fatal("Login Failure: Invalid Steam Password")
            System.Windows.Forms.Application.Exit()
        End If

    End Sub
End Class
