' Runs steamcmd.exe from configuration.currentPath to print information for one app id. It saves
' that output beside the executable as <appid>.data and reports progress on the main form's status
' label and progress bar. The process and log paths live in shared fields, and readLog only
' reports a missing log file.
Imports arma3tools_common
Imports arma3tools_common.configuration

Public Class steamcmd

    Public Shared compiler_StandardOutput As IO.StreamWriter
    Public Shared compiler_StandardError As IO.StreamWriter

    Public Shared steamcmdProcess As Process
    Public Shared compiler_sta As New Process()

    Private Shared logSteamCMD_d = gameupdater.init.vars.INSTALLDIR & "\Logs\" & My.Application.Info.AssemblyName & "Arma 3" & logExtension
    Private Shared logSteamCMD_s = gameupdater.init.vars.INSTALLDIR & "\Logs\" & My.Application.Info.AssemblyName & "Arma 3 [development]" & logExtension

    Public Shared jobDone As Boolean = False

    Public Shared Sub init()

    End Sub

    Public Shared Sub install(appid As Integer)

        main.l_status.Text = "Preparing SteamCMD"
        debug.write("Preparing SteamCMD", "INFO", False)


        steamcmdProcess = New Process()
        steamcmdProcess.StartInfo.FileName = "steamcmd.exe"
        steamcmdProcess.StartInfo.WorkingDirectory = currentPath
        ' For appid 42 the arguments are "+app_info_print 42 +quit", so steamcmd prints the info
        ' and exits without further input.
        steamcmdProcess.StartInfo.Arguments = "+app_info_print " & appid & " +quit"
        steamcmdProcess.StartInfo.UseShellExecute = False
        steamcmdProcess.StartInfo.RedirectStandardOutput = True
        steamcmdProcess.StartInfo.RedirectStandardError = True
        steamcmdProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        steamcmdProcess.EnableRaisingEvents = True


        steamcmdProcess.Start()
        ' Standard error is read asynchronously, so its pipe keeps draining while standard output
        ' is read to the end below.
        steamcmdProcess.BeginErrorReadLine()

        main.l_status.Text = "Updating SteamCMD"

        debug.write("Start: [FileName=" + steamcmdProcess.StartInfo.FileName + ", WorkingDirectory=" + steamcmdProcess.StartInfo.WorkingDirectory, "INFO", False)

        ' ReadToEnd blocks until steamcmd closes its output; doing this before WaitForExit keeps a
        ' full output pipe from stalling the process.
        My.Computer.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\" & appid & ".data", steamcmdProcess.StandardOutput.ReadToEnd(), False)

        steamcmdProcess.WaitForExit()
        ' The final True appends the exit time to the main log instead of overwriting it.
        My.Computer.FileSystem.WriteAllText(logFile, "ExitTime: " & steamcmdProcess.ExitTime.ToString() & vbCrLf, True)
        steamcmdProcess.Close()

        main.ProgressBar1.Value = 100
        main.l_status.Text = "SteamCMD seems ready"

    End Sub

    Public Shared Sub readLog(logFile As String, ByRef timer As Object)

        If My.Computer.FileSystem.FileExists(logFile) Then
        Else
            debug.write("steamcmd/readLog: FileExists(LogFile) = false", "ERROR", False)
        End If

    End Sub

    Public Shared Sub upd_rtb_log()

    End Sub

End Class
