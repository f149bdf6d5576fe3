Imports System.Diagnostics
Imports System.Drawing.Printing
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Threading
Imports DevExpress.Spreadsheet
Imports DevExpress.Spreadsheet.Charts
Imports DevExpress.Spreadsheet.Menu
Imports DevExpress.XtraSpreadsheet
Imports Microsoft.VisualBasic.CompilerServices
Imports MySql.Data.MySqlClient
Imports Newtonsoft.Json
Imports System.Security.Cryptography
Imports System.IO.Compression
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Http
Imports WatiN.Core

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Generates the quarterly return text file from the open workbook and then starts validation.
    ''' It checks activation, checks the accounting year against the permit flags and rejects an
    ''' empty return. For premium users it can compare challan deposits with unconsumed balances. It
    ''' then asks for receipt details and a save path, writes the text through GetTextdata and
    ''' launches the validation jar. Each failed check shows a message and returns early. Any
    ''' exception that reaches the outer Catch re-enables BtnVerifyData and is logged.
    ''' </summary>
    Private Sub Generatefile(sender As Object, e As EventArgs)
        Dim TdsPath As String
        Try
            Dim fs As New Scripting.FileSystemObject
            Dim appDrive As String
            Dim flag As Boolean = True
            Dim OnlyDrive As String
            ' OnlyDrive is used twice: as the folder whose existence picks the registration
            ' branch, and as the place where the premium marker file is looked for further down.
            OnlyDrive = SearchOSDrivePath()
            ' Keeps the first three characters of the system directory's root, for example "C:\",
            ' so that file names such as TdsPath.txt can be appended directly.
            appDrive = Strings.Left(IO.Path.GetPathRoot(Environment.SystemDirectory), 3)
            CreateLog("Step 1", "before RegistrationCheckWithDiffDrive -IsActivated :" + CStr(IsActivated), "Generatefile")
            ' Registration runs only while IsActivated is False. A successful web check stores its
            ' result in IsActivated, so later calls in the same session skip this whole block.
            If IsActivated = False Then
                If System.IO.File.Exists(Application.StartupPath + "\webapp.ini") Then
                    ' webapp.ini is read as at least three lines: service URL, user name and
                    ' password, in that order. Fewer than three lines stops generation with a
                    ' message.
                    Dim settingsList As String() = System.IO.File.ReadAllLines(Application.StartupPath + "\webapp.ini")
                    If settingsList.Length >= 3 Then
                        ' The presence of webencrypt.ini means the three lines are stored as plain
                        ' text. Without it, each line is passed through EncryptionHelper.Decrypt
                        ' first.
                        If System.IO.File.Exists(Application.StartupPath + "\webencrypt.ini") Then
                            str_Url = settingsList(0)
                            username = settingsList(1)
                            password = settingsList(2)
                        Else
                            str_Url = EncryptionHelper.Decrypt(settingsList(0))
                            username = EncryptionHelper.Decrypt(settingsList(1))
                            password = EncryptionHelper.Decrypt(settingsList(2))
                        End If
                    Else
                        MessageBox.Show("webapp.ini does not have enough values.")
                        Exit Sub
                    End If

                    ' In web mode the activation result comes only from the remote check. A False
                    ' result does not stop generation here; it only leaves IsActivated False for
                    ' the next call.
                    IsActivated = RegistrationCheckWithWebApp(str_Url, username, password)
                Else
                    ' Without webapp.ini, both branches run RegistrationCheckWithDiffDrive with
                    ' OnlyDrive and 1. A failure in either branch clears IsActivated, tells the
                    ' user and leaves the method.
                    If fs.FolderExists(OnlyDrive) = True Then
                        CreateLog("Step 1", "before RegistrationCheckWithDiffDrive", "Generatefile")
                        If Not RegistrationCheckWithDiffDrive(OnlyDrive, 1) Then
                            IsActivated = False
                            MsgBox("You are not authorised to generate your file")
                            flag = False
                            Exit Sub
                        End If
                    Else
                        If fs.FileExists(appDrive + "TdsPath.txt") Then
                            TdsPath = appDrive + "TdsPath.txt"
                        Else
                            TdsPath = appDrive + "TdsPath.ini"
                        End If
                        If Not RegistrationCheckWithDiffDrive(OnlyDrive, 1) Then
                            IsActivated = False
                            MsgBox("You are not authorised to generate your file")
                            flag = False
                            Exit Sub
                        End If
                    End If
                End If
            End If
            If flag = False Then
                Exit Sub
            End If
            ' Each form keeps the accounting year in a different deductor-sheet row: row 30 for
            ' 24Q, row 29 for 26Q, and row 28 for 27Q and 27EQ. Only the first four characters are
            ' kept as the year. The quarter comes from row 31 and the deductor name from row 2 for
            ' all of them.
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

            ' TdsPath becomes the first line of TdsPath.txt, or of TdsPath.ini if the .txt file is
            ' absent, at the root of the system drive. This path is later given to GetDataSet and
            ' ExecuteNonQuery and used to locate the certificate and watermark files.
            fs = New Scripting.FileSystemObject
            If fs.FileExists(appDrive + "TdsPath.txt") Then
                Dim noformat As StreamReader = New StreamReader(appDrive + "TdsPath.txt")
                TdsPath = noformat.ReadLine()
                noformat.Close()
                noformat.Dispose()
            ElseIf fs.FileExists(appDrive + "TdsPath.ini") Then
                Dim noformat As StreamReader = New StreamReader(appDrive + "TdsPath.ini")
                TdsPath = noformat.ReadLine()
                noformat.Close()
                noformat.Dispose()
            End If
            ' In web mode the path from the drive-root file is replaced by the Settings folder
            ' beside the executable.
            If System.IO.File.Exists(Application.StartupPath + "\webapp.ini") Then
                TdsPath = Application.StartupPath + "\Settings"
            End If

            CreateLog("Step A", "Before boolPermit20242025 ", "Generatefile")

            CreateLog("Step 1", "boolPermit20252026 -" + CStr(boolPermit20252026) + "AccYear :" + AccYear, "Generatefile")
            CreateLog("Step 2", "boolPermit20262027 -" + CStr(boolPermit20262027) + "AccYear :" + AccYear, "Generatefile")

            ' Only the first True permit flag in this chain decides, from newest to oldest.
            ' AccYear must not be later than that flag's starting year. For example, if
            ' boolPermit20262027 is False and boolPermit20252026 is True, an AccYear of 2026 is
            ' refused because 2026 > 2025, and 2025 passes. If no flag is True, generation is
            ' refused.
            If boolPermit20262027 = True Then
                If AccYear > 2026 Then
                    MsgBox("You are not authorised to generate your file for F.Y. 2027-2028")
                    Exit Sub
                End If
            ElseIf boolPermit20252026 = True Then
                CreateLog("Step 1", "boolPermit20252026 -" + CStr(boolPermit20252026) + "AccYear :" + AccYear, "Generatefile")
                If AccYear > 2025 Then
                    MsgBox("You are not authorised to generate your file for F.Y. 2026-2027")
                    Exit Sub
                End If
            ElseIf boolPermit20242025 = True Then
                CreateLog("Step 1", "boolPermit20242025 -" + CStr(boolPermit20242025) + "AccYear :" + AccYear, "Generatefile")
                If AccYear > 2024 Then
                    MsgBox("You are not authorised to generate your file for F.Y. 2025-2026")
                    Exit Sub
                End If
            ElseIf boolPermit20232024 = True Then
                CreateLog("Step 1", "boolPermit20232024 -" + CStr(boolPermit20232024) + "AccYear :" + AccYear, "Generatefile")
                If AccYear > 2023 Then
                    MsgBox("You are not authorised to generate your file for F.Y. 2024-2025")
                    Exit Sub
                End If
            ElseIf boolPermit20222023 = True Then
                CreateLog("Step 1", "boolPermit20222023 -" + CStr(boolPermit20222023) + "AccYear :" + AccYear, "Generatefile")
                If AccYear > 2022 Then
                    MsgBox("You are not authorised to generate your file for F.Y. 2023-2024")
                    Exit Sub
                End If
            ElseIf boolPermit20212022 = True Then
                CreateLog("Step 1", "boolPermit20212022 -" + CStr(boolPermit20212022) + "AccYear :" + AccYear, "Generatefile")
                If AccYear > 2021 Then
                    MsgBox("You are not authorised to generate your file for F.Y. 2022-2023")
                    Exit Sub
                End If
            ElseIf boolPermit20202021 = True Then
                CreateLog("Step 2", "boolPermit20202021 -" + CStr(boolPermit20202021) + "AccYear :" + AccYear, "Generatefile")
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
                MsgBox("You are not authorised to generate your file")
                Exit Sub
            End If
            CreateLog("Step B", "Before boolPermit20242025 ", "Generatefile")
            ' A return is rejected only when the challan, deductee and salary counts are all zero;
            ' any one non-zero count lets it through.
            If dlTotalNoChallan = 0 And dlTotalNoDeductee = 0 And dlTotalNoSalary = 0 Then
                MsgBox("Nil Challan with no deductee records is not allowed.")
                Exit Sub
            End If
            ' Both flags are cleared at the start of every run, so a value left over from an
            ' earlier generation does not carry into this one.
            Downloadcertificate = False
            OverbookedChallan = False
            ' The certificate question is asked only when CertificateReason trims to "A", and the
            ' default button is No.
            If CertificateReason.Trim = "A" Then
                If MessageBox.Show("Do you want to Validate Certificate ?", "Web-e-Tds", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then
                    ' SkipToProceed is set True before the department login dialog opens.
                    ' Generation continues only if it is still True after the dialog closes.
                    SkipToProceed = True
                    objfrm_DepartmentLogin = New frm_DepartmentLogin
                    objfrm_DepartmentLogin.ShowDialog()
                    If SkipToProceed = False Then
                        Exit Sub
                    End If
                End If
            End If

            Dim dsDowloaded As New DataSet
            Dim ArrayChallantable As New ArrayList
            Dim RowAdded As Integer = 0
            Dim strDepositDate As String = ""
            Dim TotalDeposit As Double
            Dim ChallanUnconsumeamt As Double = 0
            ' Holds the bank challan numbers already reported as over-booked, so that a challan
            ' appearing on several challan rows is listed only once.
            Dim Challanopening As New Dictionary(Of Integer, Double)
            Try
                ' The premium flag is kept as text and compared with the string "True". Any
                ' exception while reading the file sets it to "False", which skips the over-booked
                ' challan check.
                If System.IO.File.Exists(OnlyDrive + "\FilePrem.enc") Then
                    Dim StreamIsPremiumUser As StreamReader = New StreamReader(Application.StartupPath + "\Settings\FilePrem.enc")
                    IsPremiumTrue = StreamIsPremiumUser.ReadLine()
                    StreamIsPremiumUser.Dispose()
                End If
            Catch ex As Exception
                IsPremiumTrue = "False"
            End Try
            If IsPremiumTrue = "True" Then
                If Not File.Exists("" + My.Application.Info.DirectoryPath + "\Overbookedvalidation.ini") Then 'Allow user to continue with old validation process in Menue utility->Settings window
                    ' Builds the financial-year label from the starting year. For example, an
                    ' AccYear of "2030" gives "2030-" plus the last two digits of 2031, which is
                    ' "2030-31".
                    Dim FinancialYear As String = AccYear + "-" + (AccYear + 1).ToString.Substring(2, 2)
                    If System.IO.File.Exists(Application.StartupPath + "\webapp.ini") Then
                        Dim settingsList As String() = System.IO.File.ReadAllLines(Application.StartupPath + "\webapp.ini")
                        If settingsList.Length >= 3 Then
                            If System.IO.File.Exists(Application.StartupPath + "\webencrypt.ini") Then
                                str_Url = settingsList(0)
                                username = settingsList(1)
                                password = settingsList(2)
                            Else
                                str_Url = EncryptionHelper.Decrypt(settingsList(0))
                                username = EncryptionHelper.Decrypt(settingsList(1))
                                password = EncryptionHelper.Decrypt(settingsList(2))
                            End If
                        Else
                            MessageBox.Show("webapp.ini does not have enough values.")
                            Exit Sub
                        End If

                        Dim Tanno As String = Global_TAN
                        Dim FinYear As String = FinancialYear
                        Dim UpdateDate As String = Today.Date.ToString("dd/MM/yyyy")

                        ' First looks for challans whose unconsumed amounts were already refreshed
                        ' today, through the web service in web mode and otherwise from the local
                        ' database.
                        Dim dt As DataTable = GetDowloadedChallanList_UnconsumedDate(str_Url, username, password, Tanno, FinYear, UpdateDate).Result
                        dsDowloaded.Tables.Add(dt)
                    Else
                        ' The MULTIUSER query matches rows with today's refresh date only. The
                        ' SINGLEUSER query forces the database name to TDSMain.mdb and also
                        ' accepts rows created today.
                        If Glb_TDSType = "MULTIUSER" Then
                            Dim drstr As String = "SELECT * FROM dowloadedchallan WHERE Tanno ='" & Global_TANNo & "' AND FinancialYear ='" & FinancialYear & "' And UpdateDtUnconsumed = " & StrDateFormtQuery(Today.Date.ToString("dd/MMM/yyyy")) & ""
                            dsDowloaded = GetDataSet(drstr, DatabaseComp_Main, TdsPath)
                        ElseIf Glb_TDSType = "SINGLEUSER" Then
                            Dim drstr As String
                            DatabaseComp_Main = "TDSMain.mdb"
                            drstr = "SELECT * FROM dowloadedchallan WHERE Tanno ='" & Global_TANNo & "' AND FinancialYear ='" & FinancialYear & "' And Format(cdate(UpdateDtUnconsumed),'dd/MMM/yyyy') = " & StrDateFormtQuery(Today.Date.ToString("dd/MMM/yyyy")) & " or Format(cdate(CreateDt),'dd/MMM/yyyy') = " & StrDateFormtQuery(Today.Date.ToString("dd/MMM/yyyy")) & ""
                            dsDowloaded = GetDataSet(drstr, DatabaseComp_Main, TdsPath)
                        End If
                    End If
                    ' The over-booked check is optional, and its default button is No. Answering
                    ' Yes sets OverbookedChallan, and the deposit comparison below runs only on
                    ' this path.
                    If MessageBox.Show("Do you want to Validate Overbooked challan ?", "Web-e-Tds", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then
                        OverbookedChallan = True
                        ' The balances are refreshed from the department site only when none were
                        ' refreshed today. Otherwise the rows already loaded into dsDowloaded are
                        ' used as they are.
                        If dsDowloaded.Tables(0).Rows.Count < 1 Then
                            Try

                                Dim ChallanFinYear As String = AccYear + "-" + (AccYear + 1).ToString.Substring(2, 2)
                                Dim strDTQueryunc As String = ""
                                Dim dsUncons As New DataSet
                                ' The period covers the Indian financial year: 1 April of AccYear
                                ' to 31 March of the following year.
                                Dim fromdate As Date = New Date(AccYear, 4, 1)
                                Dim todate As Date = New Date(AccYear + 1, 3, 31)
                                If System.IO.File.Exists(Application.StartupPath + "\webapp.ini") Then
                                    Dim settingsList As String() = System.IO.File.ReadAllLines(Application.StartupPath + "\webapp.ini")
                                    If settingsList.Length >= 3 Then
                                        If System.IO.File.Exists(Application.StartupPath + "\webencrypt.ini") Then
                                            str_Url = settingsList(0)
                                            username = settingsList(1)
                                            password = settingsList(2)
                                        Else
                                            str_Url = EncryptionHelper.Decrypt(settingsList(0))
                                            username = EncryptionHelper.Decrypt(settingsList(1))
                                            password = EncryptionHelper.Decrypt(settingsList(2))
                                        End If
                                    Else
                                        MessageBox.Show("webapp.ini does not have enough values.")
                                        Exit Sub
                                    End If
                                    ' PremUnconsumedAmt is reset to False before every call that
                                    ' takes it.
                                    PremUnconsumedAmt = False

                                    Dim dt As DataTable = GetDowloadedChallanListData(str_Url, username, password, Global_TAN, ChallanFinYear, fromdate, todate, PremUnconsumedAmt).Result
                                    dsUncons.Tables.Add(dt)
                                Else
                                    If Glb_TDSType = "MULTIUSER" Then
                                        strDTQueryunc = "Select * from DowloadedChallan where TanNo='" & Global_TANNo & "' and FinancialYear = '" & ChallanFinYear & "' and DateofPayment>=" & GetDateNumber(fromdate.Date) & " and  DateofPayment<=" & GetDateNumber(todate.Date) & " order by DateofPayment"
                                    Else
                                        strDTQueryunc = "Select * from DowloadedChallan where TanNo='" & Global_TANNo & "' and FinancialYear = '" & ChallanFinYear & "' and Format(cdate(DateofPayment),'dd/MMM/yyyy')>=" & StrDateFormtQuery(fromdate.Date) & " and  Format(cdate(DateofPayment),'dd/MMM/yyyy')<=" & StrDateFormtQuery(todate.Date) & " order by DateofPayment"
                                    End If
                                    dsUncons = GetDataSet(strDTQueryunc, DatabaseComp_Main, TdsPath)
                                End If
                                ' When no downloaded challans exist for the year,
                                ' GetandInsertChallanInTable supplies them instead.
                                If dsUncons.Tables(0).Rows.Count = 0 Then
                                    dsUncons = GetandInsertChallanInTable(TdsPath)
                                End If
                                If dsUncons IsNot Nothing AndAlso dsUncons.Tables.Count > 0 Then

                                    Dim flag_tr As Boolean = False

                                    ' The PostActivity object is driven by method names passed as
                                    ' strings to CallMethod, with the arguments given in an object
                                    ' array.
                                    objPostActivity = New BrasatiaPostActivity.PostActivity("BrasaTiaUserControl", "testRequest.TracesDashboard.DITOperation", "TDS")

                                    Dim myArgs As String() = {}
                                    ' Reuses an existing portal session if there is one. Otherwise
                                    ' a new login form is created, shown only when IsCredential is
                                    ' True, and its IsLoggedIn result decides whether to go on.
                                    flag_tr = objPostActivity.CallMethod("AllreadyLogedIN", myArgs)

                                    If (flag_tr = False) Then
                                        objfrm_DepartmentLogin = New frm_DepartmentLogin
                                        If objfrm_DepartmentLogin.IsCredential() Then
                                            objfrm_DepartmentLogin.ShowDialog()
                                        End If

                                        flag_tr = objfrm_DepartmentLogin.IsLoggedIn

                                    End If
                                    If (flag_tr = True) Then
                                        TraceLogin = True
                                        Dim strError As String = ""
                                        Dim oDataTableUConsume As New DataTable()
                                        ' The array carries the input challans, an empty output
                                        ' table and an error string. The code reads element 1 for
                                        ' the result table and element 2 for the error text after
                                        ' the call.
                                        Dim myArgsUnConsume = {dsUncons.Tables(0), oDataTableUConsume, strError}

                                        ' On failure the returned error text is shown if there is
                                        ' any, otherwise a generic message. No balances are
                                        ' changed on this path.
                                        If objPostActivity.CallMethod("Get_UnconsumedChallanDetail", myArgsUnConsume) = False Then
                                            If (myArgsUnConsume.Length > 0) Then
                                                strError = myArgsUnConsume(2)
                                                If (strError.Length > 0) Then
                                                    MessageBox.Show(strError, "Web-e-TDS")
                                                Else
                                                    MessageBox.Show("Unable to get unconsumed challan.", "Web-e-TDS")
                                                End If
                                            End If

                                        Else
                                            If dsUncons.Tables(0).Rows.Count > 0 Then
                                                ' Every challan of this TAN and of the first row's
                                                ' financial year is reset to zero first. Challans
                                                ' missing from the portal result therefore end with
                                                ' an unconsumed amount of 0.
                                                ExecuteNonQuery("UPDATE DowloadedChallan SET UnconsumedAmt = 0 WHERE Tanno='" & Global_TANNo & "' and FinancialYear='" & dsUncons.Tables(0).Rows(0).Item("FinancialYear") & "'", DatabaseComp_Main, TdsPath)

                                            End If
                                            If (myArgsUnConsume.Length > 0) Then
                                                oDataTableUConsume = myArgsUnConsume(1)
                                            End If

                                            Dim challanList As List(Of ChallanUpdate) = New List(Of ChallanUpdate)()

                                            If (IsNothing(oDataTableUConsume) = False) Then

                                                If (oDataTableUConsume.Rows.Count > 0) Then
                                                    ' Each returned challan row is written back in one
                                                    ' of three ways: queued for a single web update,
                                                    ' updated in MULTIUSER SQL, or updated in
                                                    ' single-user Access SQL.
                                                    For m As Integer = 0 To oDataTableUConsume.Rows.Count - 1

                                                        If System.IO.File.Exists(Application.StartupPath + "\webapp.ini") Then

                                                            ' The time parts are not zero-padded, so 9 hours, 5
                                                            ' minutes and 7 seconds is stored as "9:5:7".
                                                            Dim currenttimeWeb As String = DateTime.Now.Hour & ":" & Now.Minute & ":" & Now.Second

                                                            Dim ct = New ChallanUpdate()
                                                            ' In web mode the UPDATE statement is only built
                                                            ' here. All of them are sent together through
                                                            ' UpdateDowloadedChallanLisT after the loop.
                                                            ct.Querystr = "UPDATE DowloadedChallan SET  UnconsumedAmt  = " & oDataTableUConsume.Rows(m).Item("UnconsumedAmt") & " , UpdateDtUnconsumed = CURRENT_DATE() + 0, UpdateTimeUnconsumed='" & currenttimeWeb & "'  WHERE BSRCode=" & oDataTableUConsume.Rows(m).Item("BSRCode") & " and ChallanNumber=" & oDataTableUConsume.Rows(m).Item("ChallanNumber") & " and Amount=" & oDataTableUConsume.Rows(m).Item("Amount") & " and dateOfPayment=" & oDataTableUConsume.Rows(m).Item("dateOfPayment") & " and Tanno='" & oDataTableUConsume.Rows(m).Item("Tanno") & "' and FinancialYear='" & oDataTableUConsume.Rows(m).Item("FinancialYear") & "'"
                                                            challanList.Add(ct)

                                                        ElseIf Glb_TDSType = "MULTIUSER" Then
                                                            Dim currenttime As String = DateTime.Now.Hour & ":" & Now.Minute & ":" & Now.Second
                                                            ExecuteNonQuery("UPDATE DowloadedChallan SET  UnconsumedAmt  = " & oDataTableUConsume.Rows(m).Item("UnconsumedAmt") & " , UpdateDtUnconsumed = CURRENT_DATE() + 0, UpdateTimeUnconsumed='" & currenttime & "'  WHERE BSRCode=" & oDataTableUConsume.Rows(m).Item("BSRCode") & " and ChallanNumber=" & oDataTableUConsume.Rows(m).Item("ChallanNumber") & " and Amount=" & oDataTableUConsume.Rows(m).Item("Amount") & " and dateOfPayment=" & oDataTableUConsume.Rows(m).Item("dateOfPayment") & " and Tanno='" & oDataTableUConsume.Rows(m).Item("Tanno") & "' and FinancialYear='" & oDataTableUConsume.Rows(m).Item("FinancialYear") & "'", DatabaseComp_Main, TdsPath)
                                                        Else
                                                            Dim CurrentDate As String = DateTime.Now.Date & " " & DateTime.Now.Hour & ":" & Now.Minute & ":" & Now.Second
                                                            ' The Access form writes the date and time as one
                                                            ' quoted string and matches dateOfPayment as a #
                                                            ' literal in MM/dd/yyyy order.
                                                            ExecuteNonQuery("UPDATE DowloadedChallan Set UnconsumedAmt = " & oDataTableUConsume.Rows(m).Item("UnconsumedAmt") & " , UpdateDtUnconsumed= '" & CurrentDate & "'  WHERE BSRCode=" & oDataTableUConsume.Rows(m).Item("BSRCode") & " and ChallanNumber=" & oDataTableUConsume.Rows(m).Item("ChallanNumber") & " and Amount=" & oDataTableUConsume.Rows(m).Item("Amount") & " and dateOfPayment=#" & Format(oDataTableUConsume.Rows(m).Item("dateOfPayment"), "MM/dd/yyyy") & "# and Tanno='" & oDataTableUConsume.Rows(m).Item("Tanno") & "' and FinancialYear='" & oDataTableUConsume.Rows(m).Item("FinancialYear") & "'", DatabaseComp_Main, TdsPath)

                                                        End If

                                                    Next

                                                End If

                                            End If

                                            If System.IO.File.Exists(Application.StartupPath + "\webapp.ini") Then
                                                Dim settingsList As String() = System.IO.File.ReadAllLines(Application.StartupPath + "\webapp.ini")
                                                If settingsList.Length >= 3 Then
                                                    If System.IO.File.Exists(Application.StartupPath + "\webencrypt.ini") Then
                                                        str_Url = settingsList(0)
                                                        username = settingsList(1)
                                                        password = settingsList(2)
                                                    Else
                                                        str_Url = EncryptionHelper.Decrypt(settingsList(0))
                                                        username = EncryptionHelper.Decrypt(settingsList(1))
                                                        password = EncryptionHelper.Decrypt(settingsList(2))
                                                    End If
                                                Else
                                                    MessageBox.Show("webapp.ini does not have enough values.")
                                                    Exit Sub
                                                End If
                                                PremUnconsumedAmt = False
                                                ' Sends the queued updates in one request and blocks
                                                ' on Result until the service answers.
                                                Dim Recv = UpdateDowloadedChallanLisT(str_Url, username, password, Global_TAN, ChallanFinYear, challanList).Result
                                            End If

                                        End If
                                    End If
                                End If
                                ' After the refresh, today's refreshed challans are loaded again
                                ' into dsDowloaded, which the comparison below reads.
                                If System.IO.File.Exists(Application.StartupPath + "\webapp.ini") Then

                                    Dim settingsList As String() = System.IO.File.ReadAllLines(Application.StartupPath + "\webapp.ini")
                                    If settingsList.Length >= 3 Then
                                        If System.IO.File.Exists(Application.StartupPath + "\webencrypt.ini") Then
                                            str_Url = settingsList(0)
                                            username = settingsList(1)
                                            password = settingsList(2)
                                        Else
                                            str_Url = EncryptionHelper.Decrypt(settingsList(0))
                                            username = EncryptionHelper.Decrypt(settingsList(1))
                                            password = EncryptionHelper.Decrypt(settingsList(2))
                                        End If
                                    Else
                                        MessageBox.Show("webapp.ini does not have enough values.")
                                        Exit Sub
                                    End If

                                    Dim Tanno As String = Global_TAN
                                    Dim FinYear As String = FinancialYear
                                    Dim UpdateDate As String = Today.Date.ToString("dd/MM/yyyy")

                                    Dim dt As DataTable = GetDowloadedChallanList_UnconsumedDate(str_Url, username, password, Tanno, FinYear, UpdateDate).Result
                                    dsDowloaded.Tables.Add(dt)
                                Else
                                    If Glb_TDSType = "MULTIUSER" Then
                                        Dim drstr As String = "SELECT * FROM dowloadedchallan WHERE Tanno ='" & Global_TANNo & "' AND FinancialYear ='" & FinancialYear & "' And UpdateDtUnconsumed = " & StrDateFormtQuery(Today.Date.ToString("dd/MMM/yyyy")) & ""
                                        dsDowloaded = GetDataSet(drstr, DatabaseComp_Main, TdsPath)
                                    ElseIf Glb_TDSType = "SINGLEUSER" Then
                                        Dim drstr As String
                                        DatabaseComp_Main = "TDSMain.mdb"
                                        ' Unlike the first lookup, this SINGLEUSER query matches
                                        ' rows refreshed today only and does not include rows
                                        ' created today.
                                        drstr = "SELECT * FROM dowloadedchallan WHERE Tanno ='" & Global_TANNo & "' AND FinancialYear ='" & FinancialYear & "' And Format(cdate(UpdateDtUnconsumed),'dd/MMM/yyyy') = " & StrDateFormtQuery(Today.Date.ToString("dd/MMM/yyyy")) & ""
                                        dsDowloaded = GetDataSet(drstr, DatabaseComp_Main, TdsPath)
                                    End If
                                End If
                            Catch ex As Exception
                                ' Any failure during the refresh ends generation without a
                                ' message.
                                Exit Sub
                            End Try
                            If dsDowloaded Is Nothing Then
                                Exit Sub
                            End If
                        End If

                        Dim Tr As Integer = 0
                        Dim i As Integer = 0
                        Dim DTchallanNo As Integer
                        ' dtChallanDeposit is rebuilt on every run and holds one row per deductee
                        ' line: challan serial, bank challan number, deposit date and deposited
                        ' amount.
                        dtChallanDeposit = New DataTable
                        dtChallanDeposit.Columns.Add("ChallanSRNo", System.Type.GetType("System.Double"))
                        dtChallanDeposit.Columns.Add("BankChallanNo", System.Type.GetType("System.Double"))
                        dtChallanDeposit.Columns.Add("ChallanDate", System.Type.GetType("System.String"))
                        dtChallanDeposit.Columns.Add("TotalDeposit", System.Type.GetType("System.Double"))

                        Tr = sheet.Rows.LastUsedIndex
                        For r = 2 To Tr
                            ' Reading starts at row 2 and stops at the first row whose columns 0
                            ' and 1 are both blank, or whose column 1 reads "End of Data" in any
                            ' letter case.
                            If (Trim(sheet.Cells(r, 0).DisplayText.ToString()) = "" And Trim(sheet.Cells(r, 1).DisplayText.ToString()) = "") OrElse (Trim(sheet.Cells(r, 1).DisplayText.ToString()).ToUpper = "End of Data".ToUpper()) Then
                                Exit For
                            End If
                            Dim DT As DataRow = dtChallanDeposit.NewRow()

                            ' For 24Q the bank challan number is always 0, the challan serial
                            ' comes from column 11 and the deposit from column 12.
                            If FormName = "24Q" Then
                                DTchallanNo = 0
                                DT("ChallanSRNo") = Val(sheet.Cells(r, 11).DisplayText.ToString())
                                DT("BankChallanNo") = DTchallanNo
                                TotalDeposit = Val(sheet.Cells(r, 12).DisplayText.ToString())
                                strDepositDate = sheet.Cells(r, 14).DisplayText.ToString().ToString()

                            ElseIf FormName = "27EQ" Then
                                ' 27EQ reads the bank challan number from column 18, the serial
                                ' from 19, the deposit from 17 and the date from 16. A blank
                                ' challan cell gives 0.
                                If sheet.Cells(r, 18).DisplayText.ToString().Trim.Length = 0 Then
                                    DTchallanNo = 0
                                Else
                                    DTchallanNo = Val(sheet.Cells(r, 18).DisplayText.ToString())
                                End If
                                DT("BankChallanNo") = DTchallanNo
                                DT("ChallanSRNo") = Val(sheet.Cells(r, 19).DisplayText.ToString())
                                TotalDeposit = Val(sheet.Cells(r, 17).DisplayText.ToString())
                                strDepositDate = sheet.Cells(r, 16).DisplayText.ToString().ToString()

                            Else
                                ' The remaining forms read the bank challan number from column 17,
                                ' the serial from 18, the deposit from 15 and the date from 14.
                                If sheet.Cells(r, 17).DisplayText.ToString().Trim.Length = 0 Then
                                    DTchallanNo = 0
                                Else
                                    DTchallanNo = Val(sheet.Cells(r, 17).DisplayText.ToString())
                                End If
                                DT("BankChallanNo") = DTchallanNo
                                DT("ChallanSRNo") = Val(sheet.Cells(r, 18).DisplayText.ToString())
                                TotalDeposit = Val(sheet.Cells(r, 15).DisplayText.ToString())
                                strDepositDate = sheet.Cells(r, 14).DisplayText.ToString().ToString()

                            End If

                            DT("TotalDeposit") = TotalDeposit
                            DT("ChallanDate") = strDepositDate

                            dtChallanDeposit.Rows.Add(DT)
                            RowAdded += 1
                        Next
                        dtChallanDeposit.AcceptChanges()

                        ' The challan sheet is scanned from row 3 up to and including row 3 +
                        ' RowAdded, so it covers one more row than the number of deductee rows
                        ' read above.
                        Dim challanrowadd As Integer = 3 + RowAdded
                        i = 3
                        For i = 3 To challanrowadd
                            If FormName = "24Q" Then
                                ' The bank challan number comes from the primary column, or from
                                ' the next column when the primary one is blank.
                                If sheetChallan.Cells(i, 12).DisplayText.ToString().Trim.Length = 0 Then
                                    DTchallanNo = Val(sheetChallan.Cells(i, 13).DisplayText.ToString())
                                Else
                                    DTchallanNo = Val(sheetChallan.Cells(i, 12).DisplayText.ToString())
                                End If
                                Dim ChallanTotStsh As Integer = Val(sheetChallan.Cells(i, 0).DisplayText.ToString())
                                ' Sums the deposits of all deductee rows carrying this challan
                                ' serial. For example, rows of 5000 and 3000 under serial 1 give a
                                ' TotalDeposit of 8000.
                                TotalDeposit = Val(NullCheckString(dtChallanDeposit.Compute("sum(TotalDeposit)", "ChallanSRNo = " & ChallanTotStsh)))
                                strDepositDate = sheetChallan.Cells(i, 10).DisplayText.ToString().ToString()

                            Else
                                If sheetChallan.Cells(i, 13).DisplayText.ToString().Trim.Length = 0 Then
                                    DTchallanNo = Val(sheetChallan.Cells(i, 14).DisplayText.ToString())
                                Else
                                    DTchallanNo = Val(sheetChallan.Cells(i, 13).DisplayText.ToString())
                                End If
                                Dim ChallanTotStsh As Integer = Val(sheetChallan.Cells(i, 0).DisplayText.ToString())
                                TotalDeposit = Val(NullCheckString(dtChallanDeposit.Compute("sum(TotalDeposit)", "ChallanSRNo = " & ChallanTotStsh)))
                                strDepositDate = sheetChallan.Cells(i, 11).DisplayText.ToString().ToString()

                            End If
                            ' Only positive challan numbers not yet reported are checked. A zero
                            ' number, such as every 24Q row here, never enters the comparison.
                            If Challanopening.ContainsKey(DTchallanNo) = False And DTchallanNo > 0 Then

                                ' The first downloaded row with the same challan number supplies
                                ' the challan amount and its unconsumed balance. With no match
                                ' both stay 0, so any positive deposit counts as excess.
                                Dim row As DataRow() = dsDowloaded.Tables(0).Select("ChallanNumber =" & Val(DTchallanNo) & "")
                                Dim UnconsumAmtstr As Double = 0
                                Dim DowloadChllnAmtstr As Double = 0
                                ChallanUnconsumeamt = 0
                                If row.Length > 0 Then
                                    UnconsumAmtstr = row(0).Item("Amount")
                                    ChallanUnconsumeamt = row(0).Item("UnconsumedAmt")
                                End If

                                ' Continuing the example, an unconsumed balance of 6000 against
                                ' 8000 deposited records an excess of 2000. The stored array then
                                ' holds the challan number, date, challan amount, 6000, 8000, 2000
                                ' and the quarter.
                                If TotalDeposit > ChallanUnconsumeamt Then
                                    DowloadChllnAmtstr = TotalDeposit - ChallanUnconsumeamt
                                    Dim ArrChallan() As Object = {DTchallanNo, strDepositDate, UnconsumAmtstr, ChallanUnconsumeamt, TotalDeposit, DowloadChllnAmtstr, nQuarter}
                                    ArrayChallantable.Add(ArrChallan)
                                    TotalDeposit = 0
                                    ChallanUnconsumeamt = 0
                                    ' The challan number is recorded with a value of 0, because
                                    ' TotalDeposit was just reset; only the key is used to skip
                                    ' repeats.
                                    Challanopening.Add(DTchallanNo, TotalDeposit)
                                End If

                            End If
                        Next
                        ' Over-booked challans are shown in the certificate error list under the
                        ' EXCESS_DEPOSIT option. Generation goes on only if SkipToProceed is True
                        ' once that dialog closes.
                        If ArrayChallantable.Count > 0 Then
                            obj_CertiicateList = New Frm_CertifiacteErrorList()
                            obj_CertiicateList.setOption("EXCESS_DEPOSIT", ArrayChallantable)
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
            ' The receipt dialog is modal. Generation continues only when frmReceiptclose is True
            ' after it closes.
            obj_FrmReceiptno = New FrmReceiptno
            obj_FrmReceiptno.BringToFront()
            CreateLog("step 2", "Before Receiptno ", "Generatefile")
            obj_FrmReceiptno.ShowDialog()
            CreateLog("Start 3", "After Receiptno ", "Generatefile")
            obj_FrmReceiptno = Nothing
            If frmReceiptclose = False Then
                Exit Sub
            End If

            Dim Filepath As String
            Filepath = Path.GetDirectoryName(FileName)

            System.Threading.Thread.Sleep(1000)

            Dim savedialog As SaveFileDialog = New SaveFileDialog()

            ' 24Q reads the receipt flag and value from deductor rows 49 and 50, the other forms
            ' from rows 47 and 48. Each form suggests its own default text file name.
            If FormName = "24Q" Then
                strRecYesNo = Trim(sheetDeductor.Cells(49, 1).DisplayText.ToString())
                strReceiptvalue = Trim(sheetDeductor.Cells(50, 1).Value.ToString())
                CreateLog("Start 4", "After strReceiptvalue ", "Generatefile")
                CreateLog("Start 7", "before savedailog.FileName ", "Generatefile")
                savedailog.FileName = "eTDS24.txt"
                savedailog.Filter = "Text Files (*.txt) | *.txt"
                CreateLog("Start 8", "after savedailog.FileName ", "Generatefile")
            ElseIf FormName = "26Q" Then
                CreateLog("Start 2", "After Receiptno ", "Generatefile")
                strRecYesNo = Trim(sheetDeductor.Cells(47, 1).DisplayText.ToString())
                strReceiptvalue = Trim(sheetDeductor.Cells(48, 1).Value.ToString())
                CreateLog("Start 3", "After Receiptno ", "Generatefile")
                savedailog.FileName = "eTDS26.txt"
                savedailog.Filter = "Text Files (*.txt) | *.txt"
                CreateLog("Start 4", "After Receiptno ", "Generatefile")

            ElseIf FormName = "27Q" Then
                CreateLog("Start 2", "After Receiptno ", "Generatefile")
                strRecYesNo = Trim(sheetDeductor.Cells(47, 1).DisplayText.ToString())
                strReceiptvalue = Trim(sheetDeductor.Cells(48, 1).Value.ToString())
                CreateLog("Start 3", "After Receiptno ", "Generatefile")
                savedailog.FileName = "eTDS27.txt"
                savedailog.Filter = "Text Files (*.txt) | *.txt"
                CreateLog("Start 4", "After Receiptno ", "Generatefile")

            ElseIf FormName = "27EQ" Then
                strRecYesNo = Trim(sheetDeductor.Cells(47, 1).DisplayText.ToString())
                strReceiptvalue = Trim(sheetDeductor.Cells(48, 1).Value.ToString())
                savedailog.FileName = "eTDS27EQ.txt"
                savedailog.Filter = "Text Files (*.txt) | *.txt"
            End If
            Dim certificate As String
            Dim watermark As String
            Dim certificatetovalidation As String
            savewhere = ""
            CreateLog("Before Show Save Dialog.", Me.Name, "Generatefile")
            ' savewhere is filled only when the user confirms the dialog, so cancelling leaves it
            ' empty and ends generation below.
            If (savedailog.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK) Then
                savewhere = savedailog.FileName

            End If
            CreateLog("After Show Save Dialog.", Me.Name, "Generatefile")
            If Len(savewhere) <= 0 Then
                MsgBox("Please Fill a Name")
                Exit Sub
            End If

            ' The certificate and watermark paths are made by replacing "Settings" in TdsPath with
            ' the file name, which places them in the parent folder of Settings.
            certificate = Replace(TdsPath, "Settings", "e-mudhra.cer")
            watermark = Replace(TdsPath, "Settings", "Watermarkimage.pdf")

            certificatetovalidation = "e-mudhra.cer"
            ' Removes the file name after the last backslash. For "C:\out\eTDS26.txt" (17
            ' characters), the reversed string has its first "\" at position 11, and Left(17 − 11)
            ' gives "C:\out".
            savewhere1 = Strings.Left(savewhere, Len(savewhere) - InStr(1, StrReverse(savewhere), "\"))
            Dim savewhere2 = Strings.Left(savewhere, Len(savewhere) - InStr(1, StrReverse(savewhere), "\"))
            CreateLog("After Show Save Dialog -1.", Me.Name, "Generatefile")

            ' The certificate file is copied into the output folder with overwrite on, so an older
            ' copy there is replaced.
            If fs.FileExists(certificate) = True Then
                fs.CopyFile(certificate, savewhere2 & "\" & certificatetovalidation, True)
                CreateLog("After Show Save Dialog -1 -A.", Me.Name, "Generatefile")
            Else
                CreateLog("After Show Save Dialog -1 -B.", Me.Name, "Generatefile, TdsFilePath -" & TdsPath)
                certificate = Replace(TdsPath, "Settings", certificatetovalidation)
                fs.CopyFile(certificate, savewhere2 & "\" & certificatetovalidation, True)
            End If

            CreateLog("After Show Save Dialog -2.", Me.Name, "Generatefile")
            ' The watermark PDF is copied beside the output only when it exists. A missing
            ' watermark is not an error.
            If fs.FileExists(watermark) = True Then
                fs.CopyFile(watermark, savewhere2 & "\" & "Watermarkimage.pdf", True)
            End If
            CreateLog("After Show Save Dialog -3.", Me.Name, "Generatefile")
            ' Runs only while Caps Lock is on. The second call repeats the first with &H2 added to
            ' the flags, and the success message below asks for Caps Lock to be off during
            ' validation.
            If Console.CapsLock Then
                keybd_event(&H14, &H45, &H1, 0)
                keybd_event(&H14, &H45, &H1 Or &H2, 0)
            End If
            CreateLog("Start 5", "Before tdscpcutility ", "Generatefile")
            Dim StrCSI As New System.Text.StringBuilder

            CreateLog("Start 6", "Before tdscpcutility ", "Generatefile")

            GC.Collect()
            ' A CSI file is offered only when IsneeddownloadCSI returns True. Otherwise TDSCSIFile
            ' is left empty.
            If IsneeddownloadCSI() = True Then
                Dim qstx As DialogResult = MessageBox.Show("For non goverment deductor CSI file is mandatory in file validation utility 1.2,9.5 and 2.191." & Environment.NewLine & "Do you want to download challan status enquiry ?. In case of download , internet must be available.", "Web-e-Tds", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                Dim StarpChClActivation As New ProcessStartInfo

                ' The TAN passed to the download tool is read from the first row of the deductor
                ' sheet.
                TANNoForCSI = sheetDeductor.Cells(0, 1).DisplayText.ToString

                If qstx = System.Windows.Forms.DialogResult.Yes Then
                    TDSCSIFile = savewhere2 & "\TDSCSI.csi"
                    TdsPath = SearchOSDrivePath()
                    CreateLog("Start 7", "After SearchOSDrivePath ", "Generatefile")
                    Dim CsiDrive = Replace(TdsPath, "Settings", "")
                    TDSCSIFile = Strings.Left(savewhere, Len(savewhere) - InStr(1, StrReverse(savewhere), "\"))
                    Dim fsf1 = Replace(TdsPath, "Settings", "CSIPath.txt")

                    ' Without csiconfig.txt next to the Settings folder, the CSI date form is
                    ' shown instead of starting the download tool.
                    If System.IO.File.Exists(CsiDrive + "csiconfig.txt") = False Then

                        Threading.Thread.Sleep(2000)

                        IsCSINeeded = False
                        obj_frmcsidate = New frmcsidate
                        obj_frmcsidate.ShowDialog()
                    Else
                        CreateLog("Start 8", "Before tdscpcutility ", "Generatefile")
                        StarpChClActivation.FileName = CsiDrive + "tdscpcutility.exe"
                        ' The download tool receives fixed leading arguments, then the TAN and the
                        ' output folder, with the folder quoted so that paths containing spaces
                        ' stay as one argument.
                        StarpChClActivation.Arguments = 0 & " " & 2017 & " " & 0 & " 10 0 A " & TANNoForCSI & " """ + TDSCSIFile + """"
                        StarpChClActivation.WindowStyle = ProcessWindowStyle.Normal
                        Process.Start(StarpChClActivation)
                        TDSCSIFile = TDSCSIFile & "\TDSCSI.csi"

                        ' Waits ten seconds and then spins until no process is running under
                        ' either name of the download tool. No timeout applies, so a tool that
                        ' never exits holds this method here.
                        System.Threading.Thread.Sleep(10000)
                        While (CBool(isRunningExe("tdscpcutility.exe")))
                        End While
                        While (CBool(isRunningExe("tdscpc~1.exe")))
                        End While
                    End If
                    ' Whichever branch ran, the expected CSI file is the fixed name TDSCSI.csi
                    ' inside the output folder.
                    TDSCSIFile = savewhere2 & "\TDSCSI.csi"
                    CreateLog("Start 9", "Before CompareCompanyName ", "Generatefile")

                Else
                    TDSCSIFile = ""
                End If
            Else
                TDSCSIFile = ""
            End If
            CreateLog("Start 10", "After tdscpcutility ", "Generatefile")

            Dim StrFVU As New System.Text.StringBuilder
            System.Threading.Thread.Sleep(3000)

            ' Deletes any older validated file beside the output. For example, "C:\out\eTDS26.txt"
            ' leads to "C:\out\eTDS26.fvu" being removed.
            If System.IO.File.Exists(Replace(savewhere, ".txt", ".fvu")) Then
                System.IO.File.Delete(Replace(savewhere, ".txt", ".fvu"))
            End If
            ' Spreadsheet updates are suspended while GetTextdata reads the workbook, and resumed
            ' by EndUpdate once the text has been built.
            workbook.BeginUpdate()
            CreateLog("Text File Generation Process.. start", "Excel -" & FormName, "File_Generation")
            StrFVU.Append(GetTextdata())
            ' The challan and deductee tables are disposed straight after the text is built, and
            ' the collected text is cleared.
            DT_ChallanDetails.Dispose()
            DT_DeducteeDetails.Dispose()
            StrFVU.Clear()
            workbook.EndUpdate()
            CreateLog("Text File Generation Process.. End", "Excel -" & FormName, "File_Generation")

            FinishWaiting()
            ' iLineCount is lowered by one only when it is above 3.
            If iLineCount > 3 Then
                iLineCount -= 1
            End If
            MsgBox("Exported Successfully to " & savewhere & " ! Please Validate Your data. Caps Lock should be off.")
            ' A CSI file already in the output folder is used even if the user declined the
            ' download.
            If TDSCSIFile = "" AndAlso System.IO.File.Exists(savewhere2 & "\TDSCSI.csi") Then
                TDSCSIFile = savewhere2 & "\TDSCSI.csi"
            End If
            Dim jarFile As String
            ' The validation jar depends on the year. For example, 2026 or later uses the 2026
            ' jar, 2010 to 2025 uses the newer jar, and 2009 or earlier uses the oldest one.
            If Val(AccYear) >= 2026 Then
                jarFile = Application.StartupPath & "\TDS_FVU_STANDALONENEW_2026.jar"

            ElseIf Val(AccYear) > 2009 Then
                jarFile = Application.StartupPath & "\TDS_FVU_STANDALONENEW.jar"
            Else
                jarFile = Application.StartupPath & "\TDS_FVU_STANDALONE.jar"
            End If
            ' The current directory is set to the executable's folder before launching the jar.
            Directory.SetCurrentDirectory(Application.StartupPath)
            CreateLog("Step A", "Before open TDS_FVU_STANDALONE", " ")
            System.Threading.Thread.Sleep(1000)

            If Len(savewhere) > 0 Then
                ' SaveWhereFile keeps the output folder in lower case, using the same file-name
                ' removal as savewhere1.
                SaveWhereFile = LCase(Strings.Left(savewhere, Len(savewhere) - InStr(1, StrReverse(savewhere), "\")))
            End If

            Timer1.Enabled = False
            ' When autovalidation.enc exists, the jar is opened directly and the user works inside
            ' its window. Otherwise ValidateFVU runs it with the output file, jar path and CSI
            ' path.
            If System.IO.File.Exists(Application.StartupPath + "\autovalidation.enc") Then
                Process.Start(New ProcessStartInfo() With {
                   .FileName = jarFile,
                   .WindowStyle = ProcessWindowStyle.Normal
                   })
                CreateLog("Step B", "After Timer3.Enabled", " ")
                Dim handle As IntPtr
                Try
                    CreateLog("IntPtr", "frm_Details26Q", "cmdExport_click")

                    ' Polls every two seconds until a window titled with the utility version
                    ' appears, then shows it and brings it to the front. If no such window ever
                    ' opens, the loop keeps waiting.
                    While (handle.ToInt32 = 0)

                        If Val(AccYear) > 2009 Then

                            ' From 2010 on, the window is found with GetWindowHandleByTitle and
                            ' the GetFVUVersion string. Older years use FindWindow with
                            ' GetOLDFVUVersion.
                            handle = GetWindowHandleByTitle("TDS/TCS File Validation Utility - Version " & GetFVUVersion())

                            If (handle.ToInt32 > 0) Then
                                Dim result As Boolean = ShowWindow(CType(handle, Integer), 1)
                                Dim result1 = SetForegroundWindow(handle)
                                Exit While
                            End If
                        Else

                            handle = FindWindow(Nothing, "TDS/TCS File Validation Utility - Version " & GetOLDFVUVersion())

                            If (handle.ToInt32 > 0) Then
                                Dim result As Boolean = ShowWindow(CType(handle, Integer), 1)
                                Dim result1 = SetForegroundWindow(handle)
                                Exit While
                            End If
                        End If
                        Thread.Sleep(2000)

                    End While

                Catch ex As Exception
                    CreateLog(ex, "frm_Details26Q", "cmdExport_click")
                End Try
                CreateLog("Step B", "After btnReValidate_Click", " ")
                CreateLog("Step A", "Before Timer3.Interval", " ")
                ' Timer3 is started with a one-second interval once the validator window has been
                ' found.
                Timer3.Interval = 1000
                Timer3.Enabled = True
                Timer3.Start()
                CreateLog("Step C", "Timer3  Start", " ")

            Else
                ' A CSI path that does not exist on disk is passed to ValidateFVU as an empty
                ' string.
                If System.IO.File.Exists(TDSCSIFile) = False Then
                    TDSCSIFile = ""
                End If
                ' Timer2 is enabled only when ValidateFVU returns True.
                If ValidateFVU(savewhere, jarFile, TDSCSIFile) Then
                    Timer2.Enabled = True
                    FinishWaiting()
                End If
            End If

        Catch ex As Exception
            ' Any unhandled error re-enables the verify button and is written to the log, with no
            ' message box shown.
            BtnVerifyData.Enabled = True
            CreateLog(ex, Me.Name, "Generatefile")
        End Try

    End Sub

End Class
