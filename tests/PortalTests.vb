Imports ExcelTestVB

' The portal jobs against the PostActivity stand-in, which plays the portal from tests/data/portal
' (TAN MUMS12345A, IT password Itd@2025: one company, two challans, one certificate).
<Settled>
Public Class PortalTests
    Private Const Tan As String = "MUMS12345A"

    Public Sub New()
        Environment.SetEnvironmentVariable("PORTAL_DATA", MainProgramTests.Sample("portal"))
    End Sub

    ' Import Deductor, then Frm_LoginCombo's "Import from IT Dept Portal" with the portal's login.
    Private Shared Sub ImportDeductor(main As Frm_ExcelUtility, answers As Dialogs)
        answers.Answer("Frm_LoginCombo", Sub(f) DatabaseTests.Find(Of Button)(f, "BtnImportfromITPortal").PerformClick())
        answers.Answer("frm_ITLoginDetail", Sub(f)
                                                DatabaseTests.Find(Of TextBox)(f, "txtUserid").Text = Tan
                                                DatabaseTests.Find(Of TextBox)(f, "txtpass").Text = "Itd@2025"
                                                DatabaseTests.Find(Of Button)(f, "btnOK").PerformClick()
                                            End Sub)
        MainFormTests.Click(main, "BtnImportDeductor_Click")
    End Sub

    ' Frm_LoginCombo's "Import from IT Dept Portal": the login the user gives goes to GetUserDetails, and
    ' FillDeductor fills the Deductor sheet of the open workbook and stores the company in mstCompany.
    <Fact>
    Public Sub ImportsTheDeductorFromTheItPortal()
        Using install As New HostInstall()
            Dim main As Frm_ExcelUtility = MainProgramTests.Open("Regular26Q.xlsm", "26Q")
            Using answers As New Dialogs()
                ImportDeductor(main, answers)
                Assert.Equal({"File Imported Successfully."}, answers.Messages)
            End Using
            Assert.Equal({Tan, "SUNRISE TEXTILES PRIVATE LIMITED", "RAVI MEHTA", "ABCPM1234K"},
                         {MdlMain.sheetDeductor.Cells(0, 1), MdlMain.sheetDeductor.Cells(2, 1), MdlMain.sheetDeductor.Cells(16, 1), MdlMain.sheetDeductor.Cells(16, 2)}.Select(Function(c) c.DisplayText))
            Assert.Equal({"SUNRISE TEXTILES PRIVATE LIMITED MUMS12345A AAACS1234F RAVI MEHTA ABCPM1234K Itd@2025"},
                         install.Rows("SELECT OrgName, TANNo, PANNo, RespName, ResPan, ITDPassword FROM mstCompany"))
            MdlMain.Obj_Frm_ExcelUtility.Dispose()
            main.Dispose()
        End Using
    End Sub

    ' A web install whose webapp.ini lacks its lines: the import stops with the message, and the
    ' workbook FillDeductor held back from drawing draws again.
    <Fact>
    Public Sub AShortWebAccountFileStopsTheImportAndTheSheetDrawsAgain()
        Dim file As String = Path.Combine(Application.StartupPath, "webapp.ini")
        IO.File.WriteAllLines(file, {"https://webapp.example/"})
        Try
            Dim main As Frm_ExcelUtility = MainProgramTests.Open("Regular26Q.xlsm", "26Q")
            Using answers As New Dialogs()
                ImportDeductor(main, answers)
                Assert.Equal("webapp.ini does not have enough values.", answers.Messages.Last())
            End Using
            Assert.Equal(0, MdlMain.workbook.GetType().GetField("UpdateLevel", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(MdlMain.workbook))
            MdlMain.Obj_Frm_ExcelUtility.Dispose()
            main.Dispose()
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    ' In a single-user install the second and third address lines FillDeductor takes from the
    ' portal are cut to whole words within 50 characters, and the words the second leaves over go
    ' in front of the third.
    <Fact>
    Public Sub AddressWordsPastFiftyCharactersGoInFrontOfTheNextLine()
        Dim main As Frm_ExcelUtility = MainProgramTests.Open("Regular26Q.xlsm", "26Q")
        Dim rest As String = ""
        Assert.Equal("BLOCK A WING 2 SUNRISE INDUSTRIAL ESTATE NEAR THE", main.Limit50TextLength("BLOCK A WING 2 SUNRISE INDUSTRIAL ESTATE NEAR THE OLD RAILWAY GOODS YARD", rest))
        Assert.Equal("OLD RAILWAY GOODS YARD ANDHERI EAST", main.Limit50TextLength("ANDHERI EAST", rest))
        main.Dispose()
    End Sub

    ' Import Challan from ITD on a fresh start (no year yet): with the ITD password stored for the
    ' sheet's TAN, the portal's challans of the year are stored in DowloadedChallan and listed; the
    ' one ticked goes by SendChallan below the last challan of the Challan Details sheet.
    <Fact>
    Public Sub ImportsTheChallansFromTheItPortal()
        Using install As New HostInstall()
            install.AddPortalCompany(Tan)
            Dim main As Frm_ExcelUtility = MainProgramTests.Open("Regular26Q.xlsm", "26Q")
            MdlMain.sheetDeductor.Cells(0, 1).SetValue(Tan)
            mdlregistrationcheck.Global_FYear = 0
            Dim last As Integer = 3
            While MdlMain.sheetChallan.Cells(last, 0).DisplayText.Trim <> ""
                last += 1
            End While
            Dim listed As New List(Of String)
            Using answers As New Dialogs()
                answers.Answer("Frm_ChallanDetails", Sub(f)
                                                         Dim grid = DatabaseTests.Find(Of DataGridView)(f, "dgvChallanList")
                                                         listed.AddRange(grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join(" ", {6, 8, 9, 10, 11}.Select(Function(c) r.Cells(c).Value))))
                                                         grid.Rows(0).Cells(0).Value = True
                                                         DatabaseTests.Find(Of Button)(f, "btnSelectChallan").PerformClick()
                                                     End Sub)
                MainFormTests.Click(main, "BtnImportChallanfromITPortal_Click")
                Assert.Empty(answers.Messages)
            End Using
            Assert.Equal({"07-May-2025 194C 0510308 00123 15000", "06-Jun-2025 194J 6390009 00456 27500"}, listed)
            Assert.Equal({"MUMS12345A 2025-26 05103080705202500123 20250507 510308 123 15000", "MUMS12345A 2025-26 63900090606202500456 20250606 6390009 456 27500"},
                         install.Rows("SELECT Tanno, FinancialYear, cin, DateofPayment, BSRcode, ChallanNumber, Amount FROM DowloadedChallan ORDER BY DateofPayment"))
            Assert.Equal({"194C", "15000", "0510308", "07/05/2025", "00123", ""},
                         {1, 2, 10, 11, 13}.Select(Function(c) MdlMain.sheetChallan.Cells(last, c).DisplayText).Append(MdlMain.sheetChallan.Cells(last + 1, 0).DisplayText))
            main.Dispose()
        End Using
    End Sub

    ' Frm_ChallanDetails's "Update Unconsumed Challan" (btn_update) while not signed in to TRACES:
    ' frm_DepartmentLogin signs in with the TRACES login stored for the TAN and the captcha typed,
    ' and Get_UnconsumedChallanDetail's balances are written to DowloadedChallan.UnconsumedAmt. The
    ' sign-in checks no certificates, though the verified workbook has an entry at the lower rate.
    ' The button shows only with the premium setting, which is not to be had: its handler is called.
    <Fact>
    Public Sub UpdatesTheUnconsumedBalancesFromTraces()
        Using install As New HostInstall()
            install.Execute("INSERT INTO TANRegistration (strUserName, strPassword, tanregno) VALUES (@p0, 'Traces@2025', @p0)", Tan)
            install.Execute("INSERT INTO DowloadedChallan (SerialNo, Tanno, FinancialYear, cin, DateofPayment, BSRcode, ChallanNumber, Amount, UnconsumedAmt) VALUES " &
                            "(1, @p0, '2025-26', '05103080705202500123', 20250507, 510308, 123, 15000, 15000), (2, @p0, '2025-26', '63900090606202500456', 20250606, 6390009, 456, 27500, 27500)", Tan)
            Dim main As Frm_ExcelUtility = MainProgramTests.Open("Regular26Q.xlsm", "26Q")
            main.VerifyData_Brasatia_ETDS()
            MdlMain.DT_DeducteeDetails.Rows(0)("ReasonForNonDeduction") = "A"
            MdlMain.sheetDeductor.Cells(0, 1).SetValue(Tan)
            ' A refused sign-in leaves the process signed out of TRACES.
            Dim signOut As New BrasatiaPostActivity.PostActivity("BrasaTiaUserControl", "testRequest.TracesNewSite", "TDS")
            signOut.CallMethod("SignIn", {Tan, "", "", ""})
            Using answers As New Dialogs()
                answers.Answer("Frm_ChallanDetails", Sub(f)
                                                         MainFormTests.Click(f, "btn_update_Click")
                                                         f.Close()
                                                     End Sub)
                answers.Answer("frm_DepartmentLogin", Sub(f)
                                                          DatabaseTests.Find(Of TextBox)(f, "txtCaptcha").Text = "K7QX2M"
                                                          DatabaseTests.Find(Of Button)(f, "btnProceed").PerformClick()
                                                      End Sub)
                MainFormTests.Click(main, "BtnImportChallanfromITPortal_Click")
                Assert.Empty(answers.Messages)
            End Using
            Assert.Equal({"123 2500", "456 0"}, install.Rows("SELECT ChallanNumber, UnconsumedAmt FROM DowloadedChallan ORDER BY ChallanNumber"))
            main.Dispose()
        End Using
    End Sub

    ' FrmReceiptno's "Get ReceiptNo." as generation shows it after verifying the return (behind the
    ' licence check, so with the year and database mode it leaves): the ITD password stored for the TAN
    ' signs in, getITR_ViewDataset lists the statements filed, and Proceed writes the receipt of the
    ' quarter before into the Deductor rows.
    <Fact>
    Public Sub GetsTheEarlierReceiptNumberFromTheItPortal()
        Using install As New HostInstall()
            install.AddPortalCompany(Tan)
            Dim main As Frm_ExcelUtility = MainProgramTests.Open("Regular26Q.xlsm", "26Q")
            MdlMain.sheetDeductor.Cells(0, 1).SetValue(Tan)
            main.VerifyData_Brasatia_ETDS()
            mdlregistrationcheck.Global_FYear = 2025
            mdlregistrationcheck.Glb_TDSType = mdlregistrationcheck.MultiuserRegCheck(MdlMain.SearchOSDrivePath())
            mdlData.DatabaseComp_Main = "TDSMain"
            Using answers As New Dialogs(), receipt As New FrmReceiptno()
                answers.Answer("FrmReceiptno", Sub(f)
                                                   DatabaseTests.Find(Of Button)(f, "btnReceiptNo").PerformClick()
                                                   DatabaseTests.Find(Of Button)(f, "BtnProceed").PerformClick()
                                               End Sub)
                receipt.ShowDialog()
                Assert.Empty(answers.Messages)
            End Using
            Assert.Equal({"Yes", "123456789012345"}, {47, 48}.Select(Function(r) MdlMain.sheetDeductor.Cells(r, 1).DisplayText))
            main.Dispose()
        End Using
    End Sub

    ' Choosing "No" (no statement filed earlier) and then not confirming it puts the option back at
    ' "Yes" and leaves the 27Q workbook's earlier receipt number in the cell that is read for it.
    <Fact>
    Public Sub NotConfirmingNoKeepsTheEarlierReceiptNumber()
        Dim main As Frm_ExcelUtility = MainProgramTests.Open("Regular27Q.xlsm", "27Q")
        MdlMain.sheetDeductor.Cells(48, 1).SetValue("123456789012345")
        Using answers As New Dialogs(), receipt As New FrmReceiptno()
            answers.MessageAnswer = DialogResult.No
            answers.Answer("FrmReceiptno", Sub(f)
                                               DatabaseTests.Find(Of RadioButton)(f, "OptNo").PerformClick()
                                               DatabaseTests.Find(Of Button)(f, "BtnProceed").PerformClick()
                                               f.Close()
                                           End Sub)
            receipt.ShowDialog()
        End Using
        Assert.Equal({"Yes", "123456789012345"}, {47, 48}.Select(Function(r) MdlMain.sheetDeductor.Cells(r, 1).DisplayText))
        main.Dispose()
    End Sub

    ' frm_RegisterDSC asks the plug-in for the token list as it loads; without a token it says so.
    <Fact>
    Public Sub DscRegistrationSaysThereIsNoToken()
        mdlData.objPostActivity_IncomTax = New BrasatiaPostActivity.PostActivity("BrasaTiaUserControl", "IncomeTax.IncomeTaxNewSite", "TDS")
        Using answers As New Dialogs(), dsc As New frm_RegisterDSC()
            dsc.Show()
            Application.DoEvents()
            Assert.Equal({"No DSC token found. Insert the DSC token and try again."}, answers.Messages)
        End Using
    End Sub
    ' frm_DepartmentLogin's Proceed with the captcha shown: TRACES SignIn, GetCertificateList, then
    ' GetCertificateDetails for each PAN of the entries at the lower rate (reason A); FrmCertification shows them.
    <Fact>
    Public Sub DownloadsTheCertificatesFromTraces()
        Dim shown As DataTable = Nothing
        Dim messages As List(Of String) = ProceedWithCertificates(True, "FrmCertification",
            Sub(f) shown = CType(CType(f, FrmCertification).dgvCertificate.DataSource, DataView).ToTable())
        Assert.Empty(messages)
        Assert.Equal(1, shown.Rows.Count)
        Assert.Equal("CERT0001", shown.Rows(0)("Certino"))
    End Sub

    ' Generation's certificate check (Downloadcertificate False): the entry at the lower rate carries no
    ' certificate number, so Frm_CertifiacteErrorList lists it as an invalid certificate.
    <Fact>
    Public Sub CertificateCheckListsAnEntryTheCertificatesDoNotCover()
        Dim listed As New List(Of String)
        Dim messages As List(Of String) = ProceedWithCertificates(False, "Frm_CertifiacteErrorList",
            Sub(f)
                For Each item As ListViewItem In CType(f, Frm_CertifiacteErrorList).lvError.Items
                    listed.Add(item.SubItems(1).Text & " " & item.SubItems(7).Text)
                Next
            End Sub)
        Assert.Empty(messages)
        Assert.Equal({"ABCPS1234K Invalid Certificate"}, listed)
    End Sub

    ' Verifies Regular26Q with its first entry (PAN ABCPS1234K) at the lower rate of a certificate, then
    ' signs in to TRACES on frm_DepartmentLogin as a user would after typing the captcha shown; the form
    ' the job shows is read and closed.
    Private Function ProceedWithCertificates(download As Boolean, formName As String, read As Action(Of Form)) As List(Of String)
        Dim main As Frm_ExcelUtility = MainProgramTests.Open("Regular26Q.xlsm", "26Q")
        main.VerifyData_Brasatia_ETDS()
        MdlMain.DT_DeducteeDetails.Rows(0)("ReasonForNonDeduction") = "A"
        MdlMain.Downloadcertificate = download
        Dim login As New frm_DepartmentLogin()
        login.BindCaptcha(True)
        login.txtUID.Text = Tan
        login.txtTAN.Text = Tan
        login.txtPwd.Text = "Traces@2025"
        login.txtCaptcha.Text = "K7QX2M"
        Using answers As New Dialogs()
            answers.Answer(formName, Sub(f)
                                         read(f)
                                         f.Close()
                                     End Sub)
            GetType(Button).GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(login.btnProceed, {EventArgs.Empty})
            Assert.True(login.IsLoggedIn)
            Return answers.Messages
        End Using
    End Function
End Class
