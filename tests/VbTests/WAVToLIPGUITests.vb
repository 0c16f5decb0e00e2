''' <summary>
''' 006 WAVToLIPGUI: a chosen WAV is converted by WAVToLIP.exe, found in the current folder.
''' </summary>
Public Class WAVToLIPGUITests
    ''' <summary>
    ''' The suite's folder, registered as the installer does, with a program that records how it is started as its
    ''' licence tool. LibCommon reads the registration once a process, so every test has it.
    ''' </summary>
    Private Shared ReadOnly Tools As String = Path.Combine(BinDir, "WAVToLIPGUI tools")

    Shared Sub New()
        Directory.CreateDirectory(Tools)
        File.Copy(Path.Combine(BinDir, "launched.exe"), Path.Combine(Tools, "arma3tools.exe"), True)
        Registry.CurrentUser.CreateSubKey("Software\Bohemia Interactive\arma 3 tools").SetValue("path", Tools)
        LibCommon.Logger.CfgFile = Tools & "\Logs\"
    End Sub

    ''' <summary>
    ''' One second of 16-bit mono sound at 8000 Hz, loud in its second half.
    ''' </summary>
    Private Shared Sub WriteWav(path As String)
        Dim samples = Enumerable.Range(0, 8000).Select(Function(i) CShort(If(i < 4000, 0, 20000 * Math.Sin(i / 3.0)))).ToArray()
        Using w As New BinaryWriter(File.Create(path))
            w.Write("RIFF".ToCharArray()) : w.Write(36 + samples.Length * 2) : w.Write("WAVEfmt ".ToCharArray())
            w.Write(16) : w.Write(CShort(1)) : w.Write(CShort(1)) : w.Write(8000) : w.Write(16000) : w.Write(CShort(2)) : w.Write(CShort(16))
            w.Write("data".ToCharArray()) : w.Write(samples.Length * 2)
            For Each s In samples : w.Write(s) : Next
        End Using
    End Sub

    Private Shared Function Convert(dir As String, source As String) As List(Of String)
        Dim messages As List(Of String) = Nothing
        InDirectory(dir, Sub() OnWindowThread(
            Sub()
                Using form As New WAVToLIPGUI.Main, closer As New DialogCloser(form)
                    form.Show()
                    If Not form.IsDisposed Then
                        ' As Browse leaves the form after a choice: the path shown, Convert enabled.
                        FindControl(Of TextBox)(form, "src").Text = source
                        Dim convertButton = FindControl(Of Button)(form, "btn_Convert")
                        convertButton.Enabled = True
                        convertButton.PerformClick()
                    End If
                    messages = closer.Texts
                End Using
            End Sub))
        Return messages
    End Function

    <Fact>
    Public Sub Load_StartsTheLicenceToolOfTheRegisteredFolder()
        Dim log = Path.Combine(Tools, "arma3tools.log")
        File.Delete(log)
        Using dir As New TempDir
            Convert(dir.Path, "") ' the window opened (with no converter here)
        End Using
        Assert.Equal({Tools & "|/tool=default /mode=license"}, File.ReadAllLines(log))
    End Sub

    <Fact>
    Public Sub Convert_RunsWAVToLIPOnTheChosenWav()
        Using dir As New TempDir
            File.Copy(Path.Combine(BinDir, "WAVToLIP.exe"), Path.Combine(dir.Path, "WAVToLIP.exe"))
            Dim wav = Path.Combine(dir.Path, "my voice.wav")
            WriteWav(wav)

            Assert.Empty(Convert(dir.Path, wav))

            Dim lip = Path.ChangeExtension(wav, ".lip")
            Dim waited = 0
            While Not File.Exists(lip) AndAlso waited < 30000
                Threading.Thread.Sleep(200) : waited += 200
            End While
            Threading.Thread.Sleep(300)
            Dim frames = File.ReadAllLines(lip)
            Assert.Equal(25, frames.Length)
            Assert.Equal("0.000 0", frames.First())
            Assert.NotEqual("0", frames.Last().Split(" "c)(1))
        End Using
    End Sub

    <Fact>
    Public Sub Convert_ShowsItsMessage_ForAMissingSourceOrConverter()
        Using dir As New TempDir
            Dim missing = Path.Combine(dir.Path, "none.wav")
            Dim messages = Convert(dir.Path, missing)
            Assert.Contains(messages, Function(m) m.Contains("exe is missing"))

            File.Copy(Path.Combine(BinDir, "WAVToLIP.exe"), Path.Combine(dir.Path, "WAVToLIP.exe"))
            messages = Convert(dir.Path, missing)
            Assert.Equal(1, messages.Count)
            Assert.Contains("the source file is not valid: " & missing, messages(0))
            Assert.False(File.Exists(Path.ChangeExtension(missing, ".lip")))
        End Using
    End Sub
End Class
