Imports System.Collections.Generic
Imports System.Data
Imports System.Data.OleDb

Imports System.Windows.Forms
Imports System.Text
Imports System.Threading
Imports System.IO
Imports System.Data.SqlClient
Imports System.IO.StringWriter

Imports System.Runtime.InteropServices

Imports System.Net.Mail

Imports DevExpress.Office.Utils
Imports unvell.ReoGrid
Imports unvell.ReoGrid.Actions
Imports System.Linq
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraSpreadsheet.Model
Imports System.Math
Imports System.Data.Common
Imports System.Web
Imports System.Net.WebClient
Imports RegistrationCommn.WEBCLSEXTFUNTION
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Windows.Forms.ToolTip
Imports System.Linq.Expressions
Imports ExtExpress
Imports System.Text.RegularExpressions.Regex
Imports BrasatiaPostActivity


Partial Public Class Frm_ExcelUtility

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Drives one export of the loaded workbook to a quarterly text return. It settles activation,
    ''' reads the financial year and quarter from the deductor sheet, and checks the year against
    ''' the first True boolPermit flag. It can reconcile deducted amounts against each challan's
    ''' unconsumed balance, then collects receipt details and asks for the output path. Support
    ''' files are copied beside the output, a CSI file is optionally fetched, the text is written
    ''' through GetTextdata, and the output goes to the validation jar. Every refusal or cancel
    ''' leaves with Exit Sub, and any exception lands in the outer Catch.
    ''' </summary>
    Private Sub Generatefile(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' The FileSystemObject is used here only for the strOSDrive folder test and the
            ' TdsPath probe in the last activation branch.
            Dim oFs As New Scripting.FileSystemObject
            Dim strOSDrive As String = ""
            Dim TdsFilePath As String
            Dim boolVal As Boolean = True

            ' strOSDrive comes from SearchOSDrivePath and picks the activation branch below. StrOS
            ' is the first three characters of the system directory's root, for example "C:\" when
            ' SystemDirectory is "C:\Windows\System32", and it prefixes the TdsPath.txt and
            ' TdsPath.ini lookups.
            strOSDrive = SearchOSDrivePath()
            Dim strTemp111 As String = System.Environment.SystemDirectory
            Dim root As String = System.IO.Path.GetPathRoot(strTemp111 & IO.Path.DirectorySeparatorChar)
            Dim StrOS = Strings.Left(root, 3)
            CreateLog("Step 1", "before RegistrationCheckWithDiffDrive -IsActivated :" & IsActivated, "Generatefile")

            ' Activation runs only while IsActivated is False, so once a check has set it True,
            ' later exports from the same form go straight to the year checks. webapp.ini takes
            ' precedence over the OS-drive folder, and the last branch runs when neither is
            ' present.
            If IsActivated = False Then
                If File.Exists(Application.StartupPath & "\webapp.ini") Then
                    ' webapp.ini must hold at least three lines: URL, user name and password, in
                    ' that order. The lines are taken as plain text when webencrypt.ini sits
                    ' beside the program and passed through EncryptionHelper.Decrypt otherwise.
                    ' The same read is repeated before each later web call in this method.
                    Dim lines() As String = File.ReadAllLines(Application.StartupPath & "\webapp.ini")
                    If lines.Length >= 3 Then
                        If System.IO.File.Exists(Application.StartupPath & "\webencrypt.ini") Then
                            str_Url = lines(0)
                            username = lines(1)
                            password = lines(2)
                        Else
                            str_Url = EncryptionHelper.Decrypt(lines(0))
                            username = EncryptionHelper.Decrypt(lines(1))
                            password = EncryptionHelper.Decrypt(lines(2))
                        End If
                    Else
                        MessageBox.Show("webapp.ini does not have enough values.")
                        Exit Sub
                    End If
                    ' The web result is stored in IsActivated, and this branch has no Exit Sub of
                    ' its own, so control carries on into the year gate below.
                    IsActivated = RegistrationCheckWithWebApp(str_Url, username, password)
                ElseIf oFs.FolderExists(strOSDrive) Then
                    CreateLog("Step 1", "before RegistrationCheckWithDiffDrive", "Generatefile")

                    ' A False return from RegistrationCheckWithDiffDrive clears IsActivated, shows
                    ' the refusal and stops the export; both branches pass 1 as the second
                    ' argument.
                    If RegistrationCheckWithDiffDrive(strOSDrive, 1) = False Then
                        IsActivated = False
                        MsgBox("You are not authorised to generate your file")
                        boolVal = False
                        Exit Sub
                    End If
                Else
                    ' The TdsFilePath chosen here is replaced further down whenever a TdsPath file
                    ' or webapp.ini is found.
                    If oFs.FileExists(StrOS & "TdsPath.txt") Then
                        TdsFilePath = StrOS & "TdsPath.txt"
                    Else
                        TdsFilePath = StrOS & "TdsPath.ini"
                    End If
                    If RegistrationCheckWithDiffDrive(strOSDrive, 1) = False Then
                        IsActivated = False
                        MsgBox("You are not authorised to generate your file")
                        boolVal = False
                        Exit Sub
                    End If
                End If
            End If

            If boolVal = False Then
                Exit Sub
            End If

            ' Cell positions differ per form: the year cell is row 30 for 24Q, 29 for 26Q and 28
            ' for 27Q/27EQ, all in column 1. The quarter is row 31 and the deductor name row 2 for
            ' every form. AccYear keeps only the first four characters, so a cell reading
            ' "2024-25" gives "2024". Any other FormName leaves AccYear and nQuarter as they were.
            If FormName = "24Q" Then
                AccYear = Strings.Left(sheetDeductor.Cells(30, 1).DisplayText.ToString, 4)
                nQuarter = sheetDeductor.Cells(31, 1).DisplayText.ToString
                lblAssessName.Text = sheetDeductor.Cells(2, 1).DisplayText.ToString
            ElseIf FormName = "26Q" Then
                AccYear = Strings.Left(sheetDeductor.Cells(29, 1).DisplayText.ToString, 4)
                lblAssessName.Text = sheetDeductor.Cells(2, 1).DisplayText.ToString
                nQuarter = sheetDeductor.Cells(31, 1).DisplayText.ToString
            ElseIf FormName = "27Q" Or FormName = "27EQ" Then
                AccYear = Strings.Left(sheetDeductor.Cells(28, 1).DisplayText.ToString, 4)
                lblAssessName.Text = sheetDeductor.Cells(2, 1).DisplayText.ToString
                nQuarter = sheetDeductor.Cells(31, 1).DisplayText.ToString
            End If

            Dim oFs1 As New Scripting.FileSystemObject
            ' The data folder is the first line of TdsPath.txt at the system drive root, falling
            ' back to TdsPath.ini. When webapp.ini exists, the folder is forced to the program's
            ' Settings subfolder whatever either file says.
            If (oFs1.FileExists(StrOS & "TdsPath.txt")) Then
                Dim objReader As New System.IO.StreamReader(StrOS & "TdsPath.txt")
                TdsFilePath = objReader.ReadLine
                objReader.Close()
                objReader.Dispose()
            ElseIf (oFs1.FileExists(StrOS & "TdsPath.ini")) Then
                Dim objReader As New System.IO.StreamReader(StrOS & "TdsPath.ini")
                TdsFilePath = objReader.ReadLine
                objReader.Close()
                objReader.Dispose()
            End If
            If File.Exists(Application.StartupPath & "\webapp.ini") Then
                TdsFilePath = Application.StartupPath + "\Settings"
            End If
            CreateLog("Step A", "Before boolPermit20242025 ", "Generatefile")
            CreateLog("Step 1", "boolPermit20252026 -" & boolPermit20252026 & "AccYear :" & AccYear, "Generatefile")
            CreateLog("Step 2", "boolPermit20262027 -" & boolPermit20262027 & "AccYear :" & AccYear, "Generatefile")
            ' Flags are tested from the newest year down and only the first True one applies;
            ' AccYear must not exceed that flag's starting year. With only boolPermit20242025 set,
            ' AccYear 2024 passes while 2025 is refused with the F.Y. 2025-2026 message. AccYear
            ' is text, so each comparison converts it to a number first.
            If boolPermit20262027 = True Then

                If AccYear > 2026 Then
                    MsgBox("You are not authorised to generate your file for F.Y. 2027-2028")
                    Exit Sub
                End If
            ElseIf boolPermit20252026 = True Then

                CreateLog("Step 1", "boolPermit20252026 -" & boolPermit20252026 & "AccYear :" & AccYear, "Generatefile")
                If AccYear > 2025 Then
                    MsgBox("You are not authorised to generate your file for F.Y. 2026-2027")
                    Exit Sub
                End If
            ElseIf boolPermit20242025 = True Then

                CreateLog("Step 1", "boolPermit20242025 -" & boolPermit20242025 & "AccYear :" & AccYear, "Generatefile")
                If AccYear > 2024 Then
                    MsgBox("You are not authorised to generate your file for F.Y. 2025-2026")
                    Exit Sub
                End If
            ElseIf boolPermit20232024 = True Then

                CreateLog("Step 1", "boolPermit20232024 -" & boolPermit20232024 & "AccYear :" & AccYear, "Generatefile")
                If AccYear > 2023 Then
                    MsgBox("You are not authorised to generate your file for F.Y. 2024-2025")
                    Exit Sub
                End If
            ElseIf boolPermit20222023 = True Then

                CreateLog("Step 1", "boolPermit20222023 -" & boolPermit20222023 & "AccYear :" & AccYear, "Generatefile")
                If AccYear > 2022 Then
                    MsgBox("You are not authorised to generate your file for F.Y. 2023-2024")
                    Exit Sub
                End If
            ElseIf boolPermit20212022 = True Then
                CreateLog("Step 1", "boolPermit20212022 -" & boolPermit20212022 & "AccYear :" & AccYear, "Generatefile")
                If AccYear > 2021 Then
                    MsgBox("You are not authorised to generate your file for F.Y. 2022-2023")
                    Exit Sub
                End If
            ElseIf boolPermit20202021 = True Then
                ' From this flag downward the refusal uses the generic message instead of naming
                ' the blocked year.
                CreateLog("Step 2", "boolPermit20202021 -" & boolPermit20202021 & "AccYear :" & AccYear, "Generatefile")
                If AccYear > 2020 Then
                    MsgBox("You are not authorised to generate your file")
                    Exit Sub
                End If
            ElseIf boolPermit20192020 = True Then
                If AccYear > 2019 Then
                    MsgBox("You are not authorised to generate your file")
                    Exit Sub
                End If

            ElseIf boolPermit20182019 = True Then
                If AccYear > 2018 Then
                    MsgBox("You are not authorised to generate your file")
                    Exit Sub
                End If
            ElseIf boolPermit20172018 = True Then
                If AccYear > 2017 Then
                    MsgBox("You are not authorised to generate your file")
                    Exit Sub
                End If
            ElseIf boolPermit20162017 = True Then
                If AccYear > 2016 Then
                    MsgBox("You are not authorised to generate your file")
                    Exit Sub
                End If
            ElseIf boolPermit20152016 = True Then
                If AccYear > 2015 Then
                    MsgBox("You are not authorised to generate your file")
                    Exit Sub
                End If
            ElseIf boolPermit20142015 = True Then
                If AccYear > 2014 Then
                    MsgBox("You are not authorised to generate your file")
                    Exit Sub
                End If
            ElseIf boolPermit20132014 = True Then
                If AccYear > 2013 Then
                    MsgBox("You are not authorised to generate your file")
                    Exit Sub
                End If
            ElseIf boolPermit20122013 = True Then
                If AccYear > 2012 Then
                    MsgBox("You are not authorised to generate your file")
                    Exit Sub
                End If
            ElseIf boolPermit20112012 = True Then
                If AccYear > 2011 Then
                    MsgBox("You are not authorised to generate your file")
                    Exit Sub
                End If
            ElseIf boolPermit20102011 = True Then
                If AccYear > 2010 Then
                    MsgBox("You are not authorised to generate your file")
                    Exit Sub
                End If
            ElseIf boolPermit20092010 = True Then
                If AccYear > 2009 Then
                    MsgBox("You are not authorised to generate your file")
                    Exit Sub
                End If
            ElseIf boolPermit20082009 = True Then
                If AccYear > 2008 Then
                    MsgBox("You are not authorised to generate your file")
                    Exit Sub
                End If
            ElseIf boolPermit20072008 = True Then
                If AccYear > 2007 Then
                    MsgBox("You are not authorised to generate your file")
                    Exit Sub
                End If
            ElseIf boolPermit20062007 = True Then
                If AccYear > 2006 Then
                    MsgBox("You are not authorised to generate your file")
                    Exit Sub
                End If
            ElseIf boolPermit20052006 = True Then
                If AccYear > 2005 Then
                    MsgBox("You are not authorised to generate your file")
                    Exit Sub
                End If
            Else
                ' With no permit flag set at all, the export is refused whatever the year.
                MsgBox("You are not authorised to generate your file")
                Exit Sub
            End If

            CreateLog("Step B", "Before boolPermit20242025 ", "Generatefile")
            ' A blank quarterly file (no challan, deductee or salary record) is not generated.
            If dlTotalNoChallan = 0 And dlTotalNoDeductee = 0 And dlTotalNoSalary = 0 Then
                MsgBox("Nil Challan with no deductee records is not allowed.")
                Exit Sub
            End If
            ' Both flags are reset on every run so a value from an earlier export cannot carry
            ' over. OverbookedChallan becomes True only if the user accepts the overbooked check
            ' below.
            Downloadcertificate = False

            OverbookedChallan = False
            ' Runs only when CertificateReason is "A" and the user answers Yes. SkipToProceed is
            ' set True before the department login dialog opens, and a False value once it closes
            ' stops the export; answering No continues without the dialog.
            If CertificateReason.Trim = "A" Then
                If MessageBox.Show("Do you want to Validate Certificate ?", "Web-e-Tds", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = vbYes Then
                    SkipToProceed = True

                    objfrm_DepartmentLogin = New frm_DepartmentLogin
                    objfrm_DepartmentLogin.ShowDialog()
                    If SkipToProceed = False Then
                        Exit Sub
                    End If
                End If
            End If

            ' Working state for the overbooked check. dsChallanST holds challan rows refreshed
            ' today, lstChallanList gathers one array per overbooked challan, d counts deductee
            ' rows read, and dctst records challan numbers already reported.
            Dim dsChallanST As New DataSet
            Dim iRowCountx As Integer
            Dim lstChallanList As New ArrayList
            Dim arrTemp As Array
            Dim d As Integer
            Dim QueryStr As String = ""
            Dim intTotChallan As Integer = 0
            Dim dctst As New Dictionary(Of Integer, Double)
            Dim PriorFYAmt As Double = 0

            Try
                ' The premium marker's first line is read into IsPremiumTrue, and any read failure
                ' sets it to "False". Only the exact text "True" enables the overbooked check, and
                ' that check is skipped entirely when Overbookedvalidation.ini exists in the
                ' program folder.
                If System.IO.File.Exists(strOSDrive + "\FilePrem.enc") Then
                    Dim objReader As New System.IO.StreamReader(Application.StartupPath + "\Settings" + "\FilePrem.enc")
                    IsPremiumTrue = objReader.ReadLine
                    objReader.Dispose()
                End If
            Catch ex As Exception
                IsPremiumTrue = "False"
            End Try
            If IsPremiumTrue = "True" Then
                If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\Overbookedvalidation.ini") Then

                Else

                    ' strfinyear joins the year and the last two digits of the next one, so
                    ' AccYear 2024 gives "2024-25". Every challan query here filters FinancialYear
                    ' in this same format.
                    Dim strfinyear As String = AccYear & "-" & (AccYear + 1).ToString.Substring(2, 2)

                    Dim dtchallan As DataTable
                    If File.Exists(Application.StartupPath & "\webapp.ini") Then
                        Dim lines() As String = File.ReadAllLines(Application.StartupPath & "\webapp.ini")
                        If lines.Length >= 3 Then
                            If System.IO.File.Exists(Application.StartupPath & "\webencrypt.ini") Then
                                str_Url = lines(0)
                                username = lines(1)
                                password = lines(2)
                            Else
                                str_Url = EncryptionHelper.Decrypt(lines(0))
                                username = EncryptionHelper.Decrypt(lines(1))
                                password = EncryptionHelper.Decrypt(lines(2))
                            End If

                        Else
                            MessageBox.Show("webapp.ini does not have enough values.")
                            Exit Sub
                        End If
                        ' Web mode asks the service for challans whose unconsumed amount was
                        ' updated today, sending the date as dd/MM/yyyy. It waits synchronously on
                        ' .Result and adds the returned table to dsChallanST.
                        dtchallan = GetDowloadedChallanList_UnconsumedDate(str_Url, username, password, Global_TAN, strfinyear, Today.Date.ToString("dd/MM/yyyy")).Result
                        dsChallanST.Tables.Add(dtchallan)

                    ElseIf Glb_TDSType = "MULTIUSER" Then
                        ' Multi-user mode matches UpdateDtUnconsumed against today's date
                        ' directly. Single-user mode forces DatabaseComp_Main to TDSMain.mdb,
                        ' compares the formatted date text, and also selects rows whose CreateDt
                        ' is today.
                        QueryStr = "SELECT * " &
                            "FROM dowloadedchallan " &
                            "WHERE Tanno ='" & Global_TANNo & "' " &
                            "AND FinancialYear ='" & strfinyear & "' And UpdateDtUnconsumed = " & StrDateFormtQuery((Today.Date.ToString("dd/MMM/yyyy"))) & ""
                        'New line of code for unconsumed amount record validation
                        dsChallanST = GetDataSet(QueryStr, DatabaseComp_Main, TdsFilePath)
                    ElseIf Glb_TDSType = "SINGLEUSER" Then
                        DatabaseComp_Main = "TDSMain.mdb"
                        QueryStr = "SELECT * " &
                            "FROM dowloadedchallan " &
                            "WHERE Tanno ='" & Global_TANNo & "' " &
                            "AND FinancialYear ='" & strfinyear & "' And Format(cdate(UpdateDtUnconsumed),'dd/MMM/yyyy') = " & StrDateFormtQuery((Today.Date.ToString("dd/MMM/yyyy"))) & " or Format(cdate(CreateDt),'dd/MMM/yyyy') = " & StrDateFormtQuery((Today.Date.ToString("dd/MMM/yyyy"))) & ""
                        'New line of code for unconsumed amount record validation
                        dsChallanST = GetDataSet(QueryStr, DatabaseComp_Main, TdsFilePath)
                    End If

                    ' Answering No skips the whole reconciliation, including the deposit
                    ' comparison and the error list. Answering Yes sets OverbookedChallan before
                    ' any data is checked.
                    If MessageBox.Show("Do you want to Validate Overbooked challan ?", "Web-e-Tds", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = vbYes Then
                        OverbookedChallan = True

                        ' Rows already refreshed today are reused as they are. Only when none
                        ' exist is the unconsumed balance fetched again before comparing.
                        If dsChallanST.Tables(0).Rows.Count >= 1 Then

                        Else
                            Try
                                Dim FinYear = AccYear & "-" & (AccYear + 1).ToString.Substring(2, 2)
                                Dim querystrChallan = ""
                                Dim dsChallan As New DataSet
                                ' The fetch window runs from the first of April in AccYear through
                                ' the thirty-first of March of AccYear + 1, matching the financial
                                ' year named by FinYear.
                                Dim FromDate As DateTime = New Date(AccYear, 4, 1)
                                Dim ToDate As DateTime = New Date(AccYear + 1, 3, 31)
                                If File.Exists(Application.StartupPath & "\webapp.ini") Then
                                    Dim lines() As String = File.ReadAllLines(Application.StartupPath & "\webapp.ini")
                                    If lines.Length >= 3 Then
                                        If System.IO.File.Exists(Application.StartupPath & "\webencrypt.ini") Then
                                            str_Url = lines(0)
                                            username = lines(1)
                                            password = lines(2)
                                        Else
                                            str_Url = EncryptionHelper.Decrypt(lines(0))
                                            username = EncryptionHelper.Decrypt(lines(1))
                                            password = EncryptionHelper.Decrypt(lines(2))
                                        End If

                                    Else
                                        MessageBox.Show("webapp.ini does not have enough values.")
                                        Exit Sub
                                    End If
                                    PremUnconsumedAmt = False
                                    ' PremUnconsumedAmt is cleared and passed with the window, and
                                    ' the web path fills dsChallan from the returned table.
                                    dtchallan = GetDowloadedChallanListData(str_Url, username, password, Global_TAN, FinYear, FromDate, ToDate, PremUnconsumedAmt).Result

                                    dsChallan.Tables.Add(dtchallan)
                                Else

                                    ' Multi-user queries compare DateofPayment with GetDateNumber
                                    ' values, while single-user queries compare the formatted date
                                    ' text from StrDateFormtQuery. Both sort by DateofPayment.
                                    If Glb_TDSType = "MULTIUSER" Then
                                        querystrChallan = "Select * from DowloadedChallan where TanNo='" & Global_TANNo & "' and FinancialYear = '" & FinYear & "' and DateofPayment>=" & GetDateNumber(FromDate.Date) & " and  DateofPayment<=" & GetDateNumber(ToDate.Date) & " order by DateofPayment"

                                    Else
                                        querystrChallan = "Select * from DowloadedChallan where TanNo='" & Global_TANNo & "' and FinancialYear = '" & FinYear & "' and Format(cdate(DateofPayment),'dd/MMM/yyyy')>=" & StrDateFormtQuery(FromDate.Date) & " and  Format(cdate(DateofPayment),'dd/MMM/yyyy')<=" & StrDateFormtQuery(ToDate.Date) & " order by DateofPayment"
                                    End If

                                    dsChallan = GetDataSet(querystrChallan, DatabaseComp_Main, TdsFilePath)

                                End If

                                ' With no local challans for the year, GetandInsertChallanInTable
                                ' supplies the set instead. A Nothing result skips the portal step
                                ' below.
                                If dsChallan.Tables(0).Rows.Count = 0 Then
                                    dsChallan = GetandInsertChallanInTable(TdsFilePath)


                                End If
                                If Not dsChallan Is Nothing Then
                                    If dsChallan.Tables.Count > 0 Then
                                        Dim status As Boolean = False
                                        ' The portal step calls PostActivity methods by name
                                        ' through CallMethod, and an existing session is reused.
                                        ' Otherwise the login dialog opens only when IsCredential
                                        ' returns True, and IsLoggedIn then decides whether to
                                        ' continue. TraceLogin records a successful session.
                                        objPostActivity = New PostActivity("BrasaTiaUserControl", "testRequest.TracesDashboard.DITOperation", "TDS")
                                        Dim parameter2(-1) As String
                                        status = objPostActivity.CallMethod("AllreadyLogedIN", parameter2)
                                        If (status = False) Then
                                            objfrm_DepartmentLogin = New frm_DepartmentLogin
                                            If (objfrm_DepartmentLogin.IsCredential() = True) Then
                                                objfrm_DepartmentLogin.ShowDialog()
                                            End If
                                            status = objfrm_DepartmentLogin.IsLoggedIn
                                        End If
                                        If (status = True) Then
                                            TraceLogin = True
                                            Dim errMsg As String = ""
                                            Dim dtChallanList As DataTable = New DataTable()
                                            ' The three-element array carries the local challan
                                            ' table in. After the call, element 2 is read as the
                                            ' error text and element 1 as the table of unconsumed
                                            ' balances. A False return shows that text, or a
                                            ' generic message when it is empty, and writes nothing
                                            ' back.
                                            Dim arrParam(2) As Object
                                            arrParam(0) = dsChallan.Tables(0)
                                            arrParam(1) = dtChallanList
                                            arrParam(2) = errMsg
                                            If (objPostActivity.CallMethod("Get_UnconsumedChallanDetail", arrParam) = False) Then
                                                If (arrParam.Length > 0) Then
                                                    errMsg = Convert.ToString(arrParam(2))
                                                    If (errMsg.Length > 0) Then
                                                        MessageBox.Show(errMsg, "Web-e-TDS")
                                                    Else
                                                        MessageBox.Show("Unable to get unconsumed challan.", "Web-e-TDS")
                                                    End If
                                                End If
                                            Else
                                                If (dsChallan.Tables(0).Rows.Count > 0) Then
                                                    ' Every UnconsumedAmt for this TAN and year is
                                                    ' zeroed before the new figures are written. A
                                                    ' challan missing from the returned list therefore
                                                    ' ends at 0 instead of keeping an old balance.
                                                    ExecuteNonQuery("UPDATE DowloadedChallan SET UnconsumedAmt = 0 WHERE Tanno='" & Global_TANNo & "' and FinancialYear='" & dsChallan.Tables(0).Rows(0)("FinancialYear") & "'", DatabaseComp_Main, TdsFilePath)
                                                End If

                                                If (arrParam.Length > 0) Then
                                                    dtChallanList = DirectCast(arrParam(1), DataTable)
                                                End If
                                                Dim lstChallanUpdate As List(Of ChallanUpdate) = New List(Of ChallanUpdate)()
                                                If (dtChallanList IsNot Nothing) Then
                                                    If (dtChallanList.Rows.Count > 0) Then
                                                        ' Each returned row is written back by matching
                                                        ' BSRCode, ChallanNumber, Amount, dateOfPayment,
                                                        ' Tanno and FinancialYear. Web mode only queues the
                                                        ' statement into lstChallanUpdate, to be sent in one
                                                        ' call after the loop. Multi-user runs it at once
                                                        ' with CURRENT_DATE() and a separate time column.
                                                        ' Single-user stores date and time in one text value
                                                        ' and writes the payment date as a #MM/dd/yyyy#
                                                        ' literal.
                                                        For intCtr As Integer = 0 To dtChallanList.Rows.Count - 1
                                                            If File.Exists(Application.StartupPath & "\webapp.ini") Then
                                                                ' The time text is not zero-padded, so 9:05:03 is
                                                                ' stored as "9:5:3".
                                                                Dim strTime = Date.Now.Hour & ":" & Now.Minute & ":" & Now.Second
                                                                Dim objChallanUpdate As ChallanUpdate = New ChallanUpdate()
                                                                objChallanUpdate.Querystr = "UPDATE DowloadedChallan SET  UnconsumedAmt  = " & dtChallanList.Rows(intCtr)("UnconsumedAmt") & " , UpdateDtUnconsumed = CURRENT_DATE() + 0, UpdateTimeUnconsumed='" & strTime & "'" &
                          "  WHERE BSRCode=" & dtChallanList.Rows(intCtr)("BSRCode") & " and ChallanNumber=" & dtChallanList.Rows(intCtr)("ChallanNumber") & " and Amount=" & dtChallanList.Rows(intCtr)("Amount") & " and dateOfPayment=" & dtChallanList.Rows(intCtr)("dateOfPayment") & " and Tanno='" & dtChallanList.Rows(intCtr)("Tanno") & "' and FinancialYear='" & dtChallanList.Rows(intCtr)("FinancialYear") & "'"

                                                                lstChallanUpdate.Add(objChallanUpdate)

                                                            ElseIf Glb_TDSType = "MULTIUSER" Then
                                                                Dim strTime = Date.Now.Hour & ":" & Now.Minute & ":" & Now.Second
                                                                ExecuteNonQuery("UPDATE DowloadedChallan SET  UnconsumedAmt  = " & dtChallanList.Rows(intCtr)("UnconsumedAmt") & " , UpdateDtUnconsumed = CURRENT_DATE() + 0, UpdateTimeUnconsumed='" & strTime & "'" &
                                      "  WHERE BSRCode=" & dtChallanList.Rows(intCtr)("BSRCode") & " and ChallanNumber=" & dtChallanList.Rows(intCtr)("ChallanNumber") & " and Amount=" & dtChallanList.Rows(intCtr)("Amount") & " and dateOfPayment=" & dtChallanList.Rows(intCtr)("dateOfPayment") & " and Tanno='" & dtChallanList.Rows(intCtr)("Tanno") & "' and FinancialYear='" & dtChallanList.Rows(intCtr)("FinancialYear") & "'", DatabaseComp_Main, TdsFilePath)
                                                            Else
                                                                ExecuteNonQuery("UPDATE DowloadedChallan Set UnconsumedAmt = " & dtChallanList.Rows(intCtr)("UnconsumedAmt") & " , UpdateDtUnconsumed= '" & Date.Now.Date & " " & Date.Now.Hour & ":" & Now.Minute & ":" & Now.Second & "'" &
                                      "  WHERE BSRCode=" & dtChallanList.Rows(intCtr)("BSRCode") & " and ChallanNumber=" & dtChallanList.Rows(intCtr)("ChallanNumber") & " and Amount=" & dtChallanList.Rows(intCtr)("Amount") & " and dateOfPayment=#" & Format(dtChallanList.Rows(intCtr)("dateOfPayment"), "MM/dd/yyyy") & "# and Tanno='" & dtChallanList.Rows(intCtr)("Tanno") & "' and FinancialYear='" & dtChallanList.Rows(intCtr)("FinancialYear") & "'", DatabaseComp_Main, TdsFilePath)

                                                            End If
                                                        Next
                                                    End If
                                                End If
                                                If File.Exists(Application.StartupPath & "\webapp.ini") Then
                                                    Dim lines() As String = File.ReadAllLines(Application.StartupPath & "\webapp.ini")
                                                    If lines.Length >= 3 Then
                                                        If System.IO.File.Exists(Application.StartupPath & "\webencrypt.ini") Then
                                                            str_Url = lines(0)
                                                            username = lines(1)
                                                            password = lines(2)
                                                        Else
                                                            str_Url = EncryptionHelper.Decrypt(lines(0))
                                                            username = EncryptionHelper.Decrypt(lines(1))
                                                            password = EncryptionHelper.Decrypt(lines(2))
                                                        End If

                                                    Else
                                                        MessageBox.Show("webapp.ini does not have enough values.")
                                                        Exit Sub
                                                    End If
                                                    PremUnconsumedAmt = False
                                                    ' The queued updates go to the service in a single
                                                    ' call, again waiting synchronously; nothing further
                                                    ' is done with the returned value.
                                                    Dim updateResult = UpdateDowloadedChallanLisT(str_Url, username, password, Global_TAN, FinYear, lstChallanUpdate).Result
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                                'New line of code for unconsumed amount record validation
                                If File.Exists(Application.StartupPath & "\webapp.ini") Then
                                    ' After the refresh, today's rows are read again with the same
                                    ' per-mode sources, so dsChallanST reflects the balances just
                                    ' written. The single-user query here checks only
                                    ' UpdateDtUnconsumed, without the CreateDt alternative.
                                    Dim lines() As String = File.ReadAllLines(Application.StartupPath & "\webapp.ini")
                                    If lines.Length >= 3 Then
                                        If System.IO.File.Exists(Application.StartupPath & "\webencrypt.ini") Then
                                            str_Url = lines(0)
                                            username = lines(1)
                                            password = lines(2)
                                        Else
                                            str_Url = EncryptionHelper.Decrypt(lines(0))
                                            username = EncryptionHelper.Decrypt(lines(1))
                                            password = EncryptionHelper.Decrypt(lines(2))
                                        End If

                                    Else
                                        MessageBox.Show("webapp.ini does not have enough values.")
                                        Exit Sub
                                    End If
                                    dtchallan = GetDowloadedChallanList_UnconsumedDate(str_Url, username, password, Global_TAN, strfinyear, Today.Date.ToString("dd/MM/yyyy")).Result
                                    dsChallanST.Tables.Add(dtchallan)
                                ElseIf Glb_TDSType = "MULTIUSER" Then
                                    QueryStr = "SELECT * " &
                            "FROM dowloadedchallan " &
                            "WHERE Tanno ='" & Global_TANNo & "' " &
                            "AND FinancialYear ='" & strfinyear & "' And UpdateDtUnconsumed = " & StrDateFormtQuery((Today.Date.ToString("dd/MMM/yyyy"))) & ""
                                    dsChallanST = GetDataSet(QueryStr, DatabaseComp_Main, TdsFilePath)
                                ElseIf Glb_TDSType = "SINGLEUSER" Then
                                    DatabaseComp_Main = "TDSMain.mdb"
                                    QueryStr = "SELECT * " &
                            "FROM dowloadedchallan " &
                            "WHERE Tanno ='" & Global_TANNo & "' " &
                            "AND FinancialYear ='" & strfinyear & "' And Format(cdate(UpdateDtUnconsumed),'dd/MMM/yyyy') = " & StrDateFormtQuery((Today.Date.ToString("dd/MMM/yyyy"))) & ""
                                    dsChallanST = GetDataSet(QueryStr, DatabaseComp_Main, TdsFilePath)
                                End If
                            Catch ex As Exception
                                ' Any exception during the refresh ends the export without a
                                ' message.
                                Exit Sub
                            End Try

                            If dsChallanST Is Nothing Then
                                Exit Sub
                            End If

                        End If


                        d = 0
                        ' dtChallanDeposit gets one row per deductee line of the sheet, keyed by
                        ' ChallanSRNo, so deposits can be summed per challan serial below.
                        dtChallanDeposit = New DataTable
                        dtChallanDeposit.Columns.Add("ChallanSRNo", Type.GetType("System.Double"))
                        dtChallanDeposit.Columns.Add("BankChallanNo", Type.GetType("System.Double"))
                        dtChallanDeposit.Columns.Add("ChallanDate", Type.GetType("System.String"))
                        dtChallanDeposit.Columns.Add("TotalDeposit", Type.GetType("System.Double"))

                        iRowCountx = sheet.Rows.LastUsedIndex
                        Dim CalTot As Double
                        Dim StrChallanDate As String = ""
                        Dim drNew As DataRow
                        Dim ChallanNo As Integer

                        ' Reading starts at row index 2. It stops at the first row whose columns 0
                        ' and 1 are both blank, or whose column 1 reads "End of Data" in any
                        ' letter case; d counts the rows taken.
                        For r = 2 To iRowCountx

                            If Trim(sheet.Cells(r, 0).DisplayText.ToString) = "" And Trim(sheet.Cells(r, 1).DisplayText.ToString) = "" Then
                                Exit For
                            End If


                            If (Trim(sheet.Cells(r, 1).DisplayText.ToString)).ToUpper = "End of Data".ToUpper Then
                                Exit For
                            End If

                            drNew = dtChallanDeposit.NewRow


                            ' Column layout per form: 24Q reads the serial from column 11, amount
                            ' from 12 and date from 14, and stores 0 as the bank challan number.
                            ' 27EQ reads challan number 18, serial 19, amount 17 and date 16. The
                            ' other forms read challan number 17, serial 18, amount 15 and date
                            ' 14. Blank challan-number cells become 0.
                            If FormName = "24Q" Then
                                ChallanNo = 0
                                drNew("ChallanSRNo") = Val(sheet.Cells(r, 11).DisplayText.ToString)
                                drNew("BankChallanNo") = ChallanNo

                                CalTot = Val(sheet.Cells(r, 12).DisplayText.ToString)
                                StrChallanDate = sheet.Cells(r, 14).DisplayText
                            ElseIf FormName = "27EQ" Then
                                If sheet.Cells(r, 18).DisplayText.ToString.Trim.Length = 0 Then
                                    ChallanNo = 0
                                Else
                                    ChallanNo = Val(sheet.Cells(r, 18).DisplayText.ToString)
                                End If


                                drNew("BankChallanNo") = ChallanNo
                                drNew("ChallanSRNo") = Val(sheet.Cells(r, 19).DisplayText.ToString)

                                CalTot = Val(sheet.Cells(r, 17).DisplayText.ToString)
                                StrChallanDate = sheet.Cells(r, 16).DisplayText
                            Else
                                If sheet.Cells(r, 17).DisplayText.ToString.Trim.Length = 0 Then
                                    ChallanNo = 0
                                Else
                                    ChallanNo = Val(sheet.Cells(r, 17).DisplayText.ToString)
                                End If

                                drNew("BankChallanNo") = ChallanNo
                                drNew("ChallanSRNo") = Val(sheet.Cells(r, 18).DisplayText.ToString)

                                CalTot = Val(sheet.Cells(r, 15).DisplayText.ToString)
                                StrChallanDate = sheet.Cells(r, 14).DisplayText
                            End If
                            drNew("TotalDeposit") = CalTot
                            drNew("ChallanDate") = StrChallanDate

                            dtChallanDeposit.Rows.Add(drNew)
                            d += 1
                        Next
                        dtChallanDeposit.AcceptChanges()

                        ' The challan sheet is scanned from row 3 up to d + 3 inclusive. With five
                        ' deductee rows that is rows 3 to 8, a range set by the deductee count
                        ' rather than by the challan sheet's own length.
                        Dim FinalRowTot As Integer = d + 3
                        Dim checkEmpty As String
                        intTotChallan = 3

                        Dim challan As Integer
                        Dim TotDedAmnt As Double = 0

                        While intTotChallan <= FinalRowTot

                            ' For 24Q the bank challan number is column 12, falling back to column
                            ' 13 when 12 is blank, and the date is column 10. Other forms shift
                            ' each of these columns by one. Column 0 holds the serial used to sum
                            ' deposits.
                            If FormName = "24Q" Then
                                checkEmpty = sheetChallan.Cells(intTotChallan, 12).DisplayText.ToString
                                If checkEmpty.ToString.Trim.Length = 0 Then
                                    ChallanNo = Val(sheetChallan.Cells(intTotChallan, 13).DisplayText.ToString)
                                Else
                                    ChallanNo = Val(sheetChallan.Cells(intTotChallan, 12).DisplayText.ToString)
                                End If

                                challan = Val(sheetChallan.Cells(intTotChallan, 0).DisplayText.ToString)

                                ' Compute returns DBNull when no deductee row carries this serial.
                                ' The value passes through NullCheckString and Val before use, so
                                ' a challan with no deductee rows totals 0.
                                TotDedAmnt = Val(NullCheckString(dtChallanDeposit.Compute("sum(TotalDeposit)", "ChallanSRNo = " & challan)))

                                StrChallanDate = sheetChallan.Cells(intTotChallan, 10).DisplayText

                            Else

                                checkEmpty = sheetChallan.Cells(intTotChallan, 13).DisplayText.ToString
                                If checkEmpty.ToString.Trim.Length = 0 Then
                                    ChallanNo = Val(sheetChallan.Cells(intTotChallan, 14).DisplayText.ToString)
                                Else
                                    ChallanNo = Val(sheetChallan.Cells(intTotChallan, 13).DisplayText.ToString)
                                End If

                                challan = Val(sheetChallan.Cells(intTotChallan, 0).DisplayText.ToString)

                                TotDedAmnt = Val(NullCheckString(dtChallanDeposit.Compute("sum(TotalDeposit)", "ChallanSRNo = " & challan)))

                                StrChallanDate = sheetChallan.Cells(intTotChallan, 11).DisplayText

                            End If


                            ' Each challan number is judged at most once. Zero numbers are
                            ' ignored, and a number enters dctst only when an excess is found, so
                            ' later rows with that number are skipped. With no matching downloaded
                            ' row, Amount and UnconsumedAmt both count as 0.
                            If dctst.ContainsKey(ChallanNo) = False And ChallanNo > 0 Then

                                Dim dr() As DataRow = dsChallanST.Tables(0).Select("ChallanNumber =" & Val(ChallanNo) & "")

                                Dim dTotamt As Double = 0
                                Dim dtotunconsumed As Double = 0
                                PriorFYAmt = 0
                                If dr.Length > 0 Then
                                    dTotamt = dr(0)("Amount")
                                    PriorFYAmt = dr(0)("UnconsumedAmt")
                                End If

                                ' A challan is overbooked when its deducted total exceeds its
                                ' unconsumed balance. For example, 15000 deducted against 12000
                                ' unconsumed records an excess of 3000. The error list receives
                                ' the fields in this order: number, date, amount, unconsumed,
                                ' deducted, excess, quarter. The value stored in dctst is 0; only
                                ' its key matters.
                                If TotDedAmnt > PriorFYAmt Then
                                    dtotunconsumed = TotDedAmnt - PriorFYAmt

                                    arrTemp = {ChallanNo, StrChallanDate, dTotamt, PriorFYAmt, TotDedAmnt, dtotunconsumed, nQuarter}
                                    lstChallanList.Add(arrTemp)
                                    TotDedAmnt = 0
                                    PriorFYAmt = 0
                                    dctst.Add(ChallanNo, TotDedAmnt)
                                End If

                            End If

                            intTotChallan += 1

                        End While

                        ' When any challan is overbooked, the error list opens modally with the
                        ' EXCESS_DEPOSIT option. SkipToProceed, read after it closes, decides
                        ' whether the export goes on.
                        If lstChallanList.Count > 0 Then
                            obj_CertiicateList = New Frm_CertifiacteErrorList
                            obj_CertiicateList.setOption("EXCESS_DEPOSIT", lstChallanList)
                            obj_CertiicateList.ShowDialog()
                            If SkipToProceed = False Then
                                Exit Sub
                            End If
                        End If
                    End If
                End If
            End If


            getDeductorType()

            CreateLog("Step 1", "Before Receiptno ", "Generatefile")
            ' The receipt dialog is modal, and frmReceiptclose False after it closes stops the
            ' export.
            obj_FrmReceiptno = New FrmReceiptno
            obj_FrmReceiptno.BringToFront()
            CreateLog("step 2", "Before Receiptno ", "Generatefile")

            obj_FrmReceiptno.ShowDialog()
            CreateLog("Start 3", "After Receiptno ", "Generatefile")

            obj_FrmReceiptno = Nothing
            If frmReceiptclose = False Then
                CreateLog("Start 4", "After frmReceiptclose ", "Generatefile")
                Exit Sub
            End If
            ' Only when Remittanceflag is set does the user's Yes or No to the remittance warning
            ' go into RemittanceflagforPAN. Otherwise that flag keeps whatever value it already
            ' had.
            If Remittanceflag = True Then
                If MessageBox.Show("If you select any of the following Nature of Remittance options, and the PAN is not provided and tax rate is less than 20%, address and other relevant details are mandatory. However, due to some technical issue FVU is giving validation error in such cases." & vbNewLine & vbNewLine & "1.Fees for Technical Services / Fees for Included Services, where the agreement was made after 31st March 1976." & vbNewLine & "2.Interest Income." & vbNewLine & "3.Royalty, where the agreement was made after 31st March 1976." & vbNewLine & "If you wish to generate file for these remittance without providing the address etc, click 'Yes' to proceed." & vbNewLine & vbNewLine & "Please note that the Demand may be raised by Income Tax department in such cases.", "Web-e-Tds", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = vbYes Then
                    RemittanceflagforPAN = True
                Else
                    RemittanceflagforPAN = False
                End If
            End If

            Dim sFileName As String = IO.Path.GetDirectoryName(FileName)
            Thread.Sleep(1000)

            ' Receipt details come from deductor rows 49 and 50 for 24Q and from rows 47 and 48
            ' for other forms. The receipt value uses the cell's raw Value, while the yes/no uses
            ' its display text. From AccYear 2026 the suggested name changes: 26Q with nQuarter
            ' "Q2" proposes "140-26Q2.txt", while earlier years propose "eTDS26.txt".
            If FormName = "24Q" Then
                strRecYesNo = Trim(sheetDeductor.Cells(49, 1).DisplayText.ToString())

                strReceiptvalue = Trim(sheetDeductor.Cells(50, 1).Value.ToString())
                CreateLog("Start 4", "After strReceiptvalue ", "Generatefile")
                CreateLog("Start 7", "before savedailog.FileName ", "Generatefile")
                If Val(AccYear) >= 2026 Then
                    savedailog.FileName = "138-24" & nQuarter & ".txt"
                Else
                    savedailog.FileName = "eTDS24.txt"
                End If
                savedailog.Filter = "Text Files (*.txt) | *.txt"
                CreateLog("Start 8", "after savedailog.FileName ", "Generatefile")

            ElseIf FormName = "26Q" Then
                CreateLog("Start 2", "After Receiptno ", "Generatefile")
                strRecYesNo = Trim(sheetDeductor.Cells(47, 1).DisplayText.ToString())

                strReceiptvalue = Trim(sheetDeductor.Cells(48, 1).Value.ToString())
                CreateLog("Start 3", "After Receiptno ", "Generatefile")
                If Val(AccYear) >= 2026 Then
                    savedailog.FileName = "140-26" & nQuarter & ".txt"
                Else
                    savedailog.FileName = "eTDS26.txt"
                End If
                savedailog.Filter = "Text Files (*.txt) | *.txt"
                CreateLog("Start 4", "After Receiptno ", "Generatefile")
            ElseIf FormName = "27Q" Then
                CreateLog("Start 2", "After Receiptno ", "Generatefile")
                strRecYesNo = Trim(sheetDeductor.Cells(47, 1).DisplayText.ToString())

                strReceiptvalue = Trim(sheetDeductor.Cells(48, 1).Value.ToString())
                CreateLog("Start 3", "After Receiptno ", "Generatefile")
                If Val(AccYear) >= 2026 Then
                    savedailog.FileName = "144-27" & nQuarter & ".txt"
                Else
                    savedailog.FileName = "eTDS27.txt"
                End If
                savedailog.Filter = "Text Files (*.txt) | *.txt"
                CreateLog("Start 4", "After Receiptno ", "Generatefile")
            ElseIf FormName = "27EQ" Then
                strRecYesNo = Trim(sheetDeductor.Cells(47, 1).DisplayText.ToString())

                strReceiptvalue = Trim(sheetDeductor.Cells(48, 1).Value.ToString())
                If Val(AccYear) >= 2026 Then
                    savedailog.FileName = "143TCS" & nQuarter & ".txt"
                Else
                    savedailog.FileName = "eTDS27EQ.txt"
                End If
                savedailog.Filter = "Text Files (*.txt) | *.txt"
            End If
            savewhere = ""
            CreateLog("Before Show Save Dialog.", Me.Name, "Generatefile")
            ' Cancelling the dialog leaves savewhere empty, which stops the export with a message.
            If savedailog.ShowDialog(Me) = DialogResult.OK Then
                savewhere = savedailog.FileName
            End If

            CreateLog("After Show Save Dialog.", Me.Name, "Generatefile")

            If Microsoft.VisualBasic.Len(savewhere) <= 0 Then
                MsgBox("Please Fill a Name")
                Exit Sub
            End If

            Dim TdsCertiFile1 As String
            ' The certificate and watermark sources sit beside the data folder. Replacing
            ' "Settings" in TdsFilePath with a file name turns "D:\App\Settings" into
            ' "D:\App\Watermarkimage.pdf".
            TdsCertiFile1 = Replace(TdsFilePath, "Settings", "e-mudhra.cer")

            Dim watermarkimage As String
            watermarkimage = Replace(TdsFilePath, "Settings", "Watermarkimage.pdf")
            Dim e_certistr As String = "e-mudhra.cer"
            ' Cutting everything from the last backslash onward gives the output folder.
            ' "C:\Out\eTDS26.txt" has length 17 and its reversed form has the backslash at
            ' position 11, so the left 6 characters give "C:\Out". savewhere1 and copye_certi both
            ' hold this folder.
            savewhere1 = Strings.Left(savewhere, Len(savewhere) - InStr(1, StrReverse(savewhere), "\"))
            Dim copye_certi As Object = Strings.Left(savewhere, Len(savewhere) - InStr(1, StrReverse(savewhere), "\"))
            CreateLog("After Show Save Dialog -1.", Me.Name, "Generatefile")

            ' The certificate is copied into the output folder with overwrite. When the first path
            ' is missing, the same path is rebuilt and the copy is still attempted, so a missing
            ' source raises into the outer Catch. The watermark is copied only if it exists.
            If oFs1.FileExists(TdsCertiFile1) Then
                oFs1.CopyFile(TdsCertiFile1, copye_certi & "\" & e_certistr, True)
                CreateLog("After Show Save Dialog -1 -A.", Me.Name, "Generatefile")
            Else
                CreateLog("After Show Save Dialog -1 -B.", Me.Name, "Generatefile, TdsFilePath -" & TdsFilePath)
                TdsCertiFile1 = Replace(TdsFilePath, "Settings", e_certistr)
                oFs1.CopyFile(TdsCertiFile1, copye_certi & "\" & e_certistr, True)
            End If
            CreateLog("After Show Save Dialog -2.", Me.Name, "Generatefile")
            If oFs1.FileExists(watermarkimage) Then
                oFs1.CopyFile(watermarkimage, copye_certi & "\" & "Watermarkimage.pdf", True)
            End If
            CreateLog("After Show Save Dialog -3.", Me.Name, "Generatefile")

            ' Two keybd_event calls, a press and then a release of VK_CAPITAL, turn Caps Lock off
            ' when it is on, matching the success message's instruction.
            If System.Console.CapsLock = True Then
                keybd_event(VK_CAPITAL, &H45, KEYEVENTF_EXTENDEDKEY Or 0, 0)
                keybd_event(VK_CAPITAL, &H45, KEYEVENTF_EXTENDEDKEY Or KEYEVENTF_KEYUP, 0)
            End If

            CreateLog("Start 5", "Before tdscpcutility ", "Generatefile")
            CreateLog("Start 6", "Before tdscpcutility ", "Generatefile")

            System.GC.Collect()

            ' The CSI step runs only when IsneeddownloadCSI is True and the user agrees; every
            ' other path leaves TDSCSIFile empty. TANNoForCSI is taken from deductor cell (0, 1).
            If IsneeddownloadCSI() Then


                Dim MResult As DialogResult = MessageBox.Show("For non goverment deductor CSI file is mandatory in file validation utility 1.2,9.5 and 2.191." & System.Environment.NewLine & "Do you want to download challan status enquiry ?. In case of download , internet must be available.", "Web-e-Tds", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                Dim psi2 As New ProcessStartInfo
                TANNoForCSI = sheetDeductor.Cells(0, 1).DisplayText.ToString
                If MResult = System.Windows.Forms.DialogResult.Yes Then
                    TDSCSIFile = (copye_certi & "\TDSCSI.csi")
                    TdsFilePath = SearchOSDrivePath()
                    CreateLog("Start 7", "After SearchOSDrivePath ", "Generatefile")
                    ' The utility folder is the SearchOSDrivePath result with "Settings" removed.
                    ' Without csiconfig.txt there, frmcsidate is shown instead of running the
                    ' utility.
                    Dim tdscpcutilityPath As String = Replace(TdsFilePath, "Settings", "")
                    ' TDSCSIFile briefly holds only the output folder, because that folder is what
                    ' the utility receives as its last, quoted argument.
                    TDSCSIFile = Microsoft.VisualBasic.Left(savewhere, Microsoft.VisualBasic.Len(savewhere) - Microsoft.VisualBasic.InStr(1, Microsoft.VisualBasic.StrReverse(savewhere), "\"))
                    If Not (System.IO.File.Exists(tdscpcutilityPath & "csiconfig.txt")) Then
                        Thread.Sleep(2000)
                        IsCSINeeded = False
                        obj_frmcsidate = New frmcsidate
                        obj_frmcsidate.ShowDialog()
                    Else


                        CreateLog("Start 8", "Before tdscpcutility ", "Generatefile")
                        psi2.FileName = (tdscpcutilityPath & "tdscpcutility.exe")
                        ' The argument list is fixed apart from the TAN and the quoted output
                        ' folder.
                        psi2.Arguments = 0 & " " & 2017 & " " & 0 & " " & 10 & " " & 0 & " " & "A" & " " & TANNoForCSI & " " & """" & TDSCSIFile & """"
                        psi2.WindowStyle = ProcessWindowStyle.Normal
                        Process.Start(psi2)

                        TDSCSIFile = TDSCSIFile & "\TDSCSI.csi"
                        ' After a ten-second pause, the method spins until neither the long name
                        ' nor the short 8.3 name of the utility's process is reported running. The
                        ' form's thread is blocked while it waits.
                        Thread.Sleep(10000)

                        Do
                        Loop While isRunningExe("tdscpcutility.exe")

                        Do
                        Loop While isRunningExe("tdscpc~1.exe")
                    End If
                    ' Whichever branch ran, the expected CSI path becomes the output folder plus
                    ' TDSCSI.csi.
                    TDSCSIFile = copye_certi & "\TDSCSI.csi"
                    CreateLog("Start 9", "Before CompareCompanyName ", "Generatefile")
                Else
                    TDSCSIFile = ""
                End If
            Else
                TDSCSIFile = ""
            End If
            CreateLog("Start 10", "After tdscpcutility ", "Generatefile")

            Dim objtxt As New StringBuilder

            Thread.Sleep(3000)
            ' A stale .fvu beside the output is deleted before the new text is written, for
            ' example eTDS26.fvu for eTDS26.txt.
            If File.Exists(Replace(savewhere, ".txt", ".fvu")) Then
                File.Delete(Replace(savewhere, ".txt", ".fvu"))
            End If
            ' The text is produced by GetTextdata between the workbook's BeginUpdate and
            ' EndUpdate. Afterwards the challan and deductee tables are disposed and the builder
            ' is cleared.
            workbook.BeginUpdate()
            CreateLog("Text File Generation Process.. start", "Excel -" & FormName, "File_Generation")
            objtxt.Append(GetTextdata())
            DT_ChallanDetails.Dispose()
            DT_DeducteeDetails.Dispose()
            objtxt.Clear()
            workbook.EndUpdate()
            CreateLog("Text File Generation Process.. End", "Excel -" & FormName, "File_Generation")
            FinishWaiting()
            If iLineCount > 3 Then
                iLineCount -= 1
            End If
            MsgBox("Exported Successfully to " & savewhere & " ! Please Validate Your data. Caps Lock should be off.")

            ' When no CSI download ran but a TDSCSI.csi from an earlier run sits in the output
            ' folder, that file is reused.
            If TDSCSIFile = "" AndAlso File.Exists(copye_certi & "\TDSCSI.csi") Then
                TDSCSIFile = copye_certi & "\TDSCSI.csi"
            End If
            Dim fvuversionjarpath As String = ""
            ' The jar is chosen by AccYear: 2026 and later use the 2026 jar, 2010 to 2025 the NEW
            ' jar, and 2009 or earlier the original jar. The working directory is set to the
            ' program folder before any launch.
            If Val(AccYear) >= 2026 Then
                fvuversionjarpath = Application.StartupPath & "\TDS_FVU_STANDALONENEW_2026.jar"
            ElseIf Val(AccYear) > 2009 Then
                fvuversionjarpath = Application.StartupPath & "\TDS_FVU_STANDALONENEW.jar"
            Else
                fvuversionjarpath = Application.StartupPath & "\TDS_FVU_STANDALONE.jar"
            End If
            System.IO.Directory.SetCurrentDirectory(Application.StartupPath)
            CreateLog("Step A", "Before open TDS_FVU_STANDALONE", " ")


            Thread.Sleep(1000)
            If Len(savewhere) > 0 Then
                ' SaveWhereFile keeps the output folder in lower case.
                SaveWhereFile = LCase(Strings.Left(savewhere, Len(savewhere) - InStr(1, StrReverse(savewhere), "\")))
            End If


            ' When an .err file from an earlier validation exists beside the output, it is deleted
            ' and the method ends here, so no validation starts on this run.
            If File.Exists(Replace(savewhere, ".txt", ".err")) Then
                File.Delete(Replace(savewhere, ".txt", ".err"))
                Exit Sub
            End If
            Timer1.Enabled = False
            ' With autovalidation.enc present, the jar is launched and its window is looked up by
            ' title every two seconds. The title includes the version from GetFVUVersion, or from
            ' GetOLDFVUVersion for AccYear 2009 or earlier. Timer3 then ticks each second. Without
            ' the marker, ValidateFVU runs directly, and Timer2 starts only on a True result.
            If System.IO.File.Exists(Application.StartupPath & "\autovalidation.enc") Then
                Dim psi As New ProcessStartInfo
                psi.FileName = fvuversionjarpath
                psi.WindowStyle = ProcessWindowStyle.Normal
                System.Diagnostics.Process.Start(psi)
                CreateLog("Step B-1", "After Timer3.Enabled", " ")
                Dim ParentHwnd As IntPtr

                Try
                    CreateLog("IntPtr", "frm_Details26Q", "cmdExport_click")
                    ' ParentHwnd starts at zero, so the loop keeps polling until the window is
                    ' found. An exception inside is logged and ends the wait.
                    Do While (ParentHwnd.ToInt32 = 0)
                        If Val(AccYear) > 2009 Then
                            ParentHwnd = GetWindowHandleByTitle("TDS/TCS File Validation Utility - Version " & GetFVUVersion())
                            If ParentHwnd.ToInt32 > 0 Then
                                ShowWindow(CInt(ParentHwnd), SW_SHOWNORMAL)
                                SetForegroundWindow(ParentHwnd)
                                Exit Do
                            End If
                        Else
                            ParentHwnd = FindWindow(vbNullString, "TDS/TCS File Validation Utility - Version " & GetOLDFVUVersion())


                            If ParentHwnd.ToInt32 > 0 Then

                                ShowWindow(CInt(ParentHwnd), SW_SHOWNORMAL)
                                SetForegroundWindow(ParentHwnd)
                                Exit Do
                            End If
                        End If

                        Thread.Sleep(2000)
                    Loop
                Catch ex As Exception
                    CreateLog(ex, "frm_Details26Q", "cmdExport_click")
                End Try

                CreateLog("Step B", "After btnReValidate_Click", " ")

                CreateLog("Step A", "Before Timer3.Interval", " ")
                Timer3.Interval = 1000
                Timer3.Enabled = True
                Timer3.Start()
                CreateLog("Step C", "Timer3  Start", " ")
            Else
                ' A CSI path whose file does not exist is passed to ValidateFVU as empty.
                If File.Exists(TDSCSIFile) = False Then
                    TDSCSIFile = ""
                End If
                CreateLog("Step C", "Before ValidateFVU", " ")

                If ValidateFVU(savewhere, fvuversionjarpath, TDSCSIFile) = True Then
                    Timer2.Enabled = True
                    FinishWaiting()
                End If
            End If
        Catch ex As Exception
            ' Any failure re-enables BtnVerifyData and logs the exception under this form's name.
            BtnVerifyData.Enabled = True
            CreateLog(ex, Me.Name, "Generatefile")

        End Try

    End Sub


End Class
