' Collects a code from the user, keeping it upper-case as it is typed, and on every close (by
' button, Enter or otherwise) writes it to guard_code in the Steam section of _data\data.ini.
Imports Microsoft.OneCode.Utilities
Public Class FormAuthenticator

    Private Sub FormAuthenticator_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Focus()
    End Sub

    Private Sub btn_validate_Click(sender As Object, e As EventArgs) Handles btn_validate.Click
        Me.Close()
    End Sub

    Private Sub code_TextChanged(sender As Object, e As EventArgs) Handles code.TextChanged
        btn_validate.Enabled = code.TextLength > 4
        code.Text = code.Text.ToUpper()
        code.ForeColor = IIf(code.TextLength > 4, Color.DarkBlue, Color.Red)
        ' Assigning Text moves the caret, so it is put back at the end to let typing continue.
        code.SelectionStart = code.Text.Length
        code.SelectionLength = 0
    End Sub

    Private Sub code_KeyDown(sender As Object, e As KeyEventArgs) Handles code.KeyDown
        ' Enter closes only at five characters or fewer, while the button needs more than four, so
        ' both routes agree only at exactly five.
        If e.KeyCode = Keys.Enter And code.TextLength <= 5 Then
            Me.Close()
        End If
    End Sub

    Private Sub FormAuthenticator_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        NativeMethods.WritePrivateProfileStringW("Steam", "guard_code", code.Text.ToUpper() & "", My.Application.Info.DirectoryPath & "\_data\data.ini")
    End Sub

End Class
