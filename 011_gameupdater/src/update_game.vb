' Runs steamcmd as a hidden child process that installs or updates the game into the directory
' chosen on the main form. On Shown the command line is built from the main form and stored
' parameters, the process starts and its standard output is read asynchronously. GotData turns
' each line into a step label, progress value and download counter, and calls endUpdate on success
' or end of output. endUpdate is also wired to Exited and acts once: unless an error line was seen
' it merges manifests, writes the branch file and copies Arma3GU.exe, then sets steamcmd.jobDone,
' which changes what the cancel and hide buttons do. A timer reads a content log's last line for
' download speed.
Imports System.IO
Imports System.Text.RegularExpressions
Imports Microsoft.OneCode.Utilities
Imports gameupdater.init
Imports arma3tools_common
Imports arma3tools_common.functions

Public Class update_game
    ''' <summary>
    '''     Create the logger
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared logger As log4net.ILog = log4net.LogManager.GetLogger("default")
    ''' <summary>
    ''' Receives the per-line traffic (GotData, SetText, progress updates) apart from the default
    ''' logger; both loggers are fetched again in Load.
    ''' </summary>
    Public loggerDL As log4net.ILog = log4net.LogManager.GetLogger("download")
    ''' <summary>
    ''' Path of the content log in the application's logs folder; refresh_downsteam_Tick reads only
    ''' its last line.
    ''' </summary>
    Private Shared content_logFile As String = String.Format("{0}\logs\content_log.txt", My.Application.Info.DirectoryPath)

    ''' <summary>
    ''' Success, end of output and Exited can each call endUpdate; this flag keeps the finishing
    ''' work to the first call that gets past its early return.
    ''' </summary>
    Private Shared hasEnded As Boolean = False
    ''' <summary>
    ''' Read once when the class is first used, default 0; compared with main.Branch values in Shown
    ''' and cast back to main.Branch in endUpdate.
    ''' </summary>
    Private Shared setting_Branch As String = CInt(application.readParameter("GameUpdater", "Branch", 0))
    ''' <summary>
    ''' When True, " validate" is added to the steamcmd arguments; default "True".
    ''' </summary>
    Private Shared setting_Validate As Boolean = CBool(application.readParameter("GameUpdater", "validate", "True"))
    Private _process As New Process
    ''' <summary>
    ''' Set by the cancel button so that the end of output after a cancel does not start endUpdate
    ''' from GotData.
    ''' </summary>
    Private Shared requestExit As Boolean = False
    ''' <summary>
    ''' Set by any output line containing "error" in any case; endUpdate then skips the manifest
    ''' merge, branch file and executable copy.
    ''' </summary>
    Private updateFailed As Boolean = False
    ''' <summary>
    ''' Set when the output stream reports its end with a null line; until then endUpdate returns
    ''' early after Exited.
    ''' </summary>
    Private outputEnded As Boolean = False

    Private content_log As StreamReader
    ''' <summary>
    ''' Captured from the main form's directory box when this form is constructed, so later edits to
    ''' that box are not seen here.
    ''' </summary>
    Private pathToA3Dev As String = main.tb_d_dir.Text
    ''' <summary>
    ''' L'étape de progression du téléchargement
    ''' </summary>
    ''' <remarks></remarks>
    Private stepSteam As Integer = 0

    Private Sub update_game_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        design.PrepareWindow(Me)
        logger.Debug("Begin of MyBase.Load")
        logger = log4net.LogManager.GetLogger("default")
        loggerDL = log4net.LogManager.GetLogger("download")
        logger.Debug("loggers defined")
        logger.Info("Load form: update_game")
        ' With this True, touching a control from another thread throws, which is why SetText and
        ' the def_* helpers marshal through Invoke when InvokeRequired.
        Windows.Forms.Control.CheckForIllegalCrossThreadCalls = True
        logger.Info("CheckForIllegalCrossThreadCalls: " & Control.CheckForIllegalCrossThreadCalls)
        diag.system.internetRequired(Me)
        logger.Info("a3t_diagSys.internetRequired(Me)")
        l_d_dir.Text = vars.v_d_path
        logger.Info(vars.v_d_path)
        Dim _rootDirSize As Long = getDirectorySize(vars.v_d_path, False, "b")
        logger.Debug("FormatNumber(a3t_fnc.numbers_b2Mb_Long(_rootDirSize), 0, TriState.False, TriState.UseDefault, TriState.True) + "" Mb""")
        ' The size in bytes is converted by numbers_b2Mb_Long and shown with no decimals and with
        ' digit grouping.
        l_d_dirSize.Text = FormatNumber(numbers_b2Mb_Long(_rootDirSize), 0, TriState.False, TriState.UseDefault, TriState.True) & " Mb"
        logger.Debug("a3t_fncAssInfo.GetFileVersionInfoAsString(gameupdater.init.vars.v_d_path + ""\arma3.exe"")")
        l_d_ver.Text = AssemblyInfo.GetFileVersionInfoAsString(vars.v_d_path & "\arma3.exe")
        logger.Debug("a3t_fnc.formatDate(a3t_fncAssInfo.GetDateOfUpdate(gameupdater.init.vars.v_d_path + ""\arma3.exe"")).ToString()")
        l_d_date.Text = formatDate(AssemblyInfo.GetDateOfUpdate(vars.v_d_path + "\arma3.exe"))
        l_download.Text = "0 MB"
        logger.Info("directory: " & l_d_dir.Text)
        logger.Info("size: " & l_d_dirSize.Text)
        logger.Info("version: " & l_d_ver.Text)
        logger.Info("date: " & l_d_date.Text)
        logger.Debug("End of MyBase.Load")

        SetText("GameUpdater ready")
        SetText("Monitor started")
    End Sub
    Private Sub update_game_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' The box starts from the GameUpdater/playSound parameter; its CheckedChanged handler
        ' stores later changes in My.Settings.b_playSound.
        CB_playSound.Checked = CBool(application.readParameter("GameUpdater", "playSound", "False"))
        l_step.Text = "Preparing"
        SetText("Prepare update")
        ' The steamcmd module holds the same Process, so the cancel button, which goes through
        ' steamcmd.steamcmdProcess, acts on the process started here.
        steamcmd.steamcmdProcess = _process
        _process.StartInfo.FileName = "steamcmd.exe"
        _process.StartInfo.WorkingDirectory = configuration.currentPath
        SetText("Steam->username:='" & main.v_steam_login & "'")
        ' Password and access codes are logged as a fixed placeholder, not their values; only the
        ' process arguments carry them.
        SetText("Steam->userpass:={STRING}")
        SetText("Steam->guard:='" & main.v_steam_guard & "'")
        SetText("Steam->game->installdir:='" & main.tb_d_dir.Text & "'")
        SetText("Steam->game->appid:='107410'")
        ' Any setting outside the four listed branches shows "Other" here and adds no -beta option
        ' to the arguments below.
        If setting_Branch = main.Branch.Development Then
            l_branch.Text = "Development"
            SetText("Steam->game->branch:='Development'")
        ElseIf setting_Branch = main.Branch.Legacy Then
            l_branch.Text = "Legacy"
            SetText("Steam->game->branch:='Legacy'")

            SetText("Steam->game->accessCode:={STRING}")
        ElseIf setting_Branch = main.Branch.Main Then
            l_branch.Text = "Main"
            SetText("Steam->game->branch:='Main'")
        ElseIf setting_Branch = main.Branch.RC Then
            l_branch.Text = "RC"
            SetText("Steam->game->branch:='RC'")
            SetText("Steam->game->accessCode:={STRING}")
        Else
            l_branch.Text = "Other"
            SetText("Steam->game->branch:='other'")
        End If
        SetText("Steam->game->validate:='" & application.readParameter("GameUpdater", "validate", "True") & "'")
        l_step.Text = "Starting"
        Dim guardParam As String = ""
        ' A guard code of three characters or fewer is treated as absent and no
        ' +set_steam_guard_code is sent.
        If main.v_steam_guard.Length > 3 Then
            guardParam = " +set_steam_guard_code " & main.v_steam_guard & " "
        End If
        Dim params As String = ""
        ' Example: login u, password p, no guard code, directory D:\g, Main branch and validate on
        ' give +login "u" "p" +force_install_dir "D:\g" +app_update followed by the app id from
        ' the main form's label, then validate +logoff +quit.
        params = "+login """ & main.v_steam_login & """ """ & main.v_steam_passw & """" & guardParam & " +force_install_dir """ & main.tb_d_dir.Text & """ +app_update " & main.l_d_appid.Text & " "
        If setting_Branch = main.Branch.Development Then
            params &= "-beta development "
        ElseIf setting_Branch = main.Branch.Legacy Then
            ' Legacy and RC both send the beta password stored under GameUpdater/passw, default
            ' empty.
            params &= " -beta legacy -betapassword " & application.readParameter("GameUpdater", "passw", "") & ""
        ElseIf setting_Branch = main.Branch.RC Then
            params &= " -beta rc -betapassword " & application.readParameter("GameUpdater", "passw", "") & ""
        End If
        If setting_Validate Then
            params &= " validate"
        End If
        ' +quit comes last so steamcmd ends after the update, which closes its output and raises
        ' Exited.
        params &= " +logoff +quit"
        _process.StartInfo.Arguments = params
        SetText("Parameters validated")
        ' Redirection requires UseShellExecute False; standard input is redirected so
        ' authentication can type a guard code into steamcmd.
        _process.StartInfo.UseShellExecute = False
        _process.StartInfo.RedirectStandardOutput = True
        _process.StartInfo.RedirectStandardError = True
        _process.StartInfo.RedirectStandardInput = True
        SetText("stdout ready")
        _process.StartInfo.CreateNoWindow = True
        ' Without this the Exited event never fires and endUpdate is reached only through GotData.
        _process.EnableRaisingEvents = True
        ' Output lines and the exit are handled on the window's thread, which owns the controls and dialogs.
        _process.SynchronizingObject = Me
        AddHandler _process.OutputDataReceived, AddressOf GotData
        AddHandler _process.Exited, AddressOf endUpdate
        SetText("Delegate to the subsystem")
        l_step.Text = "Steam3 Loading"
        ' The process must be running before its Threads are listed and before the asynchronous
        ' reads begin.
        _process.Start()
        SetText("New ProcessThread")
        For Each procThread As ProcessThread In _process.Threads
            If procThread Is Nothing Then Continue For
            SetText("ProcessThread.id is " & procThread.Id.ToString)
            SetText("ProcessThread.state = " & procThread.ThreadState.ToString)
            SetText("ProcessThread.priority = " & procThread.CurrentPriority.ToString)
        Next
        SetText("Update started at " & Now.ToShortTimeString)
        ' Both redirected streams are read so neither pipe fills and blocks steamcmd; only
        ' standard output has a handler, so error-stream lines are not shown.
        _process.BeginOutputReadLine()
        _process.BeginErrorReadLine()

    End Sub

    ''' <summary>
    ''' Unlike the def_* helpers, which wait on Invoke, this posts itself with BeginInvoke and
    ''' returns at once.
    ''' </summary>
    Private Sub SetControlEnabled(ByVal ctl As Control, ByVal enabled As Boolean)
        If ctl.InvokeRequired Then
            ctl.BeginInvoke(New Action(Of Control, Boolean)(AddressOf SetControlEnabled), New Object() {ctl, enabled})
        Else
            ctl.Enabled = enabled
        End If
    End Sub

    ''' <summary>
    ''' Checks below run in order on each line and several can fire for the same line.
    ''' </summary>
    Private Sub GotData(ByVal sendingProcess As Object,
                    ByVal outLine As DataReceivedEventArgs)
        loggerDL.Debug("GotData")
        ' The end of steamcmd's output: every line has been handled, so the update can be judged.
        If outLine.Data Is Nothing AndAlso Not requestExit Then
            outputEnded = True
            endUpdate()
        End If
        If Not String.IsNullOrEmpty(outLine.Data) Then
            ' Lines containing "type 'quit'" or "stderr" are dropped before any parsing or
            ' logging.
            If outLine.Data.IndexOf("type 'quit'") >= 0 Or outLine.Data.IndexOf("stderr") >= 0 Then
                Return
            End If
            Dim SetTextOfThis As String = String.Empty
            '-----------------
            If InStr(outLine.Data, "Steam Console Client") Then
                SetText("Game Updater (c) Example Studio")
                ' The console banner moves the bar to 2.
                def_pb_process(2)
            End If
            If InStr(outLine.Data.ToLower, "steam guard mobile") Then
                def_l_step("Mobile authentification")
                ' The modal dialog must close before the guard code is read and written to
                ' steamcmd's input.
                authentication()
            End If
            If InStr(outLine.Data.ToLower, "logged") > 0 And InStr(outLine.Data.ToLower, "ok") > 0 Then
                def_l_step("Waiting")
                If main.v_steam_needRestart Then
                    SetText("Restarting the Steam client")
                    System.Diagnostics.Process.Start("steam://")
                End If

            End If

            'validating information
            If InStr(outLine.Data, "validating") And Not stepSteam = 2 Then
                stepSteam = 2
                def_l_step("validating")
                def_pb_process(5)
            End If
            If InStr(outLine.Data, "preallocating") And Not stepSteam = 3 Then
                stepSteam = 3
                def_l_step("preallocating")
                def_pb_process(10)
            End If
            ' Every "downloading" line updates the bar and the counter; phase 4 is also what lets
            ' def_l_downstream show a speed.
            If InStr(outLine.Data, "downloading") Then
                stepSteam = 4
                def_pb_processString(outLine.Data)
                def_l_download(outLine.Data)
                def_l_step("downloading")
            End If
            ' Success ends the update before steamcmd may have exited; endUpdate then reads
            ' ExitCode of a running process, which throws, and reports -1.
            If InStr(outLine.Data, "Success") And Not stepSteam = 5 Then
                stepSteam = 5
                def_pb_process(100)
                def_l_step("Success!")
                endUpdate()
            End If
            ' Only after success; by then hasEnded is set, so endUpdate does nothing more and this
            ' sets the bar and logs.
            If InStr(outLine.Data.ToLower, "updating workshop") And stepSteam = 5 Then
                def_pb_process(100)
                endUpdate()
                SetText("All process exited.")
            End If
            ' Any line with "error" in any case marks failure and shows a blocking message; if it
            ' comes after Success, endUpdate has already done its finishing work.
            If InStr(outLine.Data.ToLower, "error") Then
                updateFailed = True
                MsgBox(outLine.Data & Environment.NewLine & "Potential causes:" & Environment.NewLine _
                & "- Loss of internet connection" & Environment.NewLine _
                & "- Insufficient privilege (0x024)" & Environment.NewLine _
                & "- Logged in elsewhere (0x006)" & Environment.NewLine _
                & "- Insufficient hard drive space (0x606)", _
                    MsgBoxStyle.Critical, "Game Updater: ERROR")
                def_pb_process(1)
            End If
            If Not SetTextOfThis = String.Empty Then
                SetText(SetTextOfThis)
            End If
            ' Every line kept above reaches the log box after the checks, so its step label is
            ' already set.
            SetText(outLine.Data)

            If vars.debug Then
                logger.Debug(outLine.Data)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reads the guard_code entry of section Steam from _data\data.ini in the application folder,
    ''' sends it with a newline to steamcmd's input, then writes that entry back empty.
    ''' </summary>
    Private Sub authentication()
        FormAuthenticator.ShowDialog()
        _process.StandardInput.Write(NativeMethods.GetPrivateProfileStringW("Steam", "guard_code", My.Application.Info.DirectoryPath & "\_data\data.ini", "") & Environment.NewLine)
        NativeMethods.WritePrivateProfileStringW("Steam", "guard_code", "", My.Application.Info.DirectoryPath & "\_data\data.ini")
    End Sub
    Delegate Sub authenficationInvoker()
    Delegate Sub def_b_cancelInvoker(ByVal value As String)
    ''' <summary>
    ''' Same pattern as def_b_hide and def_l_step: off the window's thread it calls itself again
    ''' through Me.Invoke and waits; on it, it sets Text and logs an ArgumentException.
    ''' </summary>
    Private Sub def_b_cancel(ByVal value As Object)
        If b_cancel.InvokeRequired Then
            Dim d As New def_b_cancelInvoker(AddressOf def_b_cancel)
            Me.Invoke(d, New Object() {value})
        Else
            Try
                b_cancel.Text = value
            Catch ex As ArgumentException
                logger.Error("Could not invoke: l_step - " & ex.Message)
            End Try

            'end of event
        End If
    End Sub
    Delegate Sub def_b_hideInvoker(ByVal value As String)
    Private Sub def_b_hide(ByVal value As Object)
        If b_hide.InvokeRequired Then
            Dim d As New def_b_hideInvoker(AddressOf def_b_hide)
            Me.Invoke(d, New Object() {value})
        Else
            Try
                b_hide.Text = value
            Catch ex As ArgumentException
                logger.Error("Could not invoke: l_step - " & ex.Message)
            End Try

            'end of event
        End If
    End Sub
    Delegate Sub def_l_stepInvoker(ByVal value As String)
    Private Sub def_l_step(ByVal value As Object)
        If l_step.InvokeRequired Then
            Dim d As New def_l_stepInvoker(AddressOf def_l_step)
            Me.Invoke(d, New Object() {value})
        Else
            Try
                l_step.Text = value
            Catch ex As ArgumentException
                logger.Error("Could not invoke: l_step - " & ex.Message)
            End Try

            'end of event
        End If
    End Sub
    Public Delegate Sub DefPbProcessInvokerString(ByVal value As String)
    ''' <summary>
    ''' Takes the text after the first colon, before "(", before ".", parses it and maps 0-100 onto
    ''' 10-90: " 45.23 (..." gives 45, then 45 / 100 * 80 + 10 = 46. A parse failure is swallowed
    ''' and the bar stays put.
    ''' </summary>
    Private Sub def_pb_processString(ByVal value As String)
        If pb_process.InvokeRequired Then
            Dim d As New DefPbProcessInvokerString(AddressOf def_pb_processString)
            Me.Invoke(d, New Object() {value})
        Else
            Dim _of2Compute As Integer
            Try
                _of2Compute = CInt(Integer.Parse(value.Split(":"c)(1).Split("("c)(0).Split("."c)(0)) / 100 * 80 + 10)
                def_pb_process(_of2Compute)
            Catch ex As Exception

            End Try

            'end of event
        End If
    End Sub
    Public Delegate Sub DefLDownloadInvoker(ByVal value As String)
    ''' <summary>
    ''' Expects a "(" and a "/" after the first colon; each side of the "/" keeps only digits and is
    ''' divided by 1024 twice: "(1048576 / 2097152)" gives "1 MB / 2 MB", with digit grouping.
    ''' </summary>
    Private Sub def_l_download(ByVal value As String)
        If pb_process.InvokeRequired Then
            Me.Invoke(New DefLDownloadInvoker(AddressOf def_l_download), New Object() {value})
        Else
            Dim doneMb As Integer = CInt((Regex.Replace(value.Split(":"c)(1).Split("("c)(1).Split("."c)(0).Split("/"c)(0), "[^\d]", "") / 1024) / 1024)
            Dim totalMb As Integer = CInt((Regex.Replace(value.Split(":"c)(1).Split("("c)(1).Split("."c)(0).Split("/"c)(1), "[^\d]", "") / 1024) / 1024)
            l_download.Text = String.Format("{0} MB / {1} MB", FormatNumber(doneMb, 0, TriState.True, TriState.True), FormatNumber(totalMb, 0, TriState.True, TriState.True))
            'end of event
        End If
    End Sub
    ''' <summary>
    ''' A missing file is logged and skipped; an empty file makes the index -1 throw, the catch
    ''' leaves the last line empty and nothing is shown.
    ''' </summary>
    Private Shared Sub refresh_downsteam_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles refresh_downsteam.Tick
        'Check if file exists
        If Not My.Computer.FileSystem.FileExists(content_logFile) Then
            logger.InfoFormat("Cannot find {0}", content_logFile)
            Return
        End If
        'Open content_log
        Dim linesOpenedOfContent_log() As String = {}
        Dim lastLineOfContent_log As String = String.Empty
        Try
            linesOpenedOfContent_log = File.ReadAllLines(content_logFile)
            lastLineOfContent_log = linesOpenedOfContent_log(linesOpenedOfContent_log.Length - 1)
        Catch ex As Exception
        End Try
        'lastLineOfContent_log only contains what steam_cmd show on the stdout console
        If lastLineOfContent_log.ToLower.Contains("Current download rate".ToLower) Then
            Try
                ' Drops the last five characters, then takes the text after "]" and after ":":
                ' "[t] Current download rate: 40.0 Mbps" becomes "40.0", parsed as 40.
                Dim _speed As Double = Double.Parse((lastLineOfContent_log.Remove(lastLineOfContent_log.Length - 5, 5)).Split("]"c)(1).Split(":"c)(1).Trim)
                def_l_downstream(_speed)
            Catch ex As Exception

            End Try
        End If


    End Sub
    ''' <summary>
    ''' v2.4 : We know the Y value, we can compute the X value and set the maximum for the user
    ''' </summary>
    ''' <param name="speed"></param>
    ''' <remarks></remarks>
    Delegate Sub def_l_downstreamInvoker(ByVal speed As Double)
    ''' <summary>
    ''' Shared, so it reaches the window through the My.Forms.update_game default instance. A
    ''' magnitude below 0.5 shows N.A.; otherwise, only in phase 4, the value divided by 8 is shown:
    ''' 40 gives 5 MB/s.
    ''' </summary>
    Private Shared Sub def_l_downstream(ByVal speed As Double)
        With My.Forms.update_game
            If .l_speed.InvokeRequired Then
                .Invoke(New def_l_downstreamInvoker(AddressOf def_l_downstream), New Object() {speed})
            Else
                If Math.Abs(speed) < 0.5 Then 'cannot be considerate relevant
                    .l_speed.Text = "N.A."
                    Return
                Else
                    If .stepSteam = 4 Then
                        .l_speed.Text = String.Format("{0} MB/s", speed / 8)
                    End If
                End If

            End If
        End With
    End Sub
    ''' <summary>
    ''' le delegate
    ''' </summary>
    ''' <param name="value">la valeur de la donnée reçue</param>
    ''' <remarks></remarks>
    Public Delegate Sub DefPbProcessInvoker(ByVal value As Object)
    ''' <summary>
    ''' Values above 100 are held at 100; a negative value makes the ProgressBar throw
    ''' ArgumentOutOfRangeException, a kind of ArgumentException, which is logged.
    ''' </summary>
    Private Sub def_pb_process(ByVal value As Object)
        loggerDL.Debug("DefPbProcessInvoker")
        If pb_process.InvokeRequired Then
            Dim d As New DefPbProcessInvoker(AddressOf def_pb_process)
            Me.Invoke(d, New Object() {value})
        Else
            Try
                If value < 101 Then
                    pb_process.Value = CInt(value)
                Else
                    pb_process.Value = 100
                End If
            Catch ex As ArgumentException
                logger.Error("Could not invoke: pb_process - " & ex.Message)
            End Try

            'end of event
        End If
    End Sub


    ''' <summary>
    ''' le delegate
    ''' </summary>
    ''' <param name="value">la valeur de la donnée reçue</param>
    ''' <remarks></remarks>
    Public Delegate Sub SetTextCallback(ByVal value As String)
    ''' <summary>
    ''' Appends a timestamped line to the log box and to a log file; used for both steamcmd output
    ''' and this form's own messages.
    ''' </summary>
    Private Sub SetText(ByVal value As String)
        loggerDL.Debug("SetTextCallback")
        If rtb_log.InvokeRequired Then
            Dim d As New SetTextCallback(AddressOf SetText)
            loggerDL.Debug("Invoke(d, New Object() {value})")
            Invoke(d, New Object() {value})
        Else
            Dim _timeStamp As String = formatDate(Now)
            _timeStamp = "[" & _timeStamp & "] "
            Try
                rtb_log.AppendText(_timeStamp & value & Environment.NewLine)
            Catch ex As Exception
                logger.Error("Could not invoke: - " & ex.Message)
            End Try
            ' IndexOf is 0 only when the lower-cased text starts with "progress": "progress 5"
            ' goes to the default logger, while "state progress" or text without the word goes to
            ' loggerDL.
            If value.ToLower.IndexOf("progress") <> 0 Then
                loggerDL.Info(value)
            Else
                logger.Info(value)
            End If
            ' Checked on every line written here, so each line holding that text raises its own
            ' message box.
            If InStr(value, "Invalid Password") Then
                MsgBox("Login Failure: Invalid Steam Password, please retry.", MsgBoxStyle.Critical)
                logger.Fatal("Login Failure: Invalid Steam Password")

            End If
        End If
    End Sub
    ''' <summary>
    ''' Once jobDone is set, this closes the main form and then this form; before that it cancels
    ''' the update.
    ''' </summary>
    Private Sub b_cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles b_cancel.Click
        'If the job is done
        'so form.main exists
        If steamcmd.jobDone Then
            'Main form will be closed
            main.Close()
            My.Application.DoEvents()
            Close()
        Else
            ' requestExit and the disabled Exited event keep endUpdate from running its finishing
            ' work while the cancel is under way.
            requestExit = True
            steamcmd.steamcmdProcess.EnableRaisingEvents = False
            If MsgBox("Do you want to cancel this operation? Please note this will interupt the download but the system will be able to resume on next launch", MsgBoxStyle.YesNo, "Confirm") = MsgBoxResult.Yes Then
                Try
                    steamcmd.steamcmdProcess.Close()
                    steamcmd.steamcmdProcess.Dispose()

                    ' Ends any steamcmd processes left running, found by name, after this handle
                    ' is closed.
                    If diag.system.killProcessesByName("steamcmd") Then
                        logger.Info("Additional process has been killed")
                    Else
                        logger.Info("No additional process to kill")
                    End If

                Catch ex As ArgumentException
                    logger.Error("STEAMCMD Already exited")
                End Try
                System.Windows.Forms.Application.ExitThread()

            End If
        End If
    End Sub
    ''' <summary>
    ''' After jobDone this opens the game folder in the shell; before, it hides the window to the
    ''' tray.
    ''' </summary>
    Private Sub b_hide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles b_hide.Click
        If steamcmd.jobDone Then
            Process.Start(pathToA3Dev)
        Else
            'We hide our form and we show the icontray
            notificationIcon.Visible = True
            functions.system.notifyIcon_showInfo(notificationIcon, "Double click on this icon to show Game Updater", My.Application.Info.AssemblyName)
            Me.Hide()
        End If

    End Sub

    ''' <summary>
    ''' Handles both a tray icon click and the form's Leave event; each shows the window and hides
    ''' the icon.
    ''' </summary>
    Private Sub notificationIcon_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles notificationIcon.MouseClick, Me.Leave
        Me.Show()
        notificationIcon.Visible = False
    End Sub

    Private Sub endUpdate()
        ' Replaced below by ExitCode, or by -1 when reading it throws, as when Success arrives
        ' before steamcmd exits.
        Dim exitCodeOfProcess As Integer = 9999
        ' hasEnded is Shared and is never reset, so endUpdate does its work at most once per
        ' application run, across all instances of the form.
        ' Exited can come before the last lines are read (an error line among them): it waits for them.
        If _process.HasExited AndAlso Not outputEnded Then
            Return
        End If
        If Not hasEnded Then
            Try
                exitCodeOfProcess = _process.ExitCode
            Catch ex As Exception
                exitCodeOfProcess = -1
            End Try

            SetText(String.Format("Result code is: {0}", exitCodeOfProcess))
            hasEnded = True
            ' Manifests are merged first, then the branch file written, then the executable
            ' copied; all three are skipped once any error line was seen.
            If Not updateFailed Then
                'Copy all
                BI_steamCMD.mergeManifest(pathToA3Dev)
                mkBranchID(CType(CInt(setting_Branch), main.Branch))
                installArma3GU()
            End If

            ' Runs on failure too, so no steamcmd process is left after the update.
            diag.system.killProcessesByName("steamcmd")
            ' From here the cancel and hide buttons switch to exiting and opening the folder, and
            ' FormClosing lets the user close the window.
            steamcmd.jobDone = True
            If CB_playSound.Checked Then
                'SEE http://msdn.microsoft.com/en-us/library/ms144006.aspx
                My.Computer.Audio.Play(My.Resources.notify, AudioPlayMode.Background)

            End If
            Try
                ' Set directly rather than through def_pb_process; a failure is only logged at
                ' debug level.
                pb_process.Maximum = 100
                pb_process.Value = 100
            Catch ex As Exception
                logger.Debug(ex.Message)
            End Try
            def_l_step("All done")
            ' A window hidden to the tray is logged so it can be brought back.
            If Me.Visible Then
            Else
                logger.Fatal("Need restoration of " & Me.Name)
            End If
            ' The new captions match what the click handlers do once jobDone is set.
            If main.HasChildren Then
                'updating controls on main form
                SetText("End of task")
                def_b_cancel("&Exit")
                def_b_hide("&Open Arma 3 directory")
            End If
        End If

    End Sub


    ''' <summary>
    ''' Copies Arma3GU.exe from the application folder into the game folder, overwriting any copy
    ''' there; a missing game folder or source file shows a message and logs an error.
    ''' </summary>
    Private Sub installArma3GU()
        Dim arma3GU_exe As String = My.Application.Info.DirectoryPath & "\Arma3GU.exe"
        Dim arma3GU_a3path As String = pathToA3Dev & "\Arma3GU.exe"
        If My.Computer.FileSystem.DirectoryExists(pathToA3Dev) Then
            If My.Computer.FileSystem.FileExists(arma3GU_exe) Then
                logger.Debug("Trying to install Arma3GU")
                Dim arguments As String = "copy /Y /B /V /L """ & arma3GU_exe & """ """ & arma3GU_a3path & """"
                logger.Debug(arguments)
                My.Computer.FileSystem.CopyFile(arma3GU_exe, arma3GU_a3path, True)
                logger.Debug("Arma3GU installed")
            Else
                MsgBox("Cannot find Arma3GU.exe in GameUpdater directory." & Environment.NewLine & arma3GU_exe, MsgBoxStyle.Critical)
                logger.Error("Cannot find Arma3GU.exe in GameUpdater directory.")
            End If

        Else
            MsgBox("Cannot access to Arma 3 directory." & Environment.NewLine & arma3GU_a3path, MsgBoxStyle.Critical)
            logger.Error("Cannot access to Arma 3 directory.")
        End If
    End Sub
    ''' <summary>
    ''' Writes the lower-case branch name to branch_override.txt in the game folder, replacing its
    ''' content; Main and any other value both give "main".
    ''' </summary>
    Private Sub mkBranchID(branch As main.Branch)
        Dim branch_override_file As String = String.Format("{0}\branch_override.txt", pathToA3Dev)
        Dim target_branch As String = String.Empty
        Select Case branch
            Case main.Branch.Development
                target_branch = "development"
            Case main.Branch.Legacy
                target_branch = "legacy"
            Case main.Branch.RC
                target_branch = "rc"
            Case Else
                target_branch = "main"
        End Select
        My.Computer.FileSystem.WriteAllText(branch_override_file, target_branch, False)
    End Sub
    ''' <summary>
    ''' Late-bound: any object with a Text property works, with no thread marshalling.
    ''' </summary>
    Private Sub ThreadProcUnsafe(ByRef _sender As Object, ByVal content As String)
        _sender.Text = content
        ' Updates a single line of text in a TextBox on a form.
    End Sub
    ''' <summary>
    ''' Copy all "appmanifest_107410.acf" file detected in @a3dev in arma3_x64.exe
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub mergeManifest()
        logger.Info("merge manifests")
        SetText("Merging Steam Manifests")
        Try
            ' Searches the game folder and all subfolders for this manifest name; every match is
            ' copied to the same appManifest.acf in the root, and any exception stops the loop and
            ' is written to the log box.
            Dim ListFilesManifest() As String = Directory.GetFiles(pathToA3Dev, "appmanifest_107410.acf", SearchOption.AllDirectories)
            SetText(String.Format("manifest(s): {0}", ListFilesManifest.Length))
            For Each foundFile As String In ListFilesManifest
                SetText(String.Format("Manifest: {0}", foundFile))
                FileCopy(foundFile, pathToA3Dev & "\appManifest.acf")
            Next
        Catch ex As Exception
            SetText(String.Format("The process failed: {0}", ex.ToString))
        End Try
    End Sub

    ''' <summary>
    ''' A user close is refused until jobDone; other close reasons are allowed through.
    ''' </summary>
    Private Sub update_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing And Not steamcmd.jobDone Then
            logger.Warn("Unauthorized closing method: UserClosing")
            logger.Warn("CloseReason = UserClosing")
            MsgBox("You cannot close Game Updater in this way. Please, click cancel to exit", MsgBoxStyle.Critical, My.Application.Info.AssemblyName)
            e.Cancel = True
        Else
            logger.Info("authorized closing method: FormOwnerClosing")
        End If
    End Sub

    Private Sub CB_playSound_CheckedChanged(sender As Object, e As EventArgs) Handles CB_playSound.CheckedChanged
        ' sender is read late-bound as the check box.
        logger.Info("playSound changed to " & sender.checked)
        My.Settings.b_playSound = sender.checked
    End Sub

    Private Sub refresh_ui_Tick(sender As Object, e As EventArgs) Handles refresh_ui.Tick
        ' Re-read on each tick so the version label follows the game files as they are updated.
        l_d_ver.Text = AssemblyInfo.GetFileVersionInfoAsString(vars.v_d_path & "\arma3.exe")
    End Sub

    Private Sub l_d_dir_Click(sender As Object, e As EventArgs) Handles l_d_dir.Click
        ' Opens the directory shown in the label in the shell.
        Process.Start(l_d_dir.Text)
    End Sub

End Class
