Imports System.IO
Imports System.Drawing
Imports DevExpress.Spreadsheet

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens a return workbook for one form type (24Q, 26Q, 27Q or 27EQ): loads it into the grid
    ''' and sets the file, form, sheet, year and quarter globals and the labels. The year is the
    ''' first four characters of the deductor sheet's year row (30 for 24Q, 29 for 26Q, 28
    ''' otherwise) and the quarter is row 31; from 2026 the 26Q/27Q/27EQ deductees are on the
    ''' "New ..." sheet.
    ''' </summary>
    Public Sub SendOption(ByVal strFileName As String, ByVal strFormName As String)
        FileName = strFileName
        FormName = strFormName.Trim.ToUpper
        obj_FrmMain = Me
        SpreadsheetControl1.Document.LoadDocument(FileName, DocumentFormat.Xlsm)
        workbook = SpreadsheetControl1.Document
        sheetDeductor = workbook.Worksheets(If(FormName = "27EQ", "Collector Details", "Deductor Details"))
        sheetChallan = workbook.Worksheets("Challan Details")
        Dim yearRow As Integer = If(FormName = "24Q", 30, If(FormName = "26Q", 29, 28))
        AccYear = Strings.Left(sheetDeductor.Cells(yearRow, 1).DisplayText.Trim, 4)
        nQuarter = sheetDeductor.Cells(31, 1).DisplayText.Trim.ToUpper
        strSheetname = If(FormName = "27EQ", "Collectee Details", "Deductee Details")
        NewSectionColno = 0
        If FormName <> "24Q" AndAlso Val(AccYear) >= 2026 Then
            strSheetname = "New " & strSheetname
            NewSectionColno = 2
        End If
        sheet = workbook.Worksheets(strSheetname)
        workbook.Worksheets.ActiveWorksheet = sheetDeductor
        lblAssessName.Text = sheetDeductor.Cells(2, 1).DisplayText
        lblFinYear.Text = sheetDeductor.Cells(yearRow, 1).DisplayText
        Label5.Text = nQuarter
        Label6.Text = FormName
        CreateLog("SendOption", "Excel -" & FormName, FileName)
    End Sub

    ''' <summary>
    ''' Opens a workbook chosen in the recent files list in the main form, as the start does.
    ''' </summary>
    Public Sub OpenRecentfile(ByVal strFilePath As String, ByVal strReturnType As String)
        If Not File.Exists(strFilePath) Then
            MsgBox("File not found : " & strFilePath)
            Exit Sub
        End If
        obj_FrmMain.SendOption(strFilePath, strReturnType)
        obj_FrmMain.pnlErrorList.Visible = False
        obj_FrmMain.LVErrorList.Items.Clear()
    End Sub

    ''' <summary>
    ''' Fills the search combo of deductee names ("DeducteeName") or challan serial numbers
    ''' ("ChallanNo") from the sheet, behind the placeholder that BtnSearch treats as no choice.
    ''' </summary>
    Public Function FillCombo(ByVal strType As String) As ComboBox
        Dim combo As ComboBox = If(strType = "DeducteeName", cboDeductee, cboChallanNo)
        Dim placeholder As String = If(strType = "DeducteeName", "Select Deductee", "Select Challan no")
        Dim source As Worksheet = If(strType = "DeducteeName", sheet, sheetChallan)
        Dim column As Integer = If(strType = "DeducteeName", 4 + If(FormName = "24Q", 0, NewSectionColno), 0)
        combo.Items.Clear()
        combo.Items.Add(placeholder)
        For r As Integer = If(strType = "DeducteeName", 2, 3) To source.GetDataRange.BottomRowIndex
            Dim value As String = source.Cells(r, column).DisplayText.Trim
            If value <> "" AndAlso value <> "End of Data" AndAlso Not combo.Items.Contains(value) Then combo.Items.Add(value)
        Next
        combo.SelectedItem = placeholder
        Return combo
    End Function

    Private Sub cboDeductee_Click(sender As Object, e As EventArgs) Handles cboDeductee.Click
        FillCombo("DeducteeName")
    End Sub

    Private Sub cboChallanNo_Click(sender As Object, e As EventArgs) Handles cboChallanNo.Click
        FillCombo("ChallanNo")
    End Sub

    ''' <summary>
    ''' Writes the challans chosen in Frm_ChallanDetails (section, amount, BSR code, date, challan
    ''' number) below the last challan of the Challan Details sheet. The 24Q challan sheet has no
    ''' section column, so its columns sit one place left; 27EQ keeps the collection code in
    ''' column 25.
    ''' </summary>
    Public Sub SendChallan()
        If ChallanArray.Count = 0 Then Exit Sub
        Dim shift As Integer = If(FormName = "24Q", 1, 0)
        Dim r As Integer = 3
        While sheetChallan.Cells(r, 0).DisplayText.Trim <> ""
            r += 1
        End While
        For Each challan As Array In ChallanArray
            sheetChallan.Cells(r, 0).SetValue(r - 2)
            If FormName = "27EQ" Then
                sheetChallan.Cells(r, 25).SetValue(challan.GetValue(0))
            ElseIf FormName <> "24Q" Then
                sheetChallan.Cells(r, 1).SetValue(challan.GetValue(0))
            End If
            sheetChallan.Cells(r, 2 - shift).SetValue(challan.GetValue(1))
            sheetChallan.Cells(r, 8 - shift).SetValue(challan.GetValue(1))
            sheetChallan.Cells(r, 10 - shift).SetValue(challan.GetValue(2))
            Dim paymentDate As String = Convert.ToString(challan.GetValue(3))
            sheetChallan.Cells(r, 11 - shift).SetValue(If(IsDate(paymentDate), CDate(paymentDate).ToString("dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture), paymentDate))
            sheetChallan.Cells(r, 13 - shift).SetValue(challan.GetValue(4))
            r += 1
        Next
        ChallanArray.Clear()
    End Sub

    ''' <summary>
    ''' Runs every check the program holds for the form type over the deductor, challan, deductee
    ''' and (24Q, fourth quarter) salary sheets, then fills the tables the text file is built from.
    ''' Failing cells turn red and are listed in LVErrorList; VerifySuccessfully is set only when
    ''' the list stays empty.
    ''' </summary>
    Public Sub VerifyData_Brasatia_ETDS()
        VerifySuccessfully = False
        LVErrorList.Items.Clear()
        workbook = SpreadsheetControl1.Document
        sheetChallan = workbook.Worksheets("Challan Details")
        StartWaiting("Verifying data ..............")
        Try
            If FormName = "27EQ" Then
                verify_Deductor27EQ(AccYear)
            Else
                verify_Deductor(AccYear)
            End If
            If FormName = "27Q" OrElse FormName = "27EQ" Then
                Verify_Challan27Q()
            Else
                Verify_Challan26Q()
            End If
            Select Case FormName
                Case "24Q"
                    ValidateDeductee24Q()
                    If nQuarter = "Q4" Then
                        If Val(AccYear) >= 2018 Then verifySalaryNew_2018() Else verifySalaryNew()
                        If Val(AccYear) >= 2021 Then verifySection194P_Details()
                    End If
                Case "26Q"
                    ValidateDeductee26Q()
                Case "27Q"
                    ValidateDeductee27Q()
                Case "27EQ"
                    ValidateDeductee27EQ()
            End Select
            If LVErrorList.Items.Count = 0 Then
                Select Case FormName
                    Case "24Q"
                        FillDeducteeDetails24Q_DT()
                        If nQuarter = "Q4" AndAlso Val(AccYear) >= 2018 Then FillSalaryNewfromfy2018_DT()
                        If nQuarter = "Q4" AndAlso Val(AccYear) >= 2021 Then FillSalarySection194P_DT()
                    Case "26Q"
                        FillDeductee26Q_Data()
                    Case "27Q"
                        FillDeductee27Q_Data()
                End Select
                VerifySuccessfully = (LVErrorList.Items.Count = 0)
            End If
        Catch ex As Exception
            CreateLog(ex.Message, Me.Name, "VerifyData_Brasatia_ETDS")
        Finally
            FinishWaiting()
        End Try
    End Sub

    Private Sub BtnVerify_Click(sender As Object, e As EventArgs) Handles BtnVerifyData.Click, VerifyDataToolStripMenuItem.Click
        VerifyData_Brasatia_ETDS()
        If LVErrorList.Items.Count > 0 Then
            groupBox2.Visible = True
            groupBox2.Height = 247
            pnlErrorList.Visible = True
            pnlErrorList.BringToFront()
        ElseIf VerifySuccessfully AndAlso Not IsClickonExportbutton Then
            MsgBox("Data verified successfully.", MsgBoxStyle.Information)
        End If
        IsClickonExportbutton = False
    End Sub

    ''' <summary>
    ''' The challan's section must be one the return knows (it has a section code).
    ''' </summary>
    Private Sub CheckSection(ByVal r As Double, ByVal c As Double)
        CurrentVal = Trim(DBNullToStr(sheetChallan.Cells(r, c).DisplayText)).ToUpper
        If getSectionCode(CurrentVal) = "" Then
            sheetChallan.Cells(r, c).FillColor = Color.Red
            AddErrorInList("Challan Details", r + 1, CurrentVal, "Invalid Section", sheetChallan.Cells(r, c).GetReferenceA1.ToString, "0")
        End If
    End Sub

    ''' <summary>
    ''' Challan amounts are deposited in whole rupees: an amount with paise is marked.
    ''' </summary>
    Private Sub CheckAmountroundoff(ByVal r As Double, ByVal c As Double)
        CheckAmountChallan(r, c)
        CurrentVal = DBNullToStr(sheetChallan.Cells(r, c).DisplayText)
        If IsNumeric(CurrentVal) AndAlso Val(CurrentVal) <> Math.Round(Val(CurrentVal)) Then
            sheetChallan.Cells(r, c).FillColor = Color.Red
            AddErrorInList("Challan Details", r + 1, CurrentVal, "Amount should be rounded off", sheetChallan.Cells(r, c).GetReferenceA1.ToString, "0")
        End If
    End Sub

    ''' <summary>
    ''' The total tax deposited (column c) must equal the sum of the tax, surcharge, cess,
    ''' interest, others and fee columns before it.
    ''' </summary>
    Private Sub checkTaxDeposit(ByVal r As Double, ByVal c As Double)
        Dim total As Double = 0
        For col As Integer = c - 6 To c - 1
            total += Val(DBNullToStr(sheetChallan.Cells(r, col).DisplayText))
        Next
        If Math.Round(total, 2) <> Math.Round(Val(DBNullToStr(sheetChallan.Cells(r, c).DisplayText)), 2) Then
            sheetChallan.Cells(r, c).FillColor = Color.Red
            AddErrorInList("Challan Details", r + 1, sheetChallan.Cells(r, c).DisplayText.ToString, "Total Tax Deposited is not equal to the sum of Tax, Surcharge, Cess, Interest, Others and Fee", sheetChallan.Cells(r, c).GetReferenceA1.ToString, "0")
        End If
    End Sub

    ''' <summary>
    ''' Writes the workbook back to the file it was opened from.
    ''' </summary>
    Private Sub btn_Save_Click(sender As Object, e As EventArgs) Handles btn_Save.Click, SaveExcelToolStripMenuItem.Click
        Try
            SpreadsheetControl1.CloseCellEditor(DevExpress.XtraSpreadsheet.CellEditorEnterValueMode.Default)
            SpreadsheetControl1.SaveDocument(FileName, DocumentFormat.Xlsm)
            SpreadsheetControl1.Modified = False
            If sender IsNot Nothing Then MsgBox("Saved Successfully.", MsgBoxStyle.Information)
        Catch ex As Exception
            CreateLog(ex.Message, Me.Name, "btn_Save_Click")
            MsgBox("The workbook could not be saved : " & ex.Message)
        End Try
    End Sub

    Private Sub btn_close_Click(sender As Object, e As EventArgs) Handles btn_close.Click, ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Offers to save a changed workbook; Cancel keeps the form open. The timers stop with it.
    ''' </summary>
    Private Sub Frm_ExcelUtility_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If FileName <> "" AndAlso SpreadsheetControl1.Modified Then
            Select Case MessageBox.Show("Do you want to save the changes to " & Path.GetFileName(FileName) & " ?", "Web-e-TDS", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                Case DialogResult.Yes
                    btn_Save_Click(Nothing, Nothing)
                Case DialogResult.Cancel
                    e.Cancel = True
                    Exit Sub
            End Select
        End If
        Timer1.Enabled = False
        Timer2.Enabled = False
        Timer3.Enabled = False
        Timer_OfflineMode.Enabled = False
    End Sub

    Private Sub LblClose_Click(sender As Object, e As EventArgs) Handles LblClose.Click
        pnlErrorList.Visible = False
        groupBox2.Height = 55
    End Sub

    Private Sub BtnImportDeductor_Click(sender As Object, e As EventArgs) Handles BtnImportDeductor.Click
        Obj_LoginCombo = New Frm_LoginCombo
        Obj_LoginCombo.SendOption()
        Obj_LoginCombo.SetOption(sheetDeductor.Cells(0, 1).DisplayText.Trim)
        Obj_LoginCombo.ShowDialog()
    End Sub

    Private Sub BtnCertificateDetail_Click(sender As Object, e As EventArgs) Handles BtnCertificateDetail.Click
        Downloadcertificate = True
        ' The TRACES login and its details form look the credentials up by these, as after the
        ' challan import.
        Global_TAN = sheetDeductor.Cells(0, 1).DisplayText
        Global_TANNo = sheetDeductor.Cells(0, 1).DisplayText
        objfrm_DepartmentLogin = New frm_DepartmentLogin
        objfrm_DepartmentLogin.ShowDialog()
    End Sub

    Private Sub ADPToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ADPToolStripMenuItem.Click, btnADP.Click
        TDSADPFile()
    End Sub

    ''' <summary>
    ''' Validates a text file already generated (or one the user picks) with the FVU utility of
    ''' the year; Timer2 then offers the upload.
    ''' </summary>
    Private Sub ValidateTextFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ValidateTextFileToolStripMenuItem.Click, btnReValidate.Click
        If Not File.Exists(savewhere) Then
            savedailog2.Filter = "Text File (*.txt)|*.txt"
            If savedailog2.ShowDialog() <> DialogResult.OK Then Exit Sub
            savewhere = savedailog2.FileName
        End If
        Dim fvuversionjarpath As String
        If Val(AccYear) >= 2026 Then
            fvuversionjarpath = Application.StartupPath & "\TDS_FVU_STANDALONENEW_2026.jar"
        ElseIf Val(AccYear) > 2009 Then
            fvuversionjarpath = Application.StartupPath & "\TDS_FVU_STANDALONENEW.jar"
        Else
            fvuversionjarpath = Application.StartupPath & "\TDS_FVU_STANDALONE.jar"
        End If
        If ValidateFVU(savewhere, fvuversionjarpath, If(File.Exists(TDSCSIFile), TDSCSIFile, "")) Then Timer2.Enabled = True
    End Sub

    ''' <summary>
    ''' After the FVU run: a .fvu next to the text file goes on to the upload, an .err is reported.
    ''' The upload signs in with the return's TAN and files it for the return's year.
    ''' </summary>
    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick
        Timer2.Enabled = False
        If File.Exists(Replace(savewhere, ".txt", ".fvu")) Then
            Global_TANNo = sheetDeductor.Cells(0, 1).DisplayText
            Global_FYear = Val(AccYear)
            FVU_Upload.UploadFinal(savewhere)
        ElseIf File.Exists(Replace(savewhere, ".txt", ".err")) Then
            MessageBox.Show("The file validation utility found errors; see " & Replace(savewhere, ".txt", ".err"), "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' The FVU utility runs in its own window (autovalidation); once that window is gone the
    ''' result is handled as after a plain run.
    ''' </summary>
    Private Sub Timer3_Tick(sender As Object, e As EventArgs) Handles Timer3.Tick
        If GetWindowHandleByTitle("TDS/TCS File Validation Utility - Version " & GetFVUVersion()) = IntPtr.Zero Then
            Timer3.Enabled = False
            Timer2_Tick(sender, e)
        End If
    End Sub

    ' The online check and the CD-key block check both download Temp\CheckNet.xml, so one
    ' starts only while the other is idle.
    Private Sub Timer_OfflineMode_Tick(sender As Object, e As EventArgs) Handles Timer_OfflineMode.Tick
        If BkgdWrkrOfflineMode.IsBusy OrElse BkgdworkerBlockCd.IsBusy Then Exit Sub
        Timer_OfflineMode.Stop()
        BkgdWrkrOfflineMode.RunWorkerAsync()
    End Sub

    Private Sub BkgdWrkrOfflineMode_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BkgdWrkrOfflineMode.DoWork
        IsOfflineModeEnable = Not IsInternetAvailable()
    End Sub

    ''' <summary>
    ''' Timer1 runs from Load until the FVU step of the generation; its first tick starts the
    ''' CD-key block check once.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        If BkgdWrkrOfflineMode.IsBusy OrElse BkgdworkerBlockCd.IsBusy Then Exit Sub
        Timer1.Enabled = False
        BkgdworkerBlockCd.RunWorkerAsync()
    End Sub

    Private Sub BkgdworkerBlockCd_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BkgdworkerBlockCd.DoWork
        e.Result = BlockPiracyByService(GetCDKey)
    End Sub

    Private Sub BkgdworkerBlockCd_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BkgdworkerBlockCd.RunWorkerCompleted
        IsCDBlock = e.Error Is Nothing AndAlso CBool(e.Result)
        If IsCDBlock Then
            MessageBox.Show("This copy of the software is blocked. Please contact your vendor.", "Web-e-TDS Closing", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            End
        End If
    End Sub

    Private Sub bwLiveUpdate_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bwLiveUpdate.DoWork
        DownloadUpdatedXML()
    End Sub
End Class
