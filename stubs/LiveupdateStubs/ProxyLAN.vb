' Stand-in for the maker's ProxyLAN class (not to be had): sets or resets the proxy of this process only.
Imports System.Net

Public Class ProxyLAN
    Public Sub setProxy(proxy As String, port As Integer, user As String, pwd As String)
        Dim webProxy As New WebProxy(proxy, port)
        If user <> "" Then webProxy.Credentials = New NetworkCredential(user, pwd)
        WebRequest.DefaultWebProxy = webProxy
    End Sub

    Public Sub ResetProxy()
        WebRequest.DefaultWebProxy = WebRequest.GetSystemWebProxy()
    End Sub
End Class
