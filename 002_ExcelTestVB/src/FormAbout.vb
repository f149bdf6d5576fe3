''' <summary>
''' About dialog whose handlers close it, start the system information tool, or open web pages in
''' Internet Explorer, either through WatiN or through a late-bound COM browser whose page depends
''' on the installed IE version. Each handler works alone, and none shares state with another.
''' </summary>
Public Class FormAbout

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        Me.Close()

    End Sub

    Private Sub cmdSysInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSysInfo.Click

        Try
            ' If the tool cannot start, the exception is swallowed and the dialog stays open.
            Process.Start("msinfo32.exe")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Label8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label8.Click
        Try

            Dim ieForm = New WatiN.Core.IE("http://www.taxsoft.example")
            ShowWindow(ieForm.hWnd, 3)
            ieForm.Visible = True
        Catch ex As Exception
            ' Failures are logged with the form and handler names.
            CreateLog("Exception = " & ex.Message, "frmAbout", "Label8_Click")
        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim ieVersion As String
        Dim ieBrowser As Object
        ' The registry read raises an exception if the key is absent, and nothing here catches it.
        ieVersion = CreateObject("WScript.Shell").RegRead("HKEY_LOCAL_MACHINE\Software\Microsoft\Internet Explorer\Version")
        ieBrowser = CreateObject("InternetExplorer.Application")

        ' Only the first character is compared, so version "8.0" gives 8 and takes the second
        ' page.
        If Strings.Left(ieVersion, 1) >= 9 Then
            With ieBrowser
                .navigate("http://taxsoft.example/SoftwareUpdate/Etds.aspx")
                ShowWindow(.hwnd, 3)
                .Visible = True
            End With
        Else
            With ieBrowser
                .navigate("http://www.taxsoft.example/SitePages/ServicePack/ETDS.aspx")
                ShowWindow(.hwnd, 3)
                .Visible = True
            End With
        End If


    End Sub
    
    Private Sub FormAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        WindowState = FormWindowState.Normal
        Me.Height = 663
        Me.Top = 10
    End Sub


    Private Sub GroupBox1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox1.Enter

    End Sub
End Class
