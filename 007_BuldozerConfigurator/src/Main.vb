' Writes a chosen preset as buldozer.cfg into the install folder and records a launch command for
' two targets: registry values under KeyPath (SetOb) and the XML options file (SetTb). Main_Load
' reads command-line switches and finds the install folder from arguments, user options, a mounted
' P: drive or a Documents default. It then checks which targets exist. The fields _installPath,
' _gameExe and _settingValue are shared: SetBuldozerPath rebuilds them whenever the path box or
' the UseGamePath tick changes, and btn_save_Click reads them. With /noui the form hides, runs the
' save handler at once, and exits.
Imports System.IO
Imports LibCommon
Imports LibCommon.Logger
Imports LibCommon.Extension_methods
Public Class Main

    Private _toolsPath As String
    Private _installPath As String = ""

    ''' <summary>
    ''' Preset bytes from resources, later decoded as UTF-8 by WriteConfigFile. Each time a preset
    ''' option is ticked, opt_CheckedChanged replaces this value.
    ''' </summary>
    Private _configFile = My.Resources._1_standard
    ''' <summary>
    ''' Overwritten by SetBuldozerPath before any save, so this starting text is not what gets
    ''' written.
    ''' </summary>
    Private _settingValue As String = "-buldozer -name=Buldozer -window -noLand -exThreads=0 -noLogs -noAsserts"
    Private _settingName As String = "%External Viewer"
    Private _dllPath As String
    Private _gameExe As String = String.Empty
    Private _cfgType As String = ""
    ''' <summary>
    ''' Extra arguments added by /apex. They start with a space so they can be appended straight
    ''' onto a command.
    ''' </summary>
    Private _settingValueDev As String = ""
    Private _tbExists As Boolean = False
    Private _obExists As Boolean = False
    Private _noUi As Boolean = False
    Const KeyPath As String = "Software\bohemia interactive\Object Builder\CConfig"


    ''' <summary>
    ''' Untyped. It holds the full path of the XML options file once Main_Load has built it.
    ''' </summary>
    Private _optionsFile

    Private Sub Main_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Initialize logger
        LibCommon.Main.Init("BuldozerConfigurator")
        ' The tools path is known only once LibCommon is initialised.
        _toolsPath = LibCommon.Config.InstallDir
        _dllPath = _toolsPath & "\ObjectBuilder"

        ' Check license
        LibCommon.Modules.License.IsSigned(False, "default")

        ' Parse args
        'If arg is directory used it as install directory
        For Each arg As String In My.Application.CommandLineArgs
            ' A quoted folder that ends in a backslash, such as "D:\Projects\", arrives as
            ' D:\Projects" under Windows argument parsing. Dropping the quote gives D:\Projects\,
            ' which Directory.Exists accepts.
            If arg.EndsWith("""") = True Then
                arg = arg.Substring(0, arg.Length - 1)
            End If

            If arg.ToLower.StartsWith("/apex") Then
                _settingValueDev = " -disableSteam -worldCfg=Tanoa -dta=A3"
            End If

            If arg.ToLower.StartsWith("/noui") Then
                _noUi = True
            End If

            ' No path can be both a folder and a file, so each argument sets at most one of these.
            ' With several folders, the last one wins.
            If IO.Directory.Exists(arg) Then
                _installPath = arg
                Log.InfoFormat("Buldozer path (startup args) = {0}", _installPath)
            End If

            ' SetBuldozerPath later puts it at the front of the launch command.
            If IO.File.Exists(arg) Then
                _gameExe = arg
                Log.InfoFormat("Game executable (startup args) = {0}", _gameExe)
            End If
        Next

        ' Search for buldozer install
        'If no install given as parameter
        If My.Computer.FileSystem.DirectoryExists(_installPath) Then
        Else
            ' When this option is on, only its Path is tried. If that folder is missing,
            ' _installPath stays empty and the check below ends the program, unless /noui is set.
            If Config.IniGet("ProjectDrive", "User", "", "undefined").ToBool(False) Then
                Dim dir As String = Config.IniGet("ProjectDrive", "Path", "", "undefined")
                If My.Computer.FileSystem.DirectoryExists(dir) Then
                    Log.InfoFormat("Buldozer path (from user options) = {0}", dir)
                    _installPath = dir
                End If
            Else
                If "P:\buldozer.exe".IsFile Then
                    ' From mounted drive
                    _installPath = "P:\"
                    Log.InfoFormat("Buldozer path (Mounted P drive) = {0}", _installPath)
                Else
                    ' Use default
                    _installPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & IO.Path.DirectorySeparatorChar & "Arma 3 Projects"
                    Log.InfoFormat("Buldozer path (defaulted) = {0}", _installPath)
                End If
            End If
        End If

        ' Update values after install path search
        SetBuldozerPath()
        ' Setting the text raises BuldozerPath_TextChanged, which reruns SetBuldozerPath and unticks
        ' UseGamePath.
        BuldozerPath.Text = _installPath

        opt_default.Checked = True
        Log.InfoFormat("Install directory = {0}", _installPath)
        Log.InfoFormat("Tools Directory = {0}", LibCommon.Config.InstallDir)
        Log.InfoFormat("Terrain Builder = {0}TerrainBuilder", _toolsPath)
        Log.InfoFormat("Object Builder = {0}ObjectBuilder", _toolsPath)
        lb_applyTo.SelectedIndex = 0
        If My.Computer.FileSystem.DirectoryExists(_installPath) Then
            l_pdrive.Image = My.Resources.taskSucceeded_ca
            ' Either spelling of the executable counts as a valid install.
            If My.Computer.FileSystem.FileExists(_installPath & "\buldozer.exe") Or My.Computer.FileSystem.FileExists(_installPath & "\bulldozer.exe") Then
                l_pdrive.Image = My.Resources.taskSucceeded_ca
                Log.InfoFormat("Buldozer path = {0}", _installPath)
            Else
                If _noUi = False Then
                    MsgBox(My.Resources.str_error_3, MsgBoxStyle.Critical)
                    Log.Fatal(My.Resources.str_error_3)
                    ' Leaves out the /noui run, which carries on so it can log and save anyway.
                    Application.ExitThread()
                End If
            End If
        Else
            If _noUi = False Then
                MsgBox(My.Resources.str_error_1, MsgBoxStyle.Critical)
                Log.Fatal(My.Resources.str_error_1)
                Application.ExitThread()
            End If
        End If

        ' Object Builder
        Try
            ' When Object Builder's settings key exists, the target choice stays open and _obExists
            ' is set. Otherwise the choice is locked to the third entry.
            If UserKeyExists(KeyPath) Then
                lb_applyTo.Enabled = True
                _obExists = True
            Else
                lb_applyTo.Enabled = False
                ' Index 2 falls into btn_save_Click's final branch, so only SetTb runs.
                lb_applyTo.SelectedIndex = 2
            End If
        Finally
            My.Computer.Registry.CurrentUser.Close()
        End Try
        If _obExists = True Then Log.Info("Object Builder install found")

        ' Terrain Builder
        Try
            ' Registry.GetValue returns Nothing when the key itself is missing, and gives the
            ' default only when the value is absent. Checking the key first keeps the += below
            ' from acting on Nothing.
            If Not UserKeyExists("Software\bohemia interactive\arma 3 tools") Then
                _optionsFile = _toolsPath & "\TerrainBuilder"
            Else
                _optionsFile = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\bohemia interactive\arma 3 tools", "Path", _toolsPath)
                _optionsFile += "\TerrainBuilder"
            End If
        Finally
            My.Computer.Registry.CurrentUser.Close()
        End Try

        ' With no registry entry, this builds, for example,
        ' <tools>\TerrainBuilder\TerrainBuilder.opt. _tbExists depends only on that file existing.
        _optionsFile += "\TerrainBuilder.opt"
        If My.Computer.FileSystem.FileExists(_optionsFile) Then
            _tbExists = True
        End If
        If _tbExists = True Then Log.Info("Terrain Builder install found")

        If _noUi = True Then
            Log.Info("Leaving interactive mode")
            Me.Visible = False
            Me.Hide()
            Try
                ' Only a missing folder is caught, for example when WriteAllText targets a
                ' nonexistent _installPath. Any other exception is not handled here.
                btn_save_Click(New Object(), New System.EventArgs())
            Catch ex As DirectoryNotFoundException
                Log.Fatal(ex.Message)
            End Try
            Application.Exit()
        End If
    End Sub

    Private Sub opt_CheckedChanged(sender As Object, e As EventArgs) Handles opt_low.CheckedChanged, _
        opt_standard.CheckedChanged, _
        opt_standard.CheckedChanged, _
        opt_high.CheckedChanged, _
        opt_veryHigh.CheckedChanged, _
        opt_Ultra.CheckedChanged, _
        opt_default.CheckedChanged
        ' CheckedChanged fires both for the option losing its tick and for the one gaining it.
        ' Only the newly ticked option updates the preview, the preset and the label.
        If sender.checked Then

            With Config_description
                .Text = "Preset: "
                Select Case sender.Name

                    Case opt_low.Name
                        .Image = My.Resources.img_prev0
                        _configFile = My.Resources._0_low
                        _cfgType = "Low"

                    Case opt_standard.Name
                        .Image = My.Resources.img_prev1
                        _configFile = My.Resources._1_standard
                        _cfgType = "Standard"

                    Case opt_high.Name
                        .Image = My.Resources.img_prev2
                        _configFile = My.Resources._2_high
                        _cfgType = "High"

                    Case opt_veryHigh.Name
                        .Image = My.Resources.img_prev3
                        _configFile = My.Resources._3_veryHigh
                        _cfgType = "Very high"

                    Case opt_Ultra.Name
                        .Image = My.Resources.img_prev4
                        _configFile = My.Resources._4_ultra
                        _cfgType = "Ultra"

                    Case opt_default.Name
                        .Image = My.Resources.img_prev5
                        _configFile = My.Resources._5_default
                        _cfgType = "Default"

                End Select
                .Text &= _cfgType
            End With


        End If
    End Sub

    Private Sub help_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles help.Click
        Process.Start("https://community.example/wiki/Buldozer_Configurator")
    End Sub

    Private Sub WriteConfigFile(ByVal preset As Object)
        ' Create buldozer.cfg
        Dim str As String = System.Text.Encoding.UTF8.GetString(preset)
        ' Append is False, so any existing buldozer.cfg is replaced completely.
        My.Computer.FileSystem.WriteAllText((_installPath & "\buldozer.cfg"), str, False)
    End Sub

    Private Sub btn_save_Click(sender As System.Object, e As System.EventArgs) Handles btn_save.Click
        WriteConfigFile(_configFile)
        ' The base command from SetBuldozerPath gets the relative config argument and any /apex
        ' extras, for example "P:\buldozer.exe  -buldozer ... -noAsserts -cfg=buldozer.cfg ".
        ' Because the application exits after saving, this is appended only once.
        _settingValue &= " -cfg=buldozer.cfg " & _settingValueDev
        ' Index 0 applies to both targets, 1 to SetOb only, and anything else to SetTb only. SetOb
        ' must run before SetTb, because SetTb replaces _settingValue with its own command.
        If lb_applyTo.SelectedIndex = 0 Then
            SetOb()
            SetTb()
        ElseIf lb_applyTo.SelectedIndex = 1 Then
            SetOb()
        Else
            SetTb()
        End If

        If _noUi = False Then
            MsgBox(My.Resources.str_success, MsgBoxStyle.Information)
            Log.Info(My.Resources.str_success)
        End If
        Application.Exit()
    End Sub

    ''' <summary>
    ''' Whether the key exists under HKEY_CURRENT_USER. The key opened to check is closed again.
    ''' </summary>
    Private Shared Function UserKeyExists(ByVal keyPath As String) As Boolean
        Using key As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey(keyPath)
            Return key IsNot Nothing
        End Using
    End Function

    Private Sub SetOb()
        Log.Info("Applying settings to Object Builder...")
        ' Skipping here leaves the registry untouched. The preset file has already been written by
        ' btn_save_Click.
        If _obExists = False Then
            If _noUi = False Then MsgBox("Cannot find Object Builder, skip configuration.", MsgBoxStyle.Critical)
            Exit Sub
        End If

        Try
            If Not UserKeyExists("Software\bohemia interactive\arma 3 tools") Then
                _dllPath = _toolsPath & "\ObjectBuilder"
            Else
                _dllPath = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\bohemia interactive\arma 3 tools", "Path", _toolsPath)
                _dllPath += "\ObjectBuilder"
            End If
        Finally
            My.Computer.Registry.CurrentUser.Close()
        End Try
        ' Registry.SetValue creates the key if it is missing. The stored value name comes from
        ' _settingName.
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\bohemia interactive\Object Builder\CConfig", _settingName, _settingValue)
        Log.InfoFormat("Startup args: {0}", _settingValue)
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\bohemia interactive\Object Builder\CConfig", "\DLL Folder", _dllPath)
        Log.InfoFormat("DLL folder: {0}", _dllPath)
    End Sub

    Private Sub SetTb()
        Log.InfoFormat("Applying setting to Terrain Builder...")
        If _tbExists = False Then
            If _noUi = False Then MsgBox("Cannot find Terrain Builder, skip configuration.", MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' This target gets its own command. The config is given as an absolute path on P:, and the
        ' executable is left out because it is stored separately in exeFilePath.
        _settingValue = "-buldozer -name=Buldozer -window -exThreads=0 -disableSteam -noAsserts -cfg=p:\buldozer.cfg -showScriptErrors " & _settingValueDev
        ' Precedence: an executable from the command line, then arma3.exe in _installPath when
        ' UseGamePath is ticked, then P:\Buldozer.exe.
        If _gameExe.IsNullOrEmpty = False Then
            ' An executable given on the command line is kept.
        ElseIf UseGamePath.Checked Then
            _gameExe = Path.Combine(_installPath, "arma3.exe")
        Else
            _gameExe = "P:\Buldozer.exe"
        End If

        ''XML Options view ''''
        Dim OptDoc As New XML.XmlDocument
        ' With no resolver, the loader does not fetch external DTDs or entities referenced by the
        ' options file.
        OptDoc.XmlResolver = Nothing
        OptDoc.Load(_optionsFile)
        If (_gameExe = String.Empty) And (UseGamePath.Checked = False) Then
            _gameExe = "P:\Buldozer.exe"
        End If

        ' "//" finds the first matching element anywhere in the file. If the element is absent,
        ' SelectSingleNode returns Nothing and this assignment throws.
        OptDoc.DocumentElement.SelectSingleNode("//exeFilePath").InnerText = _gameExe
        Log.InfoFormat("Path to Buldozer: {0}", _gameExe)

        OptDoc.DocumentElement.SelectSingleNode("//launchCommand").InnerText = _settingValue
        Log.InfoFormat("Startup args: {0}", _settingValue)

        ' Saves over the same file that was loaded.
        OptDoc.Save(_optionsFile)

    End Sub

    Private Sub SetBuldozerPath()
        ' Starts from the base arguments each time, so repeated calls never pile up prefixes.
        _settingValue = " -buldozer -name=Buldozer -window -noLand -exThreads=0 -noLogs -noAsserts"

        ' If buldozer path is give at startup
        If _gameExe.IsNullOrEmpty = False Then
            ' For example, _gameExe D:\Game\arma3.exe gives _installPath D:\Game and the command
            ' "D:\Game\arma3.exe -buldozer ...".
            Dim fi As New FileInfo(_gameExe)
            _installPath = fi.DirectoryName
            _settingValue = _gameExe & _settingValue
            Exit Sub
        End If

        If UseGamePath.Checked = False Then
            _settingValue = "P:\buldozer.exe " & _settingValue
            Exit Sub
        End If

        ' Use game path
        If UseGamePath.Checked Then
            ' If arma3.exe is not found in the returned folder, _installPath stays as it was and
            ' the command has no executable in front.
            Dim gp = A3Registry.FindPath()
            If Not IO.File.Exists(gp & "\arma3.exe") Then
            Else
                _installPath = gp
                _settingValue = gp & "\arma3.exe" & " " & _settingValue
                Exit Sub
            End If
        End If
    End Sub

    Private Sub UseGamePath_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseGamePath.CheckedChanged
        SetBuldozerPath()
        ' The second "=" is a comparison. ReadOnly becomes True when the box's Enabled state
        ' matches the tick, so an enabled box is read-only while ticked and editable while
        ' unticked.
        BuldozerPath.ReadOnly = BuldozerPath.Enabled = UseGamePath.Checked
        If (UseGamePath.Checked) Then
            Log.InfoFormat("Buldozer path (use game path) = {0}", _installPath)
        Else
            ' Unticking falls back to whatever folder is typed in the box.
            _installPath = BuldozerPath.Text
            Log.InfoFormat("Buldozer path changed = {0}", _installPath)
        End If
    End Sub

    Private Sub BuldozerPath_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BuldozerPath.TextChanged
        SetBuldozerPath()
        ' Unticking raises UseGamePath_CheckedChanged only when the box was ticked, so the typed
        ' text is copied into _installPath here as well.
        UseGamePath.Checked = False
        _installPath = BuldozerPath.Text
    End Sub

    Private Sub ButtonBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonBrowse.Click
        If BuldozerPathBrowser.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Only the folder holding the chosen file is used. The file itself is not stored in
            ' _gameExe. Setting the text raises BuldozerPath_TextChanged, which unticks
            ' UseGamePath.
            BuldozerPath.Text = BuldozerPathBrowser.FileName.ToFileInfo.DirectoryName
            _installPath = BuldozerPath.Text
            Log.InfoFormat("Buldozer path (from dialog) = {0}", _installPath)
        End If
    End Sub

    Private Sub BuldozerPathBrowser_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles BuldozerPathBrowser.FileOk
        ' The last chosen file becomes the starting point the next time the dialog opens.
        BuldozerPathBrowser.InitialDirectory = BuldozerPathBrowser.FileName
    End Sub
End Class
