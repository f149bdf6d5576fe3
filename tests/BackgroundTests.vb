Imports System.Net
Imports ExcelTestVB

' The main form's background checks through the program's own functions, against the stand-in
' server named as the proxy in Settings\proxySetting.xml. None reaches End or starts the updater.
<Settled>
Public Class BackgroundTests
    Private Shared ReadOnly ProxyFile As String = Path.Combine(Application.StartupPath, "Settings", "proxySetting.xml")
    Private Shared ReadOnly RegTD As String = Path.Combine(Path.GetDirectoryName(GetType(MdlMain).Assembly.Location), "Settings", "RegTD.enc")
    Private Shared ReadOnly WinTD As String = Environment.GetFolderPath(Environment.SpecialFolder.System) & "\WinTD.enc"

    ' A site folder with CheckNet.xml (and the version file, if given), served on a free port that
    ' Settings\proxySetting.xml names; the action runs, then the files go.
    Private Shared Sub WithServer(cdkeyBlock As Boolean, version As String, check As Action(Of Sockets.TcpListener))
        Dim site As String = Path.Combine(Path.GetTempPath(), "site-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(site, "LiveUpdate", "TDSExcel"))
        File.WriteAllText(Path.Combine(site, "LiveUpdate", "CheckNet.xml"), "<root>ok</root>")
        If version <> "" Then File.WriteAllText(Path.Combine(site, "LiveUpdate", "TDSExcel", "WebeTDSExcel.xml"), version)
        Dim listener = StandInServer.StandInServer.Start(site, 0, cdkeyBlock)
        Directory.CreateDirectory(Path.GetDirectoryName(ProxyFile))
        File.WriteAllText(ProxyFile, "<root><name>127.0.0.1</name><port>" & CType(listener.LocalEndpoint, IPEndPoint).Port & "</port></root>")
        ExcelTestVB.My.MySettings.Default("Web_e_TDSRegularExcel_com_lansavia_www_Service1") = "http://www.mailservice.example/srv_mail.asmx"
        Try
            check(listener)
        Finally
            listener.Stop()
            For Each file As String In {ProxyFile, RegTD, WinTD}
                If IO.File.Exists(file) Then IO.File.Delete(file)
            Next
            Directory.Delete(site, True)
        End Try
    End Sub

    Private Shared Function GoogleAnswersPing() As Boolean
        Try
            Return New NetworkInformation.Ping().Send("google.co.in", 3000).Status = NetworkInformation.IPStatus.Success
        Catch ex As Exception
            Return False
        End Try
    End Function

    ' Online: CheckNet.xml comes through the stand-in; with the stand-in gone only a ping to
    ' google.co.in can still pass the check (otherwise the form ends the program).
    <Fact>
    Public Sub TheOnlineCheckFetchesCheckNetThroughTheProxy()
        WithServer(False, "",
            Sub(listener)
                Assert.True(Frm_ExcelUtility.IsInternetAvailable())
                Assert.Equal("<root>ok</root>", File.ReadAllText(Path.Combine(Application.StartupPath, "Temp", "CheckNet.xml")))
                listener.Stop()
                Assert.Equal(GoogleAnswersPing(), Frm_ExcelUtility.IsInternetAvailable())
            End Sub)
    End Sub

    ' The licence service answers blocked: the key is blocked and the offline marker is written.
    <Fact>
    Public Sub TheLicenceServiceBlocksTheKeyAndLeavesTheMarker()
        WithServer(True, "",
            Sub(listener)
                Assert.True(mdlregistrationcheck.BlockPiracyByService("TEST-KEY"))
                Assert.True(File.Exists(RegTD))
            End Sub)
    End Sub

    ' Without the licence service the markers decide: none, not blocked; a marker left from an
    ' earlier block, blocked, and the marker stays.
    <Fact>
    Public Sub WithoutTheLicenceServiceTheMarkerDecides()
        WithServer(False, "",
            Sub(listener)
                Assert.False(mdlregistrationcheck.BlockPiracyByService("TEST-KEY"))
                Directory.CreateDirectory(Path.GetDirectoryName(RegTD))
                File.Create(RegTD).Dispose()
                Assert.True(mdlregistrationcheck.BlockPiracyByService("TEST-KEY"))
                Assert.True(File.Exists(RegTD))
            End Sub)
    End Sub

    ' The update check fetches the version file through the process proxy (http_proxy when the
    ' program runs); with the same version as Config\WebeTDSExcel.xml nothing is offered or started.
    <Fact>
    Public Sub TheUpdateCheckFetchesTheVersionFileAndAnEqualVersionOffersNothing()
        Dim version As String = "<root><RegularExcel>3.5</RegularExcel></root>"
        Dim local As String = Path.Combine(Application.StartupPath, "Config", "WebeTDSExcel.xml")
        Dim direct As String = Path.Combine(Application.StartupPath, "Direct.txt")
        Dim defaultProxy As IWebProxy = WebRequest.DefaultWebProxy
        WithServer(False, version,
            Sub(listener)
                Directory.CreateDirectory(Path.GetDirectoryName(local))
                File.WriteAllText(local, version)
                Try
                    Assert.True(File.Exists(local))
                    MdlMain.IsUpdateNeeded = False
                    MdlMain.var_Temp = 0
                    WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & CType(listener.LocalEndpoint, IPEndPoint).Port)
                    MdlMain.DownloadUpdatedXML()
                    Assert.Equal(3.5, MdlMain.var_Temp)
                    Assert.False(MdlMain.IsUpdateNeeded)
                    Assert.False(File.Exists(direct))
                Finally
                    WebRequest.DefaultWebProxy = defaultProxy
                    File.Delete(local)
                End Try
            End Sub)
    End Sub
End Class
