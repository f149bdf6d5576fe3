Imports ExcelTestVB
Imports MySql.Data.MySqlClient

' The jobs on the host program's database (MULTIUSER, MariaDB with Database\schema.sql loaded):
' import a deductor from the software, TRACES credentials, recent files; and the web account file.
<Settled>
Public Class DatabaseTests
    Implements IDisposable
    Private ReadOnly install As New HostInstall()

    Public Sub Dispose() Implements IDisposable.Dispose
        install.Dispose()
    End Sub

    Friend Shared Function Find(Of T As Control)(form As Form, name As String) As T
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    Private Sub AddCompany(code As String, name As String, tan As String, state As Integer, orgType As String, deleted As Integer)
        install.Execute("INSERT INTO mstCompany (ID, OrgCode, OrgName, DisplayName, BsrDvision, Block1, Town, State, Pincode, OrgType, PANNo, TANNo, RespName, RespState, FinancialYear, IsCompDel) VALUES (@p0, @p0, @p1, @p1, 'NA', '5', 'NEW DELHI', @p3, '110011', @p4, '', @p2, 'ANIL SHARMA', @p3, 2025, @p5)", code, name, tan, state, orgType, deleted)
    End Sub

    ' The list leaves out deleted companies; the chosen one fills the Deductor sheet of the open
    ' workbook, its state named from statecode and its codes and contacts from MstCompanyExt.
    <Fact>
    Public Sub ImportingACompanyFillsTheDeductorSheetOfTheOpenWorkbook()
        AddCompany("101", "ALPHA TEXTILES LIMITED", "SRTA12345B", 11, "Company", 0)
        AddCompany("102", "BETA WORKS DEPARTMENT", "DELB12345C", 9, "Central Government", 0)
        AddCompany("103", "GAMMA OLD LIMITED", "PNEG11111G", 19, "Company", 1)
        install.Execute("INSERT INTO MstCompanyExt (OrgCode, PAOCode, DDOCode, Other2, Other3, STD, RespSTD, Ainno) VALUES ('102', '123456', '654321', '9811122233', 'anil@beta.example', '011', '011', '1234567')")
        Dim main = MainProgramTests.Open("Regular26Q.xlsm", "26Q")
        Dim listed As New List(Of String)
        Using dialogs As New Dialogs()
            dialogs.Answer("Frm_LoginCombo", Sub(f)
                                                 Dim list = Find(Of ListView)(f, "LV_LoginDetail")
                                                 listed.AddRange(list.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & " " & i.SubItems(1).Text))
                                                 list.Items(1).Checked = True
                                                 Find(Of Button)(f, "btnSelectCompany").PerformClick()
                                             End Sub)
            MainFormTests.Click(main, "BtnImportDeductor_Click")
            Assert.Equal({"101 ALPHA TEXTILES LIMITED", "102 BETA WORKS DEPARTMENT"}, listed)
            Assert.Equal("File Imported Successfully." & Environment.NewLine & "Please restart revise excel application.", dialogs.Messages.Single())
        End Using
        Dim deductor = main.SpreadsheetControl1.Document.Worksheets("Deductor Details")
        Assert.Equal({"DELB12345C", "BETA WORKS DEPARTMENT", "DELHI", "011", "Central Government", "9811122233", "anil@beta.example", "123456", "654321", "1234567"},
                     {0, 2, 9, 11, 15, 26, 27, 38, 39, 49}.Select(Function(r) deductor.Cells(r, 1).DisplayText))
        MdlMain.Obj_Frm_ExcelUtility.Dispose()
        main.Dispose()
    End Sub

    ' With no company in the database the list stays empty and its wait window closes, so the
    ' list can be left (Esc).
    <Fact>
    Public Sub AnEmptyCompanyListLeavesNoWaitWindowOpen()
        Dim main = MainProgramTests.Open("Regular26Q.xlsm", "26Q")
        Dim listed As Integer = -1, waiting As Boolean = True
        Using dialogs As New Dialogs()
            dialogs.Answer("Frm_LoginCombo", Sub(f)
                                                 listed = Find(Of ListView)(f, "LV_LoginDetail").Items.Count
                                                 waiting = Application.OpenForms.OfType(Of frmProcess)().Any(Function(w) w.Visible)
                                                 f.Close()
                                             End Sub)
            MainFormTests.Click(main, "BtnImportDeductor_Click")
        End Using
        Assert.Equal(0, listed)
        Assert.False(waiting)
        main.Dispose()
    End Sub

    ' Fills the TRACES details form as a user would (the TAN comes filled in) and saves it.
    Private Shared Sub EnterTracesDetails(form As Form, userId As String, password As String, ByRef tanShown As String, ByRef userShown As String)
        tanShown = Find(Of TextBox)(form, "txtTan").Text
        userShown = Find(Of TextBox)(form, "txtUserID").Text
        Find(Of TextBox)(form, "txtUserID").Text = userId
        Find(Of TextBox)(form, "txtPassword").Text = password
        Find(Of Button)(form, "btnUpdate").PerformClick()
    End Sub

    ' With no credentials stored for the TAN, the TRACES login opens the details form and closes;
    ' what the user enters there is stored for the TAN, and the login reads it back.
    <Fact>
    Public Sub TracesCredentialsEnteredAtLoginAreStoredForTheTan()
        Dim main = MainProgramTests.Open("Regular26Q.xlsm", "26Q")
        Dim tanShown As String = "", userShown As String = ""
        Using dialogs As New Dialogs()
            dialogs.Answer("FrmTracesDetails", Sub(f) EnterTracesDetails(f, "MUMA12345B", "Traces@2025", tanShown, userShown))
            MainFormTests.Click(main, "BtnCertificateDetail_Click")
            Assert.Equal({"Updated Successful."}, dialogs.Messages)
        End Using
        Assert.Equal("MUMA12345B", tanShown)
        Assert.Equal({"MUMA12345B Traces@2025 MUMA12345B"}, install.Rows("SELECT strUserName, strPassword, tanregno FROM TANRegistration"))
        Dim login = MdlMain.objfrm_DepartmentLogin
        Assert.Equal({"MUMA12345B", "Traces@2025", "MUMA12345B"}, {login.txtUID.Text, login.txtPwd.Text, login.txtTAN.Text})
        login.Dispose()
        main.Dispose()
    End Sub

    ' A stored login without its password is refused by the login, and the details form shows
    ' the stored user for the password to be added to that row.
    <Fact>
    Public Sub ABlankTracesPasswordIsAddedToTheStoredLogin()
        install.Execute("INSERT INTO TANRegistration (strUserName, strPassword, tanregno) VALUES ('MUMA12345B', '', 'MUMA12345B')")
        Dim main = MainProgramTests.Open("Regular26Q.xlsm", "26Q")
        Dim tanShown As String = "", userShown As String = ""
        Using dialogs As New Dialogs()
            dialogs.Answer("FrmTracesDetails", Sub(f) EnterTracesDetails(f, "MUMA12345B", "Traces@2025", tanShown, userShown))
            MainFormTests.Click(main, "BtnCertificateDetail_Click")
            Assert.Equal({"Password should not be Blank!" & vbNewLine, "Updated Successful."}, dialogs.Messages)
        End Using
        Assert.Equal("MUMA12345B", userShown)
        Assert.Equal({"MUMA12345B Traces@2025 MUMA12345B"}, install.Rows("SELECT strUserName, strPassword, tanregno FROM TANRegistration"))
        MdlMain.objfrm_DepartmentLogin.Dispose()
        main.Dispose()
    End Sub

    ' The recorded workbooks are listed; the one ticked opens in the main form as the start does.
    <Fact>
    Public Sub RecentFilesOpensTheTickedWorkbookInTheMainForm()
        install.Execute("INSERT INTO TDSRegularExcelMain.TDSRegularExcelDetail VALUES ('Regular27Q.xlsm', 'SAMPLE TRADERS PRIVATE LIMITED', 'MUMA12345B', '2025-26', 'Q1', '27Q', @p0, '2025-07-15 10:00:00')", MainProgramTests.Sample("Regular27Q.xlsm"))
        Dim main = MainProgramTests.Open("Regular26Q.xlsm", "26Q")
        Dim listed As String = ""
        Using dialogs As New Dialogs()
            dialogs.Answer("RecentFileList", Sub(f)
                                                 Dim list = Find(Of ListView)(f, "LvwRecentFile")
                                                 listed = String.Join("|", list.Items(0).SubItems.Cast(Of ListViewItem.ListViewSubItem).Take(7).Select(Function(s) s.Text))
                                                 list.Items(0).Checked = True
                                                 Find(Of Button)(f, "cmdOpenfile").PerformClick()
                                             End Sub)
            MainFormTests.Click(main, "RecentFilesToolStripMenuItem1_Click")
        End Using
        Assert.Equal("1|Regular27Q.xlsm|SAMPLE TRADERS PRIVATE LIMITED|MUMA12345B|2025-26|Q1|27Q", listed)
        Assert.Equal(MainProgramTests.Sample("Regular27Q.xlsm"), MdlMain.FileName)
        Assert.Equal("27Q", main.Label6.Text)
        main.Dispose()
    End Sub

    ' Opens the web account form (File > Web Login) over a webapp.ini beside the program, where the
    ' form reads and writes it, lets the answer fill it in, and gives back the file's lines; the
    ' file is there only while the form is. Without a webencrypt.ini its lines are encrypted, as
    ' the program's readers of the file take them.
    Private Shared Function EditWebAccount(answer As Action(Of Form), messages As List(Of String)) As String()
        Dim file As String = Path.Combine(Application.StartupPath, "webapp.ini")
        Assert.False(IO.File.Exists(file))
        Dim main As New Frm_ExcelUtility()
        IO.File.WriteAllLines(file, {"https://webapp.example/", "accounts", "old-secret"}.Select(Function(l) EncryptionHelper.Encrypt(l)))
        Try
            Using dialogs As New Dialogs()
                dialogs.Answer("Frm_WebCore", answer)
                MainFormTests.Click(main, "WebLoginToolStripMenuItem_Click")
                messages.AddRange(dialogs.Messages)
            End Using
            Return IO.File.ReadAllLines(file).Select(Function(l) EncryptionHelper.Decrypt(l)).ToArray()
        Finally
            IO.File.Delete(file)
            main.Dispose()
        End Try
    End Function

    ' The form shows the file's three lines and writes back what the user changed.
    <Fact>
    Public Sub WebLoginShowsAndRewritesTheWebAccountFile()
        Dim shown As String = ""
        Dim lines = EditWebAccount(Sub(f)
                                       shown = String.Join("|", {"Txt_hostname", "Txt_username", "Txt_password"}.Select(Function(n) Find(Of TextBox)(f, n).Text))
                                       Find(Of TextBox)(f, "Txt_password").Text = "new-secret"
                                       Find(Of Button)(f, "Btn_save").PerformClick()
                                   End Sub, New List(Of String))
        Assert.Equal("https://webapp.example/|accounts|old-secret", shown)
        Assert.Equal({"https://webapp.example/", "accounts", "new-secret"}, lines)
    End Sub

    ' Each of the three fields is required: saving without the host name is refused and the file
    ' keeps its lines.
    <Fact>
    Public Sub WebLoginRefusesToSaveWithoutAHostName()
        Dim messages As New List(Of String)
        Dim lines = EditWebAccount(Sub(f)
                                       Find(Of TextBox)(f, "Txt_hostname").Text = ""
                                       Find(Of Button)(f, "Btn_save").PerformClick()
                                       Find(Of Button)(f, "Btn_Cancel").PerformClick()
                                   End Sub, messages)
        Assert.Equal({"Host Name required."}, messages)
        Assert.Equal({"https://webapp.example/", "accounts", "old-secret"}, lines)
    End Sub
