' Runs a captcha-based sign-in to a remote portal and then fetches certificate details for each
' PAN, which it either shows or uses to check deductee rows. On load, BindCaptcha fills the user
' id and password, either from a web registration list or from the local TANRegistration table. It
' then creates objPostActivity and asks it for a captcha image. Proceed runs IsValid, calls SignIn
' through that same objPostActivity, then LoadCertificate, which passes the certificate list to
' DownloadCertificatefromtraces or UpdateCertificateByPan depending on the Downloadcertificate
' flag. State is shared with the rest of the program through module-level values such as
' DTCertificate, DT_DeducteeDetails, AccYear and SkipToProceed, and objPostActivity must be
' created by BindCaptcha before any later call.
Imports System.IO
Public Class frm_DepartmentLogin
    ''' <summary>
    ''' Reset to zero by LoadCertificate before each certificate pass.
    ''' </summary>
    Dim TotalPan As Double
    Dim TotalCert As Double
    ''' <summary>
    ''' Drive path returned by SearchOSDrivePath on load, used both for the multi-user check and for
    ''' local database queries.
    ''' </summary>
    Dim TdsFilePath As String
    ''' <summary>
    ''' Holds the message that SignIn writes back into para(2); it is upper-cased before it is
    ''' shown.
    ''' </summary>
    Dim ErrorStatus As String = String.Empty
    Dim DirectClose As Boolean = False

    ''' <summary>
    ''' Read by LoadCertificate from a second instance of this form after its dialog closes, to
    ''' learn whether that sign-in succeeded.
    ''' </summary>
    Public IsLoggedIn As Boolean = False

    ''' <summary>
    ''' The theme must be applied and TdsFilePath set before BindCaptcha runs, because BindCaptcha
    ''' passes TdsFilePath to MultiuserRegCheck and GetDataSet.
    ''' </summary>
    Private Sub frm_DepartmentLogin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        WebControlCS.Theme.ApplyTheme(Me, MyTheme)

        TdsFilePath = SearchOSDrivePath()
        CreateLog("Step 1", "TdsFilePath : " & TdsFilePath, "frm_DepartmentLogin_Load")

        BindCaptcha(False)
    End Sub
    ''' <summary>
    ''' Returns True unconditionally, so LoadCertificate always shows the login dialog when it is
    ''' not yet signed in.
    ''' </summary>
    Public Function IsCredential()
        Return True
    End Function
    ''' <summary>
    ''' These three fields hold the first three lines of webapp.ini, either read as-is or decrypted,
    ''' and are passed to GetTANRegistrationList.
    ''' </summary>
    Dim str_Url As String = ""
    Dim username As String = ""
    Dim password As String = ""
    ''' <summary>
    ''' With OnlyCaptcha False it first loads credentials and checks them, then fetches a captcha;
    ''' with True it only fetches a new captcha, which the Refresh button and the sign-in retry path
    ''' rely on.
    ''' </summary>
    Public Sub BindCaptcha(Optional ByVal OnlyCaptcha As Boolean = False)
        Dim IsReload As Boolean = True

        Dim Dt As New DataSet
        If Not (OnlyCaptcha) Then
            Dim sql As String
            Dim dt1 As DataTable
            Dim ID As Double
            Glb_SQLType = ""
            ' The multi-user result picks the database name: "TDSMain" for MULTIUSER,
            ' "TDSMain.mdb" for SINGLEUSER, and the value is left unchanged for anything else.
            Glb_TDSType = MultiuserRegCheck(TdsFilePath)

            If Glb_TDSType = "MULTIUSER" Then
                DatabaseComp_Main = "TDSMain"
            ElseIf Glb_TDSType = "SINGLEUSER" Then
                DatabaseComp_Main = "TDSMain.mdb"
            End If

            ' If webapp.ini exists, credentials come from the web list; otherwise they come from
            ' the local TANRegistration table.
            If System.IO.File.Exists(Application.StartupPath & "\webapp.ini") Then
                Dim lines As String() = System.IO.File.ReadAllLines(Application.StartupPath & "\webapp.ini")
                ' Fewer than three lines shows a message and leaves the method before any captcha
                ' is fetched.
                If lines.Length >= 3 Then
                    ' Assuming the first line contains the URL
                    If (System.IO.File.Exists(Application.StartupPath & "\webencrypt.ini")) Then
                        str_Url = lines(0)
                        ' Assuming the second line contains the username
                        username = lines(1)
                        ' Assuming the third line contains the password
                        password = lines(2)
                    Else
                        str_Url = EncryptionHelper.Decrypt(lines(0))
                        ' Assuming the second line contains the username
                        username = EncryptionHelper.Decrypt(lines(1))
                        ' Assuming the third line contains the password
                        password = EncryptionHelper.Decrypt(lines(2))
                    End If

                    CreateLog("Start 1", Me.Name, "BtnImportDeductor_Click")
                    ' Reading .Result blocks the UI thread until the registration list arrives;
                    ' the returned table must have ID, strUserName and strPassword columns for the
                    ' code below.
                    Dim dtFinal = GetTANRegistrationList(str_Url, username, password, MdlMain.Global_TAN).Result
                    Dt.Tables.Add(dtFinal)
                Else
                    MessageBox.Show("webapp.ini does not have enough values.")
                    Exit Sub
                End If
            Else
                ' Single quotes in the TAN are doubled so the value stays inside the SQL string
                ' literal.
                Dt = GetDataSet("Select ID, strUserName,strPassword,tanregno from TANRegistration where tanregno ='" & Replace(MdlMain.Global_TAN, "'", "''") & "'", DatabaseComp_Main, TdsFilePath)
            End If

            If Not (Dt Is Nothing) Then
                ' Only the first returned row is used, and null columns leave the text boxes
                ' unchanged.
                If Dt.Tables(0).Rows.Count > 0 Then
                    ID = Dt.Tables(0).Rows(0)("ID").ToString

                    If Not (IsDBNull(Dt.Tables(0).Rows(0)("strUserName"))) Then
                        txtUID.Text = Dt.Tables(0).Rows(0)("strUserName").ToString
                    End If
                    If Not (IsDBNull(Dt.Tables(0).Rows(0)("strPassword"))) Then
                        txtPwd.Text = Dt.Tables(0).Rows(0)("strPassword").ToString
                    End If
                    txtTAN.Text = MdlMain.Global_TAN

                    Dim Str = New System.Text.StringBuilder
                    If txtUID.Text = "" Then
                        Str.Append("User-Id should not be Blank!" & vbNewLine)

                    End If
                    If txtPwd.Text = "" Then
                        Str.Append("Password should not be Blank!" & vbNewLine)

                    End If
                    ' If either credential is blank, the details form is shown so the user can
                    ' enter them. This form is then closed and, unless SkipToProceed is True,
                    ' BindCaptcha runs again from the start to reload the credentials that were
                    ' just entered.
                    If (txtUID.Text = "" OrElse txtPwd.Text = "") Then
                        MessageBox.Show(Str.ToString, "Web-e-Tds DIT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Dim newFrm As New FrmTracesDetails()
                        newFrm.ShowDialog()
                        DirectClose = True
                        Me.Close()
                        FinishWaiting()
                        If (SkipToProceed = False) Then
                            BindCaptcha(False)
                        ElseIf (SkipToProceed = True) Then
                            Exit Sub
                        End If
                        Exit Sub

                    End If
                Else
                    Dim newFrm As New FrmTracesDetails()
                    newFrm.ShowDialog()
                    DirectClose = True
                    Me.Close()
                    FinishWaiting()
                    If (SkipToProceed = False) Then
                        BindCaptcha(False)
                    ElseIf (SkipToProceed = True) Then
                        Exit Sub
                    End If
                    Exit Sub

                End If
            Else
                Dim newFrm As New FrmTracesDetails()
                newFrm.ShowDialog()
                DirectClose = True
                Me.Close()
                FinishWaiting()
                If (SkipToProceed = False) Then
                    BindCaptcha(False)
                ElseIf (SkipToProceed = True) Then
                    Exit Sub
                End If
                Exit Sub
            End If

            ' A non-empty Global_TANNo overrides the TAN taken from MdlMain.Global_TAN.
            If (Len(Global_TANNo) > 0) Then
                txtTAN.Text = Global_TANNo
            End If
        End If
        ' IsReload is set to True at the top and never changed, so every call reaches the captcha
        ' fetch.
        If (IsReload) Then

            ' A new PostActivity object is created on each captcha load. SignIn and the
            ' certificate calls use whichever instance was created last, so the captcha and the
            ' sign-in belong to the same object.
            objPostActivity = New BrasatiaPostActivity.PostActivity("BrasaTiaUserControl", "testRequest.TracesNewSite", "TDS")
            Dim ofrmWait As New frm_wait
            ofrmWait.Show("")
            Try

                Dim ctaptchaText As String = ""
                Dim ParaMeter() As Object = {ctaptchaText}
                ' The empty string in the parameter array is a slot that CallMethod receives
                ' alongside the request. Only the returned image is used here.
                Dim bImage As System.Drawing.Image = objPostActivity.CallMethod("GetTracesCaptcha", ParaMeter)
                If Not (bImage Is Nothing) Then
                    ' Proceed is made visible only when an image arrives, but Refresh is always
                    ' made visible so a failed fetch can be retried.
                    PictureBoxCaptcha.BackgroundImage = bImage
                    btnProceed.Visible = True
                End If
                btnRefresh.Visible = True
            Finally
                ofrmWait.Close()
            End Try
        End If
        txtCaptcha.Select()
    End Sub
    ''' <summary>
    ''' Assigns a fresh error-list form to the shared obj_CertiicateList and does nothing else.
    ''' </summary>
    Private Sub FillDetail(ByVal DT As DataTable)

        obj_CertiicateList = New Frm_CertifiacteErrorList()
    End Sub
    ''' <summary>
    ''' For each distinct PAN among deductee rows with ReasonForNonDeduction 'A', requests
    ''' certificate details and collects the first returned row of each into the shared certificate
    ''' table, then shows them in FrmCertification.
    ''' </summary>
    Private Sub DownloadCertificatefromtraces(ByVal dt1 As DataTable)
        DTCertificate = New DataTable()
        Dim DtPan As New DataTable
        DtPan.Columns.Add("pan", GetType(String))
        DtPan.Columns.Add("certNum", GetType(String))

        Dim RowTblPan As DataRow
        Dim dtPan1 As DataTable = New DataTable()
        Dim QueryRowsSub1() As DataRow = DT_DeducteeDetails.Select("ReasonForNonDeduction ='A'")
        ' CopyToDataTable throws when no rows match, so this method needs at least one 'A' row.
        ' Without a Try, the exception goes up to LoadCertificate's handler.
        dtPan1.Merge(QueryRowsSub1.CopyToDataTable)
        Dim DataViewPan As DataView = New DataView(dtPan1)
        ' ToTable with True returns one row per distinct PAN, so each PAN is queried once even
        ' when it appears on several deductee rows.
        Dim tblpan As DataTable = DataViewPan.ToTable(True, "PAN")

        For Each Row As DataRow In tblpan.Rows
            Dim dtCertificate As New DataTable
            Dim strerror As String = ""
            ' The first deductee row for this PAN with a non-blank CertificateNo supplies the
            ' certificate number; if there is none, an empty string is sent.
            Dim QueryRowsSub() As DataRow = DT_DeducteeDetails.Select("PAN ='" & Row.Item("PAN") & "' and CertificateNo <>''")
            ' DtPan is reused across PANs, so it is cleared to send exactly one PAN per request.
            DtPan.Rows.Clear()
            RowTblPan = DtPan.NewRow()
            RowTblPan("pan") = Row.Item("PAN")
            If QueryRowsSub.Length > 0 Then
                RowTblPan("certNum") = QueryRowsSub(0).Item("CertificateNo")
            Else
                RowTblPan("certNum") = ""
            End If

            DtPan.Rows.Add(RowTblPan)

            ' The fourth element is an error slot that is read back as para(3) after the call when
            ' no rows come back.
            Dim para() As Object = {txtTAN.Text, Val(AccYear).ToString, DtPan, strerror}
            Dim dt3 As DataTable = objPostActivity.CallMethod("GetCertificateDetails", para)

            If dt3 Is Nothing OrElse dt3.Rows.Count <= 0 Then

                If para.Length > 0 Then
                    strerror = para(3)
                    If strerror.Length > 0 Then
                        MessageBox.Show(strerror, "Web-e-TDS")
                    Else
                        MessageBox.Show("Unable to get certificate.", "Web-e-TDS")
                    End If
                End If
            Else
                If para.Length > 0 Then
                    dtCertificate = dt3

                    Dim CertificateRow As DataRow = Nothing

                    ' Only the first returned row's values are kept per PAN, copied through a
                    ' cloned ItemArray.
                    CertificateRow = dtCertificate.NewRow
                    CertificateRow.ItemArray = CType(dtCertificate(0).ItemArray.Clone, Object())
                    ' A table with no columns first takes dt3's schema through Copy and is then
                    ' emptied, so later PANs can add rows by value array.
                    If MdlMain.DTCertificate.Columns.Count = 0 Then
                        MdlMain.DTCertificate = dtCertificate.Copy
                        MdlMain.DTCertificate.Rows.Clear()
                    End If
                    MdlMain.DTCertificate.Rows.Add(CertificateRow.ItemArray)
                End If
            End If
        Next


        FinishWaiting()
        ' AcceptChanges marks the collected rows as unchanged before they go to FrmCertification.
        If DTCertificate.Rows.Count > 0 Then
            DTCertificate.AcceptChanges()

            obj_CertiicateDetail = New FrmCertification()
            obj_CertiicateDetail.filldata(DTCertificate, "")
            obj_CertiicateDetail.ShowDialog()

        Else
            FinishWaiting()
            MsgBox("No Certificate Found.", MsgBoxStyle.Information)
        End If
    End Sub
    ''' <summary>
    ''' Runs the same per-PAN fetch as DownloadCertificatefromtraces, then checks every 'A' deductee
    ''' row against the collected certificates and lists the failing rows in
    ''' Frm_CertifiacteErrorList.
    ''' </summary>
    Private Sub UpdateCertificateByPan(ByVal dt1 As DataTable)

        DTCertificate = New DataTable()
        Dim Iserror As Boolean = False
        Try

            Dim dtPan As DataTable = New DataTable()
            Dim QueryRowsSub1() As DataRow = DT_DeducteeDetails.Select("ReasonForNonDeduction ='A'")

            dtPan.Merge(QueryRowsSub1.CopyToDataTable)
            Dim DataViewPan As DataView = New DataView(dtPan)
            Dim tblpan As DataTable = DataViewPan.ToTable(True, "PAN")
            For Each Row As DataRow In tblpan.Rows

                Dim dtCertificate As New DataTable
                Dim strerror As String = ""
                Dim dtPan1 As New DataTable
                Dim dtPan2 As DataRow

                Dim QueryRowsSub As DataRow() = DT_DeducteeDetails.Select("PAN ='" & Row.Item("PAN") & "' and CertificateNo <>''")


                ' A new one-row request table is built for each PAN, holding that PAN and its
                ' first non-blank certificate number, or an empty string if it has none.
                dtPan1.Columns.Add("pan", GetType(String))
                dtPan1.Columns.Add("certNum", GetType(String))
                dtPan1.Rows.Clear()
                dtPan2 = dtPan1.NewRow()
                dtPan2("pan") = Row.Item("PAN")

                If QueryRowsSub.Length > 0 Then
                    dtPan2("certNum") = QueryRowsSub(0).Item("CertificateNo")
                Else
                    dtPan2("certNum") = ""
                End If

                dtPan1.Rows.Add(dtPan2)


                Dim ParaMeter() As Object = {txtTAN.Text, Val(AccYear).ToString, dtPan1, strerror}
                Dim dt3 As DataTable = objPostActivity.CallMethod("GetCertificateDetails", ParaMeter)

                If dt3 Is Nothing OrElse dt3.Rows.Count <= 0 Then
                    If ParaMeter.Length > 0 Then
                        strerror = ParaMeter(3)
                        If strerror.Length > 0 Then
                            MessageBox.Show(strerror, "Web-e-TDS")
                        Else
                            MessageBox.Show("Unable to get certificate.", "Web-e-TDS")
                        End If
                    End If

                Else
                    If ParaMeter.Length > 0 Then
                        dtCertificate = dt3

                        Dim CertificateRow As DataRow = Nothing
                        CertificateRow = dtCertificate.NewRow
                        CertificateRow.ItemArray = CType(dtCertificate(0).ItemArray.Clone, Object())
                        If MdlMain.DTCertificate.Columns.Count = 0 Then
                            MdlMain.DTCertificate = dtCertificate.Copy
                            MdlMain.DTCertificate.Rows.Clear()
                        End If
                        MdlMain.DTCertificate.Rows.Add(CertificateRow.ItemArray)
                    End If
                End If

            Next Row

            If DTCertificate.Rows.Count > 0 Then
                DTCertificate.AcceptChanges()
                Dim CertList As New ArrayList
                If DT_DeducteeDetails.Rows.Count > 0 Then
                    Dim SectionCode As String

                    Dim FirstFiveCharSec As String

                    Dim Str As String = ""
                    ' Each 'A' row is checked first for a certificate with the same PAN and
                    ' certificate number. Only when one exists are the section, rate, date and
                    ' amount checked.
                    Dim QueryRows() As DataRow = DT_DeducteeDetails.Select("ReasonForNonDeduction ='A'")
                    If QueryRows.Length > 0 Then
                        For Each Row As DataRow In QueryRows
                            Str = ""
                            SectionCode = Row.Item("section")
                            FirstFiveCharSec = SectionCode
                            If Not (DTCertificate.Select("deducteepan = '" & Row.Item("PermanentAccountNumber") & "' and Certino ='" & Row.Item("CertificateNo") & "'").Length > 0) Then
                                Str = "Invalid Certificate"
                            Else


                                ' Section mapping: 194IA and 194IB are kept as they are, 194JA and
                                ' 194JB become 194J, and any other section gets a "206C" prefix
                                ' when FormName is 27EQ (for example section X becomes 206CX);
                                ' otherwise it is left as it is.
                                If SectionCode = "194IA" Or SectionCode = "194IB" Then
                                    FirstFiveCharSec = SectionCode
                                ElseIf SectionCode = "194JA" Or SectionCode = "194JB" Then
                                    FirstFiveCharSec = "194J"
                                Else
                                    If FormName = "27EQ" Then
                                        FirstFiveCharSec = "206C" & SectionCode
                                    End If

                                End If

                                ' The ElseIf chain reports only the first failing check among
                                ' section, rate, date and amount. Str is always empty on this
                                ' branch, so the message starts with a space, as in " Invalid
                                ' Rate".
                                If Not (DTCertificate.Select("deducteepan = '" & Row.Item("PermanentAccountNumber") & "' and seccode = '" & FirstFiveCharSec & "' ").Length > 0) Then
                                    If Str <> "" Then
                                        Str = Str & ", Invalid Tax Section"
                                    Else
                                        Str = Str & " Invalid Tax Section"
                                    End If

                                ElseIf Not (DTCertificate.Select("deducteepan = '" & Row.Item("PermanentAccountNumber") & "' and rateoftds = '" & Row.Item("RateAtWhichTaxDeducted") & "' ").Length > 0) Then
                                    If Str <> "" Then
                                        Str = Str & ", Invalid Rate"
                                    Else
                                        Str = Str & " Invalid Rate"
                                    End If
                                ElseIf Not (DTCertificate.Select("deducteepan = '" & Row.Item("PermanentAccountNumber") & "' and validfrm <= #" & CDate(Row.Item("DateOnWhichAmountPaid")).ToString("dd/MMM/yyyy") & "# and validto >= #" & CDate(Row.Item("DateOnWhichAmountPaid")).ToString("dd/MMM/yyyy") & "#").Length > 0) Then

                                    If Str <> "" Then
                                        Str = Str & ", Invalid Date"
                                    Else
                                        Str = Str & " Invalid Date"
                                    End If

                                ElseIf Not (DTCertificate.Select("deducteepan = '" & Row.Item("PermanentAccountNumber") & "' and certilimit >= " & Val(Row.Item("AmountofPaymentCredit")) & " ").Length > 0) Then
                                    If Str <> "" Then
                                        Str = Str & ", Invalid Amount"
                                    Else
                                        Str = Str & " Invalid Amount"
                                    End If
                                End If
                            End If

                            If Str <> "" Then


                                ' The eight values must stay in this order for FillArray: name,
                                ' PAN, mapped section, date, amount, rate, certificate number and
                                ' message.
                                Dim row1 = {Row.Item("NameOfDeductee"), Row.Item("PermanentAccountNumber"), FirstFiveCharSec, CDate(Row.Item("DateOnWhichAmountPaid")).ToString("dd/MMM/yyyy"), Val(Row.Item("AmountofPaymentCredit")), Row.Item("RateAtWhichTaxDeducted"), Row.Item("CertificateNo"), Str}

                                CertList.Add(row1)
                                Iserror = True
                            End If
                        Next
                    End If

                    FinishWaiting()
                    If DTCertificate.Rows.Count > 0 Then
                        If Iserror = True Then
                            obj_CertiicateList = New Frm_CertifiacteErrorList()
                            obj_CertiicateList.FillArray(CertList)
                            obj_CertiicateList.ShowDialog()
                        End If
                    End If
                End If
            Else
                FinishWaiting()
                ' The year range is built from AccYear and AccYear + 1, so 10 gives "10-11". The
                ' quarter is the last character of nQuarter, so "Q3" gives "3".
                MsgBox("No Record Found in this financial year : " & Val(AccYear) & "-" & Val(AccYear) + 1 & " and Quarter " & Microsoft.VisualBasic.Right(MdlMain.nQuarter, 1) & " ", MsgBoxStyle.Information)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        BindCaptcha(True)
    End Sub
    ''' <summary>
    ''' Checking the box shows the password as plain text, and clearing it masks it again.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        If (CheckBox1.Checked = True) Then
            txtPwd.UseSystemPasswordChar = False
        Else
            txtPwd.UseSystemPasswordChar = True
        End If
    End Sub
    ''' <summary>
    ''' Returns True only when the trimmed user id, password and captcha are all non-empty.
    ''' Otherwise it lists every blank field, and focus ends on the last blank one in the order user
    ''' id, password, captcha.
    ''' </summary>
    Public Function IsValid()
        If txtUID.Text.Trim.Length > 0 AndAlso txtPwd.Text.Trim.Length > 0 AndAlso txtCaptcha.Text.Trim.Length > 0 Then
            Return True
        Else
            Dim str = New System.Text.StringBuilder
            If txtUID.Text.Trim.Length = 0 Then
                str.Append("User ID should not be Blank!" & vbNewLine)
                txtUID.Focus()
            End If
            If txtPwd.Text.Trim.Length = 0 Then
                str.Append("Password should not be Blank!" & vbNewLine)
                txtPwd.Focus()
            End If
            If txtCaptcha.Text.Trim.Length = 0 Then
                str.Append("Captcha should not be Blank!")
                txtCaptcha.Focus()
            End If
            If str.Length > 0 Then
                MessageBox.Show(str.ToString, "Web-e-Tds DIT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
        Return False
    End Function


    ''' <summary>
    ''' Form-level array reused for the SignIn parameters, so the callee's write-back into para(2)
    ''' can be read after the call.
    ''' </summary>
    Dim para() As Object
    ''' <summary>
    ''' Needs a signed-in session. If IsLoggedIn is False, it opens a second instance of this form
    ''' modally and takes that instance's IsLoggedIn.
    ''' </summary>
    Sub LoadCertificate(Optional ByVal IsShowSuccessMsg As Boolean = True)
        Try
            ' DoEvents before and after StartWaiting lets the wait message paint before the
            ' blocking remote calls.
            Application.DoEvents()
            StartWaiting("Certificate Downloading...")
            Application.DoEvents()

            Dim dt1 As New DataTable()
            Dim strerror As String = ""

            If Not (IsLoggedIn) Then
                objfrm_DepartmentLogin = New frm_DepartmentLogin
                If objfrm_DepartmentLogin.IsCredential = True Then
                    objfrm_DepartmentLogin.ShowDialog()
                End If
                IsLoggedIn = objfrm_DepartmentLogin.IsLoggedIn
            End If
            If IsLoggedIn Then

                ' The third element is empty and the fourth is the error slot read back as
                ' ParaMeter(3) when the list is empty.
                Dim ParaMeter() As Object = {txtTAN.Text.ToString, Val(AccYear).ToString, "", strerror}
                Dim dt3 As DataTable = objPostActivity.CallMethod("GetCertificateList", ParaMeter)

                If dt3 Is Nothing OrElse dt3.Rows.Count <= 0 Then

                    If ParaMeter.Length > 0 Then
                        FinishWaiting()
                        strerror = ParaMeter(3)
                        If strerror.Length > 0 Then
                            MessageBox.Show(strerror, "Web-e-TDS")
                        Else
                            MessageBox.Show("Unable to get certificate.", "Web-e-TDS")
                        End If
                    End If
                Else
                    If ParaMeter.Length > 0 Then
                        dt1 = dt3
                    End If
                End If
            End If
            ' A list with six or more columns counts as valid. When sign-in failed, dt1 is still
            ' the empty starting table, so this falls through to "No records found".
            If Not (dt1 Is Nothing) AndAlso dt1.Columns.Count > 5 Then
                TotalCert = 0.0
                TotalPan = 0.0
                ' Downloadcertificate chooses between only showing the fetched certificates and
                ' checking deductee rows against them.
                If Downloadcertificate = True Then

                    DownloadCertificatefromtraces(dt1)
                Else

                    UpdateCertificateByPan(dt1)

                End If

                FinishWaiting()

            Else
                If IsShowSuccessMsg = True Then
                    FinishWaiting()
                    MessageBox.Show("No records found for this financial year.")
                End If
            End If
            FinishWaiting()
        Catch ex As Exception
            FinishWaiting()
            ' Exceptions are only logged, under the name "LoadBulkCertificate", after the wait
            ' message is cleared.
            CreateLog("Exception = " & ex.Message.ToString, Me.Name, "LoadBulkCertificate")

        End Try
    End Sub
    ''' <summary>
    ''' Proceed handler. It does nothing if objPostActivity has not been created by a captcha load.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProceed.Click

        If IsValid() = True Then
            If objPostActivity Is Nothing Then
            Else
                Dim ofrmWait As New frm_wait
                ofrmWait.BringToFront()
                ofrmWait.Show("")
                Dim captchtext As String = ""
                ' SignIn takes the TAN text, the trimmed password, an empty slot that receives the
                ' error message, and the trimmed captcha. The slot is read back from para(2)
                ' below.
                para = {txtTAN.Text.ToString, txtPwd.Text.Trim.ToString, captchtext, txtCaptcha.Text.Trim}

                IsLoggedIn = objPostActivity.CallMethod("SignIn", para)
                ErrorStatus = para(2)
                ofrmWait.Close()

                If IsLoggedIn = False Then
                    ErrorStatus = ErrorStatus.ToUpper
                    ' A message that mentions the password can lead to FrmTracesDetails so the
                    ' credentials can be changed. Any other failure offers a fresh captcha on
                    ' Retry or closes the form on Cancel.
                    If ErrorStatus.Contains("PASSWORD") Then
                        If MessageBox.Show(ErrorStatus, "Web-e-Tds", MessageBoxButtons.RetryCancel, MessageBoxIcon.Stop) = DialogResult.Retry Then
                            If MessageBox.Show("Do you want to change user id and passwaord ?", "Web-e-Tds", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                                Dim newFrm As New FrmTracesDetails()
                                newFrm.ShowDialog()
                                Exit Sub
                            End If
                        End If
                    Else
                        If MessageBox.Show(ErrorStatus, "Web-e-Tds", MessageBoxButtons.RetryCancel, MessageBoxIcon.Stop) = DialogResult.Retry Then
                            Call BindCaptcha(True)
                            txtCaptcha.Text = String.Empty
                            SkipToProceed = False
                            Exit Sub
                        Else
                            SkipToProceed = False
                            DirectClose = True
                            Me.Close()
                            Exit Sub
                        End If
                    End If
                Else
                    ' When OverbookedChallan is True, certificates are not loaded, but the form
                    ' still closes as after a normal sign-in.
                    If OverbookedChallan = True Then
                    Else
                        LoadCertificate(True)
                    End If
                    DirectClose = True
                    Me.Close()
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Key values 49 to 122 cover 1 to 9 on the top row, the letters, the numeric keypad and F1 to
    ''' F11, but not 0 (48). For these keys the caret moves to the end of the captcha text.
    ''' </summary>
    Private Sub TextBox3_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCaptcha.KeyUp
        If (e.KeyValue > 48 AndAlso e.KeyValue < 123) Then
            txtCaptcha.SelectionStart = txtCaptcha.Text.Length
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' SkipToProceed is reset first and set to True only on Yes. For a modal form, Close takes
        ' effect after this handler returns, so the flag is already set when ShowDialog's caller
        ' resumes.
        Dim result As System.Windows.Forms.DialogResult = MessageBox.Show("Do you want to skip to validate certificate ?", "Web-e-Tds", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2)
        SkipToProceed = False
        If result = System.Windows.Forms.DialogResult.Yes Then
            Me.Close()
            SkipToProceed = True
        End If
    End Sub

    Private Sub frm_DepartmentLogin_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        ' Escape closes the form without changing SkipToProceed or IsLoggedIn.
        If e.KeyData = Keys.Escape Then
            Me.Close()
        End If
    End Sub

End Class
