Imports System.Collections.ObjectModel
Imports Microsoft.Win32
Imports Microsoft.OneCode.Utilities
Imports arma3tools_common

Module main
    ' Application informations
    Private Const ConTitle   As String = "File Assoc."
    Private Const ConBgColor As ConsoleColor = ConsoleColor.White
    Private Const ConFgColor As ConsoleColor = ConsoleColor.Blue

    ' Relative paths
    Private Const AppWSS     As String = "Audio\WAVToWSS.exe -play "
    Private Const AppFSM     As String = "FSMEditor\FSMEditor.exe"
    Private Const App3D      As String = "ObjectBuilder\ObjectBuilder.exe"
    Private Const AppImage   As String = "TexView2\TexView.exe"
    Private Const AppPBO     As String = "BankRev\BankRev.exe"
    Private AppScript As String = "Poseidon\Poseidon.exe"
    ''' <summary>
    ''' This copies the default at start-up only. Main reassigns AppConfig after changing AppScript,
    ''' because the two fields are not linked.
    ''' </summary>
    Private AppConfig As String = AppScript

    ' Re-asociation parameters
    Private Const ArgClear       As String  = "/remove"
    Private Const ArgClearOnly   As String  = "/removeonly"
    Private Const ArgAdd         As String  = "/add"
    Private Const ArgAddOnly     As String  = "/addonly"
    Private Const ArgPbo         As String  = "-pbo"
    Private _modeClear           As Boolean = False
    ''' <summary>
    ''' Without arguments the tool only adds associations and removes nothing.
    ''' </summary>
    Private _modeAdd             As Boolean = True
    Private assocPBO             As Boolean = True
    Private Const FileTypePrefix As String  = "BI_"

    ' Map of explorer's associated extension
    Private ReadOnly ExtList As String() = {".wss", ".fsm", ".bifsm", ".sqf", ".sqs", ".cpp", ".hpp", ".h", ".ext", ".p3d", ".paa", ".pac", ".pbo"}

    Public Sub Main()
        ' Initiialise application
        ConsoleLayout()

#Region "Information"
        'Write info
        Dim didWork As String

        ' Assumes the file name matches the assembly name. If the executable was renamed,
        ' GetFileInfo points at no file and the timestamp shows the 1601 default FileInfo reports
        ' for missing files.
        Dim exePath As String = My.Application.Info.DirectoryPath + "\" + My.Application.Info.AssemblyName + ".exe"

        Console.WriteLine("=====================================================================")
        Console.WriteLine("== " + exePath)
        Console.WriteLine("")

        'Output time compilation and time on system (useful to know if there is updated version
        Console.WriteLine("Exe timestamp: " + Format(My.Computer.FileSystem.GetFileInfo(exePath).LastWriteTime, "yyyy/MM/d h:mm:ss"))
        ' "h" is a 12-hour clock with no AM/PM marker, and "/" prints the current culture's date
        ' separator.
        Console.WriteLine("Current time:  " + Format(Now, "yyyy/MM/d h:mm:ss"))
        Console.WriteLine("")
        Console.WriteLine("=====================================================================")
        didWork = ""
#End Region

        didWork = EvaluateArgs()
        Console.WriteLine(didWork)

        ' Get Poseidon path
        If IO.File.Exists(configuration.currentPath + "\settings.ini") Then
            Dim poseidonPath As New System.Text.StringBuilder(512)

            NativeMethods.GetPrivateProfileStringA("thirdparty", "poseidonPath", "", poseidonPath, CType(poseidonPath.MaxCapacity, UInteger), configuration.currentPath + "\settings.ini")
            ' The ini value is a directory and the executable name is appended. The override
            ' applies only if the resulting file exists; otherwise the relative default stays.
            poseidonPath.AppendFormat("\Poseidon.exe")

            If IO.File.Exists(poseidonPath.ToString) Then
                AppScript = poseidonPath.ToString
                AppConfig = AppScript
            End If
        End If

#Region "Reset associations"
        ' Removal runs before addition, so with both modes on the BI_ types and extension keys are
        ' wiped first and then rebuilt. The reverse order would delete the new associations.
        If _modeClear = True Then

            cleanExplorerExtList()
            Dim removeResult As AssocResult = removeAssoc(ExtList)
            If removeResult = AssocResult.Failed Then
                Console.WriteLine("An issue occured while deleting previous association. Ignore this if there wasn't.")
            Else
                Console.WriteLine("Previous associations have been removed.")
            End If
            RemoveOldFileTypes()
        End If
#End Region

#Region "Add association"
        If _modeAdd = True Then
            assocAndDisplay("Audio WSS", AppWSS, ".wss")
            assocAndDisplay("FSM", AppFSM, {".fsm", ".bifsm"})
            assocAndDisplay("Script", AppScript, {".sqf", ".sqs"})
            assocAndDisplay("Config", AppConfig, {".cpp", ".hpp", ".h", ".ext"})
            assocAndDisplay("3D", App3D, ".p3d")
            assocAndDisplay("Image", AppImage, {".paa", ".pac"})
            If assocPBO = True Then
                assocAndDisplay("PBO", AppPBO, ".pbo")
            End If

        End If
#End Region

        EndOfProgram(0)
    End Sub

    Public Sub EndOfProgram(Optional ByVal exitCode As Integer = 0)
        Console.WriteLine()
        Console.WriteLine(" == PROGRAM DONE == ")
        Console.WriteLine("PRESS ANY KEY TO EXIT")
        ' Waits for a key so the window stays readable. Console.ReadKey throws when input is
        ' redirected, so an unattended run with redirected input ends with that exception instead
        ' of the exit code.
        Console.ReadKey()
        Environment.Exit(exitCode)
    End Sub

    Public Sub ConsoleLayout()
        'Customize Console
        Console.Title = ConTitle
        Console.BackgroundColor = ConBgColor
        Console.ForegroundColor = ConFgColor
        Console.Clear()
        Console.WriteLine(String.Empty)
    End Sub

    Public Function EvaluateArgs() As String
        Dim tmp = "Startup parameters: No argument passed, using default"
        Dim allParams As ReadOnlyCollection(Of String) = My.Application.CommandLineArgs

        If allParams.Count < 1 Then
            Return tmp
        End If
        tmp = "Parameter(s): "
        For Each param In allParams
            tmp = tmp & " " & param
            ' Lowercasing makes switches case-insensitive, and StartsWith also accepts longer
            ' words such as "/addition". "/addonly" begins with "/add" and "/removeonly" with
            ' "/remove", so the "only" forms must be tested before their shorter prefixes or they
            ' would never match.
            With param.ToLower
                If .StartsWith(ArgAddOnly) Then
                    _modeClear = False
                    _modeAdd = True
                    ' The first "only" switch ends parsing, so any later arguments are neither
                    ' applied nor echoed in the returned text.
                    Exit For
                ElseIf .StartsWith(ArgAdd) Then
                    _modeAdd = True
                ElseIf .StartsWith(ArgClearOnly) Then
                    _modeClear = True
                    _modeAdd = False
                    Exit For
                ElseIf .StartsWith(ArgClear) Then
                    _modeClear = True
                ElseIf .StartsWith(ArgPbo) Then
                    assocPBO = True
                End If
            End With
        Next
        Return tmp
    End Function

#Region "Remove Explorer's PreviousExtension List"

    ''' <summary>
    ''' Remove whole cache for File Explorer Extensions
    ''' </summary>
    ''' <returns> Returns <see cref="GenericResult.Unknown"/> no matter what (for now)</returns>
    Public Function cleanExplorerExtList() As GenericResult
        cleanExplorerExtList(ExtList)

        ' Always returns Unknown. Per-extension failures are only written to the console.
        Return GenericResult.Unknown
    End Function

    ''' <summary>
    ''' Remove specific extension key from cache for the list of <paramref name="extension"/> in parameter
    ''' </summary>
    ''' <param name="extension">An array of <see cref="String"/> containing the list of extension to clean.<example><code>{"ext1", "ext2", "ext3"}</code></example></param>
    ''' <returns></returns>
    Public Function cleanExplorerExtList(ByVal [extension] As String()) As GenericResult
        For Each ext As String In [extension]
            cleanExplorerExtList(ext)
        Next
        Return GenericResult.Unknown
    End Function

    ''' <summary>
    ''' Remove specific extension key from cache for the extension <paramref name="extension"/> in parameter
    ''' </summary>
    ''' <param name="extension">An extension to clean.<example>.ext</example></param>
    ''' <returns></returns>
    Public Function cleanExplorerExtList([extension] As String) As GenericResult
        Try
            ' With throwOnMissingSubKey False, a missing per-user key is not an error. Only other
            ' failures, such as access denied, are printed. These per-user Explorer entries can
            ' hold a user choice that takes precedence over the class mapping written later.
            My.Computer.Registry.CurrentUser.DeleteSubKeyTree("Software\Microsoft\Windows\CurrentVersion\Explorer\FileExts\" & [extension], False)
        Catch ex As Exception
            Console.WriteLine([extension] & ": " & ex.Message)
            Return GenericResult.Failed
        End Try
        Return GenericResult.Succeeded
    End Function

#End Region

#Region "Associating extensions"
    ''' <summary>
    ''' Handle and display associations for a single file type against a single extension, with and without forcing it (preempt on existing one)
    ''' </summary>
    ''' <param name="fileType">einen Namen für den Typ. Beispiel <literal>"Text-Datei"</literal></param>
    ''' <param name="pathToApp">application file path used to associate file extension. This is an absolute path, if started with a colon, then it points to a relative path form a program's entry point. use a semi-column to use a Registry ROOT Key</param>
    ''' <param name="extension">Dateiendung - muss mit einem Punkt beginnen. Kann auch 24 zeichen lang sein. Beispiel: <literal>".jpeg"</literal></param>
    ''' <param name="force">if True, the program will override association if one already exists (default: False)</param>
    ''' <returns></returns>
    Private Function assocAndDisplay(ByVal fileType As String, pathToApp As String, ByVal [extension] As String, Optional ByVal force As Boolean = False) As AssocResult
        Dim display As String = String.Format("Extension '{0}' as '{1}': ", [extension], fileType)

        ' Duplicated is shown as [OK] like Succeeded, because an existing type still serves the
        ' extension.
        Dim assocDone As AssocResult = mkAssoc(fileType, pathToApp, [extension], False)
        Select Case assocDone
            Case AssocResult.Succeeded
                display += "[OK]"
            Case AssocResult.Duplicated
                display += "[OK]"
            Case AssocResult.Failed
                display += "[FAILURE] pathToApp:=" + pathToApp
            Case AssocResult.MissingApplication
                display += "[APP NO FOUND] pathToApp:=" + pathToApp
        End Select
        Console.WriteLine(display)

        Return assocDone
    End Function

    ''' <summary>
    ''' Handle and display associations for a single file type against a list of extensions, with and without forcing it (preempt on existing one)
    ''' </summary>
    ''' <param name="fileType">einen Namen für den Typ. Beispiel <literal>"Text-Datei"</literal></param>
    ''' <param name="pathToApp">application file path used to associate file extension. This is an absolute path, if started with a colon, then it points to a relative path form a program's entry point. use a semi-column to use a Registry ROOT Key</param>
    ''' <param name="extensions">array of <see cref="String">extension to associate with file type, such as {".ext", ".ext2", ".ext3"}"</see></param>
    ''' <param name="force">if True, the program will override association if one already exists (default: False)</param>
    ''' <returns></returns>
    Private Function assocAndDisplay(ByVal fileType As String, pathToApp As String, ByVal extensions As String(), Optional ByVal force As Boolean = False) As AssocResult
        For Each ext As String In extensions
            assocAndDisplay(fileType, pathToApp, ext, force)
        Next
        ' Returns Dummy whatever the per-extension results were. Each result is only printed.
        Return AssocResult.Dummy
    End Function
#End Region

#Region "Remove Associations"

    ''' <summary>
    ''' Remove a list of associated file extension
    ''' </summary>
    ''' <param name="extensions">List of extension eleigible for removal</param>
    ''' <returns>Returns <see cref="AssocResult.Succeeded"/> if all had been removed otherwise returns <see cref="AssocResult.Failed"/></returns>
    Private Function removeAssoc(ByVal [extensions] As String()) As AssocResult
        Dim gAssocDone As AssocResult = AssocResult.Removed
        Dim assocDone As AssocResult

        For Each ext As String In [extensions]
            ' .cpp and .hpp keep their class-root keys, so they never count toward a Failed
            ' result.
            If ext.ToLower = ".cpp" Then
                Continue For
            End If
            If ext.ToLower = ".hpp" Then
                Continue For
            End If
            assocDone = (removeAssoc(ext))

            If assocDone <> AssocResult.Removed Then
                ' Any extension that was never registered marks the whole batch Failed. That is
                ' why Main tells the user to ignore the message.
                gAssocDone = AssocResult.Failed
            End If
        Next

        Return gAssocDone
    End Function

    ''' <summary>
    ''' Remove a specific extension and its linked file type
    ''' </summary>
    ''' <param name="extension">extension to cleanup</param>
    ''' <returns>Returns <see cref="AssocResult.Succeeded"/> if all had been removed otherwise returns <see cref="AssocResult.Failed"/></returns>
    Private Function removeAssoc([extension] As String) As AssocResult
        Dim curFileType As Object
        Dim assocDone As AssocResult = AssocResult.Removed
        With My.Computer.Registry.ClassesRoot
            'If extension is defined, clear it
            If Not .OpenSubKey([extension]) Is Nothing Then
                ' The default value holds the linked file type name. It must be read before the
                ' key is deleted, because it is needed afterwards for removeType.
                curFileType = .OpenSubKey([extension]).GetValue("")
                Try
                    .DeleteSubKeyTree([extension])
                Catch ex As Exception
                    Console.WriteLine([extension] & ": " & ex.Message)
                Finally
                    .Close()
                End Try
            Else
                'Extension isn't defined; Do nothing
                Return AssocResult.Failed
            End If

            'Remove the attached File Type
            removeType(CStr(curFileType))
        End With

        ' Stays Removed even if DeleteSubKeyTree threw. Failed is returned only when the extension
        ' key did not exist.
        Return assocDone
    End Function

    ''' <summary>
    ''' Remove specific fileType from Registry
    ''' </summary>
    ''' <param name="fileType">file type to remove</param>
    ''' <returns>always returns <see cref="AssocResult.Removed"/></returns>
    ''' <seealso cref="cleanExplorerExtList(String())"/><seealso cref="cleanExplorerExtList(String)"/>
    Private Function removeType(fileType As String) As AssocResult
        'BI_ prefix is mandatory
        If fileType Is Nothing OrElse Not fileType.ToLower.StartsWith(FileTypePrefix.ToLower) Then
            ' Only types with the BI_ prefix (any case) are deleted, so a type name owned by
            ' another program is left alone, as is an extension that names no type.
            Return AssocResult.Failed
        End If

        With My.Computer.Registry.ClassesRoot
            Try
                If Not .OpenSubKey(fileType) Is Nothing Then
                    'fileType is defined & valid; Deletes it
                    .DeleteSubKeyTree(fileType)
                End If
            Catch ex As Exception
                Console.WriteLine(fileType & ": " & ex.Message)
            Finally
                .Close()
            End Try
        End With
        Return AssocResult.Removed
    End Function

#End Region

#Region "Make Associations"
    Private Function mkAssoc(type As String, pathToApp As String, [extension] As String, Optional force As Boolean = False) As AssocResult
        ' A path holding " -" or "=" is treated as a command with arguments and skips the file
        ' existence test here.
        If IO.File.Exists(configuration.currentPath + pathToApp) _
        Or IO.File.Exists(pathToApp) _
        Or pathToApp.IndexOf(" -", StringComparison.Ordinal) <> -1 _
        Or pathToApp.IndexOf("=", StringComparison.Ordinal) <> -1 Then
            Dim fType, fAssoc As AssocResult
            fType = mkFileType(type, pathToApp)
            ' Without its application the type is not made, so the extension is not pointed at it.
            If fType = AssocResult.MissingApplication Then Return fType
            fAssoc = mkFileAssoc(type, [extension])
            ' Only Failed from either step makes the result Failed. Duplicated from mkFileType
            ' still yields Succeeded.
            If fType <> AssocResult.Failed AndAlso fAssoc <> AssocResult.Failed Then
                Return AssocResult.Succeeded
            End If
            Return AssocResult.Failed
        End If
        Return AssocResult.MissingApplication
    End Function

    Private Function bIsAssoc(type As String) As AssocResult
        Return AssocResult.NotImplemented
    End Function

#Region "Make File Type"
    ''' <summary>
    ''' Process File type creation, is optional if one already exist (default behaviour)
    ''' </summary>
    ''' <param name="fileType">Explorer's File Type name, must start with <constant>BI_</constant> and follow camelCase convention</param>
    ''' <param name="pathToApp">absolute file path to the application, can also start with ':' to point to an existing attribute in Registry, can also contain start-up parameters</param>
    ''' <param name="force">if on, the function will override existing File Type (not recommended)</param>
    ''' <returns></returns>
    Private Function mkFileType(fileType As String, pathToApp As String, Optional force As Boolean = True) As AssocResult
        'Ensure File Type follow conventions (start with BI_)
        fileType = FormatTypeName(fileType)

        'No drive separator: relative path
        If pathToApp.Split(CChar(":")).Length = 1 Then
            pathToApp = configuration.currentPath & "\" & pathToApp
        End If

        ' Start-up parameters (" -play ") follow the application's file name.
        Dim appArgs As String = ""
        If pathToApp.IndexOf(" -", StringComparison.Ordinal) <> -1 Then
            appArgs = pathToApp.Substring(pathToApp.IndexOf(" -", StringComparison.Ordinal))
            pathToApp = pathToApp.Substring(0, pathToApp.Length - appArgs.Length)
        End If

        'Ensures it exists
        If Not IO.File.Exists(pathToApp) Then
            Return AssocResult.MissingApplication
        End If

        'Ensures it don't exists
        If Not ((My.Computer.Registry.ClassesRoot.OpenSubKey(fileType) Is Nothing) Or force) Then
            Return AssocResult.Duplicated
        End If

        If (pathToApp.EndsWith(".exe") Or pathToApp.EndsWith(".bat") Or pathToApp.EndsWith(".cmd")) Then
            If IO.File.Exists(pathToApp) Then
                ' Closes the quote opened at the command write. For C:\T\A.exe the stored command
                ' becomes "C:\T\A.exe" "%l". EndsWith here is case-sensitive, so a path ending in
                ' ".EXE" gets no closing quote.
                pathToApp += """ " & appArgs.TrimStart()
            Else
                Console.WriteLine(fileType + ": File type creation failed, the application is missing [" & pathToApp & "]")
                Return AssocResult.Failed
            End If
        End If

        Dim classesRoot As RegistryKey = My.Computer.Registry.ClassesRoot
        Dim tmpAoHKey As RegistryKey
        Dim fullTree As String

        tmpAoHKey = classesRoot.CreateSubKey(fileType)

        fullTree = String.Format("shell\open")
        For Each sKey In fullTree.Split(CChar("\"))
            Try
                ' Each level is created under the previous one. If one level fails, tmpAoHKey
                ' stays at the parent, and "command" is then created one level higher than
                ' shell\open.
                tmpAoHKey = tmpAoHKey.CreateSubKey(sKey, RegistryKeyPermissionCheck.ReadWriteSubTree)
            Catch ex As Exception
                Console.WriteLine(sKey & ":" & ex.Message)
            End Try
        Next

        ' Write value
        Try
            ' Explorer replaces %l with the long path of the opened file.
            tmpAoHKey.CreateSubKey("command").SetValue("", """" & [pathToApp] & """%l""", RegistryValueKind.String)
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try

        With classesRoot
            Using fileTypeKey As RegistryKey = .OpenSubKey(fileType, True)
                If fileTypeKey IsNot Nothing Then
                    ' AlwaysShowExt makes Explorer display the extension for files of this type
                    ' even when extensions are hidden.
                    fileTypeKey.SetValue("AlwaysShowExt", "", RegistryValueKind.String)
                    fileTypeKey.SetValue("EditFlags", 0, RegistryValueKind.DWord)
                End If
            End Using
            .Close()
        End With

        Return AssocResult.Succeeded
    End Function
#End Region
#Region "Make File Association"
    Private Function mkFileAssoc(fileType As String, [extension] As String, Optional force As Boolean = True) As AssocResult
        'Ensure File Type follow conventions (start with BI_)
        fileType = FormatTypeName(fileType)

        With My.Computer.Registry.ClassesRoot
            Try
                .CreateSubKey([extension]).SetValue("", fileType, RegistryValueKind.String)

                Using extensionKey As RegistryKey = .OpenSubKey([extension], True)
                    If extensionKey IsNot Nothing Then
                        ' PerceivedType is set only after the key exists, which the CreateSubKey
                        ' call just above guarantees.
                        extensionKey.SetValue("PerceivedType", "None", RegistryValueKind.String)
                    End If
                End Using
            Catch ex As Exception
                Console.WriteLine(fileType + "\" + [extension] + ": " + ex.Message)
            Finally
                .Close()
            End Try
        End With

        ' Returns Succeeded even when a registry write threw. The error reaches only the console.
        Return AssocResult.Succeeded
    End Function
#End Region
#Region "Exotic extension association (NOT IMPLEMENTED)"
    ''' <summary>
    ''' NOT IMPLEMENTED YET... Process extension association setting a lot of advanced topic such as extension rights, command line when you open a file, etc.
    ''' </summary>
    ''' <param name="[extension]">Dateiendung - muss mit einem Punkt beginnen. Kann auch 24 zeichen lang sein. Beispiel:<literal>".jpeg"</literal></param>
    ''' <returns><see cref="AssocResult">assoc result returning possible values. Again, this function IS NOT IMPLEMENTED YET</see></returns>
    ''' <remarks>NOT IMPLEMENTED YET</remarks>
    Private Function fileAssocExtended([extension] As String) As AssocResult
        Return AssocResult.NotImplemented
    End Function
#End Region

    Private Function setTypeDescription(fileType As String, description As String, icon As String) As AssocResult
        Return AssocResult.NotImplemented
    End Function

    Function FormatTypeName(fileType) As String
        ' Prepends unconditionally, so callers pass the bare name. "Script" becomes "BI_Script",
        ' but "BI_Script" would become "BI_BI_Script".
        Return String.Format("{0}{1}", FileTypePrefix, fileType)
    End Function

#End Region

    Private Function RemoveOldFileTypes() As AssocResult
        ' Three prefixes times six names gives 18 keys, for example "BI.Script" or "BI AUDIO WSS".
        ' Registry key names are case-insensitive, so "AUDIO WSS" also matches "Audio WSS".
        Dim FileTypes = {"3D", "AUDIO WSS", "Config", "Image", "FSM", "Script"}
        Dim Prefix = {"BI ", FileTypePrefix, "BI."}

        With My.Computer.Registry.ClassesRoot
            For Each p In Prefix
                For Each t In FileTypes
                    ' A failing delete is printed and the remaining keys are still tried.
                    Try
                        If .OpenSubKey(p + t) IsNot Nothing Then
                            .DeleteSubKeyTree(p + t)
                        End If
                    Catch ex As Exception
                        Console.WriteLine(p + t & ": " & ex.Message)
                    Finally
                        .Close()
                    End Try
                Next
            Next
        End With

        Return AssocResult.Dummy
    End Function

    Private Function removeFileType(Prefix As String) As AssocResult
        Return AssocResult.NotImplemented
    End Function

    ''' <summary>
    ''' Implicit values follow Succeeded: Failed 1, Duplicated 2, Removed 3, MissingApplication 4.
    ''' Any stored or compared numbers depend on this member order.
    ''' </summary>
    Public Enum AssocResult
        Dummy = -2
        NotImplemented = -1
        Succeeded = 0
        Failed
        Duplicated
        Removed
        MissingApplication
    End Enum

    ''' <summary>
    ''' Failed is 1 and Unknown is 2.
    ''' </summary>
    Public Enum GenericResult
        Dummy = -2
        NotImplemented = -1
        Succeeded = 0
        Failed
        Unknown
    End Enum
End Module

NotInheritable Class StringValueAttribute
    Inherits Attribute

    ' result stores the string value of the enum
    Private result As String

    ' Constructor takes the string value.
    Sub New(ByVal parameter As String)
        Me.result = parameter
    End Sub

End Class
