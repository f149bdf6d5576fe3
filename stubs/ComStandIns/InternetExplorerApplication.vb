' Stand-in for the COM object "InternetExplorer.Application" (found by CreateObject through its ProgId),
' used late-bound: Navigate opens the page in the desktop's browser; there is no window of its own.

Imports System.Runtime.InteropServices

Namespace ComStandIns

    <ProgId("InternetExplorer.Application")>
    Public Class InternetExplorerApplication

        Public Sub Navigate(URL As String)
            SystemBrowser.OpenUrl(URL)
        End Sub

        ' No window of its own: handle 0.
        Public ReadOnly Property HWND As Integer
            Get
                Return 0
            End Get
        End Property

        Public Property Visible As Boolean

    End Class

End Namespace
