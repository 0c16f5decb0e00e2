Imports arma3tools_common
Imports arma3tools_common.configuration

Public Class steamcmd

    Public Shared compiler_StandardOutput As IO.StreamWriter
    Public Shared compiler_StandardError As IO.StreamWriter

    Public Shared compiler_dev As Process
    Public Shared compiler_sta As New Process()

    Private Shared logSteamCMD_d = gameupdater.init.vars.INSTALLDIR & "\Logs\" & My.Application.Info.AssemblyName & "Arma 3" & logExtension
    Private Shared logSteamCMD_s = gameupdater.init.vars.INSTALLDIR & "\Logs\" & My.Application.Info.AssemblyName & "Arma 3 [development]" & logExtension

    Public Shared jobDone As Boolean = False

    Public Shared Sub init()

    End Sub

    ''' <summary>
    ''' Runs steamcmd in currentPath to print app info for appid. The output overwrites
    ''' "&lt;appid&gt;.data" in the application folder.
    ''' </summary>
    Public Shared Sub install(appid As Integer)

        main.l_status.Text = "Preparing SteamCMD"
        debug.write("Preparing SteamCMD", "INFO", False)


        compiler_dev = New Process()
        compiler_dev.StartInfo.FileName = "steamcmd.exe"
        compiler_dev.StartInfo.WorkingDirectory = currentPath
        compiler_dev.StartInfo.Arguments = "+app_info_print " & appid & " +quit"
        ' Redirecting the streams requires UseShellExecute to be False.
        compiler_dev.StartInfo.UseShellExecute = False
        compiler_dev.StartInfo.RedirectStandardOutput = True
        compiler_dev.StartInfo.RedirectStandardError = True
        compiler_dev.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        compiler_dev.EnableRaisingEvents = True


        compiler_dev.Start()
        compiler_dev.BeginErrorReadLine()

        main.l_status.Text = "Updating SteamCMD"

        debug.write("Start: [FileName=" + compiler_dev.StartInfo.FileName + ", WorkingDirectory=" + compiler_dev.StartInfo.WorkingDirectory, "INFO", False)

        ' ReadToEnd blocks until steamcmd closes its output, so the caller waits for the whole
        ' run.
        My.Computer.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\" & appid & ".data", compiler_dev.StandardOutput.ReadToEnd().ToString(), False)

        ' Appends to logFile rather than overwriting it.
        compiler_dev.WaitForExit()
        My.Computer.FileSystem.WriteAllText(logFile, "ExitTime: " & compiler_dev.ExitTime.ToString() & vbCrLf, True)
        compiler_dev.Close()

        ' Progress and status are set to done without checking steamcmd's exit code.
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
