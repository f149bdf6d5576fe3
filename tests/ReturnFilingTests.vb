Imports ExcelTestVB

' The steps around the generated text file on the host install (HostInstall): the CSI file and the
' upload with e-verification through the portal stand-in (tests/data/portal, TAN MUMS12345A), and
' Web-TDSADP. Generation's licence check refuses here; these start behind it, as a try would, with
' the mode it reads from the install (MULTIUSER).
<Settled>
Public Class ReturnFilingTests
    Implements IDisposable
    Private Const Tan As String = "MUMS12345A"
    Private ReadOnly install As New HostInstall()
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "filing-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Environment.SetEnvironmentVariable("PORTAL_DATA", MainProgramTests.Sample("portal"))
        Directory.CreateDirectory(folder)
        mdlregistrationcheck.Glb_TDSType = mdlregistrationcheck.MultiuserRegCheck(MdlMain.SearchOSDrivePath())
        mdlData.DatabaseComp_Main = "TDSMain"
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        install.Dispose()
        Directory.Delete(folder, True)
    End Sub

    ' Generation's CSI step without csiconfig.txt: frmcsidate, "From Income Tax Portal", signs in
    ' with the ITD password stored for the TAN and downloads TDSCSI.csi into the text file's folder.
    <Fact>
    Public Sub TheCsiFileComesFromTheItPortal()
        install.AddPortalCompany(Tan)
        MainProgramTests.Open("Regular26Q.xlsm", "26Q")
        MdlMain.sheetDeductor.Cells(0, 1).SetValue(Tan)
        mdlData.TANNoForCSI = MdlMain.sheetDeductor.Cells(0, 1).DisplayText
        mdlData.TDSCSIFile = folder
        Using dialogs As New Dialogs(), csi As New frmcsidate()
            dialogs.Answer("frmcsidate", Sub(f) DatabaseTests.Find(Of Button)(f, "OKButton").PerformClick())
            csi.ShowDialog()
            Assert.Empty(dialogs.Messages)
        End Using
        Assert.True(mdlData.IsCSINeeded)
        Assert.Equal(File.ReadAllText(MainProgramTests.Sample(Path.Combine("portal", "DownloadCSI_" & Tan & ".csi"))), File.ReadAllText(Path.Combine(folder, "TDSCSI.csi")))
    End Sub

    ' Opens the form's sample as the portal's deductor, stored with the ITD password given (with
    ' none when Nothing), puts the validated return (text file and .fvu) in the folder and lets
    ' Timer2 hand it on; the upload is agreed to and FrmFVU_Uplaod's Upload pressed, and a password
    ' asked for is given.
    Private Function ValidatedReturn(form As String, dialogs As Dialogs, Optional itdPassword As String = "Itd@2025") As Frm_ExcelUtility
        If itdPassword IsNot Nothing Then install.AddPortalCompany(Tan, itdPassword)
        Dim main = MainProgramTests.Open("Regular" & form & ".xlsm", form)
        MdlMain.sheetDeductor.Cells(0, 1).SetValue(Tan)
        MdlMain.savewhere = Path.Combine(folder, "eTDS.txt")
        File.WriteAllText(MdlMain.savewhere, "1^FH^NS1^R^...")
        File.WriteAllText(Path.Combine(folder, "eTDS.fvu"), "validated")
        dialogs.MessageAnswer = DialogResult.Yes
        dialogs.Answer("FrmFVU_Uplaod", Sub(f) CType(f, FrmFVU_Uplaod).Button1.PerformClick())
        dialogs.Answer("frm_ITLoginDetail", Sub(f)
                                                DatabaseTests.Find(Of TextBox)(f, "txtpass").Text = "Itd@2025"
                                                DatabaseTests.Find(Of Button)(f, "btnOK").PerformClick()
                                            End Sub)
        Return main
    End Function

    ' After validation Timer2 offers the upload: the .fvu is zipped, FrmFVU_Uplaod shows the
    ' return's form and quarter, the portal takes the zip and gives its acknowledgement, and the
    ' e-verification by DSC stops at the token the stand-in does not have.
    <Fact>
    Public Sub TheValidatedReturnIsUploadedAndStopsAtTheDscToken()
        Dim options As String = "", ackId As String = ""
        Using dialogs As New Dialogs()
            Dim main = ValidatedReturn("26Q", dialogs)
            Directory.CreateDirectory(Path.Combine(folder, "temp"))
            File.WriteAllText(Path.Combine(folder, "temp", "notes.txt"), "mine")
            dialogs.Answer("FrmFVU_Uplaod", Sub(f)
                                                Dim upload = CType(f, FrmFVU_Uplaod)
                                                options = upload.cmbForm.Text & " " & upload.cmbQtr.Text & " " & upload.cmbFiling.Text & " " & upload.txtZipFile.Text
                                                upload.Button1.PerformClick()
                                            End Sub)
            dialogs.Answer("frm_EVerifyOption", Sub(f) DatabaseTests.Find(Of Button)(f, "button1").PerformClick())
            dialogs.Answer("frm_RegisterDSC", Sub(f)
                                                  ackId = CType(f, frm_RegisterDSC).DSCId
                                                  f.Close()
                                              End Sub)
            MainFormTests.Click(main, "Timer2_Tick")
            Assert.Equal({"Do you want to upload FVU file to portal? ", "No DSC token found. Insert the DSC token and try again."}, dialogs.Messages)
            main.Dispose()
        End Using
        Assert.Equal("26Q Q1 Regular " & folder & "\eTDS.zip", options)
        Assert.Equal("ACK260000012345", ackId)
        Using zip = IO.Compression.ZipFile.OpenRead(Path.Combine(folder, "eTDS.zip"))
            Assert.Equal({"eTDS.fvu"}, zip.Entries.Select(Function(e) e.FullName))
        End Using
        Assert.True(File.Exists(Path.Combine(folder, "temp", "notes.txt")))
    End Sub

    ' The portal's filing list decides: a return it already holds as accepted for the TAN, form,
    ' year and quarter is not uploaded again.
    <Fact>
    Public Sub AReturnThePortalAlreadyHoldsIsNotUploadedAgain()
        Using dialogs As New Dialogs()
            Dim main = ValidatedReturn("27Q", dialogs)
            MainFormTests.Click(main, "Timer2_Tick")
            Assert.Equal({"Do you want to upload FVU file to portal? ", "Already Uploaded. Ack No : ACK260000067890 On 2025-07-20."}, dialogs.Messages)
            main.Dispose()
        End Using
    End Sub

    ' A company stored for the TAN without its ITD password: the password asked for is stored on
    ' that company, and no second one is added.
    <Fact>
    Public Sub AnItdPasswordAskedForIsStoredOnTheCompany()
        Using dialogs As New Dialogs()
            Dim main = ValidatedReturn("27Q", dialogs, "")
            MainFormTests.Click(main, "Timer2_Tick")
            main.Dispose()
        End Using
        Assert.Equal({"1 Itd@2025"}, install.Rows("SELECT ID, ITDPassword FROM mstCompany"))
    End Sub

    ' With no company stored for the TAN, the one the upload adds holds the return's year (2024-25,
    ' AccYear as such a workbook gives it).
    <Fact>
    Public Sub TheCompanyAddedForTheUploadHoldsTheReturnsYear()
        Using dialogs As New Dialogs()
            Dim main = ValidatedReturn("27Q", dialogs, Nothing)
            MdlMain.AccYear = "2024"
            MainFormTests.Click(main, "Timer2_Tick")
            main.Dispose()
        End Using
        Assert.Equal({"20240401 20250331 2024 Itd@2025"}, install.Rows("SELECT AYearFrom, AYearTo, FinancialYear, ITDPassword FROM mstCompany"))
    End Sub

    ' ADP on the generated text file: the install's Web-TDSADP.exe is checked, and the copy beside
    ' the program is started with the key, the text file and the install folder. No licence file
    ' exists and this machine is a client of the server 127.0.0.1, so the key is the empty CDKey
    ' of userdata.
    <Fact>
    Public Sub AdpStartsWebTdsAdpOnTheTextFile()
        Dim host As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "bin", "host", "Web-TDSADP.exe"))
        Dim installFolder As String = Path.GetDirectoryName(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Settings"))
        Dim copies As String() = {Path.Combine(installFolder, "Web-TDSADP.exe"), Path.Combine(Application.StartupPath, "Web-TDSADP.exe")}
        Dim log As String = Path.Combine(Application.StartupPath, "HostPrograms.log")
        GenerateTests.Generate("26Q", keep:=True)
        Try
            For Each copy As String In copies
                File.Copy(host, copy, True)
            Next
            MainFormTests.Click(MdlMain.obj_FrmMain, "ADPToolStripMenuItem_Click")
            For attempt As Integer = 1 To 60
                If File.Exists(log) Then Exit For
                Threading.Thread.Sleep(500)
            Next
            Assert.Equal("web-tdsadp  " & MdlMain.savewhere & " " & installFolder, File.ReadAllLines(log).Single().Substring(20))
        Finally
            For Each created As String In copies.Concat({log, MdlMain.savewhere})
                File.Delete(created)
            Next
        End Try
    End Sub
End Class
