''' <summary>
''' Finds the game's install folder, as the game's installer registers it under HKEY_LOCAL_MACHINE.
''' </summary>
Module A3Registry
    Const GameKey As String = "HKEY_LOCAL_MACHINE\SOFTWARE\Bohemia Interactive\Arma 3"

    ''' <summary>
    ''' The folder stored as "main", or "" when the game is not registered.
    ''' </summary>
    Function FindPath() As String
        Return CStr(My.Computer.Registry.GetValue(GameKey, "main", ""))
    End Function
End Module
