''' <summary>
''' Helpers of 011: its stored parameters, the tray balloon, sizes, dates and the game's folder.
''' </summary>
Public Class functions

    Public Class application
        ''' <summary>
        ''' A program's stored parameter: the value named key of its registry key (HKCU\Software\selrovel
        ''' interactive\appKey), or defaultValue when there is none.
        ''' </summary>
        Public Shared Function readParameter(appKey As String, key As String, defaultValue As Object) As Object
            Dim value As Object = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\selrovel interactive\" & appKey, key, Nothing)
            Return If(value, defaultValue)
        End Function
    End Class

    Public Class system
        Public Shared Sub notifyIcon_showInfo(icon As Global.System.Windows.Forms.NotifyIcon, text As String, title As String)
            icon.ShowBalloonTip(5000, title, text, Global.System.Windows.Forms.ToolTipIcon.Info)
        End Sub
    End Class

    ''' <summary>
    ''' The size of the files in the folder (and its subfolders when recursive) in the unit given: "b", "kb",
    ''' "mb" or "gb"; 0 for a missing folder.
    ''' </summary>
    Public Shared Function getDirectorySize(path As String, recursive As Boolean, unit As String) As Long
        If Not Global.System.IO.Directory.Exists(path) Then
            Return 0
        End If
        Dim files As String() = Global.System.IO.Directory.GetFiles(path, "*", If(recursive, Global.System.IO.SearchOption.AllDirectories, Global.System.IO.SearchOption.TopDirectoryOnly))
        Dim size As Long = files.Sum(Function(f) New Global.System.IO.FileInfo(f).Length)
        Return size \ CLng(1024 ^ Array.IndexOf({"b", "kb", "mb", "gb"}, unit.ToLower()))
    End Function

    Public Shared Function numbers_b2Mb_Long(bytes As Long) As Long
        Return bytes \ (1024 * 1024)
    End Function

    Public Shared Function formatDate(value As Date) As String
        Return value.ToString("yyyy-MM-dd HH:mm:ss")
    End Function

    ''' <summary>
    ''' The game's folder as its installer registers it (HKLM\SOFTWARE\Bohemia Interactive\Arma 3, "main"),
    ''' else Steam's default library folder for it.
    ''' </summary>
    Public Shared Function detectArma3Path() As String
        Dim path As String = CStr(Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Bohemia Interactive\Arma 3", "main", ""))
        If path = "" Then
            path = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86) & "\Steam\steamapps\common\Arma 3"
        End If
        Return path
    End Function

End Class
