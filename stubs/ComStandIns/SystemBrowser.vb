' Stand-in helper for the browser windows the program opens through COM (no browser component here):
' hands a URL to the desktop's browser with xdg-open.

Namespace ComStandIns

    Friend Module SystemBrowser

        ' Where xdg-open is missing or fails, nothing opens and no error is raised.
        Friend Sub OpenUrl(url As String)
            Try
                Using started As Process = Process.Start("xdg-open", """" & url & """")
                End Using
            Catch ex As Exception
            End Try
        End Sub

    End Module

End Namespace
