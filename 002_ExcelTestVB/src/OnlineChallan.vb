' Runs a captcha-gated web session against a remote tax site and saves what it downloads to local
' files. LoadCaptcha must run first. It creates the shared cookie container, sends a GET to the
' index page to open a session, then fetches the captcha and decodes it into an Image. Downloadcsi
' and DownloadChallanDetails reuse those cookies and the last webRequest. They may first post a
' view form, then post the user's captcha answer with the TAN and date range. Downloadcsi writes
' the reply to the given path and checks it, caching good files per TAN under a CSI folder.
' DownloadChallanDetails writes challan.html in the startup folder.
Imports System.Security.Cryptography.X509Certificates
Imports System.Net
Imports System.Net.Security
Imports System.Text
Imports System.IO
Imports System.Threading
Imports System.Xml

Public Class OnlineChallan
    ''' <summary>
    ''' Kept between calls. When IsFirstTimeCSI is empty, both download methods call GetResponse on
    ''' it again, so LoadCaptcha must have left a request here first; if it is Nothing, the download
    ''' method's catch returns False.
    ''' </summary>
    Private webRequest As HttpWebRequest
    Private webResponse As HttpWebResponse
    Private responseText As String
    Private postData As String
    Private postBytes As Byte()
    ''' <summary>
    ''' Created only in LoadCaptcha and attached to every later request, so the answer is posted in
    ''' the same session that fetched the captcha.
    ''' </summary>
    Private cookies As CookieContainer
    Private IM               As Image
    ''' <summary>
    ''' Set True only by CheckValidCSIFile1, on an accepted download or an accepted cached copy, and
    ''' by DownloadChallanDetails after it writes its page.
    ''' </summary>
    Dim isvalid As Boolean
    Public Sub New()
        Me.responseText = ""
        Me.postData = ""
        ' No container exists until LoadCaptcha runs, so the constructor starts no session.
        cookies = Nothing
        isvalid = False
    End Sub
    ''' <summary>
    ''' Returns the decoded captcha, or Nothing on any exception. status is set to empty on success
    ''' and to the exception message on failure, so callers can test status instead of catching.
    ''' </summary>
    Public Function LoadCaptcha(ByRef status As String) As Image
        Try
            CreateLog("Step 1", "OnlineChallan", "LoadCaptcha")
            ' A new container on every call drops the earlier session's cookies, so each captcha
            ' belongs to a fresh session.
            cookies = New CookieContainer
            IM = Nothing
            responseText = ""
            postData = ""
            GC.Collect()
            GC.WaitForPendingFinalizers()
            Dim strUri As String
            strUri = "https://tin.tin.nsdl.com/oltas/index.html"
            Dim proxyHost As String = ""
            Dim Port As Integer = 0
            Dim proxyuname As String = ""
            Dim proxypwd As String = ""
            Dim Domain As String = ""
            ' Fills the ByRef values from the proxy settings file; with no file they end as empty
            ' strings and 0, and no proxy is set.
            getproxySetting(Application.StartupPath, proxyHost, Port, proxyuname, proxypwd)
            Dim proxy As WebProxy
            If proxyHost.Trim.Length > 0 Then
                Dim proxyUri As String = IIf(proxyHost.ToLower.StartsWith("http"), "", "http://") & proxyHost & IIf(Port > 0, ":" + Port.ToString, "") 'Port = 8080

                CreateLog("strURI = " + proxyUri, "FrmValidation", "TestNew")
                proxy = New WebProxy(proxyUri, True)
                ' Explicit credentials are used only when both user name and password are
                ' non-empty; otherwise the proxy gets the current user's default credentials.
                If proxyuname <> "" And proxypwd <> "" Then
                    CreateLog("proxyuname = " + proxyuname + ",proxypwd = ****", "FrmValidation", "TestNew")
                    Dim credential As New NetworkCredential(proxyuname, proxypwd, Domain)
                    proxy.UseDefaultCredentials = False
                    proxy.Credentials = credential
                Else
                    proxy.Credentials = CredentialCache.DefaultCredentials
                End If
            End If

            ' ServicePointManager is process-wide, so this forces TLS 1.2 for every later request
            ' in the application, not just this one.
            System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
            CreateLog("Step 2 Security Check", "OnlineChallan", "LoadCaptcha")
            ' This GET only opens the session. The body is never read, and only the cookies it
            ' sets are kept in the shared container.
            webRequest = DirectCast(System.Net.WebRequest.Create(strUri), HttpWebRequest)
            Me.webRequest.Method = "GET"
            Me.webRequest.CookieContainer = Me.cookies
            If proxyHost.Trim.Length > 0 AndAlso proxy IsNot Nothing Then
                webRequest.Proxy = proxy
            End If
            ' The timeout is in milliseconds (10000 = 10 seconds). A slower reply makes
            ' GetResponse throw, and the method returns Nothing with the message in status.
            Me.webRequest.Timeout = 10000
            Me.webRequest.KeepAlive = False
            ' DoEvents lets the UI repaint around the blocking network calls; the sleeps add fixed
            ' waits of 0.5 and 1 second between steps.
            Application.DoEvents()
            CreateLog("Step 3 Start GetResponse", "OnlineChallan", "LoadCaptcha")
            Me.webResponse = DirectCast(webRequest.GetResponse, HttpWebResponse)
            Me.webResponse.Close()
            CreateLog("Step 4 End GetResponse", "OnlineChallan", "LoadCaptcha")
            Application.DoEvents()
            Thread.Sleep(500)
            Application.DoEvents()
            strUri = "https://tin.tin.nsdl.com/oltas/servlet/CaptchaServicetansearch?rand=0.5788554979774578"
            ' Uses the same cookie container as the index request, so the captcha is requested
            ' inside that session.
            Me.webRequest = DirectCast(System.Net.WebRequest.Create(strUri), HttpWebRequest)
            Me.webRequest.AllowAutoRedirect = True
            Me.webRequest.CookieContainer = Me.cookies
            If proxyHost.Trim.Length > 0 AndAlso proxy IsNot Nothing Then
                webRequest.Proxy = proxy
            End If
            Me.webRequest.Timeout = 10000

            Application.DoEvents()

            CreateLog("Step 5 Start GetResponse", "OnlineChallan", "LoadCaptcha")
            Me.webResponse = DirectCast(webRequest.GetResponse(), HttpWebResponse)
            CreateLog("Step 6 Start GetResponse", "OnlineChallan", "LoadCaptcha")
            Thread.Sleep(1000)
            ' The whole image is copied into memory and the position is reset to 0 before
            ' decoding. Image.FromStream needs a seekable stream that stays open while the image
            ' is in use.
            Dim captchaStream As New MemoryStream()
            Using responseStream As Stream = Me.webResponse.GetResponseStream()
                CopyStream(responseStream, captchaStream)
            End Using
            Me.webResponse.Close()
            captchaStream.Position = 0
            IM = Image.FromStream(captchaStream)
            CreateLog("Step 7 Start GetResponse", "OnlineChallan", "LoadCaptcha")

            status = ""
            ' FinishWaiting runs on both the success and the failure path; this method never calls
            ' StartWaiting itself.
            FinishWaiting()
            Return IM
        Catch ex As Exception
            FinishWaiting()
            status = ex.Message.ToString
        End Try
        ' Reached only after the catch, because the Try block returns directly.
        Return Nothing
    End Function
    Public Function RemoteCertificateValidationCallback _
   (ByVal sender As Object, ByVal certificate As X509Certificate, _
   ByVal chain As X509Chain, ByVal sslPolicyErrors As SslPolicyErrors) As Boolean

        ' Accepts the certificate only when the chain and name checks reported no policy errors at
        ' all.
        Return sslPolicyErrors = SslPolicyErrors.None
    End Function
    ''' <summary>
    ''' Dates must be three slash-separated parts in day/month/year order; for example, D/M/Y gives
    ''' F_Date D, F_Month M and F_year Y. With fewer than three parts the index throws before the
    ''' Try, so the exception reaches the caller instead of a False result.
    ''' </summary>
    Public Function Downloadcsi(ByVal TANNo As String, ByVal Path As String, ByVal pDateFrom As String, ByVal pDateTo As String, ByVal CSICaptcha As String) As Boolean
        Dim str_TANNo As String = TANNo
        Dim str_url As String = String.Empty
        Dim str_Fromdate As String = pDateFrom
        Dim arr_datefrom As String() = str_Fromdate.Split("/".ToCharArray())
        Dim F_year, F_Month, F_Date As String
        F_year = arr_datefrom(2)
        F_Date = arr_datefrom(0)
        F_Month = arr_datefrom(1)
        Dim str_Todate As String = pDateTo
        Dim arr_Todate As String() = str_Todate.Split("/".ToCharArray())
        Dim T_year, T_Month, T_Date As String
        T_year = arr_Todate(2)
        T_Month = arr_Todate(1)
        T_Date = arr_Todate(0)

        Try

            Dim localpath As String = Path
            StartWaiting("List is being loading...")
            Application.DoEvents()

            Dim proxyHost As String = ""
            Dim Port As Integer = 0
            Dim proxyuname As String = ""
            Dim proxypwd As String = ""
            Dim Domain As String = ""

            getproxySetting(Application.StartupPath, proxyHost, Port, proxyuname, proxypwd)
            Dim proxy As WebProxy
            If proxyHost.Trim.Length > 0 Then
                Dim strURI As String = IIf(proxyHost.ToLower.StartsWith("http"), "", "http://") & proxyHost & IIf(Port > 0, ":" + Port.ToString, "") 'Port = 8080

                CreateLog("strURI = " + strURI, "FrmValidation", "TestNew")
                proxy = New WebProxy(strURI, True)
                If proxyuname <> "" And proxypwd <> "" Then
                    CreateLog("proxyuname = " + proxyuname + ",proxypwd = ****", "FrmValidation", "TestNew")
                    Dim credential As New NetworkCredential(proxyuname, proxypwd, Domain)
                    proxy.UseDefaultCredentials = False
                    proxy.Credentials = credential
                Else
                    proxy.Credentials = CredentialCache.DefaultCredentials
                End If
            End If
            System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
            ' With IsFirstTimeCSI empty, the stored request is sent again and the view form is
            ' posted with firstTime=yes before the download post. A non-empty flag skips straight
            ' to the download.
            If IsFirstTimeCSI = "" Then
                ' Resends the request left by LoadCaptcha or by an earlier download; its response
                ' is not read.
                webResponse = DirectCast(webRequest.GetResponse(), HttpWebResponse)
                str_url = "https://tin.tin.nsdl.com/oltas/servlet/TanSearch"
                webRequest = DirectCast(System.Net.WebRequest.Create(str_url), HttpWebRequest)
                webRequest.Method = "POST"
                If proxyHost.Trim.Length > 0 AndAlso proxy IsNot Nothing Then
                    webRequest.Proxy = proxy
                End If
                webRequest.ContentType = "application/x-www-form-urlencoded"
                webRequest.CookieContainer = cookies
                webRequest.KeepAlive = False
                If IsFirstTimeCSI = "" Then
                    IsFirstTimeCSI = "yes"
                Else
                    IsFirstTimeCSI = "no"
                End If
                ' Example body: firstTime=yes&submit=+++++TAN+Based+View++++++, where each + is a
                ' form-encoded space.
                postData = "firstTime=" + IsFirstTimeCSI + "&submit=+++++TAN+Based+View++++++"
                Using requestStream As Stream = webRequest.GetRequestStream()
                    Thread.Sleep(100I)
                    ' ASCII encoding turns any non-ASCII character from the caller's values into
                    ' '?', so the body must be plain ASCII text.
                    Me.postBytes = ASCIIEncoding.ASCII.GetBytes(Me.postData)
                    requestStream.Write(postBytes, 0I, postBytes.Length)
                    requestStream.Close()
                End Using

                webResponse = DirectCast(webRequest.GetResponse(), HttpWebResponse)
                Dim reader As StreamReader = New StreamReader(webResponse.GetResponseStream())
                Dim pageText As String = reader.ReadToEnd()
                reader.Close()
                webResponse.Close()
                Me.responseText = pageText
            End If
            Application.DoEvents()
            ' Cleared here, so every call posts the view form again before its download.
            IsFirstTimeCSI = ""
            System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
            str_url = "https://tin.tin.nsdl.com/oltas/servlet/TanSearch"
            webRequest = DirectCast(System.Net.WebRequest.Create(str_url), HttpWebRequest)
            webRequest.Method = "POST"
            webRequest.ContentType = "application/x-www-form-urlencoded"
            webRequest.CookieContainer = cookies
            If proxyHost.Trim.Length > 0 AndAlso proxy IsNot Nothing Then
                webRequest.Proxy = proxy
            End If

            webRequest.KeepAlive = False
            ' Values are joined without URL encoding, so the captcha, TAN and date parts must
            ' already be valid in a form body. The submit value Download+Challan+file is the only
            ' field that differs from DownloadChallanDetails' post.
            postData = "HID_IMG_TXT=" & CSICaptcha & "&TAN_NO=" & str_TANNo & "&TAN_FROM_DT_DD=" & F_Date & "&TAN_FROM_DT_MM=" & F_Month & "&TAN_FROM_DT_YY=" & F_year & "&TAN_TO_DT_DD=" & T_Date & "&TAN_TO_DT_MM=" & T_Month & "&TAN_TO_DT_YY=" & T_year & "&HIDDEN_TAN_FROM_DT_DD=" & F_Date & "&HIDDEN_TAN_FROM_DT_MM=" & F_Month & "&HIDDEN_TAN_TO_DT_DD=" & T_Date & "&HIDDEN_TAN_TO_DT_MM=" & T_Month & "&HIDDEN_TAN_TO_DT_YY=&appUser=T&submit=Download+Challan+file&appUser=T"

            CreateLog("string_3 = " & postData, "OnlineChallan", "DownloadCSI")
            Application.DoEvents()
            Using requestStream As Stream = webRequest.GetRequestStream()
                Thread.Sleep(100I)
                Me.postBytes = ASCIIEncoding.ASCII.GetBytes(Me.postData)
                requestStream.Write(postBytes, 0I, postBytes.Length)
                requestStream.Close()
            End Using
            Application.DoEvents()
            Thread.Sleep(500)
            webResponse = DirectCast(webRequest.GetResponse(), HttpWebResponse)
            ' The reply is read as text with the reader's default encoding and written back with
            ' AppendAllText, so the file holds decoded text, not the raw bytes.
            Dim fileReader As StreamReader = New StreamReader(webResponse.GetResponseStream())
            Dim fileText As String = fileReader.ReadToEnd()
            fileReader.Close()
            webResponse.Close()
            ' Deleting first lets AppendAllText start an empty file. A failed delete is ignored,
            ' and the new text is then appended after the old content.
            Try
                System.IO.File.Delete(localpath)
            Catch ex As Exception

            End Try
            System.IO.File.AppendAllText(localpath, fileText)
            ' This check sets isvalid. It is reset just before the check, so it stays False
            ' when the check does not set it.
            isvalid = False
            ' The result is decided here. A reply containing the exact upper-case text <HTML>
            ' counts as a failed download; anything else is cached as this TAN's CSI file.
            CheckValidCSIFile1(localpath, str_TANNo)
            webRequest.Abort()
            ' With webRequest set to Nothing, a later download starting with an empty
            ' IsFirstTimeCSI fails at GetResponse and returns False until LoadCaptcha runs again.
            webRequest = Nothing
            Application.DoEvents()
            GC.Collect()
            FinishWaiting()
            GC.WaitForPendingFinalizers()
        Catch ex As Exception
            Application.DoEvents()
            FinishWaiting()
            CreateLog(ex, "Class1", "DownloadCSI")
            Return False
        End Try

        ' True only when CheckValidCSIFile1 accepted the download or the user took the cached
        ' copy.
        Return isvalid
    End Function

    ''' <summary>
    ''' Follows the same session and date rules as Downloadcsi but posts View+Challan+details. The
    ''' page always goes to challan.html in the startup folder, and the content is never checked.
    ''' </summary>
    Public Function DownloadChallanDetails(ByVal TANNo As String, ByVal Path As String, ByVal pDateFrom As String, ByVal pDateTo As String, ByVal CSICaptcha As String) As Boolean
        Dim str_TANNo As String = TANNo
        Dim str_url As String = String.Empty
        Dim str_Fromdate As String = pDateFrom
        Dim arr_datefrom As String() = str_Fromdate.Split("/".ToCharArray())
        Dim F_year, F_Month, F_Date As String
        F_year = arr_datefrom(2)
        F_Date = arr_datefrom(0)
        F_Month = arr_datefrom(1)
        Dim str_Todate As String = pDateTo
        Dim arr_Todate As String() = str_Todate.Split("/".ToCharArray())
        Dim T_year, T_Month, T_Date As String
        T_year = arr_Todate(2)
        T_Month = arr_Todate(1)
        T_Date = arr_Todate(0)

        Try

            StartWaiting("List is being loading...")
            Application.DoEvents()

            Dim proxyHost As String = ""
            Dim Port As Integer = 0
            Dim proxyuname As String = ""
            Dim proxypwd As String = ""
            Dim Domain As String = ""

            getproxySetting(Application.StartupPath, proxyHost, Port, proxyuname, proxypwd)
            Dim proxy As WebProxy
            If proxyHost.Trim.Length > 0 Then
                Dim strURI As String = IIf(proxyHost.ToLower.StartsWith("http"), "", "http://") & proxyHost & IIf(Port > 0, ":" + Port.ToString, "") 'Port = 8080

                CreateLog("strURI = " + strURI, "FrmValidation", "TestNew")
                proxy = New WebProxy(strURI, True)
                If proxyuname <> "" And proxypwd <> "" Then
                    CreateLog("proxyuname = " + proxyuname + ",proxypwd = ****", "FrmValidation", "TestNew")
                    Dim credential As New NetworkCredential(proxyuname, proxypwd, Domain)
                    proxy.UseDefaultCredentials = False
                    proxy.Credentials = credential
                Else
                    proxy.Credentials = CredentialCache.DefaultCredentials
                End If
            End If
            System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
            If IsFirstTimeCSI = "" Then
                webResponse = DirectCast(webRequest.GetResponse(), HttpWebResponse)
                str_url = "https://tin.tin.nsdl.com/oltas/servlet/TanSearch"
                webRequest = DirectCast(System.Net.WebRequest.Create(str_url), HttpWebRequest)
                webRequest.Method = "POST"
                If proxyHost.Trim.Length > 0 AndAlso proxy IsNot Nothing Then
                    webRequest.Proxy = proxy
                End If
                webRequest.ContentType = "application/x-www-form-urlencoded"
                webRequest.CookieContainer = cookies
                webRequest.KeepAlive = False
                If IsFirstTimeCSI = "" Then
                    IsFirstTimeCSI = "yes"
                Else
                    IsFirstTimeCSI = "no"
                End If
                postData = "firstTime=" + IsFirstTimeCSI + "&submit=+++++TAN+Based+View++++++"
                Using requestStream As Stream = webRequest.GetRequestStream()
                    Thread.Sleep(100I)
                    Me.postBytes = ASCIIEncoding.ASCII.GetBytes(Me.postData)
                    requestStream.Write(postBytes, 0I, postBytes.Length)
                    requestStream.Close()
                End Using

                webResponse = DirectCast(webRequest.GetResponse(), HttpWebResponse)
                Dim reader As StreamReader = New StreamReader(webResponse.GetResponseStream())
                Dim pageText As String = reader.ReadToEnd()
                Me.responseText = pageText
            End If
            Application.DoEvents()
            IsFirstTimeCSI = ""
            System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
            str_url = "https://tin.tin.nsdl.com/oltas/servlet/TanSearch"
            webRequest = DirectCast(System.Net.WebRequest.Create(str_url), HttpWebRequest)
            webRequest.Method = "POST"
            webRequest.ContentType = "application/x-www-form-urlencoded"
            webRequest.CookieContainer = cookies
            If proxyHost.Trim.Length > 0 AndAlso proxy IsNot Nothing Then
                webRequest.Proxy = proxy
            End If

            webRequest.KeepAlive = False
            ' The fields are the same as in Downloadcsi; only the submit value differs, and it
            ' chooses the details page instead of the challan file.
            postData = "HID_IMG_TXT=" & CSICaptcha & "&TAN_NO=" & str_TANNo & "&TAN_FROM_DT_DD=" & F_Date & "&TAN_FROM_DT_MM=" & F_Month & "&TAN_FROM_DT_YY=" & F_year & "&TAN_TO_DT_DD=" & T_Date & "&TAN_TO_DT_MM=" & T_Month & "&TAN_TO_DT_YY=" & T_year & "&HIDDEN_TAN_FROM_DT_DD=" & F_Date & "&HIDDEN_TAN_FROM_DT_MM=" & F_Month & "&HIDDEN_TAN_TO_DT_DD=" & T_Date & "&HIDDEN_TAN_TO_DT_MM=" & T_Month & "&HIDDEN_TAN_TO_DT_YY=&appUser=T&submit=View+Challan+details&appUser=T"

            CreateLog("string_3 = " & postData, "OnlineChallan", "DownloadCSI")
            Application.DoEvents()
            Using requestStream As Stream = webRequest.GetRequestStream()
                Thread.Sleep(100I)
                Me.postBytes = ASCIIEncoding.ASCII.GetBytes(Me.postData)
                requestStream.Write(postBytes, 0I, postBytes.Length)
                requestStream.Close()
            End Using
            Application.DoEvents()
            Thread.Sleep(500)
            webResponse = DirectCast(webRequest.GetResponse(), HttpWebResponse)
            Dim detailsReader As StreamReader = New StreamReader(webResponse.GetResponseStream())
            Dim detailsText As String = detailsReader.ReadToEnd()
            detailsReader.Close()
            webResponse.Close()
            Try
                ' A fixed path, so each call overwrites the same challan.html whatever the TAN.
                System.IO.File.Delete(System.Windows.Forms.Application.StartupPath + "\challan.html")
            Catch ex As Exception

            End Try
            System.IO.File.AppendAllText(System.Windows.Forms.Application.StartupPath + "\challan.html", detailsText)
            ' Success here means only that the page was written.
            isvalid = True
            webRequest.Abort()
            ' As in Downloadcsi, the next call needs LoadCaptcha to have left a request first.
            webRequest = Nothing
            Application.DoEvents()
            GC.Collect()
            FinishWaiting()
            GC.WaitForPendingFinalizers()
        Catch ex As Exception
            Application.DoEvents()
            FinishWaiting()
            CreateLog(ex, "Class1", "DownloadCSI")
            Return False
        End Try


        Return isvalid
    End Function
    ''' <summary>
    ''' Copies in 8192-byte chunks until Read returns 0. InlineAssignHelper stores the count in len
    ''' and also returns it, so the loop test and the Write use one value. Neither stream is closed
    ''' or rewound.
    ''' </summary>
    Public Shared Sub CopyStream(ByVal input As Stream, ByVal output As Stream)
        Dim buffer As Byte() = New Byte((8192) - 1) {}
        Dim len As Integer
        While InlineAssignHelper(len, input.Read(buffer, 0I, buffer.Length)) > 0I
            output.Write(buffer, 0I, len)
        End While
    End Sub

    ''' <summary>
    ''' Checks a downloaded file without cleaning up. An HTML body clears IsCSINeeded and shows a
    ''' message, but the file stays; a missing file does nothing.
    ''' </summary>
    Public Shared Sub CheckValidCSIFile(ByVal str_filepath As String)
        If File.Exists(str_filepath) Then
            Dim str_content As String = File.ReadAllText(str_filepath)
            If str_content.Contains("<HTML>") Then
                IsCSINeeded = False
                MessageBox.Show("Invalid CSI file, Please check Challan status at Oltas")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets isvalid True in two cases. A non-HTML file is cached through SaveCSI. An HTML file is
    ''' replaced by a usable cached copy if the user presses OK. In every other case isvalid stays
    ''' as the caller left it.
    ''' </summary>
    Public Sub CheckValidCSIFile1(ByVal str_filepath As String, ByVal strtan As String)
        If File.Exists(str_filepath) Then
            Dim strdata As String = File.ReadAllText(str_filepath)
            If strdata.Contains("<HTML>") Then
                ' The counter is kept between calls and is never reset here, so it counts every
                ' invalid download in the session.
                InvalidCSIDwnldCounter = InvalidCSIDwnldCounter + 1
                IsCSINeeded = False
                ' The bad file is removed. If the first delete fails, it is retried once after
                ' five seconds, and a second failure is ignored.
                If File.Exists(str_filepath) Then
                    Try
                        File.Delete(str_filepath)
                    Catch ex As Exception
                        Try
                            Threading.Thread.Sleep(5000)
                            File.Delete(str_filepath)
                        Catch exd As Exception

                        End Try
                    End Try
                End If
                ' Example: with a usable cache, invalid downloads 1 to 3 ask for a new captcha,
                ' and the fourth and later offer the cached file. Without a usable cache the user
                ' is always asked to retry.
                If IsLocalCSIExist(strtan) = False Or InvalidCSIDwnldCounter < 4 Then
                    MessageBox.Show("Invalid CSI file. Please re-enter captcha.", "Invalid Captcha", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                Else
                    Dim dr = MessageBox.Show("Some of the challans may not be matched as we are presently unable to automatically download the latest challan file from www.tin-nsdl.com." + Environment.NewLine + "Match the challans entered in statement with OLTAS from www.tin-nsdl.com before filing the TDS/TCS Statement.", "", MessageBoxButtons.OKCancel, MessageBoxIcon.Information)
                    ' Cancel leaves the downloaded file deleted and isvalid unchanged.
                    If dr = DialogResult.OK Then
                        ' Puts the TAN's cached file at the path just deleted, so the caller finds
                        ' a file there.
                        CopyCSI(Application.StartupPath + "/CSI/" + strtan + "/TDSCSI.csi", str_filepath)
                        isvalid = True
                        Exit Sub
                    End If

                End If


            Else
                ' A non-HTML reply becomes the new cached copy for this TAN, overwriting the
                ' previous one.
                SaveCSI(strtan, str_filepath)
                isvalid = True

            End If

        End If
    End Sub
    ''' <summary>
    ''' Builds StartupPath/CSI/TAN/TDSCSI.csi, creating each missing directory level, then copies
    ''' the file there with overwrite. Exceptions from File.Copy reach the caller.
    ''' </summary>
    Public Sub SaveCSI(ByVal strTAN As String, ByVal strCSIfile As String)
        If Not Directory.Exists(Application.StartupPath + "/CSI") Then
            Directory.CreateDirectory(Application.StartupPath + "/CSI")
        End If
        If Directory.Exists(Application.StartupPath + "/CSI") Then
            If Not Directory.Exists(Application.StartupPath + "/CSI/" + strTAN) Then
                Directory.CreateDirectory(Application.StartupPath + "/CSI/" + strTAN)
            End If
            If Directory.Exists(Application.StartupPath + "/CSI/" + strTAN) Then
                File.Copy(strCSIfile, Application.StartupPath + "/CSI/" + strTAN + "/TDSCSI.csi", True)
            End If

        End If

    End Sub
    ''' <summary>
    ''' Overwrites the destination only when the source exists; a missing source is skipped without
    ''' notice.
    ''' </summary>
    Public Sub CopyCSI(ByVal source As String, ByVal destination As String)
        If File.Exists(source) Then
            File.Copy(source, destination, True)
        End If
    End Sub
    ''' <summary>
    ''' A cached file is usable only if it contains the TAN and the text ^ + GetFVUVersion() + ^ +
    ''' GetOLDFVUVersion() + ^. For example, with versions A and B it must contain ^A^B^. Any
    ''' missing directory or file gives False.
    ''' </summary>
    Public Function IsLocalCSIExist(ByVal strTAN As String) As Boolean
        Dim blnvalid As Boolean = False
        If Directory.Exists(Application.StartupPath + "/CSI") Then
            If Directory.Exists(Application.StartupPath + "/CSI/" + strTAN) Then
                If File.Exists(Application.StartupPath + "/CSI/" + strTAN + "/TDSCSI.csi") Then
                    Dim strdata As String = String.Empty
                    strdata = IO.File.ReadAllText(Application.StartupPath + "/CSI/" + strTAN + "/TDSCSI.csi")
                    If strdata.Contains("^" + GetFVUVersion() + "^" + CStr(GetOLDFVUVersion()) + "^") And strdata.Contains(strTAN) Then
                        blnvalid = True
                    End If

                End If
            End If
        End If
        Return blnvalid
    End Function
    ''' <summary>
    ''' Assigns and returns the same value, which lets CopyStream assign inside its While condition.
    ''' </summary>
    Private Shared Function InlineAssignHelper(Of T)(ByRef target As T, ByVal value As T) As T
        target = value
        Return value
    End Function
    ''' <summary>
    ''' Reads root/name, root/port, root/username and root/password from Settings\proxySetting.xml
    ''' under path. Each missing node falls back to an empty string or 0 on its own. Results come
    ''' back only through the ByRef arguments.
    ''' </summary>
    Private Function getproxySetting(ByVal path As String, ByRef name As String, ByRef port As Integer, ByRef uname As String, ByRef pwd As String)
        Try
            Dim settingsFile As String
            settingsFile = path + "\\Settings\\proxySetting.xml"
            If System.IO.File.Exists(settingsFile) Then
                Dim xmldoc As XmlDocument
                xmldoc = New XmlDocument()
                ' With no resolver, external resources that the file refers to are not fetched
                ' while loading.
                xmldoc.XmlResolver = Nothing
                xmldoc.Load(settingsFile)
                Try
                    name = xmldoc.SelectSingleNode("root/name").InnerXml
                Catch ex As Exception
                    name = ""
                End Try
                Try
                    ' A non-numeric port makes Convert.ToInt32 throw and becomes 0, which leaves
                    ' the port out of the proxy URI.
                    port = Convert.ToInt32(xmldoc.SelectSingleNode("root/port").InnerXml)
                Catch ex As Exception
                    port = 0
                End Try
                Try
                    uname = xmldoc.SelectSingleNode("root/username").InnerXml
                Catch ex As Exception
                    uname = ""
                End Try
                Try
                    pwd = xmldoc.SelectSingleNode("root/password").InnerXml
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
            ' If the load fails, the ByRef values keep what the caller passed; every caller in
            ' this class passes empty strings and 0.
            CreateLog(ex.Message, "FrmValidation", "getproxySetting")
        End Try
    End Function

End Class
