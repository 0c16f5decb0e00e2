Imports System.Reflection
Imports System.Threading
Imports gameupdater

''' <summary>
''' 011 GameUpdater: updates the game's folder through steamcmd (the stand-in, with the game's files in its
''' content store), from its windows or unattended from the command line.
''' </summary>
Public Class GameUpdaterTests
    Implements IDisposable

    Private ReadOnly _dir As New TempDir()
    Private ReadOnly _steam As String
    Private ReadOnly _game As String
    Private ReadOnly _currentPath As String = arma3tools_common.configuration.currentPath

    Sub New()
        ' As installed: GameUpdater\ beside arma3tools.exe, steamcmd.exe in it, run from it.
        _steam = Path.Combine(_dir.Path, "GameUpdater")
        _game = Path.Combine(_dir.Path, "Arma 3 [development]")
        _dir.File("arma3tools.exe")
        _dir.File(Path.Combine("GameUpdater", "content", "107410", "arma3.exe"), "game")
        Directory.CreateDirectory(Path.Combine(_steam, "package"))
        Directory.CreateDirectory(_game)
        File.Copy(Path.Combine(BinDir, "steamcmd.exe"), Path.Combine(_steam, "steamcmd.exe"))
        Process.Start("chmod", "+x """ & Path.Combine(_steam, "steamcmd.exe") & """").WaitForExit()
        Registry.CurrentUser.DeleteSubKeyTree("Software\selrovel interactive\GameUpdater", False)
        ' Flushed: a program of its own reads it at once.
        Using k = Registry.CurrentUser.CreateSubKey("Software\selrovel interactive\GameUpdater")
            k.SetValue("path_d", _game)
            k.Flush()
        End Using
        arma3tools_common.configuration.currentPath = _steam & Path.DirectorySeparatorChar
        steamcmd.jobDone = False
        For Each name In {"hasEnded", "requestExit"}
            GetType(update_game).GetField(name, BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, False)
        Next
    End Sub

    Sub Dispose() Implements IDisposable.Dispose
        arma3tools_common.configuration.currentPath = _currentPath
        Registry.CurrentUser.DeleteSubKeyTree("Software\selrovel interactive\GameUpdater", False)
        _dir.Dispose()
    End Sub

    ''' <summary>
    ''' The window's default instance (as the program's own code names it) on this thread.
    ''' </summary>
    Private Shared Function DefaultForm(name As String) As Form
        Dim forms = GetType(main).Assembly.GetTypes().Single(Function(t) t.Name = "MyProject") _
            .GetProperty("Forms", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Return DirectCast(forms.GetType().GetProperty(name).GetValue(forms), Form)
    End Function

    ''' <summary>
    ''' Runs the window thread's messages until the condition holds.
    ''' </summary>
    Private Shared Sub PumpUntil(condition As Func(Of Boolean), what As String)
        Dim until = Date.Now.AddSeconds(60)
        While Not condition()
            Assert.True(Date.Now < until, "waited in vain for " & what)
            Application.DoEvents()
            Thread.Sleep(10)
        End While
    End Sub

    ''' <summary>
    ''' Answers the dialogs that open on the window thread, other than the updater's two windows; keeps the
    ''' captions of those it answers.
    ''' </summary>
    Private Class Answerer
        Implements IDisposable
        Private ReadOnly _timer As New Windows.Forms.Timer With {.Interval = 100}
        Public ReadOnly Seen As New List(Of String)

        Sub New(answer As Action(Of Form))
            AddHandler _timer.Tick, Sub()
                                        For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Visible AndAlso Not TypeOf x Is main AndAlso Not TypeOf x Is update_game).ToList()
                                            Seen.Add(f.GetType().Name & ": " & f.Text)
                                            answer(f)
                                        Next
                                    End Sub
            _timer.Start()
        End Sub

        Sub Dispose() Implements IDisposable.Dispose
            _timer.Dispose()
        End Sub
    End Class

    ''' <summary>
    ''' Opens the main window and starts the update with the login and game folder given.
    ''' </summary>
    Private Function StartUpdate() As Form
        Dim m = DefaultForm("main")
        m.Show()
        FindControl(Of TextBox)(m, "tb_login").Text = "player"
        FindControl(Of TextBox)(m, "tb_passw").Text = "secret"
        FindControl(Of TextBox)(m, "tb_d_dir").Text = _game
        FindControl(Of Button)(m, "b_update").PerformClick()
        Return DefaultForm("update_game")
    End Function

    <Fact>
    Public Sub Update_AsksTheGuardCodeThenFinishesTheGameFolder()
        Dim seen As List(Of String) = Nothing
        InDirectory(_steam, Sub() OnWindowThread(
            Sub()
                Using dialogs As New Answerer(Sub(f)
                                                  ' The Steam Guard dialog: the code typed, then Validate.
                                                  FindControl(Of TextBox)(f, "code").Text = "ab12c"
                                                  FindControl(Of Button)(f, "btn_validate").PerformClick()
                                              End Sub)
                    Dim progress = StartUpdate()
                    PumpUntil(Function() steamcmd.jobDone, "the end of the update")
                    seen = dialogs.Seen
                    Assert.Equal(100, FindControl(Of ProgressBar)(progress, "pb_process").Value)
                    Dim finish = FindControl(Of Button)(progress, "b_cancel")
                    Assert.Equal("&Exit", finish.Text)
                    finish.PerformClick()
                    Assert.True(progress.IsDisposed)
                End Using
            End Sub))

        Assert.Equal({"FormAuthenticator: Mobile Authenticator"}, seen)
        ' steamcmd got the code (it remembers the user) and the code was not kept.
        Assert.Equal({"player"}, File.ReadAllLines(Path.Combine(_steam, "config", "loginusers.txt")))
        Assert.Equal("", Microsoft.OneCode.Utilities.NativeMethods.GetPrivateProfileStringW("Steam", "guard_code", Path.Combine(BinDir, "_data", "data.ini"), "none"))
        ' The game's files, the merged manifest, the branch and the helper.
        Assert.Equal("game", File.ReadAllText(Path.Combine(_game, "arma3.exe")))
        Assert.Contains("""BetaKey""" & vbTab & vbTab & """development""", File.ReadAllText(Path.Combine(_game, "appManifest.acf")))
        Assert.Equal("development", File.ReadAllText(Path.Combine(_game, "branch_override.txt")))
        Assert.True(File.Exists(Path.Combine(_game, "Arma3GU.exe")))
    End Sub

    <Fact>
    Public Sub Update_WithAWrongGuardCode_ReportsTheErrorAndSkipsTheAfterUpdateSteps()
        Dim seen As List(Of String) = Nothing
        InDirectory(_steam, Sub() OnWindowThread(
            Sub()
                Using dialogs As New Answerer(Sub(f)
                                                  If TypeOf f Is FormAuthenticator Then FindControl(Of TextBox)(f, "code").Text = "ab1"
                                                  f.Close()
                                              End Sub)
                    Dim progress = StartUpdate()
                    PumpUntil(Function() steamcmd.jobDone, "the end of the update")
                    seen = dialogs.Seen
                    FindControl(Of Button)(progress, "b_cancel").PerformClick()
                End Using
            End Sub))

        Assert.True(seen.Count = 2, String.Join(vbLf, seen))
        Assert.Equal("FormAuthenticator: Mobile Authenticator", seen(0))
        Assert.EndsWith(": Game Updater: ERROR", seen(1))
        Assert.False(File.Exists(Path.Combine(_steam, "config", "loginusers.txt")))
        Assert.False(File.Exists(Path.Combine(_game, "branch_override.txt")))
        Assert.False(File.Exists(Path.Combine(_game, "Arma3GU.exe")))
    End Sub

    <Fact>
    Public Sub Load_RewritesAnOutdatedDataIni()
        Dim target = Path.Combine(BinDir, "_data", "data.ini")
        Directory.CreateDirectory(Path.GetDirectoryName(target))
        File.WriteAllText(target, "[Steam]" & vbCrLf & "rev=0.1" & vbCrLf & "guard_code=OLD12" & vbCrLf)
        InDirectory(_steam, Sub() OnWindowThread(
            Sub()
                Dim m = DefaultForm("main")
                m.Show()
                m.Close()
            End Sub))
        Dim ini = File.ReadAllText(target)
        Assert.Contains("rev=0.58.186", ini)
        Assert.DoesNotContain("OLD12", ini)
    End Sub

    <Fact>
    Public Sub Cancel_StopsSteamcmdBeforeTheGameIsInstalled()
        _dir.File(Path.Combine("GameUpdater", "config", "loginusers.txt"), "player")
        Environment.SetEnvironmentVariable("STEAMCMD_STEP_MS", "2000")
        Try
            InDirectory(_steam, Sub() OnWindowThread(
                Sub()
                    Using dialogs As New Answerer(Sub(f) f.DialogResult = DialogResult.Yes)
                        Dim progress = StartUpdate()
                        Dim log = FindControl(Of RichTextBox)(progress, "rtb_log")
                        PumpUntil(Function() log.Text.Contains("Logged in OK"), "the login")
                        Assert.True(arma3tools_common.diag.system.steamcmd_isRunning())
                        FindControl(Of Button)(progress, "b_cancel").PerformClick()
                        Assert.Equal({"Confirm"}, dialogs.Seen.Select(Function(s) s.Split(" "c).Last()))
                    End Using
                End Sub))
        Finally
            Environment.SetEnvironmentVariable("STEAMCMD_STEP_MS", Nothing)
        End Try

        Assert.False(arma3tools_common.diag.system.steamcmd_isRunning())
        Assert.False(steamcmd.jobDone)
        Assert.False(File.Exists(Path.Combine(_game, "steamapps", "appmanifest_107410.acf")))
    End Sub

    <Fact>
    Public Sub AppIdPicker_SetsTheAppToUpdate()
        Dim appId As String = Nothing
        InDirectory(_steam, Sub() OnWindowThread(
            Sub()
                Using dialogs As New Answerer(Sub(f)
                                                  FindControl(Of NumericUpDown)(f, "NumericUpDown1").Value = 221100
                                                  FindControl(Of Button)(f, "Button1").PerformClick()
                                              End Sub)
                    Dim m = DefaultForm("main")
                    m.Show()
                    FindControl(Of Button)(m, "b_appid").PerformClick()
                    appId = FindControl(Of Label)(m, "l_d_appid").Text
                    m.Close()
                End Using
            End Sub))
        Assert.Equal("221100", appId)
    End Sub

    ''' <summary>
    ''' Runs the installed updater with the command line given, as a program of its own.
    ''' </summary>
    Private Function RunUpdater(ParamArray args As String()) As String
        For Each f In Directory.GetFiles(BinDir).Where(Function(x) x.EndsWith(".dll") OrElse x.Contains("GameUpdater.exe"))
            File.Copy(f, Path.Combine(_steam, Path.GetFileName(f)), True)
        Next
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(_steam, "GameUpdater.exe") & """ " & String.Join(" ", args)) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .WorkingDirectory = _steam}
        Using p = Process.Start(info)
            Dim output = p.StandardOutput.ReadToEndAsync()
            If Not p.WaitForExit(60000) Then
                p.Kill()
                Assert.True(False, "GameUpdater did not end: " & output.Result)
            End If
            Return output.Result
        End Using
    End Function

    <Fact>
    Public Sub CommandLine_UpdatesTheGameWithTheLoginGiven()
        Dim output = RunUpdater("/username=player", "/password=secret", "/guardcode=AB12C")

        Assert.Contains("Success! App '107410' fully installed.", output)
        Assert.True(File.Exists(Path.Combine(_game, "arma3.exe")), output)
        Assert.Equal("game", File.ReadAllText(Path.Combine(_game, "arma3.exe")))
        Assert.Equal({"player"}, File.ReadAllLines(Path.Combine(_steam, "config", "loginusers.txt")))
    End Sub

    Private Declare Function XOpenDisplay Lib "libX11.so.6" (name As IntPtr) As IntPtr
    Private Declare Function XKeysymToKeycode Lib "libX11.so.6" (display As IntPtr, keysym As IntPtr) As Byte
    Private Declare Function XTestFakeKeyEvent Lib "libXtst.so.6" (display As IntPtr, keycode As Integer, press As Integer, delay As IntPtr) As Integer
    Private Declare Function XFlush Lib "libX11.so.6" (display As IntPtr) As Integer

    <Fact>
    Public Sub CommandLine_WithoutAGuardCode_ShowsTheLoginFailureAndEnds()
        Dim ended As New ManualResetEventSlim()
        ' The user answers the box in front with Return.
        Dim user = Task.Run(Sub()
                                Dim display = XOpenDisplay(IntPtr.Zero)
                                Dim enter = XKeysymToKeycode(display, New IntPtr(&HFF0D))
                                While Not ended.Wait(1000)
                                    XTestFakeKeyEvent(display, enter, 1, IntPtr.Zero) : XTestFakeKeyEvent(display, enter, 0, IntPtr.Zero) : XFlush(display)
                                End While
                            End Sub)
        Dim output As String
        Try
            output = RunUpdater("/username=player", "/password=secret")
        Finally
            ended.Set() : user.Wait()
        End Try

        Assert.Contains("Login Failure: Invalid Steam Password", output)
        Assert.False(arma3tools_common.diag.system.steamcmd_isRunning())
        Assert.False(File.Exists(Path.Combine(_game, "arma3.exe")))
    End Sub

    <Fact>
    Public Sub DebugAndBetaSwitches_MarkTheBetaAndKeepTheUpdaterRunning()
        Dim output = RunUpdater("-debug", "-beta", "/username=player", "/password=secret", "/guardcode=AB12C")

        Assert.Contains("Success! App '107410' fully installed.", output)
        Assert.Equal("publicbeta", File.ReadAllText(Path.Combine(_steam, "package", "beta")).TrimStart(ChrW(&HFEFF)))
    End Sub

End Class
