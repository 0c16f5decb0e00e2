''' <summary>
''' The updater's options: values of its registry key, read with functions.application.readParameter.
''' </summary>
Public Class options

    Public Const registryKey As String = "HKEY_CURRENT_USER\Software\selrovel interactive\" & Params.AppKey

    ''' <summary>
    ''' Whether the option has a value; when it has none and register is set, it is given defaultValue.
    ''' </summary>
    Public Shared Function IsOptionRegistered(name As String, defaultValue As Object, register As Boolean) As Boolean
        If My.Computer.Registry.GetValue(registryKey, name, Nothing) IsNot Nothing Then
            Return True
        End If
        If register Then
            My.Computer.Registry.SetValue(registryKey, name, defaultValue)
        End If
        Return False
    End Function

End Class
