''' <summary>
''' Checks of 011: the network, and the steamcmd processes.
''' </summary>
Public Class diag

    Public Class system
        ''' <summary>
        ''' Tells the user, over the form, that the job needs the internet when no network is up; returns
        ''' whether one is.
        ''' </summary>
        Public Shared Function internetRequired(form As Global.System.Windows.Forms.Form) As Boolean
            If Global.System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable() Then
                Return True
            End If
            Global.System.Windows.Forms.MessageBox.Show(form, "An internet connection is required to update the game.", form.Text, Global.System.Windows.Forms.MessageBoxButtons.OK, Global.System.Windows.Forms.MessageBoxIcon.Exclamation)
            Return False
        End Function

        ''' <summary>
        ''' Ends every process of that program; returns whether there was one.
        ''' </summary>
        Public Shared Function killProcessesByName(name As String) As Boolean
            Dim found As Process() = processesOf(name)
            For Each p As Process In found
                Try
                    p.Kill()
                Catch ex As Global.System.InvalidOperationException
                    ' It has ended meanwhile.
                End Try
            Next
            Return found.Length > 0
        End Function

        Public Shared Function steamcmd_isRunning() As Boolean
            Return processesOf("steamcmd").Length > 0
        End Function

        ''' <summary>
        ''' The processes of the program: by process name, and under Mono, where a .NET program's process is
        ''' mono's, also by the program (name.exe) on its command line.
        ''' </summary>
        Private Shared Function processesOf(name As String) As Process()
            Dim found As New List(Of Process)(Process.GetProcessesByName(name))
            If Type.GetType("Mono.Runtime") IsNot Nothing Then
                For Each p As Process In Process.GetProcesses()
                    Dim cmdline As String = "/proc/" & p.Id & "/cmdline"
                    Try
                        If p.ProcessName.StartsWith("mono") AndAlso Global.System.IO.File.ReadAllText(cmdline).Split(ChrW(0)).Any(Function(arg) Global.System.IO.Path.GetFileName(arg).Equals(name & ".exe", StringComparison.OrdinalIgnoreCase)) Then
                            found.Add(p)
                        End If
                    Catch ex As Global.System.Exception
                        ' It has ended meanwhile.
                    End Try
                Next
            End If
            Return found.ToArray()
        End Function
    End Class

End Class
