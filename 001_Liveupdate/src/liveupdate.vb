Imports System.IO
Imports System.Net
Imports System.Xml
Imports System.Text
Imports System.Threading
Imports System.Security.Cryptography
Imports BrasatiaDownload
Imports BrasatiaDownload.Core.Extensions
Imports BrasatiaDownload.Extension.Protocols
Imports BrasatiaDownload.Core
Imports Ionic.Zip
Imports BrasatiaDownload.Ext.Protocols
Imports System.ServiceProcess
''' <summary>
''' Runs a background update of the installed programs. On load it stops the running server and
''' Excel tool processes, downloads a version manifest from the update server into Temp, and
''' compares it with the copy in Config to decide which packages are needed. Timer1 then calls
''' LoadData once, which downloads each flagged zip, closes the running programs and the database
''' service, backs up seven core files under UpdateVer\Ver&lt;installed version&gt;, unpacks the
''' downloads and replaces the manifest. The flags and versions written by compareXML are read later
''' by LoadData and movefile, and glb_ver names the backup folder that BackupCurrentFiles and
''' RollBack share. Its exit paths close other updater processes and stop the process with End, most
''' of them after launching a program.
''' </summary>
Public Class liveupdate
    ''' <summary>
    ''' Class-level loop index reused by every search loop in LoadData. When a VB For loop runs to
    ''' completion without Exit For, it leaves i equal to Items.Count, and the TopItem checks depend
    ''' on that.
    ''' </summary>
    Dim i As Integer = 0
    ''' <summary>
    ''' Installed Excelversion read from the local manifest by compareXML. It names the backup
    ''' folder UpdateVer\Ver&lt;glb_ver&gt;, so 4.1 gives UpdateVer\Ver4.1. On the full-update path
    ''' it is never assigned and stays 0.
    ''' </summary>
    Dim glb_ver As Double
    ''' <summary>
    ''' Server and installed Excelversion values. Timer1_Tick downloads only when varserver &gt;
    ''' varclient. The full-update path forces 1 and 0 so that the test passes.
    ''' </summary>
    Dim varserver, varclient As Double
    Dim taketime As Integer
    Private _oStream As System.IO.Stream
    Private _oFile As System.IO.FileStream
    ''' <summary>
    ''' Cleared before each LoadData download and set True by AsynDownload when its stream returns
    ''' no more bytes.
    ''' </summary>
    Private recived As Boolean = True
    Dim boolbll As Boolean = False
    ''' <summary>
    ''' Running byte total that AsynDownload passes to DisplayBar. LoadData resets it to 0 before
    ''' each package.
    ''' </summary>
    Dim _iTotalBytes As Integer
    Dim booldalc As Boolean = False
    Private _oWebClient As System.Net.WebClient
    ''' <summary>
    ''' New Byte(8191) declares the upper index, so the buffer holds 8192 bytes, which matches the
    ''' 8192 count passed to BeginRead in AsynDownload.
    ''' </summary>
    Private _DataBuffer() As Byte = New Byte(8191) {}
    ''' <summary>
    ''' Package flags. Each starts False and is set True by compareXML, either all at once on the
    ''' full-update path or one by one when the server manifest has a higher value for that tag. No
    ''' code sets them back to False. LoadData downloads exactly the packages whose flag is True.
    ''' </summary>
    Dim boolReviseExcel As Boolean = False
    Dim boolRegularExcel As Boolean = False
    Dim boolReviseExcelSheet As Boolean = False
    Dim boolRegularExcelSheet As Boolean = False
    Dim boolExcelLiveUpdate As Boolean = False
    Dim boolOther As Boolean = False
    ''' <summary>
    ''' Server version strings taken from the RegularExcel and ReviseExcel tags. movefile uses them
    ''' in the desktop folder names. They stay "" on the full-update path, which gives a folder name
    ''' ending in "Ver.".
    ''' </summary>
    Dim ReviseExcelVersion As String = ""
    Dim RegularExcelVersion As String = ""
    ''' <summary>
    ''' Base address assigned in Load. Every manifest and package URL is built by appending a path
    ''' to it.
    ''' </summary>
    Dim CommonPath As String
    ''' <summary>
    ''' When these are False the package subs pick the plain file names. IsNew4_5FW=True picks the
    ''' _45 names, and LocalUpdate then chooses between the base folder and the fw45 subfolder.
    ''' </summary>
    Dim IsNew4_5FW As Boolean = False
    Dim MultiUserInstalled As Boolean
    Dim ClientName As String
    Dim LocalUpdate As Boolean
    Dim extensions As List(Of IExtension)
    ''' <summary>
    ''' Set True by Download when a zip fails the corruption check, so GetSegement asks for a single
    ''' segment on the retry. Reset to False at the start of each Download call.
    ''' </summary>
    Dim IsDownloadFail As Boolean = False
    ''' <summary>
    ''' Set when CloseAllSwInstance meets a TaxSrv process or stops the database service.
    ''' StartTaxSRV restarts the service only while this is True.
    ''' </summary>
    Dim IsClosedByUs As Boolean = False
    Dim IsInnodb As Boolean = False
    ''' <summary>
    ''' Confirms with the user, launches the Excel tool, closes the other updater processes and ends
    ''' the process. If any step throws, the Catch jumps back to Here while another updater process
    ''' is still listed. counter grows by one per pass because GoTo leaves the loop at the first
    ''' match, so there are at most three retries. After that the handler returns and the form
    ''' closes normally.
    ''' </summary>
    Private Sub liveupdate_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Answering No sets e.Cancel, which keeps the form open and lets the update carry on.
        If (MsgBox("Do you want to stop updation process ?", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "Live Update") = MsgBoxResult.No) Then
            e.Cancel = True
            Return
        End If
        Dim counter As Integer = 0
        Dim proc As Process
