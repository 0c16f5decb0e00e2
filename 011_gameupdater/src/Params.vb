''' <summary>
''' Holds shared constants: a beta access code, an expiration timestamp, window extended-style
''' values, three Steam app IDs with a default equal to the first, and product names.
''' </summary>
Public Class Params

    Public Const BetaAccessCode As String = "publicbeta"

    Public Shared ReadOnly ExpirationAt As DateTime = New DateTime(2035, 12, 1, 12, 1, 0)

    Public Const GWL_EXSTYLE As Integer = -20
    Public Const WS_EX_TRANSPARENT As ULong = &H20L

    Public Const AppID_A3 As Integer = 107410
    Public Const AppID_DZ As Integer = 221100
    Public Const AppID_TK As Integer = 244030

    Public Const AppKey As String = "GameUpdater"
    Public Const AssemblyProduct As String = "Game Updater"

    Public Const AppID_Default As Integer = 107410

End Class
