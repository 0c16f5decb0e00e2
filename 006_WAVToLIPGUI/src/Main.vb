Imports System.IO
Imports System.Threading.Thread
Imports System.Net.Sockets

Public Class Main
    Private Const ConverterExe As String = "WAVToLIP.exe"
    Private Const wikiLink As String = "https://community.bistudio.com/wiki/Wave2Lip"
    ''' <summary>
    ''' Captured when the form is built, this is the working directory, which can differ from the
    ''' program's own folder if the tool is started from elsewhere.
    ''' </summary>
    Private currentPath = IO.Directory.GetCurrentDirectory
    Private ApplicationPath = currentPath
    Private ApplicationExePath = ApplicationPath + "\" + ConverterExe

    Private Result As MsgBoxResult
    Private fileName As String

    Private Sub help_Click(sender As Object, e As EventArgs)
        Process.Start(wikiLink)
    End Sub

    Private Sub Main_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LibCommon.Main.Init("WAVToLIPGUI")
        LibCommon.Modules.License.IsSigned(False, "default")
        'check if file exists
        If File.Exists(ApplicationExePath) = False Then
            MessageBox.Show("Cannot proceed, exe is missing. " + ApplicationExePath, "Critical error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Close does not end this handler; the lines below still run.
            Close()
        End If
        src.Text = "Path\To\Source\File"
        btn_Convert.Enabled = False
    End Sub

    Private Sub btn_Convert_Click(sender As Object, e As EventArgs) Handles btn_Convert.Click
        proceed()
    End Sub

    Public Sub proceed()
        Dim arguments As String = String.Empty
        If Not File.Exists(src.Text) Then
            MsgBox("Cannot proceed, the source file is not valid: " + src.Text, MsgBoxStyle.Critical)
        Else
            ' The quotes keep a source path with spaces as one argument to the converter. The
            ' converter goes by its full path, which Mono's Shell needs (it does not search the
            ' current folder).
            arguments = """" + ApplicationExePath + """ """ + src.Text + """"
            ' Wait is False, so this returns at once and the converter's outcome is never checked
            ' here.
            Shell(arguments, AppWinStyle.MinimizedFocus, False)
        End If

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        OpenFileSource.Filter = "Wav audio file (*.wav)|*.wav"
        OpenFileSource.ShowHelp = True
        OpenFileSource.Title = "Select the file to convert"

        Dim InputFileSource As IO.FileInfo

        'open OpenFileDialog
        If OpenFileSource.ShowDialog() = DialogResult.OK Then
            InputFileSource = New IO.FileInfo(OpenFileSource.FileName)

            'display source file name in the textbox
            src.Text = OpenFileSource.FileName

            'error if the user choose a file that doesn't exist
            If File.Exists(src.Text) = False And src.Text <> "Path\To\Source\File" Then
                MsgBox(vbNullString & src.Text & " doesn't exist.", MsgBoxStyle.Critical, "Error")
                ' Keep this placeholder identical to the Load text and to the comparison above.
                src.Text = "Path\To\Source\File"
            End If

            btn_Convert.Enabled = True
        End If
    End Sub

    Private Sub help_Click_1(sender As Object, e As EventArgs) Handles help.Click
        Process.Start(wikiLink)
    End Sub

End Class
