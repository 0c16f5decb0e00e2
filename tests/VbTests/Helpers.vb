Imports System.Reflection
Imports System.Threading

''' <summary>
''' What the VB tests share: a temporary folder, the programs built beside the tests, a window
''' thread and a closer for the message boxes a form opens.
''' </summary>
Friend Class TempDir
    Implements IDisposable
    Public ReadOnly Path As String = IO.Path.Combine(IO.Path.GetTempPath(), "vbtests-" & Guid.NewGuid().ToString("N"))

    Sub New()
        Directory.CreateDirectory(Path)
    End Sub

    ''' <summary>
    ''' Creates the file (and its folders) and returns its full path.
    ''' </summary>
    Function File(name As String, Optional text As String = "") As String
        Dim full = IO.Path.Combine(Path, name)
        Directory.CreateDirectory(IO.Path.GetDirectoryName(full))
        IO.File.WriteAllText(full, text)
        Return full
    End Function

    Sub Dispose() Implements IDisposable.Dispose
        Try
            Directory.Delete(Path, True)
        Catch
        End Try
    End Sub
End Class

Friend Module Helpers
    ''' <summary>
    ''' The folder of the tests, where the build puts the parts' programs and the stand-ins.
    ''' </summary>
    ReadOnly Property BinDir As String = IO.Path.GetDirectoryName(GetType(Helpers).Assembly.Location)

    ''' <summary>
    ''' Runs a program under mono with the tests' environment (registry, display) and input closed;
    ''' returns what it printed.
    ''' </summary>
    Function RunProgram(exe As String, workDir As String, ParamArray args As String()) As String
        Dim info As New ProcessStartInfo("mono", """" & exe & """ " & String.Join(" ", args.Select(Function(a) """" & a & """"))) With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True, .WorkingDirectory = workDir}
        Using p = Process.Start(info)
            p.StandardInput.Close()
            Dim output = p.StandardOutput.ReadToEnd()
            Assert.True(p.WaitForExit(60000), exe & " did not end")
            Return output
        End Using
    End Function

    ''' <summary>
    ''' Runs the window code on its own thread, so that what it leaves in the thread's message
    ''' queue (Application.Exit) does not reach the next test, and rethrows what it throws.
    ''' </summary>
    Sub OnWindowThread(work As Action)
        Dim failure As Exception = Nothing
        Dim t As New Thread(Sub()
                                Try
                                    work()
                                Catch ex As Exception
                                    failure = ex
                                End Try
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        Assert.True(t.Join(60000), "the window code did not end")
        If failure IsNot Nothing Then Throw New Exception("window thread", failure)
    End Sub

    ''' <summary>
    ''' Under the current directory given, restored afterwards.
    ''' </summary>
    Sub InDirectory(dir As String, work As Action)
        Dim before = Directory.GetCurrentDirectory()
        Directory.SetCurrentDirectory(dir)
        Try
            work()
        Finally
            Directory.SetCurrentDirectory(before)
        End Try
    End Sub

    ''' <summary>
    ''' Gives the window program of the form's assembly its command line (My.Application is one per
    ''' thread), in place of the test runner's own arguments.
    ''' </summary>
    Sub SetCommandLine(form As Form, ParamArray args As String())
        Dim app = form.GetType().Assembly.GetTypes().Single(Function(t) t.Name = "MyProject") _
            .GetProperty("Application", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        GetType(ApplicationServices.ConsoleApplicationBase).GetProperty("InternalCommandLine", BindingFlags.NonPublic Or BindingFlags.Instance) _
            .SetValue(app, New ObjectModel.ReadOnlyCollection(Of String)(args))
    End Sub

    Function FindControl(Of T As Control)(form As Form, name As String) As T
        Return DirectCast(form.Controls.Find(name, True).Single(), T)
    End Function

    Function ReadValue(hive As RegistryKey, key As String, name As String) As Object
        Using k = hive.OpenSubKey(key)
            Return k?.GetValue(name)
        End Using
    End Function

    Function KeyExists(hive As RegistryKey, key As String) As Boolean
        Using k = hive.OpenSubKey(key)
            Return k IsNot Nothing
        End Using
    End Function
End Module

''' <summary>
''' Closes every other form (the message boxes) that opens while it lives on the window thread,
''' keeping their texts.
''' </summary>
Friend Class DialogCloser
    Implements IDisposable
    Private ReadOnly _timer As New Windows.Forms.Timer With {.Interval = 100}
    Public ReadOnly Texts As New List(Of String)

    Sub New(keep As Form)
        AddHandler _timer.Tick, Sub()
                                    For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x IsNot keep AndAlso x.Visible).ToList()
                                        ' The message text is a private field of the box, the caption is its Text.
                                        Dim message = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(f)
                                        Texts.Add(f.Text & ": " & CStr(message))
                                        f.Close()
                                    Next
                                End Sub
        _timer.Start()
    End Sub

    Sub Dispose() Implements IDisposable.Dispose
        _timer.Dispose()
    End Sub
End Class
