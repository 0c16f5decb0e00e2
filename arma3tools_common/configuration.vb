''' <summary>
''' Settings shared by the suite's VB tools (partial: other files add their members).
''' </summary>
Partial Public Class configuration
    ''' <summary>
    ''' The folder of the running program, ending with a separator ("C:\Tools\"), so that a relative
    ''' tool path can be added to it either directly or after another "\".
    ''' </summary>
    Public Shared currentPath As String = AppDomain.CurrentDomain.BaseDirectory
End Class
