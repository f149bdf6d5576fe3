' Stand-in for the maker's portal-automation plug-in BrasatiaPostActivity.PostActivity (not to be had;
' WebtelPostActivity.PostActivity inherits it). The real one drives the Income-tax e-filing portal, TRACES
' and the DSC token device; this one plays them from data files. CallMethod(name, args) reads its inputs from
' args and writes its outputs (tables, JSON text, error text) back into the slots the program reads.
'
' DATA FOLDER: the environment variable PORTAL_DATA, or else the folder PortalData beside the running exe.
' An operation whose file is missing answers as a refusing portal: False (an empty DataTable where a table is
' returned) and an error text in the slot the program reads as the error. CSV files have a header row; a
' header may end in ":date" (values yyyy-MM-dd) or ":number" to type its column. Where a file has one of the
' filter columns named below, only the rows equal to the argument are returned (any case); a filter column
' the file lacks filters nothing. A sign-in holds for the whole process, one per portal.
'
'   users.txt                       Income-tax portal accounts, "userId<TAB>password" a line (# starts a comment).
'                                   Used by SignIn (IncomeTax.IncomeTaxNewSite), GetUserDetails, Login_DownloadCSI.
'   traces_users.txt                TRACES accounts, same format (the program signs in with the TAN).
'                                   Without this file TRACES gives no captcha.
'   captcha.txt                     optional: its first line is the captcha text drawn (else a random one).
'                                   TRACES SignIn wants the text of the last captcha drawn, in any case.
'   GetUserDetails.csv              filter TAN (the user id). Columns TAN, PAN, orgName, addrLine1Txt..addrLine5Txt,
'                                   StateName, pinCd, stdCd, landlineNo, priEmailId, contactFirstName,
'                                   contactLastName, contanctPanNo, priMobileNum.
'   GetChallan_Download_Json.csv    filter TAN. Columns assessmentYear ("2025-26"), Date of Payment, Tender Date,
'                                   brnNum, BSR code, Challan Number, CIN, paymentTime, Bank Name, Amount,
'                                   SecCode, majorHead.
'   getITR_ViewDataset.csv          filters TAN, FormType ("24", "26", "27", "27E", "27EQ"). Columns FYear, Qtr, RRRNO, AckNo.
'   GetTDSFilingList.csv            filters TAN, formTypeCd ("F26Q"...). Columns refYear, formTypeCd, financialQrtr,
'                                   filingTypeCd, formStatus, ackNum, ackDt.
'   DownloadCSI_<TAN>.csi           the CSI file that DownloadCSI and Login_DownloadCSI copy to the path given.
'   ValidateFVU.csv                 the returns the portal accepts: filters TAN, FormType ("26Q"), Quarter ("Q1"),
'                                   AY ("2025"); column ackId. ValidateFVU wants the uploaded file to exist.
'                                   UploadJsonOTP and SignDSCForJson (e-verification) want the ackId listed
'                                   here for the TAN.
'   LoadTocken_DSC.json             the token device's answer, {"tokenList":["ePass2003",""]} (the program drops
'                                   the last item). Without this file there is no token.
'   LoadTocken_DSC_profile.json     the portal's profile of the user: dscFlag ("Y"), dscExpDt (yyyyMMdd),
'                                   contactFirstName/MiddleName/LastName, contanctPanNo, firstName/middleName/
'                                   lastName, priEmailId, priMobileNum.
'   LoadCertificate.json            the certificates on the token, {"certificates":[{"subject":"..","commonName":".."}]}.
'   RegisterDSC.json                the portal's reply to a DSC registration ({"registeredDataResponse":"success","txnId":"1"}).
'   GetCertificateList.csv          TRACES lower-deduction certificates: filters TAN, year ("2023"). The program
'                                   wants more than 5 columns.
'   GetCertificateDetails.csv       filters TAN, year, then deducteepan = pan and Certino = certNum (when given)
'                                   of the PAN table passed. Columns deducteepan, Certino, seccode, rateoftds,
'                                   validfrm:date, validto:date, certilimit:number.
'   Get_UnconsumedChallanDetail.csv filter TAN (the TRACES login). Columns BSRCode, ChallanNumber, UnconsumedAmt:
'                                   each challan passed that is listed here (same BSR code and challan number)
'                                   comes back with its unconsumed amount.
Imports Newtonsoft.Json.Linq

Namespace BrasatiaPostActivity
    Public Class PostActivity
        Private Const NotSignedIn As String = "Session expired. Please sign in again."
        Private Const NoToken As String = "No DSC token found. Insert the DSC token and try again."

        ' Signed-in user of each portal and the last captcha drawn, for the whole process: the program
        ' signs in on one object and goes on with another.
        Private Shared itUser As String = ""
        Private Shared tracesUser As String = ""
        Private Shared captchaText As String = ""

        Private ReadOnly className As String

        Public Sub New(controlName As String, className As String, product As String)
            Me.className = className
        End Sub

        Public Function CallMethod(methodName As String, args As Object()) As Object
            Select Case methodName
                Case "SignIn"
                    If className.StartsWith("testRequest.") Then Return TracesSignIn(args)
                    Return ItSignIn(args)
                Case "GetUserDetails" : Return GetUserDetails(args)
                Case "GetChallan_Download_Json" : Return ItTable(args, 2, 3, "GetChallan_Download_Json.csv", "TAN", args(0))
                Case "getITR_ViewDataset" : Return ItTable(args, 2, 3, "getITR_ViewDataset.csv", "TAN", args(0), "FormType", args(1))
                Case "GetTDSFilingList" : Return ItTable(args, 2, 3, "GetTDSFilingList.csv", "TAN", args(0), "formTypeCd", args(1))
                Case "DownloadCSI" : Return DownloadCSI(args)
                Case "Login_DownloadCSI" : Return LoginDownloadCSI(args)
                Case "ValidateFVU" : Return ValidateFVU(args)
                Case "UploadJsonOTP" : Return EVerify(args, args(0), args(1), 5)
                Case "LoadTocken_DSC" : Return LoadToken(args)
                Case "LoadCertificate" : Return LoadCertificate(args)
                Case "RegisterDSC" : Return RegisterDSC(args)
                Case "SignDSCForJson" : Return SignDSCForJson(args)
                Case "GetTracesCaptcha" : Return GetTracesCaptcha()
                Case "AllreadyLogedIN" : Return tracesUser <> ""
                Case "GetCertificateList" : Return GetCertificateList(args)
                Case "GetCertificateDetails" : Return GetCertificateDetails(args)
                Case "Get_UnconsumedChallanDetail" : Return GetUnconsumedChallanDetail(args)
            End Select
            Throw New MissingMethodException(className, methodName)
        End Function

        ' ---- Income-tax e-filing portal ----

        ' {userId, password, "", "", error}
        Private Function ItSignIn(args As Object()) As Object
            itUser = ""
            Dim err As String = PortalFiles.CheckUser("users.txt", CStr(args(0)), CStr(args(1)))
            args(4) = err
            If err <> "" Then Return False
            itUser = CStr(args(0)).Trim()
            Return True
        End Function

        ' {userId, password, DataTable out, message}
        Private Function GetUserDetails(args As Object()) As Object
            Dim err As String = PortalFiles.CheckUser("users.txt", CStr(args(0)), CStr(args(1)))
            If err <> "" Then
                args(3) = err
                Return False
            End If
            itUser = CStr(args(0)).Trim()
            Dim table As DataTable = PortalTable(args, 3, "GetUserDetails.csv", "TAN", args(0))
            If table Is Nothing Then Return False
            If table.Rows.Count = 0 Then
                args(3) = "No details found for " & itUser & "."
                Return False
            End If
            args(2) = table
            Return True
        End Function

        ' A table answer of the signed-in portal, handed back as a DataSet in outSlot.
        Private Function ItTable(args As Object(), outSlot As Integer, errSlot As Integer, fileName As String, ParamArray filters As Object()) As Object
            If itUser = "" Then
                args(errSlot) = NotSignedIn
                Return False
            End If
            Dim table As DataTable = PortalTable(args, errSlot, fileName, filters)
            If table Is Nothing Then Return False
            Dim data As New DataSet()
            data.Tables.Add(table)
            args(outSlot) = data
            Return True
        End Function

        ' {from yyyy-MM-dd, to, accYear, TAN, csiPath, error}
        Private Function DownloadCSI(args As Object()) As Object
            If itUser = "" Then
                args(5) = NotSignedIn
                Return False
            End If
            Return CopyCSI(args, CStr(args(3)), CStr(args(4)), 5)
        End Function

        ' {TAN, password, from dd-MMM-yyyy, to, csiPath, error}: the browser way signs in itself.
        Private Function LoginDownloadCSI(args As Object()) As Object
            Dim err As String = PortalFiles.CheckUser("users.txt", CStr(args(0)), CStr(args(1)))
            If err <> "" Then
                args(5) = err
                Return False
            End If
            Return CopyCSI(args, CStr(args(0)), CStr(args(4)), 5)
        End Function

        Private Function CopyCSI(args As Object(), tan As String, csiPath As String, errSlot As Integer) As Object
            Dim fileName As String = "DownloadCSI_" & tan.Trim().ToUpper() & ".csi"
            Dim source As String = PortalFiles.DataPath(fileName)
            If Not File.Exists(source) Then
                args(errSlot) = PortalFiles.NoAnswer(fileName)
                Return False
            End If
            File.Copy(source, csiPath, True)
            args(errSlot) = ""
            Return True
        End Function

        ' {TAN, zipPath, "FTDS", "P", AY, "G", formType, fvuVersion, quarter, DataSet out, status,
        '  filingType, orgRRRNo, prevRRRNo}
        Private Function ValidateFVU(args As Object()) As Object
            If itUser = "" Then
                args(10) = NotSignedIn
                Return False
            End If
            If Not File.Exists(CStr(args(1))) Then
                args(10) = "File not found: " & CStr(args(1))
                Return False
            End If
            Dim table As DataTable = PortalTable(args, 10, "ValidateFVU.csv", "TAN", args(0), "FormType", args(6), "Quarter", args(8), "AY", args(4))
            If table Is Nothing Then Return False
            If table.Rows.Count = 0 Then
                args(10) = "The return was not accepted by the portal."
                Return False
            End If
            Dim data As New DataSet()
            data.Tables.Add(table)
            args(9) = data
            Return True
        End Function

        ' E-verification of an uploaded return: the acknowledgement must be one the portal gave the TAN.
        Private Function EVerify(args As Object(), tan As Object, ackId As Object, errSlot As Integer) As Object
            If itUser = "" Then
                args(errSlot) = NotSignedIn
                Return False
            End If
            Dim table As DataTable = PortalTable(args, errSlot, "ValidateFVU.csv", "TAN", tan, "ackId", ackId)
            If table Is Nothing Then Return False
            If table.Rows.Count = 0 Then
                args(errSlot) = "No return found with acknowledgement number " & CStr(ackId) & "."
                Return False
            End If
            Return True
        End Function

        ' ---- DSC token ----

        ' {tokens out, profile out, error, [TAN]}
        Private Function LoadToken(args As Object()) As Object
            Dim tokens As String = PortalFiles.ReadText("LoadTocken_DSC.json")
            If tokens Is Nothing Then
                args(0) = ""
                args(1) = ""
                args(2) = NoToken
                Return False
            End If
            args(0) = tokens
            args(1) = If(PortalFiles.ReadText("LoadTocken_DSC_profile.json"), "")
            args(2) = ""
            Return True
        End Function

        ' {tokenName, certificates out, certificate tag out, error}
        Private Function LoadCertificate(args As Object()) As Object
            If Not TokenPresent(args(0)) Then
                args(3) = NoToken
                Return False
            End If
            Dim certificates As String = PortalFiles.ReadText("LoadCertificate.json")
            If certificates Is Nothing Then
                args(3) = "No certificate found on the token " & CStr(args(0)) & "."
                Return False
            End If
            args(1) = certificates
            args(2) = certificates
            args(3) = ""
            Return True
        End Function

        ' {token, tokenPassword, certTag, certIndex, responsiblePAN, fullName, reply out}: the program
        ' shows the reply as an error text when it is not the portal's JSON.
        Private Function RegisterDSC(args As Object()) As Object
            If itUser = "" Then
                args(6) = NotSignedIn
            ElseIf Not TokenPresent(args(0)) Then
                args(6) = NoToken
            Else
                Dim reply As String = PortalFiles.ReadText("RegisterDSC.json")
                args(6) = If(reply, PortalFiles.NoAnswer("RegisterDSC.json"))
                Return reply IsNot Nothing
            End If
            Return False
        End Function

        ' {token, password, certTag, certIndex, responsiblePAN, name, ackId, sign, date, filingType,
        '  secCode, period, userPAN, AY, challanId, error}
        Private Function SignDSCForJson(args As Object()) As Object
            If Not TokenPresent(args(0)) Then
                args(15) = NoToken
                Return False
            End If
            Return EVerify(args, itUser, args(6), 15)
        End Function

        Private Function TokenPresent(tokenName As Object) As Boolean
            Dim tokens As String = PortalFiles.ReadText("LoadTocken_DSC.json")
            If tokens Is Nothing Then Return False
            For Each token As JToken In JObject.Parse(tokens)("tokenList")
                If CStr(token) <> "" AndAlso CStr(token) = CStr(tokenName) Then Return True
            Next
            Return False
        End Function

        ' ---- TRACES ----

        Private Function GetTracesCaptcha() As Object
            If Not File.Exists(PortalFiles.DataPath("traces_users.txt")) Then Return Nothing
            Dim fixedText As String = PortalFiles.ReadText("captcha.txt")
            If fixedText IsNot Nothing AndAlso fixedText.Trim() <> "" Then
                captchaText = fixedText.Trim().Split(New Char() {ControlChars.Cr, ControlChars.Lf})(0)
            Else
                Dim letters As String = "ABCDEFGHJKLMNPQRSTUVWXYZ23456789"
                Dim random As New Random()
                captchaText = ""
                For i As Integer = 1 To 6
                    captchaText &= letters(random.Next(letters.Length))
                Next
            End If
            Return PortalFiles.DrawCaptcha(captchaText)
        End Function

        ' {TAN, password, error, captcha}
        Private Function TracesSignIn(args As Object()) As Object
            tracesUser = ""
            Dim err As String = ""
            If File.Exists(PortalFiles.DataPath("traces_users.txt")) AndAlso
               (captchaText = "" OrElse Not String.Equals(CStr(args(3)).Trim(), captchaText, StringComparison.OrdinalIgnoreCase)) Then
                err = "Invalid captcha. Please enter the captcha shown."
            Else
                err = PortalFiles.CheckUser("traces_users.txt", CStr(args(0)), CStr(args(1)))
            End If
            args(2) = err
            If err <> "" Then Return False
            tracesUser = CStr(args(0)).Trim()
            Return True
        End Function

        ' {TAN, year, "", error}
        Private Function GetCertificateList(args As Object()) As Object
            If tracesUser = "" Then
                args(3) = NotSignedIn
                Return New DataTable()
            End If
            Dim table As DataTable = PortalTable(args, 3, "GetCertificateList.csv", "TAN", args(0), "year", args(1))
            Return If(table, New DataTable())
        End Function

        ' {TAN, year, DataTable(pan, certNum), error}
        Private Function GetCertificateDetails(args As Object()) As Object
            If tracesUser = "" Then
                args(3) = NotSignedIn
                Return New DataTable()
            End If
            Dim table As DataTable = PortalTable(args, 3, "GetCertificateDetails.csv", "TAN", args(0), "year", args(1))
            If table Is Nothing Then Return New DataTable()
            Dim pans As DataTable = args(2)
            For i As Integer = table.Rows.Count - 1 To 0 Step -1
                Dim wanted As Boolean = False
                For Each pan As DataRow In pans.Rows
                    If PortalFiles.Matches(table.Rows(i), "deducteepan", pan("pan")) AndAlso
                       (pan("certNum").ToString().Trim() = "" OrElse PortalFiles.Matches(table.Rows(i), "Certino", pan("certNum"))) Then
                        wanted = True
                    End If
                Next
                If Not wanted Then table.Rows.RemoveAt(i)
            Next
            If table.Rows.Count = 0 Then args(3) = "No certificate found."
            Return table
        End Function

        ' {challans DataTable (DowloadedChallan rows), unconsumed DataTable out, error}
        Private Function GetUnconsumedChallanDetail(args As Object()) As Object
            If tracesUser = "" Then
                args(2) = NotSignedIn
                Return False
            End If
            Dim answer As DataTable = PortalTable(args, 2, "Get_UnconsumedChallanDetail.csv", "TAN", tracesUser)
            If answer Is Nothing Then Return False
            Dim challans As DataTable = args(0)
            Dim result As New DataTable()
            result.Columns.Add("UnconsumedAmt", GetType(Double))
            For Each name As String In {"BSRCode", "ChallanNumber", "Amount", "dateOfPayment", "Tanno", "FinancialYear"}
                result.Columns.Add(name, challans.Columns(name).DataType)
            Next
            For Each challan As DataRow In challans.Rows
                For Each listed As DataRow In answer.Rows
                    If Val(listed("BSRCode").ToString()) = Val(challan("BSRCode").ToString()) AndAlso
                       Val(listed("ChallanNumber").ToString()) = Val(challan("ChallanNumber").ToString()) Then
                        result.Rows.Add(Val(listed("UnconsumedAmt").ToString()), challan("BSRCode"), challan("ChallanNumber"),
                                        challan("Amount"), challan("dateOfPayment"), challan("Tanno"), challan("FinancialYear"))
                        Exit For
                    End If
                Next
            Next
            args(1) = result
            Return True
        End Function

        ' ---- shared ----

        ' The operation's CSV with its filters applied (pairs of column and value); Nothing and the
        ' refusal in errSlot when the folder has no such file.
        Private Function PortalTable(args As Object(), errSlot As Integer, fileName As String, ParamArray filters As Object()) As DataTable
            Dim table As DataTable = PortalFiles.ReadTable(fileName)
            If table Is Nothing Then
                args(errSlot) = PortalFiles.NoAnswer(fileName)
                Return Nothing
            End If
            For i As Integer = 0 To filters.Length - 2 Step 2
                For r As Integer = table.Rows.Count - 1 To 0 Step -1
                    If Not PortalFiles.Matches(table.Rows(r), CStr(filters(i)), filters(i + 1)) Then table.Rows.RemoveAt(r)
                Next
            Next
            table.AcceptChanges()
            args(errSlot) = ""
            Return table
        End Function
    End Class
End Namespace
