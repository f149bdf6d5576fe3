Imports System.Drawing.Image
Imports System.Runtime.InteropServices
Public Class frmcsidate
    ''' <summary>
    ''' Holds the captcha text typed by the user. OKButton_Click and Button1_Click copy it from
    ''' txtCapcha just before a captcha-based download.
    ''' </summary>
    Dim CSICaptcha As String = ""
    ''' <summary>
    ''' The captcha image currently shown in pictureBox1. btnRefresh_Click disposes the previous
    ''' image once a new one has replaced it.
    ''' </summary>
    Dim IM As Drawing.Image = Nothing
    ''' <summary>
    ''' DownloadCSI and DownloadChallanDetails call the instance created by the most recent
    ''' Load_Form or btnRefresh_Click. It stays Nothing until one of those has loaded a captcha.
    ''' </summary>
    Dim obj_OC As OnlineChallan = Nothing
    ''' <summary>
    ''' Shared result flag for both download helpers, reset to False at the start of each call.
    ''' </summary>
    Dim csiReturn As Boolean
    ''' <summary>
    ''' Set by SendOption and read by Load_Form, so SendOption must be called before the form loads
    ''' for the mode and quarter to take effect.
    ''' </summary>
    Dim glb_OpenFor As String = ""
    Dim glb_Qtr As String = ""
    ''' <summary>
    ''' Limits btnRefresh_Click to one nested retry when a captcha load fails with "Parameter is not
    ''' valid.".
    ''' </summary>
    Dim captchaRetrying As Boolean = False
    ''' <summary>
    ''' Synthesizes key events for SetCapsLockKey, which sends a down and an up event to simulate
    ''' one key press.
    ''' </summary>
    Private Declare Unicode Function keybd_event Lib "user32.dll" (ByVal bVk As Integer, ByVal bScan As Integer, ByVal dwFlags As Integer, ByVal dwExtraInfo As Integer) As Boolean
    ''' <summary>
    ''' SetCapsLockKey treats any nonzero result for VK_CAPITAL as Caps Lock being on.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="GetKeyState", CharSet:=CharSet.Unicode, SetLastError:=True)>
    Private Shared Function GetKeyState(ByVal nVirtKey As Integer) As Integer
    End Function
    ''' <summary>
    ''' This handler sees Escape even when a child control has focus, because the Load handler sets
    ''' KeyPreview to True.
    ''' </summary>
    Private Sub frmcsidate_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Load_Form acts only on the OpenFor value "VIEWDETAILS" and on the Qtr values "Q1" to "Q4".
    ''' Any other values leave the default date range in place.
    ''' </summary>
    Public Sub SendOption(OpenFor As String, ByVal Qtr As String)
        glb_OpenFor = OpenFor
        glb_Qtr = Qtr
    End Sub
    ''' <summary>
    ''' Form-level connection values filled from webapp.ini in the password-update branches of
    ''' OKButton_Click. The first branch of that method declares locals with the same names, which
    ''' hide these fields.
    ''' </summary>
    Dim str_Url As String = ""
    Dim username As String = ""
    Dim password As String = ""
    ''' <summary>
    ''' The TIN radio is relabelled before Load_Form runs, because Load_Form compares rdbtnTIN.Text
    ''' to "From Mobile OTP" to choose the layout and the OTP hand-off.
    ''' </summary>
    Private Sub frmcsidate_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.KeyPreview = True
        WebControlCS.Theme.ApplyTheme(Me, MyTheme)
        If Val(AccYear) >= 2024 Then
            rdbtnTIN.Text = "From Mobile OTP"
        End If
        Load_Form()
        lblNotes.ForeColor = Color.Red
    End Sub

    ''' <summary>
    ''' Chooses the database name, computes the default date range and lays the form out for the
    ''' selected source. In TIN mode it either hands off to Frm_CSIForm and closes this form, or
    ''' loads a captcha. Both radio CheckedChanged handlers call it again, so it runs each time the
    ''' source changes.
    ''' </summary>
    Public Sub Load_Form()
        Try
            ' When webapp.ini exists, or the type is MULTIUSER, the name is "TDSMain". For
            ' SINGLEUSER it is the .mdb file name. Any other Glb_TDSType leaves DatabaseComp_Main
            ' unchanged.
            If System.IO.File.Exists(Application.StartupPath & "\webapp.ini") Then
                DatabaseComp_Main = "TDSMain"
            Else
                If Glb_TDSType = "MULTIUSER" Then
                    DatabaseComp_Main = "TDSMain"
                ElseIf Glb_TDSType = "SINGLEUSER" Then
                    DatabaseComp_Main = "TDSMain.mdb"
                End If
            End If
            ' Assigning the picker can raise DTPicker2_ValueChanged, which also recomputes
            ' CSIfromdate and Label1.
            DTPicker2.Value = Now
            InvalidCSIDwnldCounter = 0
            ' From AccYear 2026 on, the range starts on the fixed date 01/04/2026. For earlier
            ' years it starts 23 months before the picker date, e.g. 15/05/2025 gives 15/06/2023.
            If Convert.ToDouble(AccYear) >= 2026 Then
                CSIfromdate = New Date(2026, 4, 1)
            Else
                CSIfromdate = DateAdd(DateInterval.Month, -23, DTPicker2.Value)
            End If

            CSITodate = DTPicker2.Value
            ' The income-tax source needs no captcha, so the captcha group is hidden and the form
            ' shrinks to 315 pixels high, with the buttons and notes moved up.
            If rdbtnIncomeTax.Checked = True Then
                grpButton.Location = New Point(10, 141)

                grpCaptcha.Visible = False
                Me.Height = 315
                lblNotes.Location = New Point(10, 200)

                ' For the income-tax source the start is never earlier than 01/07/2022. For
                ' example, a picker value of 10/03/2024 minus 23 months is 10/04/2022, which is
                ' raised to 01/07/2022.
                Dim MinDate As Date = New Date(2022, 7, 1)
                If CSIfromdate < MinDate Then
                    CSIfromdate = MinDate
                End If
                Label1.Text = " From: " & Format(CSIfromdate, "dd/MM/yyyy") & vbNewLine &
                  "  To:   " & Format(DTPicker2.Value, "dd/MM/yyyy")


            Else
                ' The relabelled OTP option uses the same compact layout as the income-tax source.
                ' Any other TIN case shows the captcha group and grows the form to 417 pixels.
                If Val(AccYear) >= 2024 AndAlso UCase(rdbtnTIN.Text) = UCase("From Mobile OTP") Then
                    grpButton.Location = New Point(10, 141)

                    grpCaptcha.Visible = False
                    Me.Height = 315
                    lblNotes.Location = New Point(10, 200)
                Else
                    grpButton.Location = New Point(10, 250)

                    grpCaptcha.Visible = True
                    Me.Height = 417
                    lblNotes.Location = New Point(10, 302)
                End If

                ' This label is computed straight from the picker minus 23 months, not from
                ' CSIfromdate. The VIEWDETAILS branch below rewrites it.
                Label1.Text = " From: " & Format(DateAdd(DateInterval.Month, -23, DTPicker2.Value), "dd/MM/yyyy") & vbNewLine &
                            "  To:   " & Format(DTPicker2.Value, "dd/MM/yyyy")

                ' In VIEWDETAILS mode the OK button is swapped for the challan button, and the
                ' range becomes the chosen quarter of AccYear with both ends moved one month
                ' later. With AccYear 2024, Q1 gives 01/05/2024 to 30/07/2024. Q4 uses the
                ' following year: 01-01-2025 becomes 01/02/2025, and 31-03-2025 becomes 30/04/2025
                ' because AddMonths clamps to the month's last day.
                If glb_OpenFor = "VIEWDETAILS" Then
                    OKButton.Visible = False
                    btnDwnldChllan.Visible = True

                    If glb_Qtr = "Q1" Then
                        ' Convert.ToDateTime parses these day-first strings with the current
                        ' culture's date order, so that culture must read "01-04-2024" as day,
                        ' month, year.
                        CSIfromdate = Convert.ToDateTime("01-04-" & Val(AccYear)).AddMonths(1)
                        DTPicker2.Value = Convert.ToDateTime("30-06-" & Val(AccYear)).AddMonths(1)
                    ElseIf glb_Qtr = "Q2" Then
                        CSIfromdate = Convert.ToDateTime("01-07-" & Val(AccYear)).AddMonths(1)
                        DTPicker2.Value = Convert.ToDateTime("30-09-" & Val(AccYear)).AddMonths(1)
                    ElseIf glb_Qtr = "Q3" Then
                        CSIfromdate = Convert.ToDateTime("01-10-" & Val(AccYear)).AddMonths(1)
                        DTPicker2.Value = Convert.ToDateTime("31-12-" & Val(AccYear)).AddMonths(1)
                    ElseIf glb_Qtr = "Q4" Then
                        CSIfromdate = Convert.ToDateTime("01-01-" & (Val(AccYear) + 1)).AddMonths(1)
                        DTPicker2.Value = Convert.ToDateTime("31-03-" & (Val(AccYear) + 1)).AddMonths(1)
                    End If
                    ' Caps the end of the range at the current moment, so a quarter still in
                    ' progress ends today.
                    If Date.Now < DTPicker2.Value Then
                        DTPicker2.Value = Date.Now
                    End If

                    Label1.Text = " From: " & Format(CSIfromdate, "dd/MM/yyyy") & vbNewLine &
                        "  To:   " & Format(DTPicker2.Value, "dd/MM/yyyy")
                End If

                ' The OTP flow runs entirely in Frm_CSIForm. Afterwards the captcha controls are
                ' hidden, IsCSINeeded is set True and this form closes, and Exit Sub skips the
                ' captcha load below.
                If Val(AccYear) >= 2024 AndAlso UCase(rdbtnTIN.Text) = UCase("From Mobile OTP") Then
                    Dim objForm As New Frm_CSIForm()
                    objForm.ShowDialog()
                    btnRefresh.Visible = False
                    Label5.Visible = False
                    txtCapcha.Visible = False
                    grpCaptcha.Visible = False
                    IsCSINeeded = True
                    Me.Close()
                    Exit Sub
                End If

                Dim strErrMsg As String = ""
                OKButton.Enabled = True
                ' A fresh OnlineChallan is created for each captcha, and the download methods
                ' later use this same object. Any error text comes back in strErrMsg.
                obj_OC = New OnlineChallan
                IM = obj_OC.LoadCaptcha(strErrMsg)
                pictureBox1.Image = IM
                txtCapcha.Focus()
                If strErrMsg <> "" Then
                    IsCSINeeded = False
                    ' The error "Parameter is not valid." triggers an automatic refresh instead of
                    ' a message. Other errors are shown, and IsCSINeeded is set False in both
                    ' cases.
                    If strErrMsg.Contains("Parameter is not valid.") Then
                        btnRefresh.PerformClick()
                        Exit Sub
                    Else
                        MessageBox.Show(strErrMsg, "Captcha", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
                txtCapcha.Focus()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try


    End Sub


    ''' <summary>
    ''' Runs whenever the picker value changes, including assignments made in code. It applies the
    ''' same start-date rules as Load_Form, with the 01/07/2022 floor only for the income-tax
    ''' source.
    ''' </summary>
    Private Sub DTPicker2_ValueChanged(sender As Object, e As EventArgs) Handles DTPicker2.ValueChanged
        If Convert.ToDouble(AccYear) >= 2026 Then
            CSIfromdate = New Date(2026, 4, 1)
        Else
            CSIfromdate = DateAdd(DateInterval.Month, -23, DTPicker2.Value)
        End If
        If rdbtnIncomeTax.Checked = True Then
            Dim mDate = New Date(2022, 7, 1)


            If CSIfromdate < mDate Then
                CSIfromdate = mDate
            End If
        End If

        Label1.Text = " From: " & Format(CSIfromdate, "dd/MM/yyyy") & vbNewLine &
              "  To:   " & Format(DTPicker2.Value, "dd/MM/yyyy")

    End Sub

    ''' <summary>
    ''' For the income-tax source, this method obtains the login password, signs in, then downloads
    ''' TDSCSI.csi into TDSCSIFile, either through the browser utility or through the signed-in
    ''' object. For the TIN source it downloads with the typed captcha through OnlineChallan. On
    ''' success the form closes with DialogResult OK.
    ''' </summary>
    Private Sub OKButton_Click(sender As System.Object, e As System.EventArgs) Handles OKButton.Click
        Try
            CreateLog("Step 1  ", Me.Name, "rdbtnIncomeTax.Checked ")
            Dim objDSCo As New DataSet
            Dim itdPassword As String = ""
            Dim spath As String = MdlMain.SearchOSDrivePath()
            CreateLog("Step A  ", Me.Name, "rdbtnIncomeTax.Checked ")
            If rdbtnIncomeTax.Checked = True Then
                ' webapp.ini holds the URL, user name and password on its first three lines. They
                ' are used as written when webencrypt.ini exists; otherwise each line is passed
                ' through EncryptionHelper.Decrypt.
                If System.IO.File.Exists(Application.StartupPath & "\webapp.ini") Then
                    Dim initLines() As String = System.IO.File.ReadAllLines(Application.StartupPath & "\webapp.ini")

                    ' Ensure the file has at least 3 lines
                    If initLines.Length >= 3 Then
                        ' Store values
                        Dim str_Url As String
                        ' These locals hide the form fields of the same names, so the values read
                        ' here are not kept. The update branches below read the file again.
                        Dim username As String
                        Dim password As String
                        If System.IO.File.Exists(Application.StartupPath & "\webencrypt.ini") Then
                            str_Url = initLines(0)
                            username = initLines(1)
                            password = initLines(2)
                        Else
                            str_Url = EncryptionHelper.Decrypt(initLines(0))
                            username = EncryptionHelper.Decrypt(initLines(1))
                            password = EncryptionHelper.Decrypt(initLines(2))
                        End If

                        Dim rsltTable As DataTable

                        CreateLog("Start 1", Me.Name, "BtnImportDeductor_Click")

                        ' .Result blocks the UI thread until the asynchronous call completes. The
                        ' table becomes table 0, and the code below reads the password from column
                        ' 0 or from "ITDPassword" in row 0.
                        rsltTable = GetCompanyListIncomeTax(str_Url, username, password, TANNoForCSI).Result
                        objDSCo.Tables.Add(rsltTable)
                    Else
                        MessageBox.Show("webapp.ini does not have enough values.")
                        Return
                    End If

                Else
                    ' Looks up the stored password in the local mstcompany table. Single quotes in
                    ' the TAN are doubled so it stays a valid SQL literal.
                    objDSCo = GetDataSet("Select ITDPassword,TANNo from mstcompany where TANNo ='" & Replace(TANNoForCSI, "'", "''") & "'",
                                                 DatabaseComp_Main, spath)

                End If

                CreateLog("Step 1- Record  ", Me.Name, "after rdbtnIncomeTax.Checked -true")
                ' With no data set, the user is asked for the password. The value entered here is
                ' used only for this sign-in and is not saved.
                If objDSCo Is Nothing Then
                    MsgBox("Please Enter ITD Login Credential.",
                           MsgBoxStyle.Information)
                    Dim objIncomeTaxDetail As New frm_ITLoginDetail()
                    objIncomeTaxDetail.txtUserid.Text = TANNoForCSI
                    If objIncomeTaxDetail.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                        itdPassword = objIncomeTaxDetail.txtpass.Text

                    End If
                Else
                    If objDSCo.Tables(0).Rows.Count > 0 Then
                        ' A blank stored password triggers a prompt. The entered password is then
                        ' saved, through UpdateITDPassword keyed on Global_TANNo when webapp.ini
                        ' exists, or through an UPDATE on mstcompany keyed on TANNoForCSI
                        ' otherwise.
                        If Len(objDSCo.Tables(0).Rows(0)(0).ToString.Trim()) = 0 Then
                            MsgBox("Please Enter ITD Login Password",
                                   MsgBoxStyle.Information)
                            Dim objIncomeTaxDetail As New frm_ITLoginDetail()
                            objIncomeTaxDetail.txtUserid.Text = TANNoForCSI
                            If objIncomeTaxDetail.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                                itdPassword = objIncomeTaxDetail.txtpass.Text
                                If System.IO.File.Exists(Application.StartupPath & "\webapp.ini") Then
                                    Dim initLines() As String = System.IO.File.ReadAllLines(Application.StartupPath & "\webapp.ini")

                                    ' Ensure the file has at least 3 lines
                                    If initLines.Length >= 3 Then
                                        ' Store values

                                        If System.IO.File.Exists(Application.StartupPath & "\webencrypt.ini") Then
                                            str_Url = initLines(0)
                                            username = initLines(1)
                                            password = initLines(2)
                                        Else
                                            str_Url = EncryptionHelper.Decrypt(initLines(0))
                                            username = EncryptionHelper.Decrypt(initLines(1))
                                            password = EncryptionHelper.Decrypt(initLines(2))
                                        End If
                                    Else
                                        MessageBox.Show("webapp.ini does not have enough values.")
                                        Return
                                    End If
                                    ' .Result waits for the asynchronous update. The result is a
                                    ' nullable value, read only when HasValue is True.
                                    Dim result = UpdateITDPassword(str_Url, username, password, Global_TANNo, itdPassword).Result
                                    Dim updatePass As Integer
                                    If result.HasValue Then
                                        updatePass = result.Value

                                    End If
                                Else
                                    ExecuteNonQuery(
                      "update mstcompany set ITDPassword= '" & Replace(itdPassword, "'", "''") & "' where TANNo ='" & Replace(TANNoForCSI, "'", "''") & "'",
                      DatabaseComp_Main, spath)

                                End If

                            End If
                        Else
                            ' Concatenating "" turns a DBNull password into an empty string
                            ' instead of throwing.
                            itdPassword = objDSCo.Tables(0).Rows(0)("ITDPassword") & ""
                        End If
                    Else

                        MsgBox("Please Enter ITD Login Credential.",
                               MsgBoxStyle.Information)

                        Dim objfrmtantaxDednetails As New frm_ITLoginDetail()
                        objfrmtantaxDednetails.txtUserid.Text = TANNoForCSI
                        If objfrmtantaxDednetails.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                            itdPassword = objfrmtantaxDednetails.txtpass.Text
                        End If
                    End If
                End If
                ' The object is created from an assembly name and a type name, and CallMethod
                ' invokes a method by name with an argument array. After each failed call, the
                ' code reads the error text back from the last slot of that array.
                objPostActivity_IncomTax = New BrasatiaPostActivity.PostActivity("BrasaTiaUserControl",
                                                                               "IncomeTax.IncomeTaxNewSite", "TDS")
                Dim Msg_ As String = ""
                ' Slot 4 is the message slot, which is read after a failed sign-in.
                Dim args4 As Object() = {TANNoForCSI, itdPassword, "", "", Msg_}

                Dim isSignin As Boolean = objPostActivity_IncomTax.CallMethod("SignIn", args4)

                CreateLog("Step 2", Me.Name, "SignIn : " & isSignin)
                If isSignin = True Then

                    CreateLog("Step 3", Me.Name, "SignIn : " & isSignin)
                    'Here Need to chekc user used browse or by default
                    Dim IsUseWebTocall As Boolean
                    ' The presence of csibybrowser.enc selects the browser-driven download, which
                    ' takes dates as "dd-MMM-yyyy". Otherwise DownloadCSI is called on the
                    ' signed-in object, with "yyyy-MM-dd" dates and AccYear as a number.
                    IsUseWebTocall = System.IO.File.Exists(Application.StartupPath & "\csibybrowser.enc")
                    If IsUseWebTocall = True Then
                        Dim objPostActivity_CSIUSingBrowser As New BrasatiaPostActivity.PostActivity("BrasaTiaUserControl", "testRequest.SeleniumUtility", "TDS")

                        Dim args5 As Object() = {TANNoForCSI, itdPassword, CSIfromdate.ToString("dd-MMM-yyyy"), DTPicker2.Value.ToString("dd-MMM-yyyy"), TDSCSIFile + "\TDSCSI.csi", Msg_}
                        ' DoEvents lets the wait display paint before the next step, because the
                        ' UI thread is otherwise busy.
                        StartWaiting("Downloding...")
                        Application.DoEvents()
                        FinishWaiting()
                        ' On success IsCSINeeded becomes True and the form closes with OK. On
                        ' failure the error comes from slot 5 of args5, and the form stays open.
                        If objPostActivity_CSIUSingBrowser.CallMethod("Login_DownloadCSI", args5) = True Then
                            FinishWaiting()
                            IsCSINeeded = True
                            Me.DialogResult = System.Windows.Forms.DialogResult.OK
                            Me.Close()
                            CreateLog("Step 3 -A", Me.Name, "SignIn : " & isSignin)
                            Exit Sub
                        Else
                            FinishWaiting()
                            Dim ErrMsg As String = args5(5).ToString()
                            CreateLog("Step 3 -B", Me.Name, "SignIn : " & isSignin)
                            MessageBox.Show("Unable to download csi, Error : " & ErrMsg)
                            Exit Sub
                        End If
                    End If
                    StartWaiting("Downloding...")
                    Application.DoEvents()
                    CreateLog("Step 4", Me.Name, "SignIn : " & isSignin)
                    Dim args3 As Object() = {CSIfromdate.ToString("yyyy-MM-dd"), DTPicker2.Value.ToString("yyyy-MM-dd"),
                                             Convert.ToDouble(AccYear), TANNoForCSI, TDSCSIFile & "\TDSCSI.csi", Msg_}

                    ' IsCSINeeded is cleared before the result is checked, so a failed download
                    ' leaves it False.
                    Dim ret As Boolean = objPostActivity_IncomTax.CallMethod("DownloadCSI", args3)
                    IsCSINeeded = False
                    FinishWaiting()
                    If ret = True Then
                        IsCSINeeded = True
                        Me.DialogResult = System.Windows.Forms.DialogResult.OK
                        Me.Close()
                        CreateLog("Step 4 -A", Me.Name, "SignIn : " & isSignin)
                    Else
                        Dim ErrMsg As String = Convert.ToString(args3(5))

                        FinishWaiting()
                        CreateLog("Step 4 -B", Me.Name, "SignIn : " & isSignin)
                        MessageBox.Show("Unable to download csi, Error : " & ErrMsg)
                        Exit Sub
                    End If
                    FinishWaiting()
                Else
                    ' After a failed sign-in the error is shown. If the trimmed text equals
                    ' "Invalid Password, Please retry." (case-insensitive), the user enters a new
                    ' password, which is saved through the web service or mstcompany for the next
                    ' attempt. The form stays open either way.
                    Dim ErrMsg As String = args4(4).ToString()

                    MessageBox.Show("Unable to Login department, Error : " & ErrMsg)
                    If ErrMsg.Trim.ToLower = "Invalid Password, Please retry.".ToLower Then
                        Dim objIncomeTaxDetail As New frm_ITLoginDetail()
                        objIncomeTaxDetail.txtUserid.Text = TANNoForCSI
                        If objIncomeTaxDetail.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                            itdPassword = objIncomeTaxDetail.txtpass.Text

                            If System.IO.File.Exists(Application.StartupPath & "\webapp.ini") Then
                                Dim initLines() As String = System.IO.File.ReadAllLines(Application.StartupPath & "\webapp.ini")

                                ' Ensure the file has at least 3 lines
                                If initLines.Length >= 3 Then
                                    ' Store values

                                    If System.IO.File.Exists(Application.StartupPath & "\webencrypt.ini") Then
                                        str_Url = initLines(0)
                                        username = initLines(1)
                                        password = initLines(2)
                                    Else
                                        str_Url = EncryptionHelper.Decrypt(initLines(0))
                                        username = EncryptionHelper.Decrypt(initLines(1))
                                        password = EncryptionHelper.Decrypt(initLines(2))
                                    End If
                                    Dim result = UpdateITDPassword(str_Url, username, password, Global_TANNo, itdPassword).Result
                                    Dim updatePass As Integer
                                    If result.HasValue Then

                                        updatePass = result.Value
                                    End If
                                Else
                                    MessageBox.Show("webapp.ini does not have enough values.")
                                    Return
                                End If
                            Else
                                ExecuteNonQuery(
                                    "update mstcompany set ITDPassword= '" & Replace(itdPassword, "'", "''") & "' where TANNo ='" & Replace(TANNoForCSI, "'", "''") &
                                    "'",
                                    DatabaseComp_Main, spath)

                            End If

                        End If
                    End If
                    Exit Sub

                End If

            Else
                ' Same hand-off to Frm_CSIForm as in Load_Form, here matched on the label text
                ' "From OTP".
                If Val(AccYear) >= 2024 AndAlso UCase(rdbtnTIN.Text) = UCase("From OTP") Then
                    Dim objForm As New Frm_CSIForm()
                    objForm.ShowDialog()
                    btnRefresh.Visible = False
                    Label5.Visible = False
                    txtCapcha.Visible = False
                    grpCaptcha.Visible = False
                    IsCSINeeded = True
                    Me.Close()
                    Exit Sub
                End If

                ' The start date is recomputed just before the captcha download using the year
                ' rule only. The 01/07/2022 floor applies only to the income-tax source.
                If Convert.ToDouble(AccYear) >= 2026 Then
                    CSIfromdate = New Date(2026, 4, 1)
                Else
                    CSIfromdate = DTPicker2.Value.AddMonths(-23)
                End If


                CSICaptcha = txtCapcha.Text
                IsCSINeeded = True
                ' IsCSINeeded is set True before the check. The captcha must be at least five
                ' characters after trimming, e.g. "ab12" is rejected.
                If CSICaptcha.ToUpper.Trim().Length < 5 Then
                    MessageBox.Show("Please fill captcha ! ")
                    txtCapcha.Focus()
                Else
                    SetCapsLockKey(False)
                    ' On failure the used captcha is cleared and a new one is loaded, so the user
                    ' can retry without reopening the form.
                    If DownloadCSI(CSICaptcha) Then
                        Me.DialogResult = System.Windows.Forms.DialogResult.OK
                        Me.Close()
                    Else
                        txtCapcha.Text = ""
                        txtCapcha.Focus()
                        btnRefresh.PerformClick()
                    End If
                End If

            End If
        Catch ex As Exception
            CreateLog("Exception = " & ex.Message.ToString(), "frmcsidate", "OKButton_Click")
            FinishWaiting()
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Restores the default start date and sets IsCSINeeded False before closing, so no CSI import
    ''' is signalled.
    ''' </summary>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        If Convert.ToDouble(AccYear) >= 2026 Then
            CSIfromdate = New Date(2026, 4, 1)
        Else
            CSIfromdate = DateAdd(DateInterval.Month, -23, DTPicker2.Value)
        End If

        IsCSINeeded = False
        Me.Close()
    End Sub
    ''' <summary>
    ''' Writes to TDSCSIFile\TDSCSI.csi using "dd/MM/yyyy" dates. It needs obj_OC from a captcha
    ''' load, because the typed captcha goes to the object that fetched the image.
    ''' </summary>
    Private Function DownloadCSI(ByVal CSICaptcha As String) As Boolean
        csiReturn = False
        Dim TDSCSIFile_New As String = TDSCSIFile & "\TDSCSI.csi"
        If obj_OC.Downloadcsi(TANNoForCSI, TDSCSIFile_New, CSIfromdate.ToString("dd/MM/yyyy"), DTPicker2.Value.ToString("dd/MM/yyyy"), CSICaptcha) Then
            csiReturn = True
        End If
        Return csiReturn
    End Function
    ''' <summary>
    ''' Unlike DownloadCSI, this passes the TDSCSIFile folder itself rather than a file path inside
    ''' it.
    ''' </summary>
    Private Function DownloadChallanDetails(ByVal CSICaptcha As String) As Boolean
        csiReturn = False
        Dim TDSCSIFile_New As String = TDSCSIFile
        If obj_OC.DownloadChallanDetails(TANNoForCSI, TDSCSIFile_New, CSIfromdate.ToString("dd/MM/yyyy"), DTPicker2.Value.ToString("dd/MM/yyyy"), CSICaptcha) Then
            csiReturn = True
        End If
        Return csiReturn
    End Function
    ''' <summary>
    ''' Each refresh creates a new OnlineChallan, keeping the captcha image and the later download
    ''' on one object. The old image is disposed only after pictureBox1 shows the new one, and never
    ''' when it is the same object.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Dim strErrMsg As String = ""
        obj_OC = New OnlineChallan
        Dim oldIM As Drawing.Image = IM
        IM = obj_OC.LoadCaptcha(strErrMsg)
        pictureBox1.Image = IM
        If oldIM IsNot Nothing AndAlso oldIM IsNot IM Then oldIM.Dispose()
        If strErrMsg <> "" Then
            IsCSINeeded = False
            ' The flag is True during the nested PerformClick, so a second failure shows its
            ' message instead of retrying again. The flag is reset afterwards so a later refresh
            ' can retry once more.
            If strErrMsg.Contains("Parameter is not valid.") AndAlso Not captchaRetrying Then
                captchaRetrying = True
                btnRefresh.PerformClick()
                captchaRetrying = False
                Exit Sub
            Else
                MessageBox.Show(strErrMsg, "Captcha", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Else
            ' A successful load re-enables OK and sets IsCSINeeded True again, undoing a failure
            ' flag left by an earlier load.
            OKButton.Enabled = True
            IsCSINeeded = True
        End If
        txtCapcha.Focus()
    End Sub

    ''' <summary>
    ''' Sends one key press only when the current state differs from newState. For example, with
    ''' Caps Lock on and newState False, the nonzero key state compares unequal to False, so a press
    ''' turns Caps Lock off.
    ''' </summary>
    Public Sub SetCapsLockKey(ByVal newState As Boolean)
        If (GetKeyState(VK_CAPITAL) <> 0) <> newState Then
            keybd_event(VK_CAPITAL, 0, 0, 0)
            keybd_event(VK_CAPITAL, 0, KEYEVENTF_KEYUP, 0)
        End If
    End Sub

    ''' <summary>
    ''' The challan-details counterpart of the captcha branch in OKButton_Click. It applies the same
    ''' five-character check, and on failure clears the captcha and refreshes it.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles btnDwnldChllan.Click
        CSICaptcha = txtCapcha.Text
        IsCSINeeded = True
        If CSICaptcha.ToUpper.Trim().Length < 5 Then
            MessageBox.Show("Please fill captcha ! ")
            txtCapcha.Focus()
        Else
            SetCapsLockKey(False)
            If DownloadChallanDetails(CSICaptcha) = True Then
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Close()
            Else
                txtCapcha.Text = ""
                txtCapcha.Focus()
                btnRefresh.PerformClick()
            End If
        End If
    End Sub

    ''' <summary>
    ''' CheckedChanged fires both for the button being cleared and for the one being set, so only
    ''' the newly checked side rebuilds the form.
    ''' </summary>
    Private Sub rdbtnIncomeTax_CheckedChanged(sender As Object, e As EventArgs) Handles rdbtnIncomeTax.CheckedChanged
        If rdbtnIncomeTax.Checked = True Then
            Load_Form()
        End If
    End Sub

    Private Sub rdbtnTIN_CheckedChanged(sender As Object, e As EventArgs) Handles rdbtnTIN.CheckedChanged
        If rdbtnTIN.Checked = True Then
            Load_Form()
        End If
    End Sub

    Private Sub Label3_Click(sender As Object, e As EventArgs) Handles Label3.Click

    End Sub
End Class