End Class

' The host program's MULTIUSER install as the database jobs find it: the path file at the root of
' the system drive (kept aside and put back afterwards) names the Settings folder shipped beside
' the program, whose Config\config.xml names the server; the calls that name no folder read the
' server from Config\config.xml beside the running program, put there meanwhile; the jobs' tables
' start empty and are left empty, as the schema load leaves them.
Friend Class HostInstall
    Implements IDisposable
    Private Shared ReadOnly PathFile As String = Path.Combine(Path.GetPathRoot(Environment.SystemDirectory & Path.DirectorySeparatorChar), "TdsPath.txt")
    Private ReadOnly settings As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Settings")
    Private ReadOnly programConfig As String = Path.Combine(Application.StartupPath, "Config", "config.xml")
    Private ReadOnly keptPathFile As String = If(File.Exists(PathFile), File.ReadAllText(PathFile), Nothing)
    Private ReadOnly keptType As String = mdlregistrationcheck.Glb_TDSType
    Private ReadOnly keptDatabase As String = mdlData.DatabaseComp_Main
    Private Shared ReadOnly JobTables As String() = {"mstCompany", "MstCompanyExt", "DowloadedChallan", "TANRegistration", "TDSRegularExcelMain.TDSRegularExcelDetail"}

    Public Sub New()
        File.WriteAllText(PathFile, settings & vbLf)
        Directory.CreateDirectory(Path.GetDirectoryName(programConfig))
        File.Copy(Path.Combine(settings, "..", "Config", "config.xml"), programConfig, True)
        EmptyJobTables()
        mdlregistrationcheck.Glb_TDSType = Nothing
    End Sub

    Private Sub EmptyJobTables()
        For Each table As String In JobTables
            Execute("DELETE FROM " & table)
        Next
    End Sub

    ' The program's own connection to the server its settings name; the mode it reads for this
    ' is put back, so each job finds the mode itself as in a fresh start.
    Private Function Connect() As MySqlConnection
        Dim type As String = mdlregistrationcheck.Glb_TDSType
        mdlregistrationcheck.Glb_TDSType = mdlregistrationcheck.MultiuserRegCheck(settings)
        Dim connection As New MySqlConnection(mdlData.ConnectionString("TDSMain", settings))
        mdlregistrationcheck.Glb_TDSType = type
        connection.Open()
        Return connection
    End Function

    Public Sub Execute(sql As String, ParamArray values() As Object)
        Using connection = Connect(), command As New MySqlCommand(sql, connection)
            For i As Integer = 0 To values.Length - 1
                command.Parameters.AddWithValue("@p" & i, values(i))
            Next
            command.ExecuteNonQuery()
        End Using
    End Sub

    ' The portal's company, with its ITD password stored for the TAN as the portal jobs look it up.
    Public Sub AddPortalCompany(tan As String, Optional itdPassword As String = "Itd@2025")
        Execute("INSERT INTO mstCompany (ID, OrgCode, OrgName, DisplayName, TANNo, FinancialYear, IsCompDel, ITDPassword) VALUES (1, '1', 'SUNRISE', 'SUNRISE', @p0, 2025, 0, @p1)", tan, itdPassword)
    End Sub

    ' Each row's fields joined by spaces.
    Public Function Rows(sql As String) As List(Of String)
        Dim result As New List(Of String)
        Using connection = Connect(), command As New MySqlCommand(sql, connection), reader = command.ExecuteReader()
            While reader.Read()
                result.Add(String.Join(" ", Enumerable.Range(0, reader.FieldCount).Select(Function(i) reader(i).ToString())))
            End While
        End Using
        Return result
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        EmptyJobTables()
        If keptPathFile Is Nothing Then File.Delete(PathFile) Else File.WriteAllText(PathFile, keptPathFile)
        File.Delete(programConfig)
        mdlregistrationcheck.Glb_TDSType = keptType
        mdlData.DatabaseComp_Main = keptDatabase
    End Sub
End Class
