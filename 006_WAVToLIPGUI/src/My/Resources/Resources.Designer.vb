Option Strict On
Option Explicit On


Namespace My.Resources

    ''' <summary>
    ''' The program's images, from Resources.resx.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("WAVToLIPGUI.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property ico_help() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ico_help", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
