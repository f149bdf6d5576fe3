' Stand-in for the maker's WebControlCS theme library (not to be had): a plain green colour scheme for a form
' and the buttons on it.
Namespace WebControlCS
    Public Enum ThemeType
        ControlGreen
    End Enum

    Public Class Theme
        Public Shared Sub ApplyTheme(form As Form, theme As ThemeType)
            form.BackColor = Color.FromArgb(232, 245, 233)
            form.ForeColor = Color.FromArgb(27, 67, 32)
            ColourButtons(form.Controls)
        End Sub

        Private Shared Sub ColourButtons(controls As Control.ControlCollection)
            For Each item As Control In controls
                If TypeOf item Is Button Then
                    item.BackColor = Color.FromArgb(46, 125, 50)
                    item.ForeColor = Color.White
                End If
                ColourButtons(item.Controls)
            Next
        End Sub
    End Class
End Namespace
