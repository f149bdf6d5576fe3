' Handles the Excel utility form's connectivity check and its menu, search, error-list and
' view-return events. Each search click turns the chosen radio mode into a value and a filter key
' for SearchDeducteebyFilter. Double-clicking an error row reads a sheet label and a cell address
' from that row, activates the matching worksheet, marks the cell red and scrolls to it. Viewing a
' return runs verification first, and only an empty error list lets it continue. It then reads
' deductor cells into shared fields, picks the database name and, for 26Q and 27Q, fills the data
' and opens the report viewer.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports System.IO
Imports System.Net.WebClient
Imports DevExpress.Spreadsheet

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    '*******************************************************************************************

    'CHECK INTERNET CONNECTIVITY

    Public Shared Function IsInternetAvailable() As Boolean
        ' Returns True when a ping to a public host answers within 3000 ms. Otherwise it tries to
        ' download a small check file and returns True only if that file arrives non-empty. Errors
        ' are logged, not thrown.
        Dim remoteServer As String = "google.co.in"
        Dim ping = New System.Net.NetworkInformation.Ping()

        Try
            ' A non-success status throws nothing, so control falls through with the function
            ' value still at its default False, and the download check runs.
            Dim pingReply = ping.Send(remoteServer, 3000) 'Ping 3 seconds
            If pingReply.Status = System.Net.NetworkInformation.IPStatus.Success Then Return True
        Catch ex As Exception
            IsInternetAvailable = False
        Finally
            ' Dispose runs on every path, including the early Return True.
            ping.Dispose()

        End Try

        ' This is reached only when the ping did not succeed, because a success returns above.
        If IsInternetAvailable = False Then

            Try


                Dim clsobj As New System.Net.WebClient



                ' The Temp folder under the startup path must exist before DownloadFile can write
                ' into it.
                If System.IO.Directory.Exists(Application.StartupPath & "\Temp") = False Then
                    System.IO.Directory.CreateDirectory(Application.StartupPath & "\Temp")
                End If

                ' A copy left by an earlier run is removed first, because the result below depends
                ' only on whether the file exists with a non-zero length. A failed delete is
                ' ignored.
                If System.IO.File.Exists(Application.StartupPath & "/Temp/CheckNet.xml") = True Then
                    Try
                        System.IO.File.Delete(Application.StartupPath & "/Temp/CheckNet.xml")
                    Catch ex As Exception
                    End Try
                End If

                Try
                    Dim proxyHost As String = ""
                    Dim proxyPort As Integer = 0
                    getproxySetting(Application.StartupPath, proxyHost, proxyPort)
                    If proxyHost.Length > 0 And proxyPort > 0 Then


                        Dim proxyObj As New System.Net.WebProxy("http://" & proxyHost & ":" & proxyPort)

                        proxyObj.Credentials = System.Net.CredentialCache.DefaultCredentials
                        clsobj.Proxy = proxyObj
                    End If

                    ' A download failure is only logged, and the existence and length check below
                    ' then decides the result.
                    clsobj.DownloadFile("http://www.updates.example/LiveUpdate/CheckNet.xml", Application.StartupPath & "/Temp/CheckNet.xml")

                    clsobj = Nothing


                Catch ex As Exception

                    Call CreateLog("DownloadFile  Exception = " & ex.Message, "mdl_CompanyTDS_Splash", "IsInternetAvailable")

                End Try


                GC.Collect()
                ' Example: a 0-byte file returns False, a 120-byte file returns True, and no file
                ' returns False.
                If System.IO.File.Exists(Application.StartupPath & "/Temp/CheckNet.xml") = True Then

                    Dim fi As FileInfo = New FileInfo(Application.StartupPath & "/Temp/CheckNet.xml")
                    If fi.Length > 0 Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Catch ex As Exception
                ' Any other failure in this check, such as creating the folder, is logged and
                ' reported as no connection.
                Call CreateLog("Exception = " & ex.Message, "Frm_ExcelUtility", "IsInternetAvailable")
                Return False
            End Try

        End If

    End Function

    ''' <summary>
    ''' When the offline-mode worker finishes with IsOfflineModeEnable set, the user is told to
    ''' connect and End terminates the application at once. Otherwise Timer_OfflineMode is
    ''' restarted.
    ''' </summary>
    Private Sub BkgdWrkrOfflineMode_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BkgdWrkrOfflineMode.RunWorkerCompleted
        If IsOfflineModeEnable = True Then
            MessageBox.Show("Please Connect to Internet to use Software ahead.", "Web-e-TDS Closing", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            End
        End If
        ' Stopping and disabling before setting the interval and starting again resets the
        ' countdown, so the next tick comes a full 60000 ms (one minute) from now.
        Timer_OfflineMode.Stop()
        Timer_OfflineMode.Enabled = False
        Timer_OfflineMode.Interval = 60000
        Timer_OfflineMode.Start()

    End Sub

    ''' <summary>
    ''' Searches by the selected radio mode (party name, PAN or challan number), passing each with
    ''' its own filter key to SearchDeducteebyFilter. The combo's placeholder text or an empty PAN
    ''' box counts as no selection, so the user is prompted and focus moves to that control.
    ''' </summary>
    Private Sub BtnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSearch.Click
        Try
            If rdoNameofParty.Checked = True Then
                If cboDeductee.Text = "Select Deductee" Then
                    MsgBox("Please Select Deductee Name")
                    cboDeductee.Focus()
                    Exit Sub
                Else
                    ' The full deductee text is passed here, unlike cmdSearch_Click, which passes
                    ' only the first four characters.
                    Call SearchDeducteebyFilter(cboDeductee.Text, "PARTY NAME")
                End If
            ElseIf rdoPAN.Checked = True Then
                If txtPan.Text = "" Then
                    MsgBox("Please Fill PAN")
                    txtPan.Focus()
                    Exit Sub
                Else
                    ' Only the first five characters of the PAN are searched, in upper case. Input
                    ' shorter than five characters throws, and the Catch below logs it and shows
                    ' the message.
                    Call SearchDeducteebyFilter(txtPan.Text.ToUpper.Substring(0, 5), "PAN")
                End If
            ElseIf rbochallanno.Checked = True Then
                If cboChallanNo.Text = "Select Challan no" Then
                    MsgBox("Please Select Challan no")
                    cboChallanNo.Focus()
                    Exit Sub
                Else
                    ' The challan number is passed exactly as shown in the combo.
                    Call SearchDeducteebyFilter(cboChallanNo.Text, "CHALLANNO")
                End If
            End If
        Catch ex As Exception
            ' Errors are logged with the form name and shown to the user instead of propagating.
            CreateLog(ex.Message, Me.Name, "BtnSearch_Click")
            MsgBox(ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Selects PAN mode whenever the PAN text changes, so a later search click takes the PAN
    ''' branch.
    ''' </summary>
    Private Sub txtPAN_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        rdoPAN.Checked = True
    End Sub

    Private Sub cboDeductee_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDeductee.SelectedIndexChanged

    End Sub

    Private Sub cboChallanNo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboChallanNo.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Uses the same branching as BtnSearch_Click, but searches a party name by its first four
    ''' characters only. For example, a deductee shown as Alpha Traders is searched as Alph.
    ''' </summary>
    Private Sub cmdSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If rdoNameofParty.Checked = True Then
            If cboDeductee.Text = "Select Deductee" Then
                MsgBox("Please Select Name")
                cboDeductee.Focus()
                Exit Sub
            Else
                Call SearchDeducteebyFilter(cboDeductee.Text.Substring(0, 4), "PARTY NAME")
            End If
        ElseIf rdoPAN.Checked = True Then
            If txtPan.Text = "" Then
                MsgBox("Please Fill PAN")
                txtPan.Focus()
                Exit Sub
            Else
                Call SearchDeducteebyFilter(txtPan.Text.ToUpper.Substring(0, 5), "PAN")
            End If
        ElseIf rbochallanno.Checked = True Then
            If cboChallanNo.Text = "Select Challan no" Then
                MsgBox("Please Select Challan no")
                cboChallanNo.Focus()
                Exit Sub
            Else
                Call SearchDeducteebyFilter(cboChallanNo.Text, "CHALLANNO")
            End If
        End If

    End Sub

    Private Sub SearchDeducteeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchDeducteeToolStripMenuItem.Click

    End Sub

    ''' <summary>
    ''' The recent-files list opens as a modal dialog, so this handler waits until it is closed.
    ''' </summary>
    Private Sub RecentFilesToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RecentFilesToolStripMenuItem1.Click
        Dim frmRecentFileList As New RecentFileList
        Call frmRecentFileList.ShowDialog()
    End Sub

    ''' <summary>
    ''' Each error row holds the sheet label in sub-item 1 and the cell address in sub-item 5, for
    ''' example Challan Details and C12. The handler activates the matching worksheet, selects that
    ''' cell, fills it red and scrolls it into view. The red fill stays after the row is left.
    ''' </summary>
    Private Sub LVErrorList_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LVErrorList.DoubleClick
        Dim cellAddr As String = ""
        SpreadsheetControl1.Focus()
        ' For 27EQ the header sheet is Collector Details. For other forms, the label Deductor
        ' Detail maps to the Deductor Details sheet.
        If FormName = "27EQ" Then
            If LVErrorList.FocusedItem.SubItems(1).Text = "Collector Details" Then
                workbook = SpreadsheetControl1.Document
                workbook.Worksheets.ActiveWorksheet = workbook.Worksheets("Collector Details")
                cellAddr = LVErrorList.FocusedItem.SubItems(5).Text
                ' The colour is applied through a form-level sheet field (sheetDeductor here;
                ' sheet, sheetChallan or SheetSalary below). It therefore marks the cell on
                ' whichever worksheet that field refers to.
                sheetDeductor.SelectedCell = sheetDeductor.Range(cellAddr)
                workbook.Worksheets.ActiveWorksheet.SelectedCell = workbook.Worksheets.ActiveWorksheet.Cells(cellAddr)
                sheetDeductor.SelectedCell.FillColor = Drawing.Color.Red
                ' SendKeys queues Down and then Up for the focused spreadsheet and does not wait
                ' for them to be processed. The net movement returns the selection to the same
                ' cell.
                SendKeys.Send("{DOWN}")
                SendKeys.Send("{UP}")
                SpreadsheetControl1.ActiveWorksheet.SelectedCell = SpreadsheetControl1.ActiveWorksheet.Cells(cellAddr)
                SpreadsheetControl1.ActiveWorksheet.ScrollTo(SpreadsheetControl1.ActiveWorksheet.SelectedCell)
            End If
        Else
            If LVErrorList.FocusedItem.SubItems(1).Text = "Deductor Detail" Then
                workbook = SpreadsheetControl1.Document
                workbook.Worksheets.ActiveWorksheet = workbook.Worksheets("Deductor Details")
                cellAddr = LVErrorList.FocusedItem.SubItems(5).Text
                sheetDeductor.SelectedCell = sheetDeductor.Range(cellAddr)
                workbook.Worksheets.ActiveWorksheet.SelectedCell = workbook.Worksheets.ActiveWorksheet.Cells(cellAddr)
                sheetDeductor.SelectedCell.FillColor = Drawing.Color.Red
                SendKeys.Send("{DOWN}")
                SendKeys.Send("{UP}")
                SpreadsheetControl1.ActiveWorksheet.SelectedCell = SpreadsheetControl1.ActiveWorksheet.Cells(cellAddr)
                SpreadsheetControl1.ActiveWorksheet.ScrollTo(SpreadsheetControl1.ActiveWorksheet.SelectedCell)
            End If
        End If
        ' Challan errors are handled this way for every form type.
        If LVErrorList.FocusedItem.SubItems(1).Text = "Challan Details" Then
            SpreadsheetControl1.Focus()
            workbook = SpreadsheetControl1.Document
            workbook.Worksheets.ActiveWorksheet = workbook.Worksheets("Challan Details")
            cellAddr = LVErrorList.FocusedItem.SubItems(5).Text
            sheetChallan.SelectedCell = sheetChallan.Range(cellAddr)
            workbook.Worksheets.ActiveWorksheet.SelectedCell = workbook.Worksheets.ActiveWorksheet.Cells(cellAddr)
            sheetChallan.SelectedCell.FillColor = Drawing.Color.Red
            SendKeys.Send("{DOWN}")
            SendKeys.Send("{UP}")
            SpreadsheetControl1.ActiveWorksheet.SelectedCell = SpreadsheetControl1.ActiveWorksheet.Cells(cellAddr)
            SpreadsheetControl1.ActiveWorksheet.ScrollTo(SpreadsheetControl1.ActiveWorksheet.SelectedCell)
        End If
        If FormName = "27EQ" Then
            If LVErrorList.FocusedItem.SubItems(1).Text = "Collectee Details" Or LVErrorList.FocusedItem.SubItems(1).Text = "Collectee Detail" Or LVErrorList.FocusedItem.SubItems(1).Text = "New Collectee Details" Then
                SpreadsheetControl1.Focus()
                cellAddr = LVErrorList.FocusedItem.SubItems(5).Text
                Dim workbook = SpreadsheetControl1.Document
                ' For 27EQ, AccYear picks the sheet: from the threshold year onward, collectee
                ' errors go to New Collectee Details, and earlier years go to Collectee Details.
                ' Val reads only the leading number, so text that follows the year does not affect
                ' the comparison.
                If Val(AccYear) >= 2026 Then
                    workbook.Worksheets.ActiveWorksheet = workbook.Worksheets("New Collectee Details")
                Else
                    workbook.Worksheets.ActiveWorksheet = workbook.Worksheets("Collectee Details")
                End If
                sheet.SelectedCell = sheet.Range(cellAddr)
                workbook.Worksheets.ActiveWorksheet.SelectedCell = workbook.Worksheets.ActiveWorksheet.Cells(cellAddr)
                sheet.SelectedCell.FillColor = Drawing.Color.Red
                SendKeys.Send("{DOWN}")
                SendKeys.Send("{UP}")
                SpreadsheetControl1.ActiveWorksheet.SelectedCell = SpreadsheetControl1.ActiveWorksheet.Cells(cellAddr)
                SpreadsheetControl1.ActiveWorksheet.ScrollTo(SpreadsheetControl1.ActiveWorksheet.SelectedCell)
            End If
        Else
            ' Besides the fixed labels, a row labelled with the current strSheetname also matches.
            ' 24Q always opens Deductee Details, while other forms open strSheetname.
            If LVErrorList.FocusedItem.SubItems(1).Text = "Deductee Detail" Or LVErrorList.FocusedItem.SubItems(1).Text = "Deductee Details" Or LVErrorList.FocusedItem.SubItems(1).Text = strSheetname Then

                SpreadsheetControl1.Focus()
                cellAddr = LVErrorList.FocusedItem.SubItems(5).Text
                Dim workbook = SpreadsheetControl1.Document
                If FormName = "24Q" Then
                    workbook.Worksheets.ActiveWorksheet = workbook.Worksheets("Deductee Details")
                Else
                    workbook.Worksheets.ActiveWorksheet = workbook.Worksheets(strSheetname)
                End If
                sheet.SelectedCell = sheet.Range(cellAddr)

                workbook.Worksheets.ActiveWorksheet.SelectedCell = workbook.Worksheets.ActiveWorksheet.Cells(cellAddr)
                sheet.SelectedCell.FillColor = Drawing.Color.Red
                SendKeys.Send("{DOWN}")
                SendKeys.Send("{UP}")
                SpreadsheetControl1.ActiveWorksheet.SelectedCell = SpreadsheetControl1.ActiveWorksheet.Cells(cellAddr)
                SpreadsheetControl1.ActiveWorksheet.ScrollTo(SpreadsheetControl1.ActiveWorksheet.SelectedCell)
            End If
        End If
        ' The three salary sheet names are matched separately. The first two branches exit once
        ' handled, and each one sets the active sheet's selection both before and after
        ' SheetSalary is marked.
        If LVErrorList.FocusedItem.SubItems(1).Text = "SalaryDetailsNew" Then
            SpreadsheetControl1.Focus()
            cellAddr = LVErrorList.FocusedItem.SubItems(5).Text
            Dim workbook = SpreadsheetControl1.Document
            workbook.Worksheets.ActiveWorksheet = workbook.Worksheets("SalaryDetailsNew")
            workbook.Worksheets.ActiveWorksheet.SelectedCell = workbook.Worksheets.ActiveWorksheet.Cells(cellAddr)

            SheetSalary.SelectedCell = SheetSalary.Range(cellAddr)
            workbook.Worksheets.ActiveWorksheet.SelectedCell = workbook.Worksheets.ActiveWorksheet.Cells(cellAddr)
            SheetSalary.SelectedCell.FillColor = Drawing.Color.Red
            SendKeys.Send("{DOWN}")
            SendKeys.Send("{UP}")
            SpreadsheetControl1.ActiveWorksheet.SelectedCell = SpreadsheetControl1.ActiveWorksheet.Cells(cellAddr)
            SpreadsheetControl1.ActiveWorksheet.ScrollTo(SpreadsheetControl1.ActiveWorksheet.SelectedCell)
            Exit Sub
        End If
        If LVErrorList.FocusedItem.SubItems(1).Text = "Salary Details New" Then
            SpreadsheetControl1.Focus()
            cellAddr = LVErrorList.FocusedItem.SubItems(5).Text
            Dim workbook = SpreadsheetControl1.Document
            workbook.Worksheets.ActiveWorksheet = workbook.Worksheets("Salary Details New")
            workbook.Worksheets.ActiveWorksheet.SelectedCell = workbook.Worksheets.ActiveWorksheet.Cells(cellAddr)

            SheetSalary.SelectedCell = SheetSalary.Range(cellAddr)
            workbook.Worksheets.ActiveWorksheet.SelectedCell = workbook.Worksheets.ActiveWorksheet.Cells(cellAddr)
            SheetSalary.SelectedCell.FillColor = Drawing.Color.Red
            SendKeys.Send("{DOWN}")
            SendKeys.Send("{UP}")
            SpreadsheetControl1.ActiveWorksheet.SelectedCell = SpreadsheetControl1.ActiveWorksheet.Cells(cellAddr)
            SpreadsheetControl1.ActiveWorksheet.ScrollTo(SpreadsheetControl1.ActiveWorksheet.SelectedCell)
            Exit Sub
        End If
        If LVErrorList.FocusedItem.SubItems(1).Text = "Salary Details" Then
            SpreadsheetControl1.Focus()
            cellAddr = LVErrorList.FocusedItem.SubItems(5).Text
            Dim workbook = SpreadsheetControl1.Document
            workbook.Worksheets.ActiveWorksheet = workbook.Worksheets("Salary Details")
            workbook.Worksheets.ActiveWorksheet.SelectedCell = workbook.Worksheets.ActiveWorksheet.Cells(cellAddr)

            SheetSalary.SelectedCell = SheetSalary.Range(cellAddr)
            workbook.Worksheets.ActiveWorksheet.SelectedCell = workbook.Worksheets.ActiveWorksheet.Cells(cellAddr)
            SheetSalary.SelectedCell.FillColor = Drawing.Color.Red
            SendKeys.Send("{DOWN}")
            SendKeys.Send("{UP}")
            SpreadsheetControl1.ActiveWorksheet.SelectedCell = SpreadsheetControl1.ActiveWorksheet.Cells(cellAddr)
            SpreadsheetControl1.ActiveWorksheet.ScrollTo(SpreadsheetControl1.ActiveWorksheet.SelectedCell)
        End If
    End Sub

    ''' <summary>
    ''' Commits any cell being edited when focus leaves the spreadsheet, so the typed value is in
    ''' the document before other handlers read the cells.
    ''' </summary>
    Private Sub SpreadsheetControl1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles SpreadsheetControl1.Leave
        SpreadsheetControl1.CloseCellEditor(DevExpress.XtraSpreadsheet.CellEditorEnterValueMode.Default)
    End Sub

    Private Sub FilterMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilterMenuItem1.Click
        DeducteeFilter()
    End Sub

    Private Sub ClearFilterMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearFilterMenuItem.Click
        ClearDeducteeFilter()
    End Sub

    Private Sub WebLoginToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WebLogin.Click
        ' WebLogin_core is set before Frm_WebCore is created and shown modally.
        WebLogin_core = True
        Dim frmWebCore As New Frm_WebCore
        frmWebCore.ShowDialog()

    End Sub

    ''' <summary>
    ''' This handler serves both the menu item and the view button. Verification runs first and
    ''' fills LVErrorList; any entry shows the error panel and clears VerifySuccessfully instead of
    ''' building a report.
    ''' </summary>
    Private Sub ViewReturnMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewReturnMenu.Click, BtnViewReturn.Click
        Try
            Call VerifyData_Brasatia_ETDS()
            ' Cells(row, column) is zero-based, so Cells(0, 1) is cell B1.
            Global_TANNo = sheetDeductor.Cells(0, 1).DisplayText.ToString
            If LVErrorList.Items.Count = 0 Then

                If FormName = "24Q" Then
                    ' The year text is at zero-based row 30 for 24Q, row 29 for 26Q and row 28
                    ' otherwise. Val of its first four characters gives the starting year; for
                    ' example, text beginning 2024 gives 2024 and Global_FYearTo 2025.
                    Global_FYear = Val(Strings.Left(sheetDeductor.Cells(30, 1).DisplayText.ToString, 4))
                    Receipt_No = sheetDeductor.Cells(50, 1).DisplayText.Trim
                    strResEmail = ""
                    MinistryName = ""
                    strAinNo = ""
                    MobileNo = ""
                ElseIf FormName = "26Q" Then

                    Global_FYear = Val(Strings.Left(sheetDeductor.Cells(29, 1).DisplayText.ToString, 4))
                    Receipt_No = sheetDeductor.Cells(48, 1).DisplayText.Trim
                    strResEmail = sheetDeductor.Cells(27, 1).DisplayText.Trim
                    MinistryName = ""
                Else
                    Global_FYear = Val(Strings.Left(sheetDeductor.Cells(28, 1).DisplayText.ToString, 4))
                    ' For forms other than 24Q and 26Q, the receipt number is read from column C
                    ' rather than column B.
                    Receipt_No = sheetDeductor.Cells(49, 2).DisplayText.Trim
                    strResEmail = ""
                    MinistryName = ""
                End If

                Global_FYearTo = Global_FYear + 1


                ' DatabaseComp_Main changes only when TDSTYPE.ini exists on the OS drive path and
                ' MultiuserRegCheck returns MULTIUSER (a database name) or SINGLEUSER (an .mdb
                ' file name). Any other result leaves it unchanged.
                ospath = SearchOSDrivePath()

                If System.IO.File.Exists(ospath & "\TDSTYPE.ini") Then
                    Glb_SQLType = ""
                    Glb_TDSType = MultiuserRegCheck(ospath)
                    If Glb_TDSType = "MULTIUSER" Then
                        DatabaseComp_Main = "TDSMain"
                    ElseIf Glb_TDSType = "SINGLEUSER" Then
                        DatabaseComp_Main = "TDSMain.mdb"
                    End If
                End If

                ' 24Q builds no report here. Only 26Q and 27Q fill deductor, deductee and challan
                ' data and open the report viewer.
                If FormName = "24Q" Then
                Else
                    If FormName = "26Q" Then
                        AccYear = Global_FYear
                        Call Fill_Deductor(AccYear)
                        Call FillDeductee26Q_Data()
                        Call FillDeductee26QV_ViewReturn()
                        Call CreateChallan26Q_Data()

                        ' The report fields are set for an original return: isrevised is No, and
                        ' Receipt_No becomes N.A, overwriting the receipt number read above.
                        Report = "Report26New"
                        isrevised = "No"
                        Receipt_No = "N.A"
                        mdl_Qtr = nQuarter
                        ' start receives the quarter's closing month with its year. June,
                        ' September and December carry Global_FYear, while Q4's March carries the
                        ' following year. Any other nQuarter value skips start but still shows the
                        ' viewer.
                        If nQuarter = "Q1" Then
                            Call start("June " & Global_FYear)
                        ElseIf nQuarter = "Q2" Then
                            Call start("September " & Global_FYear)
                        ElseIf nQuarter = "Q3" Then
                            Call start("December " & Global_FYear)
                        ElseIf nQuarter = "Q4" Then
                            Call start("March " & (Global_FYear + 1))
                        End If
                        Mdl_ReportViewer.Show()

                    ElseIf FormName = "27Q" Then

                        ' This branch mirrors 26Q apart from the 27Q deductee fill methods and the
                        ' report name. It reuses CreateChallan26Q_Data for the challans.
                        AccYear = Global_FYear
                        Call Fill_Deductor(AccYear)
                        Call FillDeductee27Q_Data()
                        Call FillDeductee27QV_ViewReturn()
                        Call CreateChallan26Q_Data()

                        Report = "Report27New"
                        isrevised = "No"
                        Receipt_No = "N.A"
                        mdl_Qtr = nQuarter
                        If nQuarter = "Q1" Then
                            Call start("June " & Global_FYear)
                        ElseIf nQuarter = "Q2" Then
                            Call start("September " & Global_FYear)
                        ElseIf nQuarter = "Q3" Then
                            Call start("December " & Global_FYear)
                        ElseIf nQuarter = "Q4" Then
                            Call start("March " & (Global_FYear + 1))
                        End If
                        Mdl_ReportViewer.Show()
                    End If
                End If
            Else
                groupBox2.Visible = True
                groupBox2.Height = 247
                pnlErrorList.Visible = True
                pnlErrorList.BringToFront()
                VerifySuccessfully = False
            End If

        Catch ex As Exception
            ' Exceptions are only logged under this handler's name, and the user sees no message.
            CreateLog(ex.Message, Me.Name, "ViewReturnMenu_Click")
        End Try
    End Sub

    ''' <summary>
    ''' Public, so other code can show progress text in Label7.
    ''' </summary>
    Public Sub ProgressOutputmsg(ByVal msg As String)
        Label7.Text = msg
    End Sub

End Class
