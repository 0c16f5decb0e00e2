' Prepares the updater at startup. It shuts down a running Steam API session, then sets the log
' and settings paths and reads settings through vars. It writes a banner of executable and
' assembly details to the "default" log4net logger. Finally it makes sure _data\data.ini exists at
' the expected revision, rebuilding it from an embedded resource otherwise. vars also resolves the
' development install folder, trying a registry value, then settings.ini, then a folder derived
' from the detected game path.
Imports arma3tools_common
Imports Microsoft.OneCode.Utilities

Public Class init

    Private Shared logger As log4net.ILog = log4net.LogManager.GetLogger("default")

    Public Shared Sub load()
        If steam_api.SteamAPI_IsSteamRunning Then
            steam_api.SteamAPI_Shutdown()
        End If

        configuration.logwriteToFile = True

        ' a3ct_vars runs first, so configuration.logFile and settingsIni are set before settings
        ' are read and before anything is logged.
        vars.a3ct_vars()
        vars.local_vars()

        ' Folds every loaded assembly into one string, starting from empty, with each full name on
        ' its own tab-indented line.
        Dim loadedAssemblies As String = My.Application.Info.LoadedAssemblies.Aggregate("", Function(current, item) current & vbTab & item.FullName & vbCrLf)
        Dim fullPath As String = My.Application.Info.DirectoryPath & "\" & My.Application.Info.AssemblyName & ".exe"

        logger.Info("=====================================================================")
        logger.Info("== " & fullPath)
        logger.Info("== """ & fullPath & """ ")
        logger.Info("")

        logger.Info("Exe timestamp: " & Format(My.Computer.FileSystem.GetFileInfo(fullPath).LastWriteTime, "yyyy/MM/d h:mm:ss"))
        logger.Info("Current time:  " & Format(Now, "yyyy/MM/d h:mm:ss"))
        logger.Info("")

        logger.Info("Type: " & "Public")
        logger.Info("Branch: " & "Stable")
        logger.Info("Version: " & My.Application.Info.Version.ToString())

        logger.Info("")
        logger.Info("=====================================================================")

        logger.Info("== Application info ==")
        logger.Info("ProductName: " & vbCrLf & vbTab & My.Application.Info.ProductName.ToString())
        logger.Info("AssemblyName: " & vbCrLf & vbTab & My.Application.Info.AssemblyName)
        logger.Info("Version: " & vbCrLf & vbTab & My.Application.Info.Version.ToString())
        logger.Info("LoadedAssemblies: " & vbCrLf & loadedAssemblies)

        logger.Info("=====================================================================")

        logger.Info("== Begin of trace ==")

        Dim ini_reset As Boolean = False

        ' ini_reset becomes True when the file is missing or its Steam rev value differs from the
        ' expected revision; a mismatched file is deleted first so that it is rewritten below.
        If Not IO.File.Exists(My.Application.Info.DirectoryPath & "\_data\data.ini") Then
            ini_reset = True
            logger.Info("Data.ini is missing")
        Else
            'Verify content
            If NativeMethods.GetPrivateProfileStringW("Steam", "rev", My.Application.Info.DirectoryPath & "\_data\data.ini", "") <> "0.58.186" Then
                logger.Info("Data.ini is outdated")
                IO.File.Delete(My.Application.Info.DirectoryPath & "\_data\data.ini")
                logger.Info("Outdated Data.ini has been deleted")
                ini_reset = True
            End If
        End If

        ' Each call passes an option name and a default: the three flags default to True, Branch
        ' to 0 and path_d to an empty string.
        options.IsOptionRegistered("handleSteam", True, True)
        options.IsOptionRegistered("playSound", True, True)
        options.IsOptionRegistered("validate", True, True)

        options.IsOptionRegistered("Branch", 0, True)
        options.IsOptionRegistered("path_d", "", False)

        If ini_reset Then
            If Not IO.Directory.Exists(My.Application.Info.DirectoryPath & "\_data\") Then
                System.IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\_data\")
            End If

            ' The resource text replaces the whole file as UTF-8, so earlier values such as a
            ' stored guard_code are not kept.
            IO.File.WriteAllText(My.Application.Info.DirectoryPath & "\_data\data.ini", My.Resources.data.ToString(), System.Text.Encoding.UTF8)

            logger.Info("Data.ini created with empty strings")
        End If
    End Sub

    Public Class vars

        Inherits iniOperations

        Public Shared debug As Boolean = False
        ''' <summary>
        ''' Evaluated once, when vars is first used, as the parent folder of
        ''' configuration.currentPath; the Logs folder and settings.ini are placed under it.
        ''' </summary>
        Public Shared INSTALLDIR As String = My.Computer.FileSystem.GetParentPath(configuration.currentPath)
        Public Shared beta As Boolean = False

        Public Shared Sub a3ct_vars()

            ' Without debug every run shares one log file named after the assembly; with debug the
            ' name carries a timestamp, so each run gets its own file.
            If Not debug Then
                configuration.logFile = INSTALLDIR & "\Logs\" & My.Application.Info.AssemblyName & configuration.logExtension
            Else
                configuration.logFile = INSTALLDIR & "\Logs\" & My.Application.Info.AssemblyName & "_" & Format(Now(), "yyyyMMd_hmmss") & "-00" & configuration.logExtension
            End If

            configuration.settingsIni = INSTALLDIR & "\settings.ini"

            If Not My.Computer.FileSystem.FileExists(configuration.logFile) Then
            End If
        End Sub

        Public Shared Sub local_vars()
            iniOperations.readSettingsIni()
        End Sub

        Public Shared Function v_d_path() As String
            ' "0" from readKeyPath means no usable registry path; when a path is usable,
            ' readKeyPath is called a second time to return it.
            If Not readKeyPath("d") = "0" Then
                logger.Debug("[DEV] Path read from registry")
                Return readKeyPath("d")
            Else
                ' The settings.ini path is used only when that folder exists and iniA3_User equals
                ' 1.
                If My.Computer.FileSystem.DirectoryExists(configuration.iniPathToArma3Dev) AndAlso configuration.iniA3_User = 1 Then
                    logger.Debug("[DEV] Path read from settings.ini")
                    Return configuration.iniPathToArma3Dev
                Else
                    logger.Debug("[DEV] Path, default value")
                    ' Falls back to a sibling of the detected game folder: if detectArma3Path
                    ' returned C:\Games\Arma 3, the result is C:\Games\Arma 3 [development].
                    Return My.Computer.FileSystem.GetParentPath(functions.detectArma3Path()) + "\Arma 3 [development]"
                End If
            End If
        End Function

        ''' <summary>
        ''' Returns the path_&lt;ver&gt; value under the GameUpdater key when it names an existing
        ''' directory. If the key exists but the value is absent or points nowhere, the value is
        ''' reset to an empty string and "0" is returned, as it also is when the key is absent.
        ''' </summary>
        Private Shared Function readKeyPath(ver As String) As String
            Try
                Dim key As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\selrovel interactive\GameUpdater")
                If Not key Is Nothing Then
                    key.Close()
                    Dim dir As Object = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\selrovel interactive\GameUpdater", "path_" & ver, "NULL")
                    If My.Computer.FileSystem.DirectoryExists(dir) Then
                        Return dir
                    Else
                        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\selrovel interactive\GameUpdater", "path_" & ver, "")
                        logger.Info("Added key registry: " & "HKEY_CURRENT_USER\Software\selrovel interactive\GameUpdater\path_" & ver)
                        Return "0"
                    End If
                End If
            Finally
                My.Computer.Registry.CurrentUser.Close()
            End Try
            Return "0"
        End Function

    End Class

End Class
