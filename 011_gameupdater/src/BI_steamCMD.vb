''' <summary>
''' Shared helpers that run steamcmd.exe to log in once and quit, copy a found app manifest to a
''' fixed name in the install folder, turn a beta flag into a marker file, and read a number from a
''' steamcmd log line. They share no state, so each can be called alone and in any order.
''' </summary>
Public Class BI_steamCMD
    Public Shared Sub installSteamCMD(ByVal username As String, ByVal password As String, ByVal cmdPath As String, Optional ByVal guardCode As String = "")
        Dim cmdParams As String
        Dim started As Boolean = False
        Dim guardParam As String = ""


        ' Codes of three characters or fewer, including the empty default, add no guard switch.
        If guardCode.Length > 3 Then
            guardParam = " +set_steam_guard_code " + guardCode + " "
        End If

        Dim steamcmd As New Process()
        steamcmd.StartInfo.FileName = "steamcmd.exe"
        steamcmd.StartInfo.WorkingDirectory = cmdPath
        cmdParams = "+login """ + username + """ """ + password + """ " + guardParam + " +quit"
        steamcmd.StartInfo.Arguments = cmdParams
        steamcmd.Start()

        steamcmd.WaitForExit()
        steamcmd.Dispose()

    End Sub

    Public Shared Sub mergeManifest(installationPath As String)
        Try
            Dim manifests() As String = System.IO.Directory.GetFiles(installationPath, "appmanifest_107410.acf", IO.SearchOption.AllDirectories)


            For Each manifest As String In manifests
                ' Every match is copied to the same appManifest.acf, overwriting it, so with
                ' several matches the last one found is kept.
                FileCopy(manifest, installationPath + "\appManifest.acf")
            Next
        Catch ex As Exception
            MsgBox("Error while merging manifests")
        End Try



    End Sub

    Public Shared Sub EnableBeta()
        Dim fileExists As Boolean = False
        Dim filePath As String = My.Application.Info.DirectoryPath + "\package\beta"
        fileExists = My.Computer.FileSystem.FileExists(filePath)

        ' Marker exists and beta on: append the text again; exists and beta off: delete it to the
        ' recycle bin, with dialogs; missing and beta on: create it.
        If fileExists And init.vars.beta = True Then
            My.Computer.FileSystem.WriteAllText(filePath, "publicbeta", True)
        ElseIf fileExists And init.vars.beta = False Then
            My.Computer.FileSystem.DeleteFile(filePath, Microsoft.VisualBasic.FileIO.UIOption.AllDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
        ElseIf init.vars.beta = True Then
            My.Computer.FileSystem.WriteAllText(filePath, "publicbeta", False)
        End If
    End Sub

    Public Class args

        Public Shared Function update(ByVal username As String, ByVal password As String) As String
            Return ""
        End Function

        Public Shared Function getAppInfo() As String
            Return ""

        End Function

        Public Shared Function progress_steamLogEntryToInteger(ByVal entry As String) As Integer
            Dim parts() As String = Split(entry, ":")
            Dim value As String
            If parts.Length > 1 Then
                parts = Split(parts(1), "(")
                value = parts(0).trim
                ' Example: "progress: 12 (1000 / 8000)" gives " 12 (1000 / 8000)", then " 12 ",
                ' then 12; a value CInt can't convert throws, and an entry with no colon yields 0.
                Return CInt(value)
            Else
                Return 0
            End If

        End Function
    End Class


End Class
