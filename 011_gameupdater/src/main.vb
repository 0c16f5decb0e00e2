Imports arma3tools_common.functions

''' <summary>
''' The updater's main window: the Steam login, the game folder, the app id and the branch. It prepares the
''' updater (init.load), opens the app id picker (AppID) and the progress window (update_game), and with a login
''' on the command line (/username= /password= [/guardcode=]) hands the run to commandLine instead.
''' </summary>
Public Class main

    Private Shared logger As log4net.ILog = log4net.LogManager.GetLogger("default")

    ''' <summary>
    ''' The branches update_game installs; the option "Branch" holds the number (0, the default, is Development).
    ''' </summary>
    Public Enum Branch
        Development
        Legacy
        Main
        RC
    End Enum

    Public v_steam_login As String = ""
    Public v_steam_passw As String = ""
    Public v_steam_guard As String = ""
    ''' <summary>
    ''' The Steam client ran at start and init.load shut it down: update_game starts it again once logged in.
    ''' </summary>
    Public v_steam_needRestart As Boolean = False

    Private Sub main_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        v_steam_needRestart = steam_api.SteamAPI_IsSteamRunning() AndAlso CBool(application.readParameter(Params.AppKey, "handleSteam", "True"))
        init.load()
        design.PrepareForm(Me)
        tb_d_dir.Text = init.vars.v_d_path
        l_d_appid.Text = Params.AppID_Default.ToString()
        cb_branch.SelectedIndex = CInt(application.readParameter(Params.AppKey, "Branch", 0))
        cb_logonSave.Checked = My.Settings.bool_steam_logonSave
        If My.Settings.bool_steam_logonSave Then
            tb_login.Text = My.Settings.str_steam_login
            tb_passw.Text = My.Settings.str_steam_passw
        End If

        My.Application.interactive = Not My.Application.CommandLineArgs.Any(Function(arg) arg.ToLower.StartsWith("/username="))
    End Sub

    ''' <summary>
    ''' With a login on the command line, commandLine runs the update with this window's folder and app id; the
    ''' program ends once steamcmd has.
    ''' </summary>
    Private Sub main_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If My.Application.interactive Then
            Return
        End If
        logger.Info("Enter command line mode")
        Dim unattended As New commandLine()
        Dim run As Process = steamcmd.steamcmdProcess
        Threading.Tasks.Task.Run(Sub()
                                     run.WaitForExit()
                                     Threading.SpinWait.SpinUntil(Function() steamcmd.jobDone, 10000)
                                     BeginInvoke(New Action(AddressOf System.Windows.Forms.Application.Exit))
                                 End Sub)
    End Sub

    ''' <summary>
    ''' While a command line run goes on, the window only hides: commandLine still reads its fields.
    ''' </summary>
    Private Sub main_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing AndAlso Not My.Application.interactive AndAlso Not steamcmd.jobDone Then
            e.Cancel = True
        End If
    End Sub

    Private Sub b_appid_Click(sender As Object, e As EventArgs) Handles b_appid.Click
        AppID.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Keeps the login (when asked to), stores the branch and the game folder where update_game reads them, and
    ''' opens the progress window in place of this one.
    ''' </summary>
    Private Sub b_update_Click(sender As Object, e As EventArgs) Handles b_update.Click
        If tb_login.Text = "" OrElse tb_passw.Text = "" OrElse tb_d_dir.Text = "" Then
            MsgBox("Please enter your Steam login, your password and the game folder.", MsgBoxStyle.Exclamation, Text)
            Return
        End If
        v_steam_login = tb_login.Text
        v_steam_passw = tb_passw.Text
        My.Settings.bool_steam_logonSave = cb_logonSave.Checked
        My.Settings.str_steam_login = If(cb_logonSave.Checked, tb_login.Text, "")
        My.Settings.str_steam_passw = If(cb_logonSave.Checked, tb_passw.Text, "")

        IO.Directory.CreateDirectory(tb_d_dir.Text)
        My.Computer.Registry.SetValue(options.registryKey, "Branch", cb_branch.SelectedIndex)
        My.Computer.Registry.SetValue(options.registryKey, "path_d", tb_d_dir.Text)
        logger.Info("Update " & l_d_appid.Text & " in " & tb_d_dir.Text)
        Hide()
        update_game.Show()
    End Sub

End Class