Here:
        Try
            If File.Exists(Application.StartupPath & "\Web-e-TDSRegularExcel.exe") Then
                ' Shell with Wait=False returns at once, so the launched program keeps running
                ' after this process ends.
                Shell(Application.StartupPath & "\Web-e-TDSRegularExcel.exe", AppWinStyle.NormalFocus, False, -1)
            End If

            My.Resources.ResourceManager.ReleaseAllResources()
            Dim p() As Process = Process.GetProcesses
            For Each proc In p
                ' IsOtherUpdater excludes the current process Id, so CloseMainWindow and Kill
                ' never target this updater itself.
                If IsOtherUpdater(proc) Then
                    ' CloseMainWindow only posts a close request. HasExited is checked right after
                    ' it, so a process that has not exited by then is killed straight away.
                    proc.CloseMainWindow()
                    If (Not proc.HasExited) Then
                        proc.Kill()
                    End If
                End If
            Next
            ' End on the following line terminates the process at once, so nothing after it in
            ' this method runs.
            GC.Collect()
            GC.WaitForPendingFinalizers()
            End
        Catch ex As Exception
            ' Retry test. Only a still-running other updater triggers another attempt, which keeps
            ' the jump back to Here from looping without limit.
            Dim p() As Process = Process.GetProcesses
            For Each proc In p
                If IsOtherUpdater(proc) Then
                    counter += 1
                    If (counter <= 3) Then
                        GoTo Here
                    End If
                End If
            Next
        End Try

    End Sub
    ''' <summary>
    ''' Same shutdown sequence as the other exit paths, but it first removes local.dll and then
    ''' launches the main executable before closing the other updaters and ending.
    ''' </summary>
    Private Sub StartTDS()
        Try
            ' Deletion errors are swallowed so that a locked file cannot block the relaunch.
            If File.Exists(Application.StartupPath & "\local.dll") Then
                File.Delete(Application.StartupPath & "\local.dll")
            End If
        Catch

        End Try

        If File.Exists(Application.StartupPath & "\Web-e-TDS.exe") Then
            Shell(Application.StartupPath & "\Web-e-TDS.exe", AppWinStyle.NormalFocus, False, -1)
        End If
        My.Resources.ResourceManager.ReleaseAllResources()
        Dim p(), proc As Process
        p = Process.GetProcesses
        For Each proc In p
            If IsOtherUpdater(proc) Then
                proc.CloseMainWindow()
                If (Not proc.HasExited) Then
                    proc.Kill()
                End If
            End If
        Next
        GC.Collect()
        GC.WaitForPendingFinalizers()
        End
    End Sub

    ''' <summary>
    ''' Runs a console program hidden, with standard output redirected. It keeps the last non-blank
    ''' trimmed line and returns its first three characters. For output lines "Checking" and "4.5.2"
    ''' the result is "4.5". A last line of two characters or fewer is returned as it is, and "" is
    ''' returned when there is no output. Any exception returns whatever was gathered so far.
    ''' </summary>
    Public Function GetCommandOutputNew(ByVal FileName As String, ByVal Parameters As String) As String
        Dim strLastOutputLine As String = String.Empty
        Try

            Dim strline As String = String.Empty
            Dim p As New Process()
            p.StartInfo.FileName = FileName
            p.StartInfo.Arguments = Parameters
            p.StartInfo.RedirectStandardOutput = True
            p.StartInfo.UseShellExecute = False
            p.StartInfo.CreateNoWindow = True
            p.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            p.StartInfo.ErrorDialog = False

            p.Start()

            ' WaitForExit(2000) does not stop the child. The ReadLine loop below keeps reading
            ' until the child closes its output.
            p.WaitForExit(2000)

            Dim s As StreamReader = p.StandardOutput()

            While (s.EndOfStream = False)

                strline = s.ReadLine().Trim()
                If strline.Length > 0 Then
                    strLastOutputLine = strline
                End If
            End While

            ' Lines longer than two characters are cut to three, so "4.5.2" becomes "4.5" and "4"
            ' stays "4".
            If strLastOutputLine.Trim.Length > 2 Then
                strLastOutputLine = strLastOutputLine.Trim.Substring(0, 3)
            Else
                ' When the tool printed nothing usable, every WerFault process is killed one by
                ' one and each failure is ignored.
                Dim werfaultProcList() As Process = Process.GetProcessesByName("WerFault")
                For Each werfaultProc As Process In werfaultProcList
                    Try
                        werfaultProc.Kill()
                    Catch ex As Exception

                    End Try
                Next
            End If

        Catch ex As Exception
        End Try
        Return strLastOutputLine
    End Function

    ''' <summary>
    ''' Returns "0" unless some subfolder of the framework directory has "v4" anywhere in its full
    ''' path and the helper exe exists. In that case it returns the helper's output from
    ''' GetCommandOutputNew for the first match. Errors also leave "0".
    ''' </summary>
    Public Function GetFrameworkInstalled() As String
        Dim fwVersion As String = "0"
        Try
            ' GetPathRoot of the system directory gives the drive root, for example "C:\", to
            ' which the fixed framework path is appended.
            Dim fw1Dir As String = Path.GetPathRoot(Environment.SystemDirectory) & "\Windows\Microsoft.NET\Framework"
            If Directory.Exists(fw1Dir) = True Then
                Dim direDir() As String = Directory.GetDirectories(fw1Dir)
                For Each subDir As String In direDir
                    If subDir.Contains("v4") AndAlso File.Exists(Application.StartupPath & "\fw\IdentifyFramework.exe") Then
                        fwVersion = GetCommandOutputNew(Application.StartupPath & "\fw\IdentifyFramework.exe", String.Empty)
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
        Return fwVersion
    End Function

    ''' <summary>
    ''' Startup order: clear the log, stop running programs, fetch the manifest, then compare. A
    ''' failure in either of the last two shows the message, launches the main executable and ends,
    ''' so Timer1 is enabled only when both succeed.
    ''' </summary>
    Private Sub liveupdate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' WriteLog appends, so the log is deleted here to start each run with a fresh
            ' ExcelLiveUpdate.log.
            If File.Exists(Application.StartupPath & "\ExcelLiveUpdate.log") Then
                File.Delete(Application.StartupPath & "\ExcelLiveUpdate.log")
            End If
        Catch ex As Exception

        End Try

        Try
            ' Registers the HTTP/FTP protocol extension in the extensions list. Any failure here
            ' is ignored.
            extensions = New List(Of IExtension)()
            extensions.Add(New HttpFtpProtocolExtension())
        Catch ex As Exception

        End Try

        Try
            CommonPath = "http://liveupdate.vendor.example"
            Lbl_Source.Text = "Updating From : " & CommonPath
            ' Kills every process whose lower-cased name matches one of the listed server and
            ' Excel tool names, including the ~N variants, before the manifest is fetched.
            Dim alpro() As Process = Process.GetProcesses
            alpro = Process.GetProcesses
            For Each p As Process In alpro
                ' The two Excel tool names are lower-cased at run time so they compare the same
                ' way as the literal lower-case names.
                If p.ProcessName.ToLower() = "web-e-tdsserver" Or p.ProcessName.ToLower() = "web-e-~1" Or p.ProcessName.ToLower() = "web-e-~2" Or p.ProcessName.ToLower() = "web-e-~3" Or p.ProcessName.ToLower = "web-e-~4" Or p.ProcessName.ToLower() = "web-e-~5" Or p.ProcessName.ToLower() = "tdseserver" Or p.ProcessName.ToLower() = "tdsese~1" Or p.ProcessName.ToLower() = "Web-e-TDSRegularExcel".ToLower() Or p.ProcessName.ToLower() = "Web-e-TDSReviseExcel".ToLower() Or p.ProcessName.ToLower() = "tdsese~2" Or p.ProcessName.ToLower() = "tdsese~3" Then
                    p.Kill()
                End If
            Next

            ' If this throws, the Catch below launches the main executable and ends, so compareXML
            ' never runs.
            DownloadUpdatexml()
        Catch ex As Exception
            MsgBox(ex.Message)
            lblInfo.Refresh()
            lblInfo.Text = "LiveUpdate Failed"
            Try
                If File.Exists(Application.StartupPath & "\local.dll") Then
                    File.Delete(Application.StartupPath & "\local.dll")
                End If
            Catch

            End Try

            If File.Exists(Application.StartupPath & "\Web-e-TDS.exe") Then
                Shell(Application.StartupPath & "\Web-e-TDS.exe", AppWinStyle.NormalFocus, False, -1)
            End If
            My.Resources.ResourceManager.ReleaseAllResources()
            Dim p(), proc As Process
            p = Process.GetProcesses
            For Each proc In p
                If IsOtherUpdater(proc) Then
                    proc.CloseMainWindow()
                    If (Not proc.HasExited) Then
                        proc.Kill()
                    End If
                End If
            Next
            GC.Collect()
            GC.WaitForPendingFinalizers()
            End
        End Try

        Try
            ' compareXML can itself end the process when the server reports no newer Excelversion,
            ' in which case Timer1 is never enabled.
            compareXML()
        Catch ex As Exception
            MsgBox(ex.Message)
            lblInfo.Refresh()
            lblInfo.Text = "LiveUpdate Failed"
            Try
                If File.Exists(Application.StartupPath & "\local.dll") Then
                    File.Delete(Application.StartupPath & "\local.dll")
                End If
            Catch

            End Try

            If File.Exists(Application.StartupPath & "\Web-e-TDS.exe") Then
                Shell(Application.StartupPath & "\Web-e-TDS.exe", AppWinStyle.NormalFocus, False, -1)
            End If
            My.Resources.ResourceManager.ReleaseAllResources()
            Dim p(), proc As Process
            p = Process.GetProcesses
            For Each proc In p
                If IsOtherUpdater(proc) Then
                    proc.CloseMainWindow()
                    If (Not proc.HasExited) Then
                        proc.Kill()
                    End If
                End If
            Next
            GC.Collect()
            GC.WaitForPendingFinalizers()
            End
        End Try

        ' Enabled last so that LoadData runs from Timer1_Tick after Load has returned, not inside
        ' the Load event.
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Returns the text of the first ServerName element in Config\Config.xml. A missing file or
    ''' element, or a parse error, returns "" because the Catch covers the NullReferenceException
    ''' from Item(0).
    ''' </summary>
    Function ReadServerName() As String

        Dim sxmlDoc As New XmlDocument
        Try
            sxmlDoc.Load(Application.StartupPath & "\Config\Config.xml")
            Dim xNode As XmlNode
            xNode = sxmlDoc.GetElementsByTagName("ServerName").Item(0)
            Return xNode.InnerText
        Catch
            Return ("")
        End Try

    End Function

    ''' <summary>
    ''' Opens the log in append mode, writes "timestamp : message" and closes it on each call. Any
    ''' I/O error is ignored, so logging never interrupts the update.
    ''' </summary>
    Sub WriteLog(ByVal MSG As String)
        Try
            Dim sw As New StreamWriter(Application.StartupPath & "\ExcelLiveUpdate.log", True)
            sw.WriteLine(DateTime.Now.ToString + " : " & MSG)
            sw.Close()
            sw.Dispose()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Deletes LiveUpdate.log, which is a different file from the ExcelLiveUpdate.log that WriteLog
    ''' writes.
    ''' </summary>
    Private Sub ClearLog()
        Try
            If File.Exists(Application.StartupPath & "\LiveUpdate.log") Then
                File.Delete(Application.StartupPath & "\LiveUpdate.log")
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Recreates an empty Temp folder, applies the proxy settings, queues the manifest download to
    ''' Temp\WebeTDSExcel.xml and polls once a second until the download is Completed or in Error.
    ''' It does not check which of the two happened. On Error, compareXML fails to load the file and
    ''' falls through to a full update.
    ''' </summary>
    Private Sub DownloadUpdatexml()
        Dim sUrl As String = CommonPath + "/LiveUpdate/TDSExcel/WebeTDSExcel.xml"
        Try
            ' Temp is deleted recursively and recreated. movefile unpacks every non-.xml file it
            ' finds in Temp, so anything left from an earlier run would be unpacked too.
            If Directory.Exists(Application.StartupPath & "\Temp") Then
                Try
                    Dim DirInfo As System.IO.DirectoryInfo
                    DirInfo = New System.IO.DirectoryInfo(Application.StartupPath & "\Temp")
                    DirInfo.Delete(True)
                    Directory.CreateDirectory(Application.StartupPath & "\Temp")
                Catch ex As Exception

                End Try
            Else
                Try
                    Directory.CreateDirectory(Application.StartupPath & "\Temp")
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception

        End Try
        Dim sFilePath As String = Application.StartupPath & "\Temp\WebeTDSExcel.xml"
        Dim proxy As String = ""
        Dim port As Integer = 0
        Dim Uid As String = ""
        Dim Pwd As String = ""
        Try
            WriteLog("Fetching Proxy Settings...")
            ' A proxy is applied only when both a host and a port greater than zero were read.
            ' Otherwise ProxyLAN.ResetProxy clears it. The password is masked in the log.
            getproxySetting(Application.StartupPath, proxy, port, Uid, Pwd)
            Dim proxyset As New ProxyLAN
            If proxy.Length > 0 And port > 0 Then
                WriteLog("proxy = " & proxy & vbCrLf & "port = " & port.ToString & vbCrLf & "Uid = " & Uid & vbCrLf & "Pwd = ****")
                proxyset.setProxy(proxy, port, Uid, Pwd)
            Else
                proxyset.ResetProxy()
            End If
        Catch ex As Exception

        End Try

        WriteLog("Download url = " + sUrl)
        Dim resource As ResourceLocation = New ResourceLocation()
        resource.URL = sUrl
        ' Queues a background download with the segment count from GetSegement. The returned
        ' Downloader is polled below for its State and RemoteFileInfo.
        Dim xmlDownload As Downloader = DownloadManager.Instance.Add_BackGround(resource, Nothing, sFilePath, GetSegement(), True)
        Thread.Sleep(1000)

        'wait
        Do
            ' Do ... Loop Until tests after the body, so this waits at least one more second. It
            ' stops once RemoteFileInfo is known or the state is already Completed or Error.
            Thread.Sleep(1000)
            WriteLog("DownloadState: " + xmlDownload.State.ToString())

            If (xmlDownload.State = DownloaderState.Completed OrElse xmlDownload.State = DownloaderState.[Error]) Then

                Exit Do

            End If
        Loop Until (Not xmlDownload.RemoteFileInfo Is Nothing)
        ' Waits without a time limit for Completed or Error. A download that stays in any other
        ' state keeps this loop running.
        While True
            If (xmlDownload.State = DownloaderState.Completed OrElse xmlDownload.State = DownloaderState.[Error]) Then

                Exit While
            End If
            Threading.Thread.Sleep(1000)

        End While

        ' Logged whether the download completed or ended in Error.
        WriteLog("xml Download Complete")

    End Sub

    ''' <summary>
    ''' Decides which packages to fetch. Without Direct.txt it sets up a full update. With
    ''' Direct.txt it compares each tag in the server manifest with the local one and sets a flag
    ''' and a list row for each newer tag. Finally it compares Excelversion and ends the process
    ''' when the server value is not higher.
    ''' </summary>
    Private Sub compareXML()
        Dim v1, v2 As Double
        Dim Lvi As System.Windows.Forms.ListViewItem
        ' Direct.txt selects the version comparison and is deleted right after. The next run
        ' therefore does a full update unless the file is created again.
        If File.Exists(Application.StartupPath & "\Direct.txt") Then
            GoTo CompareVersions
        End If
' Full update: all six flags are set and varserver=1 > varclient=0, so Timer1_Tick fetches every
' package. glb_ver stays 0, so the backup goes to UpdateVer\Ver0, and the version strings stay "".
FullUpdate:
        Try
            If File.Exists(Application.StartupPath & "\local.dll") Then
                File.Delete(Application.StartupPath & "\local.dll")
            End If
        Catch

        End Try
        boolReviseExcel = True
        boolRegularExcel = True
        boolReviseExcelSheet = True
        boolRegularExcelSheet = True
        boolExcelLiveUpdate = True
        boolOther = True
        varserver = 1
        varclient = 0
        List_status.Items.Clear()

        Lvi = List_status.Items.Add("Regular Excel Updates")
        Lvi = List_status.Items.Add("Revise Excel Updates")
        Lvi = List_status.Items.Add("Regular ExcelSheet Updates")
        Lvi = List_status.Items.Add("Revise ExcelSheet Updates")
        Lvi = List_status.Items.Add("Excel Live Update Updates")
        Lvi = List_status.Items.Add("Other Updates")

        ' Exit Sub keeps the full-update setup from falling into the comparison code below.
        Exit Sub
CompareVersions:
        Try
            File.Delete(Application.StartupPath & "\Direct.txt")
        Catch

        End Try

        Dim sxmlfile As String
        sxmlfile = Application.StartupPath & "\Config\WebeTDSExcel.xml"

        Dim sxmlfileserver As String
        sxmlfileserver = Application.StartupPath & "\Temp\WebeTDSExcel.xml"


        Dim xmlserver As New System.Xml.XmlDocument
        Dim xmlcurrent As New System.Xml.XmlDocument
        Dim xnodecurrent As System.Xml.XmlNodeList
        Dim xnodeserver As System.Xml.XmlNodeList

        ' A server manifest that is missing or not well-formed sends control to FullUpdate. The
        ' local manifest goes the same way if it exists but cannot be parsed.
        Try
            xmlserver.Load(sxmlfileserver)
        Catch ex As Exception
            GoTo FullUpdate
        End Try

        Try
            ' A missing local manifest is not an error. v2 then keeps its current value, 0 for the
            ' first tag, so any positive server value counts as newer.
            If File.Exists(sxmlfile) Then
                xmlcurrent.Load(sxmlfile)
            End If
        Catch ex As Exception
            GoTo FullUpdate
        End Try

        ' Each tag follows the same pattern: v1 is the server value, v2 the local one, and v1 > v2
        ' sets the flag and adds a list row. With server 2.3 and local 2.1, boolRegularExcel
        ' becomes True and RegularExcelVersion becomes "2.3". v1 and v2 are not reset between
        ' tags, so a tag absent from a file reuses the previous tag's value.
        xnodeserver = xmlserver.GetElementsByTagName("RegularExcel")
        If Not (xnodeserver Is Nothing) AndAlso xnodeserver.Count > 0 Then
            ' Double.Parse uses the current culture. Non-numeric text throws a FormatException,
            ' which reaches Load's Catch and relaunches the main executable.
            v1 = Double.Parse(xnodeserver.Item(0).InnerText)
        End If

        If File.Exists(sxmlfile) Then
            xnodecurrent = xmlcurrent.GetElementsByTagName("RegularExcel")
            If Not (xnodecurrent Is Nothing) AndAlso xnodecurrent.Count > 0 Then
                v2 = Double.Parse(xnodecurrent.Item(0).InnerText)
            End If
        End If


        If v1 > v2 Then
            boolRegularExcel = True
            ' Assigning the Double to a String field converts it with the current culture, for
            ' example 2.3 to "2.3".
            RegularExcelVersion = v1
            Lvi = List_status.Items.Add("Regular Excel Updates")
        End If
        WriteLog("Compare boolRegularExcel =" & boolRegularExcel)


        xnodeserver = xmlserver.GetElementsByTagName("ReviseExcel")
        If Not (xnodeserver Is Nothing) AndAlso xnodeserver.Count > 0 Then
            v1 = Double.Parse(xnodeserver.Item(0).InnerText)
        End If

        If File.Exists(sxmlfile) Then
            xnodecurrent = xmlcurrent.GetElementsByTagName("ReviseExcel")
            If Not (xnodecurrent Is Nothing) AndAlso xnodecurrent.Count > 0 Then
                v2 = Double.Parse(xnodecurrent.Item(0).InnerText)
            End If
        End If

        If v1 > v2 Then
            boolReviseExcel = True
            ReviseExcelVersion = v1
            Lvi = List_status.Items.Add("Revise Excel Updates")
        End If
        WriteLog("Compare boolReviseExcel =" & boolReviseExcel)

        ' The RegExcel tag drives the Regular ExcelSheet package and RevExcel drives the Revise
        ' ExcelSheet package, separately from the RegularExcel and ReviseExcel tags above.
        xnodeserver = xmlserver.GetElementsByTagName("RegExcel")
        If Not (xnodeserver Is Nothing) AndAlso xnodeserver.Count > 0 Then
            v1 = Double.Parse(xnodeserver.Item(0).InnerText)
        End If

        If File.Exists(sxmlfile) Then
            xnodecurrent = xmlcurrent.GetElementsByTagName("RegExcel")
            If Not (xnodecurrent Is Nothing) AndAlso xnodecurrent.Count > 0 Then
                v2 = Double.Parse(xnodecurrent.Item(0).InnerText)
            End If
        End If

        If (v1 > v2) Then
            boolRegularExcelSheet = True
            Lvi = List_status.Items.Add("Regular ExcelSheet Updates")
        End If
        WriteLog("Compare boolRegularExcelSheet =" & boolRegularExcelSheet)


        xnodeserver = xmlserver.GetElementsByTagName("RevExcel")
        If Not (xnodeserver Is Nothing) AndAlso xnodeserver.Count > 0 Then
            v1 = Double.Parse(xnodeserver.Item(0).InnerText)
        End If

        If File.Exists(sxmlfile) Then
            xnodecurrent = xmlcurrent.GetElementsByTagName("RevExcel")
            If Not (xnodecurrent Is Nothing) AndAlso xnodecurrent.Count > 0 Then
                v2 = Double.Parse(xnodecurrent.Item(0).InnerText)
            End If
        End If

        If v1 > v2 Then
            boolReviseExcelSheet = True
            Lvi = List_status.Items.Add("Revise ExcelSheet Updates")
        End If
        WriteLog("Compare boolReviseExcelSheet =" & boolReviseExcelSheet)

        'LiveUpdate 
        xnodeserver = xmlserver.GetElementsByTagName("LiveUpdateExcel")
        If Not (xnodeserver Is Nothing) AndAlso xnodeserver.Count > 0 Then
            v1 = Double.Parse(xnodeserver.Item(0).InnerText)
        End If

        If File.Exists(sxmlfile) Then
            xnodecurrent = xmlcurrent.GetElementsByTagName("LiveUpdateExcel")
            If Not (xnodecurrent Is Nothing) AndAlso xnodecurrent.Count > 0 Then
                v2 = Double.Parse(xnodecurrent.Item(0).InnerText)
            End If
        End If
        If v1 > v2 Then
            boolExcelLiveUpdate = True
            Lvi = List_status.Items.Add("Excel Live Update Updates")
        End If
        WriteLog("Compare boolExcelLiveUpdate =" & boolExcelLiveUpdate)

        'other
        xnodeserver = xmlserver.GetElementsByTagName("Other")
        If Not (xnodeserver Is Nothing) AndAlso xnodeserver.Count > 0 Then
            v1 = Double.Parse(xnodeserver.Item(0).InnerText)
        End If

        If File.Exists(sxmlfile) Then
            xnodecurrent = xmlcurrent.GetElementsByTagName("Other")
            If Not (xnodecurrent Is Nothing) AndAlso xnodecurrent.Count > 0 Then
                v2 = Double.Parse(xnodecurrent.Item(0).InnerText)
            End If
        End If

        If v1 > v2 Then
            boolOther = True
            Lvi = List_status.Items.Add("Other Updates")
        End If
        WriteLog("Compare boolOther =" & boolOther)


        ' Excelversion gates the whole update. Even when individual tags are newer, Timer1_Tick
        ' downloads only if varserver > varclient. If the tag is absent in both files, both stay 0
        ' and the process ends below.
        xnodeserver = xmlserver.GetElementsByTagName("Excelversion")
        If Not (xnodeserver Is Nothing) AndAlso xnodeserver.Count > 0 Then
            varserver = Double.Parse(xnodeserver.Item(0).InnerText)
        End If

        If File.Exists(sxmlfile) Then
            xnodecurrent = xmlcurrent.GetElementsByTagName("Excelversion")
            If Not (xnodecurrent Is Nothing) AndAlso xnodecurrent.Count > 0 Then
                varclient = Double.Parse(xnodecurrent.Item(0).InnerText)
            End If
        End If
        ' The installed version, not the server one, names the backup folder, so the files being
        ' replaced are stored under their own version.
        glb_ver = varclient
        WriteLog("Compare varserver =" & varserver & ",varclient=" & varclient)
        ' No newer Excelversion: local.dll is removed, the other updaters are closed and the
        ' process ends without launching any program.
        If (varserver <= varclient) Then
            Try
                If File.Exists(Application.StartupPath & "\local.dll") Then
                    File.Delete(Application.StartupPath & "\local.dll")
                End If
            Catch ex As Exception

            End Try

            Try
                My.Resources.ResourceManager.ReleaseAllResources()
                Dim ps() As Process = Process.GetProcesses
                For Each p As Process In ps
                    If IsOtherUpdater(p) Then
                        p.CloseMainWindow()
                        If (Not p.HasExited) Then
                            p.Kill()
                        End If
                    End If
                Next
                GC.Collect()
                GC.WaitForPendingFinalizers()
                End
            Catch ex As Exception

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Each package sub builds a URL and a Temp file path, shows the progress bar and hands both to
    ''' Download. For example, IsNew4_5FW=True with LocalUpdate=False gives the fw45 subfolder URL
    ''' and Temp\Web-e-tds_45.zip.
    ''' </summary>
    Sub downloadWEBETDS()
        Dim sUrl As String
        Dim sFilePath As String

        If IsNew4_5FW Then
            If LocalUpdate Then
                sUrl = CommonPath + "/LiveUpdate/webetds/Web-e-tds_45.zip"
            Else
                sUrl = CommonPath + "/LiveUpdate/webetds/fw45/Web-e-tds_45.zip"
            End If
            sFilePath = Application.StartupPath & "\Temp\Web-e-tds_45.zip"
        Else
            sUrl = CommonPath + "/LiveUpdate/webetds/Web-e-Tds.zip"
            sFilePath = Application.StartupPath & "\Temp\Web-e-Tds.zip"
        End If
        ProgressBar1.Visible = True

        Download(sUrl, sFilePath)
    End Sub

    Sub downloadCtlPayroll()

        Dim sUrl As String
        Dim sFilePath As String

        If IsNew4_5FW Then
            If LocalUpdate Then
                sUrl = CommonPath + "/LiveUpdate/webetds/Controllar_45.zip"
            Else
                sUrl = CommonPath + "/LiveUpdate/webetds/fw45/Controllar_45.zip"
            End If
            sFilePath = Application.StartupPath & "\Temp\Controllar_45.zip"
        Else
            sUrl = CommonPath + "/LiveUpdate/webetds/Controllar.zip"
            sFilePath = Application.StartupPath & "\Temp\Controllar.zip"
        End If


        ProgressBar1.Visible = True

        Download(sUrl, sFilePath)
    End Sub

    ''' <summary>
    ''' The six TDSExcel package subs use one fixed URL each and are the ones LoadData calls
    ''' according to the flags.
    ''' </summary>
    Sub downloadLiveUpdateExcel()

        Dim sUrl As String = CommonPath + "/LiveUpdate/TDSExcel/LiveUpdateExcel.zip"
        Dim sFilePath As String = Application.StartupPath & "\Temp\LiveUpdateExcel.zip"
        ProgressBar1.Visible = True

        Download(sUrl, sFilePath)
    End Sub

    Sub downloadReviseExcel()

        Dim sUrl As String = CommonPath + "/LiveUpdate/TDSExcel/ReviseExcel.zip"
        Dim sFilePath As String = Application.StartupPath & "\Temp\ReviseExcel.zip"
        ProgressBar1.Visible = True

        Download(sUrl, sFilePath)
    End Sub

    Sub downloadRegularExcel()
        Dim sUrl As String = CommonPath + "/LiveUpdate/TDSExcel/RegularExcel.zip"
        Dim sFilePath As String = Application.StartupPath & "\Temp\RegularExcel.zip"
        ProgressBar1.Visible = True

        Download(sUrl, sFilePath)
    End Sub

    Sub downloadRegularExcelSheet()
        Dim sUrl As String = CommonPath + "/LiveUpdate/TDSExcel/RegExcelSheet.zip"
        Dim sFilePath As String = Application.StartupPath & "\Temp\RegExcelSheet.zip"
        ProgressBar1.Visible = True

        Download(sUrl, sFilePath)
    End Sub

    Sub downloadReviseExcelSheet()
        Dim sUrl As String = CommonPath + "/LiveUpdate/TDSExcel/RevExcelSheet.zip"
        Dim sFilePath As String = Application.StartupPath & "\Temp\RevExcelSheet.zip"
        ProgressBar1.Visible = True

        Download(sUrl, sFilePath)
    End Sub

    Sub downloadLiveUpdate()

        Dim sUrl As String
        Dim sFilePath As String
        If IsNew4_5FW Then
            If LocalUpdate Then
                sUrl = CommonPath + "/LiveUpdate/webetds/TDSLiveupdate1_45.zip"
            Else
                sUrl = CommonPath + "/LiveUpdate/webetds/fw45/TDSLiveupdate1_45.zip"
            End If
            sFilePath = Application.StartupPath & "\Temp\TDSLiveupdate1_45.zip"
        Else
            sUrl = CommonPath + "/LiveUpdate/webetds/TDSLiveupdate1.zip"
            sFilePath = Application.StartupPath & "\Temp\TDSLiveupdate1.zip"
        End If

        ProgressBar1.Visible = True

        Download(sUrl, sFilePath)
    End Sub

    Sub downloadOthers()
        Dim sUrl As String = CommonPath + "/LiveUpdate/TDSExcel/Other.zip"
        Dim sFilePath As String = Application.StartupPath & "\Temp\Other.zip"
        ProgressBar1.Visible = True

        Download(sUrl, sFilePath)
    End Sub

    Sub downloadReports()

        Dim sUrl As String
        Dim sFilePath As String
        If IsNew4_5FW Then
            If LocalUpdate Then
                sUrl = CommonPath + "/LiveUpdate/webetds/Reports_45.zip"
            Else
                sUrl = CommonPath + "/LiveUpdate/webetds/fw45/Reports_45.zip"
            End If
            sFilePath = Application.StartupPath & "\Temp\Reports_45.zip"
        Else
            sUrl = CommonPath + "/LiveUpdate/webetds/Reports.zip"
            sFilePath = Application.StartupPath & "\Temp\Reports.zip"
        End If
        ProgressBar1.Visible = True

        Download(sUrl, sFilePath)
    End Sub

    ''' <summary>
    ''' The URL varies like the other packages, but the local name is always Temp\Procedures.enc.
    ''' movefile hands every non-.xml file in Temp to unpack, so this file is extracted as a zip
    ''' like the rest.
    ''' </summary>
    Sub downloadProcudres()
        Dim sUrl As String
        If IsNew4_5FW Then
            If LocalUpdate Then
                sUrl = CommonPath + "/LiveUpdate/webetds/Procedures_45.zip"
            Else
                sUrl = CommonPath + "/LiveUpdate/webetds/fw45/Procedures_45.zip"
            End If
        Else
            sUrl = CommonPath + "/LiveUpdate/webetds/Procedures.zip"
        End If

        Dim sFilePath As String = Application.StartupPath & "\Temp\Procedures.enc"
        ProgressBar1.Visible = True
        Download(sUrl, sFilePath)
    End Sub

    Sub downloadWebetaxServer()
        Dim sUrl As String
        Dim sFilePath As String
        If IsNew4_5FW Then
            If LocalUpdate Then
                sUrl = CommonPath + "/LiveUpdate/webetds/WEB-e-TDSServer_45.zip"
            Else
                sUrl = CommonPath + "/LiveUpdate/webetds/fw45/WEB-e-TDSServer_45.zip"
            End If
            sFilePath = Application.StartupPath & "\Temp\WEB-e-TDSServer_45.zip"
        Else
            sUrl = CommonPath + "/LiveUpdate/webetds/WEB-e-TDSServer.zip"
            sFilePath = Application.StartupPath & "\Temp\WEB-e-TDSServer.zip"
        End If
        ProgressBar1.Visible = True

        Download(sUrl, sFilePath)
    End Sub

    ''' <summary>
    ''' Downloads each flagged package in a fixed order, marking its list row after each one. It
    ''' then closes the running programs, backs up, unpacks, swaps the manifest, restarts the
    ''' service and relaunches. A download failure deletes the backup folder and ends. An unpack
    ''' failure rolls back and ends.
    ''' </summary>
    Sub LoadData()
        Try
            ' The backup folder is created before any download so that BackupCurrentFiles has
            ' somewhere to copy to.
            If Not Directory.Exists(Application.StartupPath & "\UpdateVer") Then
                Directory.CreateDirectory(Application.StartupPath & "\UpdateVer")
            End If
            If Not Directory.Exists(Application.StartupPath & "\UpdateVer" & "\Ver" & glb_ver) Then
                Directory.CreateDirectory(Application.StartupPath & "\UpdateVer" & "\Ver" & glb_ver)
            End If

            WriteLog("Download boolRegularExcel=" & boolRegularExcel)
            If boolRegularExcel Then

                lblInfo.Refresh()
                lblInfo.Text = "Downloading the List Of Updates..(Regular Excel)"
                ' Resets the byte counter and received flag that AsynDownload maintains before the
                ' next package starts.
                _iTotalBytes = 0
                recived = False
                downloadRegularExcel()

            End If
            List_status.Refresh()
            ' Finds the row with the label compareXML added, renames it and ticks it. A package
            ' whose flag was never set has no row, the loop finishes with i = Count, and TopItem
            ' is left unchanged. With six rows and a match at index 0, TopItem becomes row 1.
            For i = 0 To List_status.Items.Count - 1
                If List_status.Items(i).Text = "Regular Excel Updates" Then
                    List_status.Items(i).Text = "Downloading Completed (Regular Excel)"
                    List_status.Items(i).Checked = True
                    Exit For
                End If
            Next
            ' Scrolls only when a row exists after the matched one, because Items.Item(i + 1)
            ' would throw past the end.
            If Not (i + 1 > List_status.Items.Count - 1) Then
                List_status.TopItem = List_status.Items.Item(i + 1)
            End If
            List_status.Refresh()
            ProgressBar1.Visible = False
            WriteLog("Download boolReviseExcel=" & boolReviseExcel)
            If boolReviseExcel Then

                lblInfo.Refresh()
                lblInfo.Text = "Downloading the List Of Updates..(Revise Excel)"
                recived = False
                _iTotalBytes = 0
                downloadReviseExcel()
            End If
            List_status.Refresh()
            For i = 0 To List_status.Items.Count - 1
                If List_status.Items(i).Text = "Revise Excel Updates" Then
                    List_status.Items(i).Text = "Downloading Completed (Revise Excel)"
                    List_status.Items(i).Checked = True
                    Exit For
                End If
            Next
            If Not (i + 1 > List_status.Items.Count - 1) Then
                List_status.TopItem = List_status.Items.Item(i + 1)
            End If
            List_status.Refresh()
            ProgressBar1.Visible = False
            WriteLog("Download boolRegularExcelSheet=" & boolRegularExcelSheet)
            If boolRegularExcelSheet Then

                lblInfo.Refresh()
                lblInfo.Text = "Downloading the List Of Updates..(Regular Excel Sheet)"
                _iTotalBytes = 0
                recived = False
                downloadRegularExcelSheet()
            End If
            List_status.Refresh()
            For i = 0 To List_status.Items.Count - 1
                If List_status.Items(i).Text = "Regular ExcelSheet Updates" Then
                    List_status.Items(i).Text = "Downloading Completed (Regular Excel Sheet)"
                    List_status.Items(i).Checked = True
                    Exit For
                End If
            Next
            If Not (i + 1 > List_status.Items.Count - 1) Then
                List_status.TopItem = List_status.Items.Item(i + 1)
            End If
            List_status.Refresh()
            ProgressBar1.Visible = False
            WriteLog("Download boolReviseExcelSheet=" & boolReviseExcelSheet)
            If boolReviseExcelSheet Then

                lblInfo.Refresh()
                lblInfo.Text = "Downloading the List Of Updates..(Revise Excel Sheet)"
                _iTotalBytes = 0
                recived = False
                downloadReviseExcelSheet()
            End If
            List_status.Refresh()
            For i = 0 To List_status.Items.Count - 1
                If List_status.Items(i).Text = "Revise ExcelSheet Updates" Then
                    List_status.Items(i).Text = "Downloading Completed (Revise Excel Sheet)"
                    List_status.Items(i).Checked = True
                    Exit For
                End If
            Next
            If Not (i + 1 > List_status.Items.Count - 1) Then
                List_status.TopItem = List_status.Items.Item(i + 1)
            End If
            List_status.Refresh()
            ProgressBar1.Visible = False
            WriteLog("Download boolExcelLiveUpdate=" & boolExcelLiveUpdate)
            If boolExcelLiveUpdate Then
                lblInfo.Refresh()
                lblInfo.Text = "Downloading the List Of Updates..(Live Update Excel)"
                recived = False
                _iTotalBytes = 0
                downloadLiveUpdateExcel()
            End If
            List_status.Refresh()
            For i = 0 To List_status.Items.Count - 1
                If List_status.Items(i).Text = "Excel Live Update Updates" Then
                    List_status.Items(i).Text = "Download Completed (Live Update Excel)"
                    List_status.Items(i).Checked = True
                    Exit For
                End If
            Next
            If Not (i + 1 > List_status.Items.Count - 1) Then
                List_status.TopItem = List_status.Items.Item(i + 1)
            End If
            List_status.Refresh()
            ProgressBar1.Visible = False
            WriteLog("Download boolOther=" & boolOther)
            If boolOther Then

                lblInfo.Refresh()
                lblInfo.Text = "Downloading the List Of Updates..(Other)"
                recived = False
                _iTotalBytes = 0
                downloadOthers()
            End If
            List_status.Refresh()
            For i = 0 To List_status.Items.Count - 1
                If List_status.Items(i).Text = "Other Updates" Then
                    List_status.Items(i).Text = "Downloading Completed (Other)"
                    List_status.Items(i).Checked = True
                    Exit For
                End If
            Next
            If Not (i + 1 > List_status.Items.Count - 1) Then
                List_status.TopItem = List_status.Items.Item(i + 1)
            End If
            List_status.Refresh()
            ProgressBar1.Visible = False

        Catch ex As Exception
            ' No installed file has been touched yet at this point, so the empty backup folder is
            ' deleted and the process ends without running RollBack or launching any program.
            If Directory.Exists(Application.StartupPath & "\UpdateVer\Ver" & glb_ver) Then
                Dim DirInfo As System.IO.DirectoryInfo
                DirInfo = New System.IO.DirectoryInfo(Application.StartupPath & "\UpdateVer" & "\Ver" & glb_ver)
                DirInfo.Delete(True)
            End If

            lblInfo.Refresh()
            lblInfo.Text = "LiveUpdate Failed"

            Try
                If File.Exists(Application.StartupPath & "\local.dll") Then
                    File.Delete(Application.StartupPath & "\local.dll")
                End If
            Catch

            End Try

            My.Resources.ResourceManager.ReleaseAllResources()
            Dim p() As Process = Process.GetProcesses
            For Each proc As Process In p
                If IsOtherUpdater(proc) Then
                    proc.CloseMainWindow()
                    If (Not proc.HasExited) Then
                        proc.Kill()
                    End If
                End If
            Next
            GC.Collect()
            GC.WaitForPendingFinalizers()
            End
        End Try
        WriteLog("Download Process Complete")

        ' This runs on the UI thread, so DoEvents and Refresh are what let the label changes
        ' appear before the long file operations.
        Me.Refresh()
        Me.Text = "Live Update"
        lblInfo.Refresh()
        Application.DoEvents()
        Application.DoEvents()
        lblInfo.Refresh()
        lblInfo.Text = "Updating Latest Files .. "
        Application.DoEvents()
        lblInfo.Refresh()
        Try
            ' Order matters: the running programs are closed so their files can be replaced, the
            ' seven core files are copied before unpacking overwrites them, and only then are the
            ' zips extracted.
            CloseAllSwInstance()
            BackupCurrentFiles()
            movefile()
        Catch ex As Exception
            ' Restores the backed-up files, shows the error and ends, so the manifest below is not
            ' replaced and the next comparison sees the old versions again.
            lblInfo.Text = "Error Updating Files : Rolling Back Previous Files."
            RollBack()
            MsgBox(ex.Message)
            lblInfo.Refresh()
            lblInfo.Text = "LiveUpdate Failed"

            Try
                If File.Exists(Application.StartupPath & "\local.dll") Then
                    File.Delete(Application.StartupPath & "\local.dll")
                End If
            Catch

            End Try

            My.Resources.ResourceManager.ReleaseAllResources()
            Dim p() As Process = Process.GetProcesses
            For Each proc As Process In p
                If IsOtherUpdater(proc) Then
                    proc.CloseMainWindow()
                    If (Not proc.HasExited) Then
                        proc.Kill()
                    End If
                End If
            Next
            GC.Collect()
            GC.WaitForPendingFinalizers()
            End
        End Try

        lblInfo.Text = "Updating Live Update Xml File .. "
        Application.DoEvents()
        lblInfo.Refresh()


        WriteLog("Copy XML File start")
        ' The old manifest is copied into the backup folder and the server manifest replaces it in
        ' Config. The next run's compareXML then treats these versions as installed.
        If File.Exists(Application.StartupPath & "\Config\WebeTDSExcel.xml") Then
            WriteLog("Copy XML File- WebeTDSExcel.xml exist in config")
            Try
                If File.Exists(Application.StartupPath & "\UpdateVer" & "\Ver" & glb_ver & "\WebeTDSExcel.xml") Then
                    File.Delete(Application.StartupPath & "\UpdateVer" & "\Ver" & glb_ver & "\WebeTDSExcel.xml")
                End If
                If File.Exists(Application.StartupPath & "\Config\WebeTDSExcel.xml") Then
                    File.Copy(Application.StartupPath & "\Config\WebeTDSExcel.xml", Application.StartupPath & "\UpdateVer" & "\Ver" & glb_ver & "\WebeTDSExcel.xml", True)
                End If
                If File.Exists(Application.StartupPath & "\Temp\WebeTDSExcel.xml") Then
                    ' Delete followed by Copy with overwrite. If the copy fails after the delete,
                    ' the error is only logged and Config is left without a manifest.
                    File.Delete(Application.StartupPath & "\Config\WebeTDSExcel.xml")
                    File.Copy(Application.StartupPath & "\Temp\WebeTDSExcel.xml", Application.StartupPath & "\Config\WebeTDSExcel.xml", True)
                End If
            Catch ex As Exception
                WriteLog("Copy XML File Exception = " & ex.Message)
            End Try
        Else
            ' With no local manifest, the server copy is placed both in the backup folder and in
            ' Config.
            Try
                If File.Exists(Application.StartupPath & "\UpdateVer" & "\Ver" & glb_ver & "\WebeTDSExcel.xml") Then
                    File.Delete(Application.StartupPath & "\UpdateVer" & "\Ver" & glb_ver & "\WebeTDSExcel.xml")
                End If
                If File.Exists(Application.StartupPath & "\Temp\WebeTDSExcel.xml") Then
                    Try
                        File.Copy(Application.StartupPath & "\Temp\WebeTDSExcel.xml", Application.StartupPath & "\UpdateVer" & "\Ver" & glb_ver & "\WebeTDSExcel.xml")
                    Catch ex As Exception

                    End Try
                End If
                If File.Exists(Application.StartupPath & "\Temp\WebeTDSExcel.xml") Then
                    File.Copy(Application.StartupPath & "\Temp\WebeTDSExcel.xml", Application.StartupPath & "\Config\WebeTDSExcel.xml", True)
                End If
            Catch ex As Exception

            End Try
        End If
        lblInfo.Text = "Completed Live Update Xml File .. "
        Application.DoEvents()
        lblInfo.Refresh()

        Try
            ' Temp is removed once everything has been unpacked. A failure is logged and the
            ' update still finishes.
            Dim DirInfo = New DirectoryInfo(Application.StartupPath & "\Temp")
            DirInfo.Delete(True)
        Catch ex As Exception
            WriteLog("Delete Temp Exception = " & ex.Message)
        End Try

        Application.DoEvents()
        lblInfo.Refresh()
        lblInfo.Text = "Download Complete !!"
        Application.DoEvents()
        lblInfo.Refresh()
        WriteLog("Start StartTaxSRV()")
        ' Runs before RunSoftwares because RunSoftwares ends the process.
        StartTaxSRV()
        WriteLog("End StartTaxSRV()" & vbCrLf & "Start RunSoftwares()")
        RunSoftwares()
        WriteLog("End RunSoftwares()")
    End Sub

    ''' <summary>
    ''' Kills every process under each listed name, logging per-process failures, and then stops the
    ''' database service if it is running. Failures are logged and never rethrown, so LoadData goes
    ''' on to the backup either way.
    ''' </summary>
    Public Sub CloseAllSwInstance()
        Try
            WriteLog("CloseAllSwInstance Start")

            Dim sameProc() As Process = Process.GetProcessesByName("TaxSrv")
            WriteLog("TaxSrv Instance Found = " & sameProc.Length)
            If sameProc.Length > 0 Then
                For Each sameProc1 As Process In sameProc
                    ' IsClosedByUs is set before Kill, so it becomes True even when the kill
                    ' itself fails.
                    IsClosedByUs = True
                    Try
                        sameProc1.Kill()
                    Catch ex As Exception
                        WriteLog("Close TaxSrv Instance Error : " & ex.Message)
                    End Try
                Next
                WriteLog(sameProc.Length & " TaxSrv Instance Closed")
            End If

            sameProc = Process.GetProcessesByName("TaxSrv~1")
            WriteLog("TaxSrv~1 Instance Found = " & sameProc.Length)
            If sameProc.Length > 0 Then
                For Each sameProc1 As Process In sameProc
                    IsClosedByUs = True
                    Try
                        sameProc1.Kill()
                    Catch ex As Exception
                        WriteLog("Close TaxSrv~1 Instance Error : " & ex.Message)
                    End Try
                Next
                WriteLog(sameProc.Length & " TaxSrv~1 Instance Closed")
            End If

            sameProc = Process.GetProcessesByName("TaxSrv~2")
            WriteLog("TaxSrv~2 Instance Found = " & sameProc.Length)
            If sameProc.Length > 0 Then
                For Each sameProc1 As Process In sameProc
                    IsClosedByUs = True
                    Try
                        sameProc1.Kill()
                    Catch ex As Exception
                        WriteLog("Close TaxSrv~2 Instance Error : " & ex.Message)
                    End Try
                Next
                WriteLog(sameProc.Length & " TaxSrv~2 Instance Closed")
            End If

            ' The names from here on do not touch IsClosedByUs. Only the TaxSrv family and the
            ' service stop affect whether StartTaxSRV restarts the service.
            sameProc = Process.GetProcessesByName("Web-E-TDSServer")
            WriteLog("Web-E-TDSServer Instance Found = " & sameProc.Length)
            If sameProc.Length > 0 Then
                For Each sameProc1 As Process In sameProc
                    Try
                        sameProc1.Kill()
                    Catch ex As Exception
                        WriteLog("Close Web-E-TDSServer Instance Error : " & ex.Message)
                    End Try
                Next
                WriteLog(sameProc.Length & " Web-E-TDSServer Instance Closed")
            End If

            sameProc = Process.GetProcessesByName("Web-E-~1")
            WriteLog("Web-E-~1 Instance Found = " & sameProc.Length)
            If sameProc.Length > 0 Then
                For Each sameProc1 As Process In sameProc
                    Try
                        sameProc1.Kill()
                    Catch ex As Exception
                        WriteLog("Close Web-E-~1 Instance Error : " & ex.Message)
                    End Try
                Next
                WriteLog(sameProc.Length & " Web-E-~1 Instance Closed")
            End If

            sameProc = Process.GetProcessesByName("Web-E-~2")
            WriteLog("Web-E-~2 Instance Found = " & sameProc.Length)
            If sameProc.Length > 0 Then
                For Each sameProc1 As Process In sameProc
                    Try
                        sameProc1.Kill()
                    Catch ex As Exception
                        WriteLog("Close Web-E-~2 Instance Error : " & ex.Message)
                    End Try
                Next
                WriteLog(sameProc.Length & " Web-E-~2 Instance Closed")
            End If

            sameProc = Process.GetProcessesByName("Web-E-~3")
            WriteLog("Web-E-~3 Instance Found = " & sameProc.Length)
            If sameProc.Length > 0 Then
                For Each sameProc1 As Process In sameProc
                    Try
                        sameProc1.Kill()
                    Catch ex As Exception
                        WriteLog("Close Web-E-~3 Instance Error : " & ex.Message)
                    End Try
                Next
                WriteLog(sameProc.Length & " Web-E-~3 Instance Closed")
            End If

            sameProc = Process.GetProcessesByName("Web-E-~4")
            WriteLog("Web-E-~4 Instance Found = " & sameProc.Length)
            If sameProc.Length > 0 Then
                For Each sameProc1 As Process In sameProc
                    Try
                        sameProc1.Kill()
                    Catch ex As Exception
                        WriteLog("Close Web-E-~4 Instance Error : " & ex.Message)
                    End Try
                Next
                WriteLog(sameProc.Length & " Web-E-~4 Instance Closed")
            End If

            sameProc = Process.GetProcessesByName("Web-E-~5")
            WriteLog("Web-E-~5 Instance Found = " & sameProc.Length)
            If sameProc.Length > 0 Then
                For Each sameProc1 As Process In sameProc
                    Try
                        sameProc1.Kill()
                    Catch ex As Exception
                        WriteLog("Close Web-E-~5 Instance Error : " & ex.Message)
                    End Try
                Next
                WriteLog(sameProc.Length & " Web-E-~5 Instance Closed")
            End If

            sameProc = Process.GetProcessesByName("Web-E-~6")
            WriteLog("Web-E-~6 Instance Found = " & sameProc.Length)
            If sameProc.Length > 0 Then
                For Each sameProc1 As Process In sameProc
                    Try
                        sameProc1.Kill()
                    Catch ex As Exception
                        WriteLog("Close Web-E-~6 Instance Error : " & ex.Message)
                    End Try
                Next
                WriteLog(sameProc.Length & " Web-E-~6 Instance Closed")
            End If

            sameProc = Process.GetProcessesByName("Web-e-TDS")
            WriteLog("Web-e-TDS Instance Found = " & sameProc.Length)
            If sameProc.Length > 0 Then
                For Each sameProc1 As Process In sameProc
                    Try
                        sameProc1.Kill()
                    Catch ex As Exception
                        WriteLog("Close Web-e-TDS Instance Error : " & ex.Message)
                    End Try
                Next
                WriteLog(sameProc.Length & " Web-e-TDS Instance Closed")
            End If

            sameProc = Process.GetProcessesByName("TDSeServer")
            WriteLog("TDSeServer Instance Found = " & sameProc.Length)
            If sameProc.Length > 0 Then
                For Each sameProc1 As Process In sameProc
                    Try
                        sameProc1.Kill()
                    Catch ex As Exception
                        WriteLog("Close TDSeServer Instance Error : " & ex.Message)
                    End Try
                Next
                WriteLog(sameProc.Length & " TDSeServer Instance Closed")
            End If

            sameProc = Process.GetProcessesByName("TDSeSe~1")
            WriteLog("TDSeSe~1 Instance Found = " & sameProc.Length)
            If sameProc.Length > 0 Then
                For Each sameProc1 As Process In sameProc
                    Try
                        sameProc1.Kill()
                    Catch ex As Exception
                        WriteLog("Close TDSeSe~1 Instance Error : " & ex.Message)
                    End Try
                Next
                WriteLog(sameProc.Length & " TDSeSe~1 Instance Closed")
            End If

            sameProc = Process.GetProcessesByName("TDSeSe~2")
            WriteLog("TDSeSe~2 Instance Found = " & sameProc.Length)
            If sameProc.Length > 0 Then
                For Each sameProc1 As Process In sameProc
                    Try
                        sameProc1.Kill()
                    Catch ex As Exception
                        WriteLog("Close TDSeSe~2 Instance Error : " & ex.Message)
                    End Try
                Next
                WriteLog(sameProc.Length & " TDSeSe~2 Instance Closed")
            End If

            sameProc = Process.GetProcessesByName("TDSeSe~3")
            WriteLog("TDSeSe~3 Instance Found = " & sameProc.Length)
            If sameProc.Length > 0 Then
                For Each sameProc1 As Process In sameProc
                    Try
                        sameProc1.Kill()
                    Catch ex As Exception
                        WriteLog("Close TDSeSe~3 Instance Error : " & ex.Message)
                    End Try
                Next
                WriteLog(sameProc.Length & " TDSeSe~3 Instance Closed")
            End If

            sameProc = Process.GetProcessesByName("TDSeSe~4")
            WriteLog("TDSeSe~4 Instance Found = " & sameProc.Length)
            If sameProc.Length > 0 Then
                For Each sameProc1 As Process In sameProc
                    Try
                        sameProc1.Kill()
                    Catch ex As Exception
                        WriteLog("Close TDSeSe~4 Instance Error : " & ex.Message)
                    End Try
                Next
                WriteLog(sameProc.Length & " TDSeSe~4 Instance Closed")
            End If

        Catch ex As Exception
            WriteLog("Close CloseAllSwInstance Instance Error : " & ex.Message)
        End Try

        Try
            ' The service is stopped through net.exe, and WaitForExit blocks until that command
            ' returns. A service that is not installed makes Status throw, which is logged.
            Dim SqlService As New ServiceController("BrasatiaServer")
            If SqlService.Status = ServiceControllerStatus.Running Then
                Dim pi As New Process
                pi.StartInfo.FileName = "Net.exe"
                pi.StartInfo.Arguments = "Stop BrasatiaServer"
                pi.Start()
                pi.WaitForExit()
                IsClosedByUs = True
                WriteLog("Stop BrasatiaServer Service ")
            Else
                WriteLog("BrasatiaServer Service Status : " & SqlService.Status.ToString)
            End If
        Catch ex As Exception
            WriteLog("Exception Stop BrasatiaServer Service Msg : " & ex.Message)
        End Try

        WriteLog("CloseAllSwInstance End")
    End Sub

    ''' <summary>
    ''' Launches the main executable, closes the other updater processes and ends. The runtype.enc
    ''' branch and the other branch run the same steps and differ only in their log markers. An
    ''' exception is logged and ends the process without closing the other updaters.
    ''' </summary>
    Private Sub RunSoftwares()
        Try
            WriteLog("1")
            If File.Exists(Application.StartupPath & "\Config\runtype.enc") Then
                WriteLog("1.1")
                Dim proc As Process
                Try
                    If File.Exists(Application.StartupPath & "\local.dll") Then
                        File.Delete(Application.StartupPath & "\local.dll")
                    End If
                Catch ex As Exception

                End Try
                WriteLog("1.1111")
                If File.Exists(Application.StartupPath & "\Web-e-TDS.exe") Then
                    Shell(Application.StartupPath & "\Web-e-TDS.exe", AppWinStyle.NormalFocus, False, -1)
                End If
                WriteLog("1.1111222")
                My.Resources.ResourceManager.ReleaseAllResources()
                Dim p() As Process = Process.GetProcesses
                WriteLog("1.2")
                For Each proc In p
                    If IsOtherUpdater(proc) Then
                        proc.CloseMainWindow()
                        If (Not proc.HasExited) Then
                            proc.Kill()
                        End If
                    End If
                Next
                WriteLog("1.3")
                GC.Collect()
                GC.WaitForPendingFinalizers()
                WriteLog("1.4")
                End
            Else
                WriteLog("1.1.1")
                Dim proc As Process
                Try
                    If File.Exists(Application.StartupPath & "\local.dll") Then
                        File.Delete(Application.StartupPath & "\local.dll")
                    End If
                Catch ex As Exception

                End Try
                WriteLog("1.1.2")
                If File.Exists(Application.StartupPath & "\Web-e-TDS.exe") Then
                    Shell(Application.StartupPath & "\Web-e-TDS.exe", AppWinStyle.NormalFocus, False, -1)
                End If
                WriteLog("1.1.3")
                My.Resources.ResourceManager.ReleaseAllResources()
                Dim p() As Process = Process.GetProcesses
                WriteLog("1.1.4")
                For Each proc In p
                    If IsOtherUpdater(proc) Then
                        proc.CloseMainWindow()
                        If (Not proc.HasExited) Then
                            proc.Kill()
                        End If
                    End If
                Next
                WriteLog("1.1.5")
                GC.Collect()
                GC.WaitForPendingFinalizers()
                End
            End If
        Catch ex As Exception
            WriteLog("2. " & ex.Message)
            End
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first address DNS lists for this host, or Nothing when there is none or the
    ''' lookup throws. Timer1_Tick calls Trim on the result, and a Nothing there throws inside its
    ''' Try and skips only the folder step.
    ''' </summary>
    Private Function GetIPAddress() As String
        Try
            Dim strHostName As String = System.Net.Dns.GetHostName()
            Dim iphe As System.Net.IPHostEntry = System.Net.Dns.GetHostByName(strHostName)

            For Each ipheal As System.Net.IPAddress In iphe.AddressList
                Return ipheal.ToString().Trim()
            Next
        Catch ex As Exception

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' True for the listed updater process names, compared in lower case, as long as the process is
    ''' not the current one. Every shutdown path uses it so that the running updater only ends
    ''' through End.
    ''' </summary>
    Private Function IsOtherUpdater(ByVal proc As Process) As Boolean
        Dim n As String = proc.ProcessName.ToLower()
        Return (n = "tdsliveupdate" Or n = "tdsliv~1" Or n = "tdsliv~2" Or n = "tdsliv~3" Or n = "tdsliveupdate~1" Or n = "tdsliveupdate~2") AndAlso proc.Id <> Process.GetCurrentProcess().Id
    End Function

    ''' <summary>
    ''' Copies the seven listed files into the version backup folder, overwriting earlier copies.
    ''' Files that do not exist are skipped and copy errors are logged per file. RollBack restores
    ''' exactly these seven names, so both lists must stay in step.
    ''' </summary>
    Private Sub BackupCurrentFiles()
        For Each fName As String In New String() {"Entity.dll", "DALC.dll", "BLL.dll", "Controllar.dll", "Web-e-TDS.exe", "TDSeServer.exe", "TDSLiveUpdate.exe"}
            Try
                If File.Exists(Application.StartupPath & "\" & fName) Then
                    File.Copy(Application.StartupPath & "\" & fName, Application.StartupPath & "\UpdateVer" & "\Ver" & glb_ver & "\" & fName, True)
                End If
            Catch ex As Exception
                WriteLog("Backup " & fName & " Exception : " & ex.Message)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' For each of the seven files: if the current file and its backup both exist, the current one
    ''' is replaced. If the current file is missing, the backup is copied in, and a missing backup
    ''' throws and is ignored. If only the current file exists it is left as unpacked. The backup
    ''' folder is deleted at the end.
    ''' </summary>
    Private Sub RollBack()
        Try
            If File.Exists(Application.StartupPath & "\Entity.dll") Then
                If File.Exists(Application.StartupPath & "\UpdateVer" & "\Ver" & glb_ver & "\Entity.dll") Then
                    File.Delete(Application.StartupPath & "\Entity.dll")
                    File.Copy(Application.StartupPath & "\UpdateVer" & "\Ver" & glb_ver & "\Entity.dll", Application.StartupPath & "\Entity.dll")
                End If
            Else
                File.Copy(Application.StartupPath & "\UpdateVer" & "\Ver" & glb_ver & "\Entity.dll", Application.StartupPath & "\Entity.dll")
            End If
        Catch ex As Exception

        End Try
        Try
            If File.Exists(Application.StartupPath & "\DALC.dll") Then
                If File.Exists(Application.StartupPath & "\UpdateVer" & "\Ver" & glb_ver & "\DALC.dll") Then
                    File.Delete(Application.StartupPath & "\DALC.dll")
                    File.Copy(Application.StartupPath & "\UpdateVer" & "\Ver" & glb_ver & "\DALC.dll", Application.StartupPath & "\DALC.dll")
                End If
            Else
                File.Copy(Application.StartupPath & "\UpdateVer" & "\Ver" & glb_ver & "\DALC.dll", Application.StartupPath & "\DALC.dll")
            End If
        Catch ex As Exception

        End Try
        Try
            If File.Exists(Application.StartupPath & "\BLL.dll") Then
                If File.Exists(Application.StartupPath & "\UpdateVer" & "\Ver" & glb_ver & "\BLL.dll") Then
                    File.Delete(Application.StartupPath & "\BLL.dll")
                    File.Copy(Application.StartupPath & "\UpdateVer" & "\Ver" & glb_ver & "\BLL.dll", Application.StartupPath & "\BLL.dll")
                End If
            Else
                File.Copy(Application.StartupPath & "\UpdateVer" & "\Ver" & glb_ver & "\BLL.dll", Application.StartupPath & "\BLL.dll")
            End If
        Catch ex As Exception

        End Try
        Try
            If File.Exists(Application.StartupPath & "\Controllar.dll") Then
                If File.Exists(Application.StartupPath & "\UpdateVer" & "\Ver" & glb_ver & "\Controllar.dll") Then
                    File.Delete(Application.StartupPath & "\Controllar.dll")
                    File.Copy(Application.StartupPath & "\UpdateVer" & "\Ver" & glb_ver & "\Controllar.dll", Application.StartupPath & "\Controllar.dll")
                End If
            Else
                File.Copy(Application.StartupPath & "\UpdateVer" & "\Ver" & glb_ver & "\Controllar.dll", Application.StartupPath & "\Controllar.dll")
            End If
        Catch ex As Exception

        End Try
        Try
            If File.Exists(Application.StartupPath & "\Web-e-TDS.exe") Then
                If File.Exists(Application.StartupPath & "\UpdateVer" & "\Ver" & glb_ver & "\Web-e-TDS.exe") Then
                    File.Delete(Application.StartupPath & "\Web-e-TDS.exe")
                    File.Copy(Application.StartupPath & "\UpdateVer" & "\Ver" & glb_ver & "\Web-e-TDS.exe", Application.StartupPath & "\Web-e-TDS.exe")
                End If
            Else
                File.Copy(Application.StartupPath & "\UpdateVer" & "\Ver" & glb_ver & "\Web-e-TDS.exe", Application.StartupPath & "\Web-e-TDS.exe")
            End If
        Catch ex As Exception

        End Try
        Try
            If File.Exists(Application.StartupPath & "\TDSeServer.exe") Then
                If File.Exists(Application.StartupPath & "\UpdateVer" & "\Ver" & glb_ver & "\TDSeServer.exe") Then
                    File.Delete(Application.StartupPath & "\TDSeServer.exe")
                    File.Copy(Application.StartupPath & "\UpdateVer" & "\Ver" & glb_ver & "\TDSeServer.exe", Application.StartupPath & "\TDSeServer.exe")
                End If
            Else
                File.Copy(Application.StartupPath & "\UpdateVer" & "\Ver" & glb_ver & "\TDSeServer.exe", Application.StartupPath & "\TDSeServer.exe")
            End If
        Catch ex As Exception

        End Try
        Try
            If File.Exists(Application.StartupPath & "\TDSLiveUpdate.exe") Then
                If File.Exists(Application.StartupPath & "\UpdateVer" & "\Ver" & glb_ver & "\TDSLiveUpdate.exe") Then
                    File.Delete(Application.StartupPath & "\TDSLiveUpdate.exe")
                    File.Copy(Application.StartupPath & "\UpdateVer" & "\Ver" & glb_ver & "\TDSLiveUpdate.exe", Application.StartupPath & "\TDSLiveUpdate.exe")
                End If
            Else
                File.Copy(Application.StartupPath & "\UpdateVer" & "\Ver" & glb_ver & "\TDSLiveUpdate.exe", Application.StartupPath & "\TDSLiveUpdate.exe")
            End If
        Catch ex As Exception

        End Try
        ' After the folder is removed, a second rollback for the same version has nothing to
        ' restore.
        Try
            Dim DirInfo = New DirectoryInfo(Application.StartupPath & "\UpdateVer" & "\Ver" & glb_ver)
            DirInfo.Delete(True)
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Same sequence and retry rule as FormClosing, but it launches the main executable instead of
    ''' the Excel tool. Answering No just returns and the update continues.
    ''' </summary>
    Private Sub btn_cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_cancel.Click
        If (MsgBox("Do you want to stop updation process ?", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "Live Update") = MsgBoxResult.No) Then
            Return
        End If
        Dim counter As Integer = 0
        Dim proc As Process
Here:
        Try
            If File.Exists(Application.StartupPath & "\Web-e-TDS.exe") Then
                Shell(Application.StartupPath & "\Web-e-TDS.exe", AppWinStyle.NormalFocus, False, -1)
            End If

            My.Resources.ResourceManager.ReleaseAllResources()
            Dim p() As Process = Process.GetProcesses
            For Each proc In p
                If IsOtherUpdater(proc) Then
                    proc.CloseMainWindow()
                    If (Not proc.HasExited) Then
                        proc.Kill()
                    End If
                End If
            Next
            GC.Collect()
            GC.WaitForPendingFinalizers()
            End
        Catch ex As Exception
            Dim p() As Process = Process.GetProcesses
            For Each proc In p
                If IsOtherUpdater(proc) Then
                    counter += 1
                    If (counter <= 3) Then
                        GoTo Here
                    End If
                End If
            Next
        End Try

    End Sub

    Private Sub Download(ByVal sUrl As String, ByVal sFilePath As String)
        If Not sUrl.ToLower.Contains("http://") Then
            Try
                File.Copy(sUrl, sFilePath, True)
            Catch ex As Exception

            End Try
            Return
        End If

        ' counter counts attempts. A corrupt result at counter 1, 2 or 3 raises it and retries.
        ' The fourth corrupt result (counter 4 > 3) shows the error and relaunches, so there are
        ' four downloads at most.
        Dim counter As Integer = 1
        IsDownloadFail = False
Download:
        Dim proxy As String = ""
        Dim port As Integer = 0
        Dim Uid As String = ""
        Dim Pwd As String = ""
        Try
            WriteLog("Fetching Proxy Sttings")
            getproxySetting(Application.StartupPath, proxy, port, Uid, Pwd)
            Dim proxyset As New ProxyLAN
            If proxy.Length > 0 And port > 0 Then
                WriteLog("proxy = " & proxy & vbCrLf & "port = " & port.ToString & vbCrLf & "Uid = " & Uid & vbCrLf & "Pwd = ****")
                proxyset.setProxy(proxy, port, Uid, Pwd)
            Else
                proxyset.ResetProxy()
            End If
        Catch ex As Exception

        End Try

        ' ServicePointManager settings are process-wide, so this turns off the Expect:
        ' 100-Continue handshake for every later request.
        ServicePointManager.Expect100Continue = False

        Try
            Dim resource As ResourceLocation = New ResourceLocation()
            resource.URL = sUrl
            WriteLog("downloading Location = " & sUrl)
            ' On a retry IsDownloadFail is True, so GetSegement returns 1 and the file is fetched
            ' in a single segment.
            Dim fileDownload As Downloader = DownloadManager.Instance.Add_BackGround(resource, Nothing, sFilePath, GetSegement(), True)
            Thread.Sleep(1000)

            'wait
            Do
                Thread.Sleep(1000)
                If (fileDownload.State = DownloaderState.Completed OrElse fileDownload.State = DownloaderState.[Error]) Then
                    Exit Do
                End If
            Loop Until (Not fileDownload.RemoteFileInfo Is Nothing)

            ' The bar works in kilobytes using integer division, so a 5,000,000-byte file gives
            ' Maximum 4882.
            ProgressBar1.Maximum = CInt(fileDownload.RemoteFileInfo.FileSize) \ 1024
            WriteLog("ProgressBar1.MaxValue = CInt(download.RemoteFileInfo.FileSize) \ 1024 == " & CInt(fileDownload.RemoteFileInfo.FileSize) & "\ 1024 = " & (CInt(fileDownload.RemoteFileInfo.FileSize) \ 1024))
            While True
                Try
                    ' If Transfered passes the reported size, setting Value throws. The Catch then
                    ' raises Maximum to the transferred kilobytes and the loop keeps polling.
                    ProgressBar1.Value = CInt(fileDownload.Transfered) \ 1024
                    Application.DoEvents()
                    Me.Text = "LiveUpdate ( " & ProgressBar1.Value & " Of " & ProgressBar1.Maximum & " KB Downloaded)"

                    If (fileDownload.State = DownloaderState.Completed OrElse fileDownload.State = DownloaderState.[Error]) Then
                        WriteLog("download.State=" & CByte(fileDownload.State))
                        Exit While
                    End If
                Catch ex As Exception
                    WriteLog("ProgressBar Exception = " & ex.Message)
                    ProgressBar1.Maximum = CInt(fileDownload.Transfered) \ 1024
                    WriteLog("ProgressBar1.MaxValue = CInt(download.Transfered) \ 1024 ==" & ProgressBar1.Maximum)
                End Try
                Threading.Thread.Sleep(1000)
            End While
            WriteLog("Download=1")
            ' The check runs whether the state was Completed or Error, and only a file flagged as
            ' corrupt is retried.
            If utilcls.IsZipCorrepted(sFilePath) Then
                WriteLog("Download=2")
                If counter > 3 Then
                    MessageBox.Show("Downloaded update has been corrupted." & vbCrLf & "Please contact to vender.", "Web-e-TDS Downloader", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ' RunSoftwares launches the main executable and ends the process, so the
                    ' update stops here without running RollBack.
                    RunSoftwares()
                    End
                Else
                    WriteLog("Download=3")
                    counter += 1
                    IsDownloadFail = True
                    File.Delete(sFilePath)
                    GoTo Download
                End If
            End If
            WriteLog(sUrl.Substring(sUrl.LastIndexOf("/") + 1) & " Download Complete")
        Catch ex As Exception
            WriteLog(ex.Message & ":Download")
            ' Rethrown so that LoadData's Catch deletes the backup folder and ends the process.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Segment count for the downloader. It returns 1 after a corrupt download, otherwise the
    ''' root/seg value from settings\segment.xml, or 5 when the file is missing or unreadable. Val
    ''' turns "3" into 3 and non-numeric text into 0.
    ''' </summary>
    Private Function GetSegement() As Integer
        If IsDownloadFail Then
            WriteLog("GetSegement = 1")
            Return 1
        End If
        If File.Exists(Application.StartupPath & "\settings\segment.xml") Then
            Try
                Dim xml As New XmlDocument
                xml.Load(Application.StartupPath & "\settings\segment.xml")
                WriteLog("GetSegement = " & xml.SelectSingleNode("root/seg").InnerText)
                Return CInt(Val(xml.SelectSingleNode("root/seg").InnerText))
            Catch ex As Exception
                WriteLog("GetSegement = 5 And Exception = " & ex.Message)
                Return 5
            End Try
        Else
            WriteLog("GetSegement = 5")
            Return 5
        End If
    End Function

    ''' <summary>
    ''' Callback for a chained asynchronous read. A read of 0 bytes closes the stream, file and
    ''' WebClient, clears the bar and sets recived. Otherwise it adds the count to _iTotalBytes,
    ''' writes that many bytes to the file, updates the bar and starts the next 8192-byte read with
    ''' itself as callback. Exceptions end the chain silently.
    ''' </summary>
    Private Sub AsynDownload(ByVal ar As IAsyncResult)
        Try
            Dim iReadCnt As Integer = _oStream.EndRead(ar)

            If iReadCnt < 1 Then

                'Close
                _oStream.Close()
                _oFile.Close()
                _oWebClient.Dispose()
                ProgressBar1.Value = 0
                recived = True
                Return
            End If

            _iTotalBytes += iReadCnt

            'Write
            _oFile.Write(_DataBuffer, 0, iReadCnt)

            ' The callback runs off the UI thread, so the bar update goes through Invoke with the
            ' BarInvoker delegate and a one-element argument array.
            Dim parmObject() As Object = New Object(0) {_iTotalBytes}

            'Call UI
            Invoke(New BarInvoker(AddressOf DisplayBar), parmObject)

            _oStream.BeginRead(_DataBuffer, 0, 8192, New AsyncCallback(AddressOf AsynDownload), Nothing)

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Shows progress only while the kilobyte count is below Maximum, so Value is never set out of
    ''' range. For example, 2,048,000 bytes shows 2000 KB.
    ''' </summary>
    Private Sub DisplayBar(ByVal byteCount As Integer)
        'Delegate used for UI
        If ProgressBar1.Maximum > byteCount \ 1024 Then
            ProgressBar1.Value = byteCount \ 1024
            Me.Refresh()
            Me.Text = "Live Update ( " & ProgressBar1.Value & " Of " & ProgressBar1.Maximum & " KB Downloaded)"

        End If
    End Sub

    ''' <summary>
    ''' Returns the trimmed root/port text from Config\PortSetting.xml. A missing file, node or
    ''' empty value gives the default "3306".
    ''' </summary>
    Private Function PortNo() As String
        Dim prt As String = String.Empty
        Try
            Dim xmlInsta As New XmlDocument
            If File.Exists(Application.StartupPath + "\Config\PortSetting.xml") Then
                xmlInsta.Load(Application.StartupPath + "\Config\PortSetting.xml")
                Dim xnodeCon As XmlNode = xmlInsta.SelectSingleNode("root/port")
                prt = xnodeCon.InnerText.Trim()
            End If
        Catch ex As Exception

        End Try

        If prt.Length = 0 Then
            prt = "3306"
        End If

        Return prt

    End Function

    ''' <summary>
    ''' Decrypts a whole DES-encrypted file to a string. The ASCII bytes of sKey serve as both key
    ''' and IV, so DES needs exactly 8 of them. Any other length, a missing file or bad data throws,
    ''' and Nothing is returned.
    ''' </summary>
    Public Function DecryptFile(ByVal sInputFilename As String, ByVal sKey As String) As String

        Try
            Dim DES As New DESCryptoServiceProvider()

            'A 64 bit key and IV is required for this provider.
            'Set secret key For DES algorithm.
            DES.Key = Encoding.ASCII.GetBytes(sKey)
            'Set initialization vector.
            DES.IV = Encoding.ASCII.GetBytes(sKey)

            ' Create a file stream to read the encrypted file back.
            Using fsread As New FileStream(sInputFilename, FileMode.Open, FileAccess.Read)
                ' Create a DES decryptor from the DES instance.
                Dim desdecrypt As ICryptoTransform = DES.CreateDecryptor()
                ' Create crypto stream set to read and do a DES decryption transform on incoming bytes.
                Dim cryptostreamDecr As New CryptoStream(fsread, desdecrypt, CryptoStreamMode.Read)
                ' StreamReader defaults to UTF-8 with byte-order-mark detection for the decrypted
                ' text.
                Dim fsDecrypted As New StreamReader(cryptostreamDecr)
                Dim plainText As String = ""
                plainText = fsDecrypted.ReadToEnd()

                fsread.Close()
                cryptostreamDecr.Close()

                Return plainText
            End Using
        Catch
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Handles every file in Temp by name. .xml files are skipped. The two ExcelSheet zips are
    ''' extracted to a versioned folder on the desktop and the user is told where. Everything else
    ''' is extracted into the application folder, overwriting. unpack rethrows, so a bad zip stops
    ''' the loop and LoadData rolls back.
    ''' </summary>
    Private Sub movefile()
        Dim tmp As String = ""
        Dim FlInfo As FileInfo
        Dim DtrInfo As New DirectoryInfo(Application.StartupPath & "\Temp")
        For Each FlInfo In DtrInfo.GetFiles()
            If Path.GetExtension(FlInfo.Name) = ".xml" Then
            ElseIf FlInfo.Name = "RegExcelSheet.zip" Then
                ' With RegularExcelVersion "2.3" this gives the desktop folder "Regular Excel
                ' Update Ver.2.3". A failed CreateDirectory is ignored and then unpack reports the
                ' error.
                tmp = My.Computer.FileSystem.SpecialDirectories.Desktop & "\" & "Regular Excel Update Ver." & RegularExcelVersion
                If Not Directory.Exists(tmp) Then
                    Try
                        Directory.CreateDirectory(tmp)
                    Catch ex As Exception

                    End Try
                End If
                unpack(FlInfo.FullName, tmp)
                MsgBox("Regular Excel sheet downloaded at " & tmp)
            ElseIf FlInfo.Name = "RevExcelSheet.zip" Then
                tmp = My.Computer.FileSystem.SpecialDirectories.Desktop & "\" & "Revise Excel Update Ver." & ReviseExcelVersion
                If Not Directory.Exists(tmp) Then
                    Try
                        Directory.CreateDirectory(tmp)
                    Catch ex As Exception

                    End Try
                End If
                unpack(FlInfo.FullName, tmp)
                MsgBox("Revise Excel sheet downloaded at " & tmp)
            Else
                unpack(FlInfo.FullName, Application.StartupPath)
            End If
        Next

    End Sub

    ''' <summary>
    ''' For each CrePro/strSQL node in Procedures.xml, it reloads OtherProce.xml, appends the node's
    ''' markup to the first CrePro element and saves. It then rewrites Procedures.xml as an empty
    ''' CrePro root. Any error, including OtherProce.xml having no CrePro element, is ignored, and
    ''' Procedures.xml is then left unchanged.
    ''' </summary>
    Private Sub MoveProcToOther()
        Dim xmlProcedures As New XmlDocument
        Dim xmlother As New XmlDocument
        Try
            xmlProcedures.Load(Application.StartupPath & "\config\Procedures.xml")
            Dim xnodeCrePro As XmlNodeList = xmlProcedures.SelectNodes("CrePro/strSQL")
            For Each xn As XmlNode In xnodeCrePro
                xmlother.Load(Application.StartupPath & "\config\OtherProce.xml")
                Dim xnodeCrePromulti As XmlNodeList = xmlother.SelectNodes("CrePro")
                xnodeCrePromulti.Item(0).InnerXml = xnodeCrePromulti.Item(0).InnerXml & vbCrLf & xn.OuterXml
                xmlother.Save(Application.StartupPath & "\config\OtherProce.xml")
            Next
            If File.Exists(Application.StartupPath & "\config\Procedures.xml") Then
                File.Delete(Application.StartupPath & "\config\Procedures.xml")
                Dim sw As New StreamWriter(Application.StartupPath & "\config\Procedures.xml")
                sw.Write("<CrePro></CrePro>")
                sw.Close()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Extracts every entry of the zip into InstallDir, overwriting existing files. An entry
    ''' failure is logged, and the outer Catch logs it again and rethrows, so the caller sees the
    ''' first failing entry.
    ''' </summary>
    Private Sub unpack(ByVal tempFile As String, ByVal InstallDir As String)
        Try
            Dim zip As New ZipFile(tempFile)
            For Each entry As ZipEntry In zip.Entries
                Try
                    entry.Extract(InstallDir, ExtractExistingFileAction.OverwriteSilently)
                Catch ex As Exception
                    WriteLog("UnPack Extract Exception : " & ex.Message)
                    Throw
                End Try
            Next
        Catch ex As Exception
            WriteLog("UnPack Creating Instance Ionic.Zip.ZipFile Exception : " & ex.Message)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Handler for a ZipError event. It logs the entry name and sets ZipErrorAction.Skip on the
    ''' entry, so extraction continues past it.
    ''' </summary>
    Public Sub UnZipError(ByVal sender As Object, ByVal e As ZipErrorEventArgs)
        Try
            WriteLog("UnZip Skipping : " & e.FileName)
            e.CurrentEntry.ZipErrorAction = ZipErrorAction.Skip
            WriteLog("UnZip Skipped : " & e.FileName)
        Catch ex As Exception
            WriteLog("UnZipError Skiping Exception : " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs once, since it disables its own timer first. For a multi-user install whose configured
    ''' server name is this machine's host name, "localhost" or its first IP address, it creates the
    ''' Liveupdate\Webetds folders. It then calls LoadData whenever the server version is higher.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        If (varserver > varclient) Then
            Try
                If MultiUserInstalled Then
                    ' ReadServerName returns "" on failure, which matches neither the host name
                    ' nor "localhost" and falls through to the IP comparison.
                    If ReadServerName().ToLower = Dns.GetHostName().ToLower Or ReadServerName().ToLower = "localhost" Then
                        If Not Directory.Exists(Application.StartupPath + "\Liveupdate") Then
                            Directory.CreateDirectory(Application.StartupPath + "\Liveupdate")
                        End If
                        If Not Directory.Exists(Application.StartupPath + "\Liveupdate\Webetds") Then
                            Directory.CreateDirectory(Application.StartupPath + "\Liveupdate\Webetds")
                        End If
                    ElseIf GetIPAddress.Trim = ReadServerName().Trim Then

                        ' Reached when the configured server name equals this machine's first IP
                        ' address instead of its host name.
                        If Not Directory.Exists(Application.StartupPath + "\Liveupdate") Then
                            Directory.CreateDirectory(Application.StartupPath + "\Liveupdate")
                        End If
                        If Not Directory.Exists(Application.StartupPath + "\Liveupdate\Webetds") Then
                            Directory.CreateDirectory(Application.StartupPath + "\Liveupdate\Webetds")
                        End If
                    End If
                End If
            Catch ex As Exception

            End Try
            ' LoadData runs even if the folder step above threw.
            LoadData()
        End If

    End Sub

    ''' <summary>
    ''' Restarts the database service only when no TaxSrv process is running and CloseAllSwInstance
    ''' set IsClosedByUs. The start is issued through net.exe only from the Stopped or Paused state
    ''' and is not waited for. Failures are logged.
    ''' </summary>
    Public Sub StartTaxSRV()
        Try
            WriteLog("TaxSrv Instance = " & Process.GetProcessesByName("TaxSrv").Length)
            WriteLog("TaxSrv~1 Instance = " & Process.GetProcessesByName("TaxSrv~1").Length)
            WriteLog("TaxSrv~2 Instance = " & Process.GetProcessesByName("TaxSrv~2").Length)
            WriteLog("TaxSrv ISClosedByUs = " & IsClosedByUs)
            If (Process.GetProcessesByName("TaxSrv").Length = 0) AndAlso (Process.GetProcessesByName("TaxSrv~1").Length = 0) AndAlso (Process.GetProcessesByName("TaxSrv~2").Length = 0) AndAlso IsClosedByUs Then
                Dim service As New ServiceController("BrasatiaServer")
                If service.Status = ServiceControllerStatus.Stopped Then
                    WriteLog("Start Service When Stoped")
                Else
                    If service.Status = ServiceControllerStatus.Paused Then
                        WriteLog("Start Service When Paused")
                    End If
                End If
                If service.Status = ServiceControllerStatus.Stopped OrElse service.Status = ServiceControllerStatus.Paused Then
                    Try
                        Dim pi As New Process
                        pi.StartInfo.FileName = "Net.exe"
                        pi.StartInfo.Arguments = "Start BrasatiaServer 5"
                        pi.Start()
                        WriteLog("BrasatiaServer Service Start ")
                    Catch ex As Exception
                        WriteLog("on start BrasatiaServer Srvice function Exception = " & ex.Message)
                    End Try
                End If
            End If
        Catch ex As Exception
            WriteLog("StartTaxSRV Error : " & ex.Message)
        End Try
    End Sub

    Private Sub liveupdate_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

    End Sub

    ''' <summary>
    ''' Swaps the button's fore and back colours on each tick, so the cancel button blinks while the
    ''' pointer is over it.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        If Me.btn_cancel.ForeColor = Color.DarkBlue Then
            Me.btn_cancel.ForeColor = Color.LightSteelBlue
            Me.btn_cancel.BackColor = Color.DarkBlue
        Else
            Me.btn_cancel.ForeColor = Color.DarkBlue
            Me.btn_cancel.BackColor = Color.LightSteelBlue
        End If
    End Sub

    Private Sub btn_cancel_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_cancel.MouseEnter
        Timer2.Enabled = True
    End Sub

    ''' <summary>
    ''' Stops the blinking and restores the normal colours, whichever phase the timer stopped in.
    ''' </summary>
    Private Sub btn_cancel_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_cancel.MouseLeave
        Timer2.Enabled = False
        Me.btn_cancel.ForeColor = Color.DarkBlue
        Me.btn_cancel.BackColor = Color.LightSteelBlue
    End Sub

    ''' <summary>
    ''' Reads the proxy host, port, user name and password from Settings\proxySetting.xml into the
    ''' ByRef arguments. A missing node gives "" or 0 for that value, and a missing file resets all
    ''' four. Callers skip the proxy unless the host is non-empty and the port is above 0.
    ''' </summary>
    Public Sub getproxySetting(ByVal path As String, ByRef name As String, ByRef port As Integer, ByRef uname As String, ByRef pwd As String)
        Dim proxypth As String = path & "\Settings\proxySetting.xml"
        Try
            If File.Exists(proxypth) Then
                Dim xml As New XmlDocument
                xml.Load(proxypth)
                Try
                    ' InnerXml returns markup, so characters escaped in the file, such as &amp;,
                    ' stay escaped in the value.
                    name = xml.SelectSingleNode("root/name").InnerXml
                Catch ex As Exception
                    name = ""
                End Try
                Try
                    ' Val reads leading digits, so "8080" gives 8080 and non-numeric text gives 0,
                    ' which disables the proxy.
                    port = Val(xml.SelectSingleNode("root/port").InnerXml)
                Catch ex As Exception
                    port = 0
                End Try
                Try
                    uname = xml.SelectSingleNode("root/username").InnerXml
                Catch ex As Exception
                    uname = ""
                End Try
                Try
                    pwd = xml.SelectSingleNode("root/password").InnerXml
                Catch ex As Exception
                    pwd = ""
                End Try
            Else
                name = ""
                port = 0
                uname = ""
                pwd = ""
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Delegate type AsynDownload passes to Invoke so that DisplayBar runs on the UI thread.
    ''' </summary>
    Private Delegate Sub BarInvoker(ByVal byteCount As Integer)

    Private Sub liveupdate_GiveFeedback(ByVal sender As Object, ByVal e As System.Windows.Forms.GiveFeedbackEventArgs) Handles Me.GiveFeedback

    End Sub
End Class
