''' <summary>
''' Gives forms a shared look. PrepareForm sets the icon and position and removes the minimize box.
''' The window and dialog variants call it first, then set a fixed tool-window border and choose
''' whether the form shows in the taskbar.
''' </summary>
Public Class design
    Public Shared Sub PrepareForm(ByVal _form As Form)
        With _form
            .Icon = My.Resources.ab

            .StartPosition = FormStartPosition.CenterScreen
            .MinimizeBox = False

            ' The / operator gives a Double that is rounded into Int32, e.g. a working width of
            ' 1920 and a form width of 400 give 760.
            Dim OffsetX As Int32 = (Screen.PrimaryScreen.WorkingArea.Width - .Width) / 2
            Dim OffsetY As Int32 = (Screen.PrimaryScreen.WorkingArea.Height - .Height) / 2
            .SetDesktopLocation(OffsetX, OffsetY)
        End With
    End Sub
    Public Shared Sub PrepareWindow(ByVal _form As Form)
        PrepareForm(_form)

        With _form
            .Icon = My.Resources.ab

            .FormBorderStyle = Windows.Forms.FormBorderStyle.FixedToolWindow
            .ShowInTaskbar = True

        End With


    End Sub

    Public Shared Sub PrepareDialog(ByVal _form As Form)
        PrepareForm(_form)

        With _form
            .FormBorderStyle = Windows.Forms.FormBorderStyle.FixedToolWindow
            .ShowInTaskbar = False

        End With

    End Sub
End Class
