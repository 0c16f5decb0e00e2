Imports arma3tools_common
Imports Microsoft.OneCode.Utilities

''' <summary>
''' Reads the suite's settings.ini (configuration.settingsIni) into configuration: whether the user chose the
''' game's folder ([Game] User = 1) and that folder ([Game] Path).
''' </summary>
Public Class iniOperations

    Public Shared Sub readSettingsIni()
        configuration.iniA3_User = CInt(Val(NativeMethods.GetPrivateProfileStringW("Game", "User", configuration.settingsIni, "0")))
        configuration.iniPathToArma3Dev = NativeMethods.GetPrivateProfileStringW("Game", "Path", configuration.settingsIni, "")
    End Sub

End Class
