' What the starter drives when it opens a tool (Init.vb): the launch settings read from its command
' line, the check of the 3D viewer and the start of the suite's own tools.
Namespace Launcher

    Public Class configuration
        Public Shared parentName As String = ""
        ''' <summary>
        ''' Set by any /mode switch: the starter carries out that mode instead of opening a tool window.
        ''' </summary>
        Public Shared doNotRun As Boolean = False
        Public Shared mode As String = ""
        Public Shared tool As String = ""
    End Class

    Public Class buldozer
        ''' <summary>
        ''' Runs the viewer patch (Patches\buldozer_x64.exe), which updates the viewer in the project
        ''' folder when it needs it, and waits for it. Returns its exit code.
        ''' </summary>
        Public Shared Function check() As Integer
            Return LibCommon.Modules.Tools.StartProcess("buldozer_x64.exe", LibCommon.Config.InstallDir & "\Patches", {})
        End Function
    End Class

    Public Class runInternal
        ''' <summary>
        ''' The suite's tools by the lower-case name the starter is given: each lives in its own folder
        ''' under the install folder, with the same name.
        ''' </summary>
        Private Shared ReadOnly _tools As New Dictionary(Of String, String) From {
            {"objectbuilder", "ObjectBuilder"}, {"terrainbuilder", "TerrainBuilder"}, {"publisher", "Publisher"}}

        ''' <summary>
        ''' Starts the tool from its folder and, with
        ''' waitForExit, returns its exit code once it ends; else 0 once it runs. -1 for an unknown tool.
        ''' </summary>
        Public Shared Function standard(tool As String, waitForExit As Boolean) As Integer
            If Not _tools.ContainsKey(tool) Then Return -1
            Dim name As String = _tools(tool)
            Dim folder As String = LibCommon.Config.InstallDir & "\" & name
            If waitForExit Then
                Return LibCommon.Modules.Tools.StartProcess(name & ".exe", folder, {})
            End If
            Process.Start(New ProcessStartInfo(folder & "\" & name & ".exe") With {.WorkingDirectory = folder})
            Return 0
        End Function
    End Class

End Namespace
