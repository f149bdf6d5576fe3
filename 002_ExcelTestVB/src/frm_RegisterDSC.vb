Imports System.Security.Cryptography.X509Certificates
Imports Newtonsoft.Json
Imports System.Security.Cryptography
Imports BrasatiaPostActivity
Imports System.Text
Imports System.Dynamic
Imports WatiN.Core.DialogHandlers
Imports ExtExpress
Imports System.IO
''' <summary>
''' Windows form that lists signing tokens and their certificates, then registers a DSC or signs
''' with it through the shared objPostActivity_IncomTax object. Load, btn_Refresh_Click and
''' RegisterDSC all parse profile JSON into the fields below, and btn_Register_Click reads those
''' fields to pick its path.
''' </summary>
Public Class frm_RegisterDSC
    ''' <summary>
    ''' Numeric form of the expiry date from GetDateToNumber. It stays 0 until a profile lookup
    ''' parses a date, and a missing dscExpDt is passed on as the string "0".
    ''' </summary>
    Dim DSCExpDate As Double = 0
    ''' <summary>
    ''' First, middle and last name joined with single spaces. FillCertificate matches certificate
    ''' subjects against it without regard to case. When it is empty, Contains("") is True, so every
    ''' certificate is marked Valid.
    ''' </summary>
    Dim DSCFullName As String = ""
    ''' <summary>
    ''' Set on Load from SearchOSDrivePath and passed to GetDataSet and ExecuteNonQuery on the local
    ''' company-table path of the refresh.
    ''' </summary>
    Private TdsFilePath As String
    ''' <summary>
    ''' Set by the caller before the form is shown. When True, Load relabels the button and
    ''' btn_Register_Click signs instead of only registering.
    ''' </summary>
    Public DSCSign As Boolean = False
    ''' <summary>
    ''' Signing only runs when this is non-empty; in sign mode with an empty id the click handler
    ''' exits without any call.
    ''' </summary>
    Public DSCId As String = ""
    ''' <summary>
    ''' Passed unchanged into SignDSCForJson as slot 9; IncomeTaxSecCode below goes into slot 10.
    ''' </summary>
    Public FilingType As String = ""
    Public IncomeTaxSecCode As String = ""
    ''' <summary>
    ''' True when the profile's dscFlag is exactly "Y", or after a successful registration whose
    ''' re-fetched profile carries an expiry date.
    ''' </summary>
    Private DSCRegister As Boolean = False
    ''' <summary>
    ''' Filled from contanctPanNo on Load, but replaced with Global_ResponsiblePAN just before
    ''' signing.
    ''' </summary>
    Dim UserPAN As String = ""

    ''' <summary>
    ''' Web-service URL and credentials, read from webapp.ini by btn_Refresh_Click and passed to
    ''' GetCompanyListIncomeTax or UpdateITDPassword.
    ''' </summary>
    Dim str_Url As String = ""
    Dim username As String = ""
    Dim password As String = ""



    ''' <summary>
    ''' Each token selection rebuilds the certificate list for that token. Empty text is skipped,
    ''' and any exception is dropped without a message.
    ''' </summary>
    Private Sub cmb_token_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_token.SelectedIndexChanged
        Try
            Dim tokenName = cmb_token.Text
            If cmb_token.Text <> "" Then
                LoadCertificates(tokenName)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Calls LoadCertificate with a four-slot array: slot 0 holds the token name, slots 1 and 2 are
    ''' then read as two JSON payloads and slot 3 as error text. The PostActivity object is created
    ''' here if no earlier step made it.
    ''' </summary>
    Private Function LoadCertificates(TockenName As String)
        Try
            If objPostActivity_IncomTax Is Nothing Then
                objPostActivity_IncomTax = New PostActivity("BrasaTiaUserControl", "IncomeTax.IncomeTaxNewSite", "TDS")
            End If

            Dim param1 As String = TockenName
            Dim param2 As String = ""
            Dim param3 As String = ""
            Dim param4 As String = ""

            Dim objParams As Object() = {param1, param2, param3, param4}
            objPostActivity_IncomTax.CallMethod("LoadCertificate", objParams)
            ' The array always has four slots, so the length test always passes. Non-blank text in
            ' slot 3 is shown and the list is left untouched; otherwise both payloads go to
            ' FillCertificate.
            If objParams.Length > 0 AndAlso objParams(3).ToString().Trim().Length > 0 Then
                MessageBox.Show(objParams(3).ToString().Trim() & "")
            Else
                FillCertificate(objParams(1).ToString(), objParams(2).ToString())
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' jsn must hold a "certificates" array whose entries carry "subject" and "commonName". jsn2 is
    ''' parsed and stored whole in cmb_certificate.Tag, and that Tag plus SelectedIndex are later
    ''' handed to RegisterDSC and SignDSCForJson. This works because list position i is certificate
    ''' i of the array.
    ''' </summary>
    Private Sub FillCertificate(jsn As String, jsn2 As String)
        Dim x509CertificateRoot As Object
        ' Clearing first means choosing another token replaces the list instead of appending to
        ' it.
        cmb_certificate.Items.Clear()
        cmb_certificate.Text = ""
        x509CertificateRoot = JsonConvert.DeserializeObject(jsn)
        cmb_certificate.Tag = JsonConvert.DeserializeObject(jsn2)
        Dim Certificate As Object = x509CertificateRoot("certificates")

        Dim store As X509Store = New X509Store(StoreLocation.CurrentUser)
        store.Open(OpenFlags.ReadOnly)

        Dim Sign = ComputeSha256Hash(Global_ResponsiblePAN)
        Try

            ' A bound DataSource would make Items.Add throw, so any binding is removed before the
            ' items are added.
            cmb_certificate.DataSource = Nothing
            For i As Integer = 0 To Certificate.Count - 1
                Dim Item As Object = Certificate(i)
                ' Every entry gets a " - Valid" or " - Invalid" suffix, which btn_Register_Click
                ' later tests. Example: DSCFullName "A B C" and a subject "CN=A B C, O=X" give
                ' "<commonName> - Valid". A subject without that substring gives "- Invalid".
                If Item("subject").ToString.ToLower.Contains(DSCFullName.ToLower) Then
                    cmb_certificate.Items.Add(Item("commonName").ToString & " - Valid")
                Else
                    cmb_certificate.Items.Add(Item("commonName").ToString & " - Invalid")
                End If
            Next

        Catch ex As Exception
            ' Errors are only logged, so the list may be left partly filled.
            CreateLog("", "", "Fill Certificate: " + ex.Message)
        Finally
            store.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Hashes the UTF-32 bytes of the input, four bytes per character. This gives a different
    ''' digest than UTF-8 would give for the same text.
    ''' </summary>
    Private Shared Function ComputeSha256Hash(rawData As String) As String
        ' Create a SHA256   
        Using sha256Hash As SHA256 = SHA256.Create()
            ' ComputeHash - returns byte array  
            Dim bytes As Byte() = sha256Hash.ComputeHash(Encoding.UTF32.GetBytes(rawData))

            ' Convert byte array to a string   
            Dim builder As New StringBuilder()
            ' Each byte becomes two lowercase hex digits, for example 10 becomes "0a". The result
            ' is therefore always 64 characters.
            For i As Integer = 0 To bytes.Length - 1
                builder.Append(bytes(i).ToString("x2"))
            Next
            Return builder.ToString()
        End Using
    End Function

    ''' <summary>
    ''' Calls LoadTocken_DSC with {param1, param3, IMEI, Global_TANNo}. Afterwards slot 0 is read as
    ''' token-list JSON, slot 1 as profile JSON and slot 2 as error text. The PostActivity object is
    ''' not created here, so if no earlier step made it, the call throws and the outer Catch only
    ''' logs it.
    ''' </summary>
    Private Sub frm_RegisterDSC_Load(sender As Object, e As EventArgs) Handles Me.Load
        lbl_name.Text = Global_CompanyName
        lbl_pan.Text = Global_ResponsiblePAN
        TdsFilePath = SearchOSDrivePath()
        Try
            Dim IMEI As String = ""
            Dim param1 As String = ""
            Dim param3 As String = ""
            If DSCSign = True Then
                Label4.Text = "Sign DSC"
                btn_Register.Text = "Sign DSC"
            End If
            Dim objParams2 As Object() = {param1, param3, IMEI, Global_TANNo}
            objPostActivity_IncomTax.CallMethod("LoadTocken_DSC", objParams2)

            If objParams2.Length > 0 AndAlso objParams2(2).ToString().Trim().Length > 0 Then
                MessageBox.Show(objParams2(2).ToString().Trim() & "")
            Else
                If objParams2.Length > 0 AndAlso objParams2(1).ToString().Trim().Length > 0 Then
                    ' The profile is read late-bound through ExpandoObject. A member that is
                    ' absent throws instead of returning Nothing, which is why each field read has
                    ' its own Try.
                    Dim Daat As Object = JsonConvert.DeserializeObject(Of ExpandoObject)(objParams2(1))
                    Dim DSCDate As String = ""

                    Try
                        If Daat.dscExpDt Is Nothing Then
                            DSCDate = "0"
                        Else
                            Dim oDate As String = Daat.dscExpDt
                            ' dscExpDt is read as eight digits: year in characters 1 to 4, month
                            ' in 5 to 6, day in 7 to 8. A shorter or non-numeric value throws
                            ' here, leaving DSCDate empty and DSCExpDate unchanged.
                            Dim yy As Integer = oDate.Substring(0, 4)
                            Dim mm As Integer = oDate.Substring(4, 2)
                            Dim dd As Integer = oDate.Substring(6, 2)
                            Dim expiredt As DateTime = New DateTime(yy, mm, dd)

                            DSCDate = expiredt.ToString("yyyy-MM-dd")

                        End If

                        ' A missing expiry date is converted from the string "0".
                        DSCExpDate = GetDateToNumber(DSCDate)
                    Catch ex As Exception

                    End Try
                    Dim str As String = ""
                    Try

                        Dim firstname As String = ""
                        Dim middlename As String = ""
                        Dim lastname As String = ""

                        Try
                            ' First and middle names get a trailing space only when non-empty, so
                            ' first "A", middle "" and last "B" join to "A B".
                            firstname = IIf(NullCheckString(Daat.contactFirstName).ToString = "", "", NullCheckString(Daat.contactFirstName).ToString & " ")
                        Catch ex As Exception
                        End Try

                        Try
                            middlename = IIf(NullCheckString(Daat.contactMiddleName).ToString = "", "", NullCheckString(Daat.contactMiddleName).ToString & " ")
                        Catch ex As Exception
                        End Try

                        Try
                            lastname = NullCheckString(Daat.contactLastName).ToString
                        Catch ex As Exception
                        End Try

                        Try
                            ' contanctPanNo is the key read from this profile, spelled as written.
                            UserPAN = NullCheckString(Daat.contanctPanNo).ToString
                        Catch ex As Exception
                        End Try
                        Try
                            ' Only an exact, case-sensitive "Y" counts as registered.
                            DSCRegister = IIf(NullCheckString(Daat.dscFlag).ToString = "Y", True, False)

                        Catch ex As Exception
                        End Try
                        DSCFullName = firstname & middlename & lastname
                        ' The expiry-date line is appended only when dscFlag is "Y".
                        str = "Name  : " & NullCheckString(DSCFullName).ToString & Environment.NewLine &
                            "Email Id  : " & NullCheckString(Daat.priEmailId).ToString & Environment.NewLine &
                            "Mobile Number : " & NullCheckString(Daat.priMobileNum).ToString & Environment.NewLine &
                            "Is DSC Registered : " & IIf(NullCheckString(Daat.dscFlag).ToString = "Y", "Yes", "No") & IIf(NullCheckString(Daat.dscFlag).ToString = "Y", Environment.NewLine & "DSC Expiry Date : " & DSCDate, "")

                    Catch ex As Exception
                    End Try

                    ' If building the summary failed, the label is cleared to the empty string.
                    Label7.Text = str

                End If

                ' The token list is filled whenever no error came back, even if the profile slot
                ' was empty.
                FillTokens(objParams2(0).ToString())
            End If
        Catch ex As Exception
            CreateLog("Exception = " & ex.Message, Name, "Load")
        End Try
    End Sub

    ''' <summary>
    ''' Drops the last entry of tokenList before binding. An empty list makes RemoveAt(-1) throw,
    ''' and the caller's Catch handles it. A single-entry list becomes empty, so the combo box is
    ''' left unbound and no certificates are loaded.
    ''' </summary>
    Private Function FillTokens(jsn As String)

        Dim x509CertificateRoot As TokenRoot
        x509CertificateRoot = JsonConvert.DeserializeObject(Of TokenRoot)(jsn)
        Dim Tockan As List(Of String) = x509CertificateRoot.tokenList
        Tockan.RemoveAt(Tockan.Count - 1)

        If Tockan.Count > 0 Then
            cmb_token.DataSource = Tockan
        End If
    End Function

    ''' <summary>
    ''' Checks run in a fixed order: token, certificate, the Invalid suffix, then password. The
    ''' first failing check focuses its control and stops.
    ''' </summary>
    Private Sub btn_Register_Click(sender As Object, e As EventArgs) Handles btn_Register.Click


        Try
            If cmb_token.Text = "" Then
                MessageBox.Show("Please Load Token First.", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Error)
                cmb_token.Focus()
                Exit Sub
            End If

            If cmb_certificate.Text = "" Then
                MessageBox.Show("Please Select Certificate First.", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Error)
                cmb_certificate.Focus()
                Exit Sub
            End If

            ' Relies on the suffix FillCertificate appended to each entry.
            If cmb_certificate.Text.Contains("Invalid") Then
                MessageBox.Show("Please Select Valid Certificate.", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Error)
                cmb_certificate.Focus()
                Exit Sub
            End If


            If txt_tokenkey.Text = "" Then
                MessageBox.Show("Please Select Token Password First.", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Error)
                txt_tokenkey.Focus()
                Exit Sub
            End If

            Dim IMEI As String = ""

            If Not objPostActivity_IncomTax Is Nothing Then
            Else
                objPostActivity_IncomTax = New PostActivity("BrasaTiaUserControl", "IncomeTax.IncomeTaxNewSite", "TDS")
            End If

            ' In sign mode with no registration, the user may register first. Signing continues
            ' only if RegisterDSC set DSCRegister.
            If DSCSign = True AndAlso Not DSCRegister Then
                If MsgBox("Your DSC has not registered yet. Do You Want to Register DSC first ?", vbInformation + vbYesNo, "Web-e-TDS") = vbNo Then
                    Exit Sub
                End If
                Call RegisterDSC()
                If Not DSCRegister Then
                    Exit Sub
                End If
            End If
            ' Both operands are Boolean, so the non-short-circuit And gives the same result as
            ' AndAlso.
            If DSCSign = True And DSCRegister = True Then
                Dim Digitalsign As String = ""
                Dim SigningDate As String = ""
                Dim ReturnPeriod As String = ""
                Dim ChallanId As String = ""
                If DSCId.Length > 0 Then
                    UserPAN = Global_ResponsiblePAN
                    ' Sixteen slots, with the Tag payload in slot 2 and the list index in slot 3.
                    ' The year passed is Global_FYear + 1 as text. Slot 15 starts as the empty
                    ' IMEI and is read back as the error message on failure.
                    Dim objParamsjson As Object() = {cmb_token.Text, txt_tokenkey.Text, cmb_certificate.Tag,
                                                     cmb_certificate.SelectedIndex, Global_ResponsiblePAN, DSCFullName, DSCId, Digitalsign, SigningDate, FilingType, IncomeTaxSecCode, ReturnPeriod, UserPAN, (Global_FYear + 1).ToString(), ChallanId, IMEI}
                    Try
                        Dim result = objPostActivity_IncomTax.CallMethod("SignDSCForJson", objParamsjson)
                        ' The late-bound return value is used directly as a Boolean success flag.
                        If result Then
                            MessageBox.Show("Data Uploaded sucessfully.")
                        Else
                            If objParamsjson(15).ToString.Length > 0 Then
                                MessageBox.Show(objParamsjson(15).ToString, "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Else
                                MessageBox.Show("Some error found in json Upload.")
                            End If
                        End If
                        Exit Sub
                    Catch ex As Exception
                        MessageBox.Show("Some error found in json Upload.")
                        Exit Sub
                    End Try
                End If
                Exit Sub
            End If
            ' Outside sign mode, the click only registers.
            Call RegisterDSC()
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Calls RegisterDSC with seven slots; slot 6 starts empty and is read back as response JSON.
    ''' Success means registeredDataResponse "success" plus a non-blank txnId. That case re-fetches
    ''' the profile to refresh the label and DSCRegister; otherwise ERROR messages are shown.
    ''' </summary>
    Private Sub RegisterDSC()
        Try
            Dim errors As New List(Of String)
            Dim json As String = ""
            If Not objPostActivity_IncomTax Is Nothing Then
            Else
                objPostActivity_IncomTax = New PostActivity("BrasaTiaUserControl", "IncomeTax.IncomeTaxNewSite", "TDS")
            End If

            Dim objParams1 As Object() = {cmb_token.Text, txt_tokenkey.Text, cmb_certificate.Tag, cmb_certificate.SelectedIndex, Global_ResponsiblePAN, DSCFullName, json}
            objPostActivity_IncomTax.CallMethod("RegisterDSC", objParams1)
            json = objParams1(6).ToString()

            ' An empty response shows nothing at all.
            If objParams1(6).ToString.Length > 0 Then
                Try
                    Dim objRegisterDSCRoot As RegisterDSCRoot
                    objRegisterDSCRoot = JsonConvert.DeserializeObject(Of RegisterDSCRoot)(json)
                    If objRegisterDSCRoot.registeredDataResponse = "success" AndAlso objRegisterDSCRoot.txnId.ToString().Trim().Length > 0 Then
                        MessageBox.Show("DSC Sucessfully Registered.", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Try

                            Dim param1 As String = ""
                            Dim param2 As String = ""
                            Dim param3 As String = ""

                            ' Here the profile is read with the firstName, middleName and lastName
                            ' keys, not the contact-prefixed keys used on Load.
                            Dim objParams2 As Object() = {param1, param2, param3, Global_TANNo}
                            objPostActivity_IncomTax.CallMethod("LoadTocken_DSC", objParams2)

                            If objParams2.Length > 0 AndAlso objParams2(2).ToString().Trim().Length > 0 Then
                                MessageBox.Show(objParams2(2).ToString().Trim() & "")
                            ElseIf objParams2.Length > 0 AndAlso objParams2(1).ToString().Trim().Length > 0 Then
                                Dim Daat As Object = JsonConvert.DeserializeObject(Of ExpandoObject)(objParams2(1))
                                Dim DSCDate As String = ""

                                Try
                                    If Daat.dscExpDt Is Nothing Then
                                        DSCDate = "0"
                                    Else
                                        Dim oDate As String = Daat.dscExpDt
                                        Dim yy As Integer = oDate.Substring(0, 4)
                                        Dim mm As Integer = oDate.Substring(4, 2)
                                        Dim dd As Integer = oDate.Substring(6, 2)
                                        Dim expiredt As DateTime = New DateTime(yy, mm, dd)

                                        DSCDate = expiredt.ToString("yyyy-MM-dd")

                                    End If
                                    DSCExpDate = GetDateToNumber(DSCDate)
                                    ' Only a real date string sets the flag, because "0" or "" are
                                    ' at most one character. If the re-fetch fails or has no date,
                                    ' DSCRegister stays as it was, and the signing path stops at
                                    ' its second check.
                                    If DSCDate.Length > 1 Then
                                        DSCRegister = True
                                    End If
                                Catch ex As Exception

                                End Try
                                Dim str As String = ""
                                Try
                                    Dim firstname As String = ""
                                    Dim middlename As String = ""
                                    Dim lastname As String = ""
                                    Try
                                        firstname = IIf(NullCheckString(Daat.firstName).ToString = "", "", NullCheckString(Daat.firstName).ToString & " ")
                                    Catch ex As Exception
                                    End Try

                                    Try
                                        middlename = IIf(NullCheckString(Daat.middleName).ToString = "", "", NullCheckString(Daat.middleName).ToString & " ")
                                    Catch ex As Exception
                                    End Try

                                    Try
                                        lastname = NullCheckString(Daat.lastName).ToString
                                    Catch ex As Exception
                                    End Try
                                    ' The new name only affects Valid/Invalid marks the next time
                                    ' certificates are loaded.
                                    DSCFullName = firstname & middlename & lastname

                                    str = "Name  : " & NullCheckString(DSCFullName).ToString & Environment.NewLine &
                                        "Email Id  : " & NullCheckString(Daat.priEmailId).ToString & Environment.NewLine &
                                         "Mobile Number : " & NullCheckString(Daat.priMobileNum).ToString & Environment.NewLine &
                                         "Is DSC Registered : " & IIf(NullCheckString(Daat.dscFlag).ToString = "Y", "Yes", "No") & IIf(NullCheckString(Daat.dscFlag).ToString = "Y", Environment.NewLine & "DSC Expiry Date : " & DSCDate, "")
                                Catch ex As Exception
                                End Try

                                Label7.Text = str
                            End If
                        Catch ex As Exception

                        End Try
                        ' Exiting here skips the error collection below.
                        Exit Sub
                    End If
                    ' If messages is Nothing, For Each throws and the outer Catch shows the raw
                    ' JSON.
                    For Each msg As Message In objRegisterDSCRoot.messages
                        If msg.type = "ERROR" Then
                            errors.Add(msg.desc)
                        End If
                    Next
                    ' With no ERROR entries, the raw response JSON is shown as the error.
                    If errors.Count <= 0 Then
                        If objParams1(6).ToString.Length > 0 Then
                            MessageBox.Show(objParams1(6).ToString, "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If
                    Else
                        MessageBox.Show(String.Join(Environment.NewLine, errors), "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                Catch ex As Exception
                    If objParams1(6).ToString.Length > 0 Then
                        MessageBox.Show(objParams1(6).ToString, "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                End Try
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub

    ''' <summary>
    ''' Gets the login password either through the web service, when webapp.ini exists, or from the
    ''' local mstcompany table, and asks for it if blank. It then signs in and reloads the profile
    ''' and tokens as Load does.
    ''' </summary>
    Private Sub btn_Refresh_Click(sender As Object, e As EventArgs) Handles btn_Refresh.Click
        Me.lbl_name.Text = Global_CompanyName
        Me.lbl_pan.Text = Global_ResponsiblePAN
        Dim waitForm As New frm_wait
        waitForm.Show("")
        Try
            Dim ds As New DataSet
            Dim loginId As String = ""
            Dim loginPassword As String = ""

            ' webapp.ini must hold the URL, user name and password on its first three lines. If
            ' webencrypt.ini exists they are used as written; otherwise each is passed through
            ' EncryptionHelper.Decrypt.
            If File.Exists(Application.StartupPath & "\webapp.ini") Then
                ' Read webapp.ini file
                Dim lines As String() = System.IO.File.ReadAllLines(Application.StartupPath & "\webapp.ini")
                If lines.Length >= 3 Then
                    ' Check if webencrypt.ini exists to decide whether to decrypt
                    If File.Exists(Application.StartupPath & "\webencrypt.ini") Then
                        ' If webencrypt.ini exists, do not decrypt
                        str_Url = lines(0)
                        username = lines(1)
                        password = lines(2)
                    Else
                        ' If webencrypt.ini does not exist, decrypt values
                        str_Url = EncryptionHelper.Decrypt(lines(0))
                        username = EncryptionHelper.Decrypt(lines(1))
                        password = EncryptionHelper.Decrypt(lines(2))
                    End If
                    CreateLog("Start 1", Name, "BtnImportDeductor_Click")
                    ' .Result blocks the UI thread until the async call finishes.
                    Dim dataTable = GetCompanyListIncomeTax(str_Url, username, password, Global_TAN).Result
                    ds.Tables.Add(dataTable)
                Else
                    MessageBox.Show("webapp.ini does not have enough values.")
                    waitForm.Close()
                    Exit Sub
                End If
            Else
                ' Quotes in the TAN are doubled before it is built into the SQL text.
                ds = GetDataSet("Select ITDPassword,TANNo from mstcompany where TANNo ='" & Replace(Global_TANNo, "'", "''") & "'", DatabaseComp_Main, TdsFilePath)
            End If
            If ds.Tables(0).Rows.Count > 0 Then

                ' Column 0 is taken as the password, matching the column order of the local query.
                ' A cancelled dialog leaves loginId and loginPassword empty, and sign-in is still
                ' attempted.
                If Len(ds.Tables(0).Rows(0).Item(0).ToString.Trim) = 0 Then
                    MsgBox("Please Enter ITD Login Password", vbInformation)
                    Dim itpass As New frm_ITLoginDetail
                    itpass.txtUserid.Text = Global_TANNo
                    If itpass.ShowDialog = DialogResult.OK Then
                        loginId = Global_TANNo
                        loginPassword = itpass.txtpass.Text
                        If File.Exists(Application.StartupPath & "\webapp.ini") Then
                            ' Read webapp.ini file
                            Dim lines As String() = System.IO.File.ReadAllLines(Application.StartupPath & "\webapp.ini")
                            If lines.Length >= 3 Then
                                ' Check if webencrypt.ini exists to decide whether to decrypt
                                If File.Exists(Application.StartupPath & "\webencrypt.ini") Then
                                    ' If webencrypt.ini exists, do not decrypt
                                    str_Url = lines(0)
                                    username = lines(1)
                                    password = lines(2)
                                Else
                                    ' If webencrypt.ini does not exist, decrypt values
                                    str_Url = EncryptionHelper.Decrypt(lines(0))
                                    username = EncryptionHelper.Decrypt(lines(1))
                                    password = EncryptionHelper.Decrypt(lines(2))
                                End If
                            Else
                                MessageBox.Show("webapp.ini does not have enough values.")
                                waitForm.Close()
                                Exit Sub
                            End If
                            ' On the web path the entered password is saved with
                            ' UpdateITDPassword; on the local path below it is written to
                            ' mstcompany.
                            Dim responseTask1 = UpdateITDPassword(str_Url, username, password, Global_TANNo, loginPassword).Result
                            If responseTask1.HasValue Then
                                Dim abc = responseTask1.Value
                            End If
                        Else
                            ExecuteNonQuery("update mstcompany set ITDPassword= '" & Replace(loginPassword, "'", "''") & "' where TANNo ='" & Replace(Global_TANNo, "'", "''") & "'", DatabaseComp_Main, TdsFilePath)
                        End If
                    End If
                Else
                    ' Appending "" turns a DBNull column into an empty string.
                    loginId = ds.Tables(0).Rows(0).Item("TANNo") & ""
                    loginPassword = ds.Tables(0).Rows(0).Item("ITDPassword") & ""
                End If
            End If
            Dim IMEI As String = ""
            Dim OtpMbl As String = ""
            Dim OtpRes As String = ""
            If Not objPostActivity_IncomTax Is Nothing Then
            Else
                objPostActivity_IncomTax = New PostActivity("BrasaTiaUserControl", "IncomeTax.IncomeTaxNewSite", "TDS")
            End If
            Dim SessID As String = ""
            ' SignIn takes the id, the password, two empty slots and the session-id slot.
            Dim objParams As Object() = {loginId, loginPassword, "", "", SessID}
            Dim resultSignin = objPostActivity_IncomTax.CallMethod("SignIn", objParams)

            If resultSignin Then
                ' This call passes three slots with no TAN, unlike the four-slot call on Load; the
                ' slots are read the same way.
                Dim objParams2 As Object() = {OtpMbl, OtpRes, IMEI}
                objPostActivity_IncomTax.CallMethod("LoadTocken_DSC", objParams2)
                If objParams2.Length > 0 AndAlso objParams2(2).ToString().Trim().Length > 0 Then
                    MessageBox.Show(objParams2(2).ToString().Trim() & "")
                Else
                    If objParams2.Length > 0 AndAlso objParams2(1).ToString().Trim().Length > 0 Then
                        Dim Daat As Object = JsonConvert.DeserializeObject(Of ExpandoObject)(objParams2(1))
                        Dim DSCDate As String = ""

                        Try
                            If Daat.dscExpDt Is Nothing Then
                                DSCDate = "0"
                            Else
                                Dim oDate As String = Daat.dscExpDt
                                Dim yy As Integer = oDate.Substring(0, 4)
                                Dim mm As Integer = oDate.Substring(4, 2)
                                Dim dd As Integer = oDate.Substring(6, 2)
                                Dim expiredt As DateTime = New DateTime(yy, mm, dd)

                                DSCDate = expiredt.ToString("yyyy-MM-dd")

                            End If

                            DSCExpDate = GetDateToNumber(DSCDate)
                        Catch ex As Exception

                        End Try
                        Dim str As String = ""
                        Try

                            Dim firstname As String = ""
                            Dim middlename As String = ""
                            Dim lastname As String = ""

                            Try
                                firstname = IIf(NullCheckString(Daat.firstName).ToString = "", "", NullCheckString(Daat.firstName).ToString & " ")
                            Catch ex As Exception
                            End Try

                            Try
                                middlename = IIf(NullCheckString(Daat.middleName).ToString = "", "", NullCheckString(Daat.middleName).ToString & " ")
                            Catch ex As Exception
                            End Try

                            Try
                                lastname = NullCheckString(Daat.lastName).ToString
                            Catch ex As Exception
                            End Try


                            DSCFullName = firstname & middlename & lastname

                            str = "Name  : " & NullCheckString(DSCFullName).ToString & Environment.NewLine &
                                    "Email Id  : " & NullCheckString(Daat.priEmailId).ToString & Environment.NewLine &
                                    "Mobile Number : " & NullCheckString(Daat.priMobileNum).ToString & Environment.NewLine &
                                    "Is DSC Registered : " & IIf(NullCheckString(Daat.dscFlag).ToString = "Y", "Yes", "No") & IIf(NullCheckString(Daat.dscFlag).ToString = "Y", Environment.NewLine & "DSC Expiry Date : " & DSCDate, "")

                        Catch ex As Exception
                        End Try

                        Label7.Text = str
                    End If
                    FillTokens(objParams2(0).ToString())
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' Sitting outside the Try, this closes the wait form after caught exceptions too; the
        ' early exits close it themselves.
        waitForm.Close()
    End Sub

    Private Sub chk_Password_CheckedChanged(sender As Object, e As EventArgs) Handles chk_Password.CheckedChanged
        If chk_Password.Checked = True Then
            ' vbNullChar turns masking off so the token password shows as typed; "*" masks it
            ' again.
            txt_tokenkey.PasswordChar = vbNullChar
        Else
            txt_tokenkey.PasswordChar = "*"
        End If


    End Sub

End Class
