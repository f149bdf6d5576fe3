Imports System.Reflection

' The updater's job without its kill loops: download a zip from the stand-in update site,
' check the archive and unpack it, through the updater's own Download, IsZipCorrepted and unpack.
<Settled>
Public Class LiveupdateTests
    ''' <summary>
    ''' Builds a one-entry zip inside a folder the local server serves, downloads it over HTTP,
    ''' checks it isn't reported as corrupted, unpacks it into an empty install folder and reads the
    ''' entry's text back.
    ''' </summary>
    <Fact>
    Public Sub DownloadsChecksAndUnpacksAnUpdateZip()
        Dim work As String = Path.Combine(Path.GetTempPath(), "liveupdate-test-" & Guid.NewGuid().ToString("N"))
        ' The folders under "site" match the URL path used below, so the server rooted at "site"
        ' returns this zip for that request.
        Dim site As String = Path.Combine(work, "site", "LiveUpdate", "TDSExcel")
        Dim install As String = Path.Combine(work, "app")
        Directory.CreateDirectory(site)
        Directory.CreateDirectory(install)
        Using zip As New Ionic.Zip.ZipFile()
            zip.AddEntry("updated-by-RegularExcel.txt", "new version")
            zip.Save(Path.Combine(site, "RegularExcel.zip"))
        End Using
        ' Port 0 lets the system pick a free port, so the real one is read from the listener's
        ' endpoint to build the URL.
        Dim listener = StandInServer.StandInServer.Start(Path.Combine(work, "site"), 0)
        Try
            Dim port As Integer = CType(listener.LocalEndpoint, System.Net.IPEndPoint).Port
            Dim downloaded As String = Path.Combine(work, "RegularExcel.zip")
            Dim updater As New Liveupdate.liveupdate()
            Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
            GetType(Liveupdate.liveupdate).GetMethod("Download", flags).Invoke(updater, {"http://127.0.0.1:" & port & "/LiveUpdate/TDSExcel/RegularExcel.zip", downloaded})
            Assert.False(Liveupdate.utilcls.IsZipCorrepted(downloaded))
            GetType(Liveupdate.liveupdate).GetMethod("unpack", flags).Invoke(updater, {downloaded, install})
            Assert.Equal("new version", File.ReadAllText(Path.Combine(install, "updated-by-RegularExcel.txt")))
        Finally
            ' The cleanup runs even when an assert fails, so no server or temporary folder is left
            ' behind.
            listener.Stop()
            Directory.Delete(work, True)
        End Try
    End Sub

    ''' <summary>
    ''' Text that starts with "PK" but has no zip structure after it must still be reported as
    ''' corrupted.
    ''' </summary>
    <Fact>
    Public Sub ADamagedDownloadCountsAsCorrupted()
        Dim file As String = Path.GetTempFileName()
        IO.File.WriteAllText(file, "PK this is not a zip")
        Try
            Assert.True(Liveupdate.utilcls.IsZipCorrepted(file))
        Finally
            IO.File.Delete(file)
        End Try
    End Sub
End Class
