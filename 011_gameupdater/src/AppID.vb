''' <summary>
''' Copies the chosen numeric value into the main form's app ID label, then closes.
''' </summary>
Public Class AppID

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        main.l_d_appid.Text = NumericUpDown1.Value.ToString()
        Me.Close()
    End Sub

End Class
