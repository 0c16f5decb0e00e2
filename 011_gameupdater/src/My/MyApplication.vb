' Application-level event handlers that run around the program's main window: startup reads
' command-line switches and checks where the program is installed, and the other handlers react to
' network loss, shutdown, unhandled exceptions and a second launch. All handlers write to one
' shared log4net logger. Startup sets the debug and beta flags in init.vars before the main window
' needs them; the shutdown and crash handlers read SteamCMD state to report or stop an unfinished
' update.
Imports System.Runtime.InteropServices
Imports System.Windows
Imports SharedResources
Imports Microsoft.VisualBasic.Devices
Imports log4net

Namespace My

    Partial Friend Class MyApplication
        ''' <summary>
        ''' P/Invoke declaration; OpenConsole is the only caller and absorbs the load failures.
        ''' </summary>
        <DllImport("kernel32.dll", EntryPoint:="AllocConsole", CharSet:=CharSet.Auto, SetLastError:=True)>
        Private Shared Function AllocConsole() As Boolean
        End Function
        ''' <summary>
        ''' AllocConsole where kernel32 is (Windows); elsewhere the program keeps the console it was started from.
        ''' </summary>
        Private Shared Function OpenConsole() As Boolean
            Try
                Return AllocConsole()
            Catch ex As Exception When TypeOf ex Is DllNotFoundException OrElse TypeOf ex Is EntryPointNotFoundException
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Every handler here logs through this one named logger, so its output follows whatever
        ''' log4net configuration defines "default".
        ''' </summary>
        Private ReadOnly logger As ILog = LogManager.GetLogger("default")
        Public Sub startup_sub() Handles Me.Startup
            logger.Debug("=====================================================================")
            logger.Debug("Startup")
            ' Select is lazy, so OpenConsole runs once for each matching argument as the loop
            ' enumerates it. The prefix test ignores case, so "-Debug" and "-debugger" both match.
            ' Debug mode is switched on whether or not a console was actually opened.
            For Each consoleOpened As Boolean In My.Application.CommandLineArgs.Where(Function(arg) arg.ToLower.StartsWith("-debug")).Select(Function(arg) OpenConsole())
                init.vars.debug = True
                logger.Debug("Switched to debug mode")
            Next
            ' Matches arguments the same way as -debug; repeating the switch calls EnableBeta
            ' again.
            For Each argument As String In My.Application.CommandLineArgs.Where(Function(arg) arg.ToLower.StartsWith("-beta"))
                init.vars.beta = True
                logger.Info("Switched to beta mode")
                BI_steamCMD.EnableBeta()
            Next
            Dim GameUpdater_Path As String = My.Application.Info.DirectoryPath
            ' The tools directory is taken to be the parent of the program's own folder, so the
            ' program is expected to sit in a subfolder next to arma3tools.exe.
            Dim GameUpdater_Parent As String = My.Computer.FileSystem.GetParentPath(GameUpdater_Path)
            ' A missing executable only warns and logs; startup still goes on to interactive mode.
            If My.Computer.FileSystem.FileExists(GameUpdater_Parent & "\arma3tools.exe") = False Then
                MsgBox("GameUpdater should be in your Arma 3 Tools directory to work as expected.", MsgBoxStyle.Critical)
                logger.Fatal("GameUpdater is not in Arma 3 Tools directory")
            End If
            logger.Info("Enter interactive mode")
        End Sub
        Public Sub NetworkChange(ByVal sender As Object, ByVal e As NetworkAvailableEventArgs) Handles Me.NetworkAvailabilityChanged
            ' Only a loss of network is reported; regaining it triggers nothing.
            If e.IsNetworkAvailable = False Then
                logger.Fatal("NetworkAvailabilityChanged")
                Dim MsgBoxContainer As New MessageBoxTemplate With {.Buttons = MessageBoxButton.OK, .Image = MessageBoxImage.Exclamation, .Caption = "Game Updater", .Body = "Your computer has lost the network, if the update doesn't continue, please, restart Game Updater"}
                SharedResources.MessageBox.Show(MsgBoxContainer)
            End If
        End Sub
        Public Sub Shutdown_event(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shutdown
            ' jobDone still false at exit means no update finished, either because none ran or
            ' because it was cancelled.
            If steamcmd.jobDone = False Then
                logger.Warn("No update done or Process canceled")
            End If
            logger.Info("" & e.ToString & "(exit)")
        End Sub
        Public Property interactive As Boolean
        Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            logger.Fatal("== UnhandledException ==")
            logger.Fatal("Sender: " & sender.ToString())
            logger.Fatal("Exception message: " & e.Exception.Message)
            logger.Fatal("HResult: " & e.Exception.HResult.ToString())
            ' Inner-exception details are logged only when one exists; the outer exception gives
            ' just its message and HResult.
            If e.Exception.InnerException IsNot Nothing Then
                logger.Fatal("Message: " & e.Exception.InnerException.Message)
                logger.Fatal("Source: " & e.Exception.InnerException.Source)
                logger.Fatal("StackTrace: " & e.Exception.InnerException.StackTrace)
                logger.Fatal("TargetSite: " & e.Exception.InnerException.TargetSite.Name)
                logger.Fatal("MethodHandle: " & e.Exception.InnerException.TargetSite.MethodHandle.Value.ToString)
                logger.Fatal("Ms HelpLink: " & e.Exception.InnerException.HelpLink)
            End If
            ' Stops any running SteamCMD process before the program exits, so a download is not
            ' left running after the crash.
            If arma3tools_common.diag.system.steamcmd_isRunning() = True Then
                logger.Warn("Aborting Steam operations...")
                arma3tools_common.diag.system.killProcessesByName("steamcmd")
            End If
            MsgBox("An unhandled exception has been throwed." & vbCrLf & e.Exception.Message, MsgBoxStyle.OkOnly, "Game Updater: Unhandled exception")
            ' Setting ExitApplication ends the program once the message box is closed.
            e.ExitApplication = True
        End Sub
        Public Sub StartupNextInstance_event() Handles Me.StartupNextInstance
            logger.Error("Attempt to start a new instance")
            ' This handler runs in the instance already open when a second launch is attempted.
            If MsgBox("It seems GameUpdater is already running, do you want to kill the previous instance?", MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton1, My.Application.Info.AssemblyName) = MsgBoxResult.Yes Then
                arma3tools_common.debug.write("proc.CloseMainWindow(GameUpdater)", "SYSEM", False)
                ' The process list also includes this running instance, so its own main window is
                ' asked to close as well. CloseMainWindow only sends a close request and does not
                ' force the process to end.
                For Each proc As Process In Process.GetProcessesByName("GameUpdater")
                    proc.CloseMainWindow()
                Next
            Else
                ' ActiveForm is Nothing when none of this program's windows has focus, and then
                ' nothing is brought forward.
                If Form.ActiveForm IsNot Nothing Then
                    Form.ActiveForm.Show()
                End If
            End If
        End Sub
    End Class

End Namespace
