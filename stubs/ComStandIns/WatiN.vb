' Stand-in for WatiN's IE browser class (WatiN.Core.IE), which drives Internet Explorer:
' the page opens in the desktop's browser; there is no window of its own.

Namespace WatiN.Core

    Public Class IE

        Public Sub New(url As String)
            ComStandIns.SystemBrowser.OpenUrl(url)
        End Sub

        ' No window of its own: handle 0.
        Public ReadOnly Property hWnd As IntPtr
            Get
                Return IntPtr.Zero
            End Get
        End Property

        Public Property Visible As Boolean

    End Class

End Namespace
