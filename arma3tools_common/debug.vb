''' <summary>
''' The log of 011's own lines.
''' </summary>
Public Class debug

    ''' <summary>
    ''' Appends "[date] [level] text" to configuration.logFile when configuration.logwriteToFile is set; with
    ''' popup the text is also shown in a message box.
    ''' </summary>
    Public Shared Sub write(text As String, level As String, popup As Boolean)
        If configuration.logwriteToFile AndAlso configuration.logFile <> "" Then
            Global.System.IO.Directory.CreateDirectory(Global.System.IO.Path.GetDirectoryName(configuration.logFile))
            Global.System.IO.File.AppendAllText(configuration.logFile, "[" & functions.formatDate(Now) & "] [" & level & "] " & text & Environment.NewLine)
        End If
        If popup Then
            MsgBox(text, MsgBoxStyle.Information, level)
        End If
    End Sub

End Class
