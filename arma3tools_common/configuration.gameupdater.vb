''' <summary>
''' The log and settings.ini paths of 011 (set by its init.vars and iniOperations).
''' </summary>
Partial Public Class configuration
    ''' <summary>
    ''' Whether debug.write appends its lines to logFile.
    ''' </summary>
    Public Shared logwriteToFile As Boolean = False
    Public Shared logFile As String = ""
    Public Shared logExtension As String = ".log"
    Public Shared settingsIni As String = ""
    ''' <summary>
    ''' The game's folder chosen in settings.ini, used when iniA3_User is 1.
    ''' </summary>
    Public Shared iniPathToArma3Dev As String = ""
    Public Shared iniA3_User As Integer = 0
End Class
