Imports ExcelTestVB

' The portal jobs against the PostActivity stand-in, which plays the portal from tests/data/portal
' (TAN MUMS12345A, IT password Itd@2025: one company, two challans, one certificate).
Public Class PortalTests
    Private Const Tan As String = "MUMS12345A"

    Public Sub New()
        Environment.SetEnvironmentVariable("PORTAL_DATA", MainProgramTests.Sample("portal"))
    End Sub

    ' Frm_LoginCombo's "Import from IT Dept Portal": the login the user gives goes to GetUserDetails, and
    ' FillDeductor fills the Deductor sheet of the open workbook and stores the company in mstCompany.
    <Fact>
    Public Sub ImportsTheDeductorFromTheItPortal()
        Using install As New HostInstall()
            Dim main As Frm_ExcelUtility = MainProgramTests.Open("Regular26Q.xlsm", "26Q")
            Using answers As New Dialogs()
                answers.Answer("Frm_LoginCombo", Sub(f) DatabaseTests.Find(Of Button)(f, "BtnImportfromITPortal").PerformClick())
                answers.Answer("frm_ITLoginDetail", Sub(f)
                                                        DatabaseTests.Find(Of TextBox)(f, "txtUserid").Text = Tan
                                                        DatabaseTests.Find(Of TextBox)(f, "txtpass").Text = "Itd@2025"
                                                        DatabaseTests.Find(Of Button)(f, "btnOK").PerformClick()
                                                    End Sub)
                DatabaseTests.Click(main, "BtnImportDeductor_Click")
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

    ' The challans ticked in Frm_ChallanDetails go by SendChallan below the last challan of the sheet.
    <Fact>
    Public Sub SendsTheSelectedChallansToTheChallanSheet()
        Dim main As Frm_ExcelUtility = MainProgramTests.Open("Regular26Q.xlsm", "26Q")
        Dim last As Integer = 3
        While MdlMain.sheetChallan.Cells(last, 0).DisplayText.Trim <> ""
            last += 1
        End While
        Dim list As New Frm_ChallanDetails()
        Dim grid As DataGridView = list.dgvChallanList
        grid.Rows.Add(True, 1, Tan, "2026-27", "", "", "07/05/2025", "STATE BANK OF INDIA", "194C", "0510308", "00123", 15000, 2500, "")
        grid.Rows.Add(False, 2, Tan, "2026-27", "", "", "06/06/2025", "HDFC BANK", "194J", "6390009", "00456", 27500, 0, "")
        list.Show()
        list.btnSelectChallan.PerformClick()
        main.SendChallan()
        Assert.Equal("194C", MdlMain.sheetChallan.Cells(last, 1).DisplayText)
        Assert.Equal("15000", MdlMain.sheetChallan.Cells(last, 2).DisplayText)
        Assert.Equal("0510308", MdlMain.sheetChallan.Cells(last, 10).DisplayText)
        Assert.Equal("07/05/2025", MdlMain.sheetChallan.Cells(last, 11).DisplayText)
        Assert.Equal("00123", MdlMain.sheetChallan.Cells(last, 13).DisplayText)
        Assert.Equal("", MdlMain.sheetChallan.Cells(last + 1, 0).DisplayText)
    End Sub

    ' FrmReceiptno's "Get ReceiptNo.": SignIn, getITR_ViewDataset, then the receipt of the quarter before.
    <Fact>
    Public Sub GetsTheEarlierReceiptNumberFromTheItPortal()
        MainProgramTests.Open("Regular26Q.xlsm", "26Q")
        mdlregistrationcheck.Global_FYear = 2025
        Dim portal As New WebtelPostActivity.PostActivity("WebTelUserControl", "IncomeTax.IncomeTaxNewSite", "TDS")
        Assert.True(portal.CallMethod("SignIn", New Object() {Tan, "Itd@2025", "", "", ""}))
        Dim params As Object() = {Tan, "26", New DataSet, ""}
        Assert.True(portal.CallMethod("getITR_ViewDataset", params))
        Assert.Equal("123456789012345", New FrmReceiptno().GetReciptNo("Q1", params(2)))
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
