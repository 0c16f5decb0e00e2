''' <summary>
''' Version and date of a program file, shown by update_game for the game's executable.
''' </summary>
Public Class AssemblyInfo

    ''' <summary>
    ''' The file's version ("1.2.3.4"), or "" when the file is missing or carries none.
    ''' </summary>
    Public Shared Function GetFileVersionInfoAsString(file As String) As String
        If Not IO.File.Exists(file) Then
            Return ""
        End If
        Return If(FileVersionInfo.GetVersionInfo(file).FileVersion, "")
    End Function

    ''' <summary>
    ''' When the file was last written, that is updated; Date.MinValue when it is missing.
    ''' </summary>
    Public Shared Function GetDateOfUpdate(file As String) As Date
        If Not IO.File.Exists(file) Then
            Return Date.MinValue
        End If
        Return IO.File.GetLastWriteTime(file)
    End Function

End Class
