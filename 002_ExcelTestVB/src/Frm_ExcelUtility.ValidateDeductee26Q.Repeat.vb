' Validates every deductee row of the 26Q deductee sheet in the workbook. It chooses the old or
' new sheet layout from AccYear, loads challan row numbers, and puts large sheets through a
' premium check. It then counts the data rows and walks each row column by column, painting bad
' cells red and recording each problem through AddErrorInList. Amounts from each row are also
' loaded into the shared DataTable DT. The column order matters: the section in column 0 and the
' PAN read early in a row feed the rate, reason and certificate checks that follow, and form-level
' totals and flags build up in shared fields.
Imports System.Drawing.Printing
Imports ExtExpress
Imports Express
Imports System.Data.OleDb
Imports DevExpress.Spreadsheet.Drawings
Imports DevExpress.Spreadsheet
Imports System.Data.SqlClient
Imports System.Text.Encoding
Imports System.Text.ASCIIEncoding
Imports System.ComponentModel.DescriptionAttribute
Imports System.IO
Imports System.Data.DataTableReader
Imports System.IO.StreamReader
Imports System.IO.StreamWriter
Imports System.Windows.Forms.Form
Imports CommonTds
Imports System.Math


Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns nothing. Its results are cell colours and values written into the sheet, entries
    ''' added through AddErrorInList, and shared fields (TotalError, dlDeducteeTotal,
    ''' dlTotalAmountofPayment, TotalDeductee, dlTotalNoDeductee, iDeducteeInfo, DT,
    ''' ReturnNilChallan, IsPremiumClient, ChallanNoList). Any exception, including one from CDate
    ''' or CDbl on text that cannot be converted, goes to the single Catch at the bottom. That Catch
    ''' either reports the failing row and column or, past 150,000 processed rows, saves and ends
    ''' the process.
    ''' </summary>
    Private Sub ValidateDeductee26Q()
        tmpExptDeducteeSrNo = 0


        Dim str As String = ""
        Dim strTds As String = ""
        Dim strPaymdate As String = ""
        Dim dlYear As Double
        Dim i As Integer = 0
        Dim j As Integer = 0
        ' Number of processed rows between working-set trims at the end of the row loop. The
        ' counter r counts up to this value and then goes back to zero.
        Dim dlpaymnetslab As Integer = 150000
        ' Rows processed since the progress message was last refreshed. It is compared with
        ' CountLimit, which is chosen later from the row count.
        Dim dlcur As Double = 0
        Dim r As Double = 0
        ' Set only after BeginUpdate has run. The Catch block uses it to call EndUpdate only when
        ' an update is actually open, so the workbook is not left suspended after a failure.
        Dim bUpdateBegun As Boolean = False

        Try
            ' The shared totals and counters are zeroed first because the row loop only adds to
            ' them. Without this, a second validation run in the same session would add onto the
            ' figures from the first run.
            MdlMain.TotalError = 0
            MdlMain.dlDeducteeTotal = 0
            dlTotalAmountofPayment = 0
            iDeducteeInfo = 0
            TotalDeductee = 0


            ' The newer layout has two extra section columns near the front, so every column after
            ' them shifts right by NewSectionColno. For example, the PAN is column 2 in the old
            ' layout and column 4 in the new one, and the rate is column 8 or 10. strSheetname is
            ' the sheet label passed to every AddErrorInList call below.
            If Val(AccYear) >= 2026 Then
                sheet = workbook.Worksheets("New Deductee Details")
                NewSectionColno = 2
                strSheetname = "New Deductee Details"
            Else
                sheet = workbook.Worksheets("Deductee Details")

                NewSectionColno = 0
                strSheetname = "Deductee Details"
            End If
            ' Last column index read per row: 25 in the old layout, 27 in the new one. VB array
            ' bounds are inclusive, so each array below holds tmpTotalCol + 1 cells, one per
            ' column from 0 up to this index.
            Dim tmpTotalCol = 25 + NewSectionColno
            ' vRowData holds the formatted DisplayText of each cell, vDedudataBackup the raw
            ' Value, and vTmpVal the Formula text. The formula check further down looks at whether
            ' vTmpVal starts with "=".
            Dim vRowData(tmpTotalCol) As String
            Dim vDedudataBackup(tmpTotalCol)
            Dim vTmpVal(tmpTotalCol) As String
            ' BeginUpdate suspends workbook recalculation and redraw while thousands of cells are
            ' coloured and rewritten. Every exit path must call EndUpdate: the premium stop, the
            ' "Delete This Row" path, the normal end and the Catch block (guarded by
            ' bUpdateBegun).
            workbook.BeginUpdate()
            bUpdateBegun = True
            'Challan Details
            sheetChallan = workbook.Worksheets("Challan Details")
            ' The loop bound is the last data row plus a margin of 100. The loop itself stops at
            ' the first challan row whose column 0 is blank, so the margin only matters if the
            ' data range ends early.
            Dim TotalChallanRow As Integer = sheetChallan.GetDataRange.BottomRowIndex + 100
            ChallanNoList = New Dictionary(Of String, Integer)()


            ' Starts at zero-based row 3, the fourth sheet row, so the rows above it are skipped.
            ' Any challan rows after the first blank column-0 cell are not loaded.
            For rowno As Integer = 3 To TotalChallanRow
                If sheetChallan.Cells(rowno, 0).DisplayText = "" Then
                    Exit For
                Else
                    ' The key is the zero-based row number, converted to String by the
                    ' dictionary's key type. The value is the challan serial from column 0 through
                    ' Val, so text that does not start with digits becomes 0. Row numbers are
                    ' unique, so Add cannot meet a duplicate key here.
                    ChallanNoList.Add(rowno, Val(sheetChallan.Cells(rowno, 0).DisplayText.ToString))
                End If
            Next

            ' This is the zero-based index of the bottom row of the data range, header rows
            ' included, and it is used as the size of the sheet. It decides both the premium gate
            ' and whether per-cell formula checks run (only below 100,000).
            TotalDeducteeCount = sheet.GetDataRange.BottomRowIndex
            'Check Premium here
            If TotalDeducteeCount > 50000 Then
                Dim bIsPremClnt As Boolean = False
                CreateLog("Before premium Checking.. start", "Excel 26Q", "ValidateDeductee")
                ' Only the first line of the file is read, converted with CBool. Text that CBool
                ' cannot convert raises an exception, which the outer Catch handles.
                If File.Exists(Application.StartupPath + "\Settings\FilePrem.enc") Then
                    Dim objReader1 As New StreamReader(Application.StartupPath + "\Settings\FilePrem.enc")
                    bIsPremClnt = CBool(objReader1.ReadLine())
                End If
                CreateLog("After premium Checking.. start", "Excel 26Q", "ValidateDeductee")
                If (Not bIsPremClnt) Then
                    'check online registration
                    bIsPremClnt = mdlregistrationcheck.PostDeducteeDetails(lblAssessName.Text, Strings.Right(nQuarter, 1), MdlMain.FormName, TotalDeducteeCount)
                End If
                ' Recorded for the rest of the program even when the sheet is allowed through. For
                ' example, an 80,000-row non-premium sheet continues with IsPremiumClient False.
                IsPremiumClient = bIsPremClnt

                ' Only non-premium sheets above 100,000 rows are stopped. For example, 120,000
                ' rows with no settings file and a False online result show the message and leave;
                ' 100,000 exactly continues.
                If (Not bIsPremClnt) And TotalDeducteeCount > 100000 Then
                    MessageBox.Show("Total Deductee is more then 1,00,000 Premium subscription is required. Please Contact to your Vendor.", "Web-e-TDS")
                    ' Balances the BeginUpdate above, because Exit Sub here bypasses every later
                    ' EndUpdate call.
                    workbook.EndUpdate()
                    Exit Sub
                End If
            End If

            Dim intTotalRow As Integer = 0
            ' The counting loop runs to the last used row index, which can lie below the real data
            ' when stray cells are formatted or filled further down.
            Dim LastRow As Integer = sheet.Rows.LastUsedIndex
            'Find the last deductee row
            For i = 2 To LastRow
                If Trim(sheet.Cells(i, 0).DisplayText.ToString()) = "" And Trim(sheet.Cells(i, 4 + NewSectionColno).DisplayText.ToString()) = "" And Trim(sheet.Cells(i, 2 + NewSectionColno).DisplayText.ToString()) = "" Then
                    sheet.Cells(i, 1).SetValue("End of Data")
                    sheet.Cells(i, 1).FillColor = Color.Cyan
                    'Check another five blank 
                    Dim vRowLoc1 As Integer = 0
                    ' The lookahead checks rows i to i + 5. If all six are blank the loop ends
                    ' normally and vRowLoc1 becomes i + 6. If a filled row turns up, the message
                    ' about a blank row inside the data is shown and vRowLoc1 stays on that filled
                    ' row.
                    For vRowLoc1 = i To i + 5
                        If Trim(sheet.Cells(vRowLoc1, 0).DisplayText.ToString()) = "" And Trim(sheet.Cells(vRowLoc1, 4 + NewSectionColno).DisplayText.ToString()) = "" And Trim(sheet.Cells(vRowLoc1, 2 + NewSectionColno).DisplayText.ToString()) = "" Then
                            sheet.Cells(i, 1).SetValue("End of Data")
                            sheet.Cells(i, 1).FillColor = Color.Cyan
                        Else
                            MessageBox.Show("Please check blank row within deductee details ", "Web-e-Tds", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                            Exit For
                        End If
                    Next

                    ' After the lookahead, vRowLoc1 is either i + 6 or the filled row that stopped
                    ' it. A blank row there ends counting. For example, data in rows 2 to 9
                    ' followed by blanks gives intTotalRow 8.
                    If Trim(sheet.Cells(vRowLoc1, 0).DisplayText.ToString()) = "" And Trim(sheet.Cells(vRowLoc1, 4 + NewSectionColno).DisplayText.ToString()) = "" And Trim(sheet.Cells(vRowLoc1, 2 + NewSectionColno).DisplayText.ToString()) = "" Then
                        Exit For
                    End If
                    ' When data resumes after a gap, the outer index jumps to the filled row and
                    ' counting goes on. The increment below counts once for that jump, and Next
                    ' then moves past the filled row.
                    i = vRowLoc1
                End If
                intTotalRow += 1
            Next
            ' Both totals take the counted rows. The validation loop below later overwrites
            ' dlTotalNoDeductee with its own running value.
            TotalDeductee = intTotalRow
            dlTotalNoDeductee = intTotalRow

            ' Reset to False here and not set anywhere else in this method.
            IsDeducteeExcess1Lakh = False


            ' Tests a fixed cell (zero-based row 3, column 3) that does not shift with
            ' NewSectionColno. When that cell is blank but the cell below it is filled, the row is
            ' labelled "Delete This Row", columns 1 to 5 are painted red, and no row is validated
            ' on this run.
            If Trim(sheet.Cells(3, 3).DisplayText.ToString()) = "" And Trim(sheet.Cells(4, 3).DisplayText.ToString()) <> "" Then
                sheet.Cells(3, 3).Value = "Delete This Row"
                For colNo As Integer = 1 To 5
                    sheet.Cells(3, colNo).FillColor = Color.Red
                Next
                ' Closes the update opened above, because this branch skips the validation block
                ' and its own EndUpdate.
                workbook.EndUpdate()
            Else
                CreateLog("ValidateDeductee Checking.. start", "Excel 26Q", "ValidateDeductee")
                Dim ldeductee26Q As String = sheet.Cells(3, 15 + NewSectionColno).DisplayText
                '2010 onwards
                If intTotalRow >= 0 Then
                    ' DT is rebuilt on each run with one row per deductee. The row loop fills TDS,
                    ' Surcharge, EducationCess, TotalTaxDeducted, TotalTaxDeposited and ChallanNo
                    ' from the matching columns, converted through DBNullTodecimal or DBNullToStr.
                    DT = New DataTable
                    DT.Columns.Add("NoOfDeductee", GetType(Integer))
                    DT.Columns.Add("ChallanNo", GetType(String))
                    DT.Columns.Add("TDS", GetType(Decimal))
                    DT.Columns.Add("Surcharge", GetType(Decimal))
                    DT.Columns.Add("EducationCess", GetType(Decimal))
                    DT.Columns.Add("InterestAmount", GetType(Decimal))
                    DT.Columns.Add("OtherAmount", GetType(Decimal))
                    DT.Columns.Add("TotalTaxDeducted", GetType(Decimal))
                    DT.Columns.Add("TotalTaxDeposited", GetType(Decimal))
                End If
                ' BeginLoadData turns off notifications, index upkeep and constraints while rows
                ' are added in bulk. The matching EndLoadData after the loop turns them back on.
                DT.BeginLoadData()
                ' Adds a margin of 100 to the scan bound. The loop still ends at the first blank
                ' row, so the margin only lets a few rows past the counted ones be read. It also
                ' raises the row figure used to choose CountLimit and the progress total.
                intTotalRow = intTotalRow + 100
                ' Once the first formula cell is reported, this flag stays True for the rest of
                ' the run. It is reset only in the dialog-result-7 branch, so later formula cells
                ' in any row are not reported again.
                Dim vFlag As Boolean = False

                ' Sets how often the waiting message is refreshed. For example, 40,000 counted
                ' rows become 40,100, so CountLimit is 500. dlcur then reaches 500 after 500 rows
                ' and the message updates on the 501st row, so it refreshes once every 501 rows.
                If intTotalRow <= 50000 Then
                    CountLimit = 500
                ElseIf intTotalRow <= 100000 Then
                    CountLimit = 1000
                Else
                    CountLimit = 10000
                End If
                Dim drRows As DataRow

                ' Unlike the counting loop, this loop has no lookahead. It stops at the first
                ' blank row (section, name and PAN all blank), so rows after a gap in the data are
                ' not validated here.
                For i = 2 To intTotalRow
                    If (Trim(sheet.Cells(i, 0).DisplayText.ToString()) = "" And Trim(sheet.Cells(i, 4 + NewSectionColno).DisplayText.ToString()) = "" And Trim(sheet.Cells(i, 2 + NewSectionColno).DisplayText.ToString()) = "") Then
                        sheet.Cells(i, 1).SetValue("End of Data")
                        sheet.Cells(i, 1).FillColor = Color.Cyan
                        Exit For
                    Else
                        drRows = DT.NewRow

                        ' Holds i − 2 of the last non-blank row processed. Five rows at indexes 2
                        ' to 6 leave it at 4; a single row at index 2 leaves it at 0, which the
                        ' check after the loop changes to 1.
                        dlTotalNoDeductee = i - 2
                        Dim ldeductee26Q1 As String = sheet.Cells(3, 15 + NewSectionColno).DisplayText
                        ' When the counter reaches CountLimit, the waiting text shows the current
                        ' row count and the total as intTotalRow − 103, and the counter restarts
                        ' at zero.
                        If dlcur = CountLimit Then
                            MdlMain.StartWaiting("Verifing Deductee -Total Row Is:" + (intTotalRow - 103).ToString + " Current Row Is:" + iDeducteeInfo.ToString)
                            dlcur = 0
                            ' DoEvents lets the form process pending messages, so the waiting text
                            ' repaints during a long run.
                            Application.DoEvents()
                        Else
                            dlcur = dlcur + 1
                        End If

                        ' Get cell value into string array
                        For j = 0 To tmpTotalCol
                            ' DisplayText is the cell's formatted text. All checks below that use
                            ' vRowData see what the user sees, such as a formatted date or a
                            ' rounded number, not the stored value.
                            vRowData(j) = sheet.Cells(i, j).DisplayText
                        Next
                        'Get formula and original value into the arry. Only if total record is less than 1 lack
                        If TotalDeducteeCount < 100000 Then
                            For j = 0 To tmpTotalCol
                                vDedudataBackup(j) = sheet.Cells(i, j).Value
                                vTmpVal(j) = sheet.Cells(i, j).Formula
                            Next
                        End If


                        ' Visits each column of the row in order. Select Case runs the first Case
                        ' that matches, and columns with no matching Case (for example 9 +
                        ' NewSectionColno and 17 + NewSectionColno) are read but not checked.
                        For j = 0 To 25 + NewSectionColno
                            Dim tmpRate As Double = 0
                            ' The expected tax is computed from the rate and amount columns on
                            ' every column pass. Text that TryParse cannot read leaves the value
                            ' at 0.
                            Double.TryParse(vRowData(8 + NewSectionColno), tmpRate)
                            Dim tmpAmount As Double = 0
                            Double.TryParse(vRowData(5 + NewSectionColno), tmpAmount)
                            Dim CalTDS As Double = 0
                            Dim tds As Double = 0
                            tds = tmpRate * tmpAmount / 100
                            ' Math.Round rounds halves to the even number by default, and the
                            ' result is then lowered by 1 when above 2. For example, rate 10 on
                            ' 25,000 gives 2,500, so CalTDS is 2,499; a result of 2.5 rounds to 2
                            ' and stays 2.
                            CalTDS = Math.Round(tds)
                            If (CalTDS > 2) Then
                                CalTDS = CalTDS - 1
                            End If
                            Dim dltemp As Double = 0
                            ' dltemp is the current cell parsed as a number, or 0 when it will not
                            ' parse. Because VB names ignore case, this is the same variable as
                            ' dlTemp in the challan-serial case.
                            Double.TryParse(vRowData(j), dltemp)
                            Select Case j
                                Case 0       '------------------Sec as per IT Act
                                    ' An empty section is reported directly. A non-empty one is
                                    ' passed to CheckSectionDeductee with its row and column.
                                    If vRowData(j) = "" Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Section.", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    Else
                                        CheckSectionDeductee(i, j)
                                    End If
                                    str = ""
                                    ' The section is kept upper-cased and trimmed in str for the
                                    ' rest of the row. Every later section test compares against
                                    ' this value and assumes column 0 has already been processed.
                                    str = Trim(vRowData(j)).ToUpper()
                                Case 1   '---------------------NewSection up to 2024 from 2025 logic has been changed
                                    ' In the new layout, column 1 is checked by
                                    ' GetNewSectionFormUpdate logic against the column-0 section,
                                    ' and the deductee-code check moves to column 1 +
                                    ' NewSectionColno. In the old layout, column 1 itself is the
                                    ' deductee code.
                                    If CDbl(AccYear) >= 2026 Then
                                        If GetNewSection2025_Form26Q(i, vRowData(0)) = False Then
                                            sheet.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid " + sheet.Cells(0, j).DisplayText.ToString(), sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        End If
                                        CheckDeducteeCode(i, j + NewSectionColno)
                                    Else
                                        CheckDeducteeCode(i, j)
                                    End If
                                Case (2 + NewSectionColno)  '---------------PAN
                                    ' Both tests can add an entry for the same cell: one for text
                                    ' longer than 10 characters and one when IsValidPAN rejects
                                    ' the value.
                                    If Len(UCase(vRowData(j))) > 10 Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid PAN - PAN is more than 10 digit", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If
                                    If IsValidPAN(UCase(vRowData(j))) = False Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid PAN", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If
                                    strTds = ""
                                    strTds = UCase(Trim(vRowData(j)))
                                    ' The trimmed, upper-cased PAN is written back to the cell and
                                    ' kept in strTds. The rate and reason cases later in the same
                                    ' row compare strTds with the placeholder values PANNOTAVBL,
                                    ' PANINVALID and PANAPPLIED.
                                    sheet.Cells(i, j).SetValue(strTds)
                                Case (3 + NewSectionColno) '-------------Reference Number
                                    ' Text longer than 10 characters is reported here. CheckPanRef
                                    ' then applies its own rules to the same cell.
                                    If (UtilityFunction.DBNullToStr(vRowData(j))).Length > 10 Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid PAN Ref", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If
                                    CheckPanRef(i, j)
                                Case (4 + NewSectionColno)   '----------------Name of Deductee
                                    If vRowData(j) = "" Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Deductee Name", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If
                                    If TotalDeducteeCount < 100000 Then
                                        ' A formula in the cell, detected by a leading "=" in the
                                        ' saved Formula text, is reported only while vFlag is
                                        ' still False. If the dialog result equals 7, the column
                                        ' loop for this row stops; otherwise the cell is painted
                                        ' red, listed, and vFlag stays True. The same block is
                                        ' repeated for the other numeric and date columns.
                                        If Strings.Left(vTmpVal(j), 1) = "=" And vFlag = False Then
                                            If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & i + 1 & ",Column no : " & j + 1 & ", Deductee name: " & Trim(vRowData(4 + NewSectionColno)) & " , PAN No : " & Trim(vRowData(2 + NewSectionColno)) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = "7" Then
                                                vFlag = False
                                                Exit For
                                            Else
                                                vFlag = True
                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Deductee Name , Formula is not allowed", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        End If
                                    End If
                                Case (5 + NewSectionColno)    '-----------------Amount
                                    If vRowData(j) = "" Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Amount of payment/ credit", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If
                                    ' Only non-negative amounts are added to dlDeducteeTotal. A
                                    ' negative amount is left out of the total, and it is not
                                    ' reported by either check here.
                                    If UtilityFunction.DBNullTodouble(vRowData(j)) >= 0 Then
                                        dlDeducteeTotal += UtilityFunction.DBNullTodouble(vRowData(j))
                                    End If

                                    ' A zero amount, or text that TryParse cannot read, is
                                    ' reported. A blank amount therefore gets two entries: one
                                    ' from the empty check above and one from this check.
                                    If dltemp = 0 Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Amount of payment/ credit", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If
                                    If TotalDeducteeCount < 100000 Then
                                        If Strings.Left(vTmpVal(j), 1) = "=" And vFlag = False Then
                                            If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & i + 1 & ",Column no : " & j + 1 & ", Deductee name: " & Trim(vRowData(4 + NewSectionColno)) & " , PAN No : " & Trim(vRowData(2 + NewSectionColno)) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = "7" Then
                                                vFlag = False
                                                Exit For
                                            Else
                                                vFlag = True
                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Deductee Name , Formula is not allowed", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        End If
                                    End If
                                Case (6 + NewSectionColno)   '--------------Amount paid/credited Date
                                    ' Empty text and text that IsValidDate rejects both give the
                                    ' same message.
                                    If vRowData(j) = "" Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Date on which amount paid / credited", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    ElseIf Not IsValidDate(vRowData(j)) Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Date on which amount paid / credited", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If
                                    If TotalDeducteeCount < 100000 Then
                                        If Strings.Left(vTmpVal(j), 1) = "=" And vFlag = False Then
                                            If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & i + 1 & ",Column no : " & j + 1 & ", Deductee name: " & Trim(vRowData(4 + NewSectionColno)) & " , PAN No : " & Trim(vRowData(2 + NewSectionColno)) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = "7" Then
                                                vFlag = False
                                                Exit For
                                            Else
                                                vFlag = True
                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Date , Formula is not allowed", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        End If
                                    End If
                                Case (7 + NewSectionColno)   '-------------------No Need Tax paid/credited In current year
                                    ' Only when the date-of-deduction column (14 +
                                    ' NewSectionColno) is filled is strPaymdate rebuilt, with year
                                    ' AccYear + 1. The variable outlives the row, but it is only
                                    ' read under the same condition, so it never carries over from
                                    ' another row.
                                    If vRowData(14 + NewSectionColno) <> "" Then
                                        dlYear = Val(AccYear) + 1
                                        strPaymdate = "31/03/" & dlYear
                                    End If
                                    If vRowData(j) = "" And vRowData(14 + NewSectionColno) <> "" Then
                                        ' Fills in a blank flag column only. If the deduction date
                                        ' equals the year-end day built above, it becomes "Y" for
                                        ' AccYear before 2010 and "N" otherwise; any other date
                                        ' gives "N". CDate throws on a date column it cannot
                                        ' parse, and that exception ends the whole run in the
                                        ' Catch block.
                                        If CDate(UtilityFunction.DBNullToStr(vRowData(14 + NewSectionColno))) = CDate(strPaymdate) Then
                                            If CDbl(AccYear) < 2010 Then
                                                sheet.Cells(i, j).Value = "Y"
                                            Else
                                                sheet.Cells(i, j).Value = "N"
                                            End If
                                        Else
                                            sheet.Cells(i, j).Value = "N"
                                        End If
                                    End If
                                Case (8 + NewSectionColno) '----------------Rate
                                    Dim _
                                        strRate As String = vRowData(8 + NewSectionColno)


                                    ' CheckRateAmount26Q receives the whole row array. The checks
                                    ' below rely on str and strTds, which were set by the section
                                    ' and PAN cases earlier in this row.
                                    CheckRateAmount26Q(i, j, vRowData)
                                    Dim strLHDreason As String = UCase(vRowData(19 + NewSectionColno))

                                    If CDbl(AccYear) > 2009 Then
                                        ' For a placeholder PAN the rate has a minimum that
                                        ' depends on the section. Section 194O with a payment date
                                        ' before the code's cut-off is always reported; otherwise
                                        ' 194O needs at least 1, 194Q at least 5, and any other
                                        ' section at least 20.
                                        If strTds = "PANNOTAVBL" Or strTds = "PANINVALID" Or strTds = "PANAPPLIED" Then
                                            If str = "194O" Then
                                                If CDate(Trim(vRowData(6 + NewSectionColno))) < CDate("01/04/2021") Then
                                                    sheet.Cells(i, j).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Rate", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                ElseIf DBNullTodouble(vRowData(j)) < 1 Then
                                                    sheet.Cells(i, j).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Rate", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                End If
                                            ElseIf str = "194Q" Then
                                                If DBNullTodouble(vRowData(j)) < 5 Then

                                                    sheet.Cells(i, j).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Rate", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                End If
                                            Else
                                                If DBNullTodouble(vRowData(j)) < 20 Then

                                                    sheet.Cells(i, j).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Rate", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                End If
                                            End If
                                        Else
                                            ' For AccYear 2021 and later, sections outside the
                                            ' listed exceptions are checked against the rate
                                            ' GetHigherTDSRate26Q returns for the section, rate
                                            ' and payment date.
                                            If CDbl(AccYear) >= 2021 Then
                                                If str <> "192A" And str <> "194B" And str <> "194BB" And str <> "194N" And str <> "194LBC" And str <> "194B" And str <> "194BB" And str <> "194NF" Then
                                                    Dim iRate As New Double
                                                    Dim idbrate As New Double
                                                    iRate = 0
                                                    Double.TryParse(vRowData(j).Trim(), iRate)
                                                    Dim idbNewRerate As Double = GetHigherTDSRate26Q(vRowData(0).Trim(), iRate, CDate(Trim(vRowData(6 + NewSectionColno))))
                                                    ' The higher rate is never taken below 5. For
                                                    ' example, a returned 2 becomes 5, so an entered
                                                    ' rate of 4 with reason U and a payment date on or
                                                    ' after the cut-off is reported.
                                                    If idbNewRerate < 5 Then
                                                        idbNewRerate = 5
                                                    End If

                                                    idbrate = 0
                                                    Double.TryParse(vRowData(j).Trim(), idbrate)

                                                    If CDate(UtilityFunction.DBNullToStr(vRowData(6 + NewSectionColno))) >= CDate("01/07/2021") And strLHDreason.ToUpper() = "U" And idbrate < idbNewRerate Then
                                                        sheet.Cells(i, j).FillColor = Color.Red
                                                        AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Higher deduction rate", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                    End If

                                                End If
                                            End If
                                        End If
                                    End If

                                    Dim dlTmp As Double = 0
                                    Double.TryParse(vRowData(j), dlTmp)
                                    ' A rate that is zero or unreadable is reported only when the
                                    ' total tax deducted (column 13 + NewSectionColno) is above
                                    ' zero.
                                    If dlTmp = 0 Then

                                        Dim dlTmp1 As Double = 0
                                        Double.TryParse(vRowData(13 + NewSectionColno), dlTmp1)
                                        If (dlTmp1) > 0 Then
                                            sheet.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Rate", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        End If
                                    End If

                                    If TotalDeducteeCount < 100000 Then
                                        If Strings.Left(vTmpVal(j), 1) = "=" And vFlag = False Then
                                            If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & i + 1 & ",Column no : " & j + 1 & ", Deductee name: " & Trim(vRowData(4 + NewSectionColno)) & " , PAN No : " & Trim(vRowData(2 + NewSectionColno)) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = "7" Then
                                                vFlag = False
                                                Exit For
                                            Else
                                                vFlag = True
                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Rate , Formula is not allowed", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        End If
                                    End If
                                Case (10 + NewSectionColno)  '----------------TDS deducted (tick One)
                                    ' CheckAmount26Q validates the amount, then the parsed value
                                    ' goes into DT. Unlike most checks here, the decimal check
                                    ' below also increments TotalError directly.
                                    CheckAmount26Q(i, j, vRowData)
                                    drRows("TDS") = DBNullTodecimal(vRowData(j))
                                    ' InStr returns the 1-based position of the point. "12.345"
                                    ' has length 6 and the point at 3, so 6 − 2 = 4 > 3 and it is
                                    ' reported; "12.34" gives 5 − 2 = 3, which passes.
                                    If InStr(vRowData(j), ".") > 0 Then
                                        If Len(vRowData(j).ToString()) - 2 > InStr(vRowData(j), ".") Then
                                            sheet.Cells(i, j).FillColor = Color.Red
                                            TotalError += 1
                                            AddErrorInList(strSheetname, (i + 1), vRowData(j).ToString(), "Invalid TDS, allowed in only 2 decimal", sheet.Cells(i, 10 + NewSectionColno).GetReferenceA1().ToString(), "0")
                                        End If
                                    End If
                                    If TotalDeducteeCount < 100000 Then
                                        If Strings.Left(vTmpVal(j), 1) = "=" And vFlag = False Then
                                            If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & i + 1 & ",Column no : " & j + 1 & ", Deductee name: " & Trim(vRowData(4 + NewSectionColno)) & " , PAN No : " & Trim(vRowData(2 + NewSectionColno)) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = "7" Then
                                                vFlag = False
                                                Exit For
                                            Else
                                                vFlag = True
                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid TDS , Formula is not allowed", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        End If
                                    End If
                                Case (11 + NewSectionColno)  '--------------Surcharge
                                    CheckAmount26Q(i, j, vRowData)
                                    If InStr(vRowData(j), ".") > 0 Then
                                        If Len(vRowData(j)) - 2 > InStr(vRowData(j), ".") Then
                                            sheet.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Surcharge", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")

                                        End If
                                    End If
                                    drRows("Surcharge") = DBNullTodecimal(vRowData(j))
                                    If TotalDeducteeCount < 100000 Then
                                        If Strings.Left(vTmpVal(j), 1) = "=" And vFlag = False Then
                                            If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & i + 1 & ",Column no : " & j + 1 & ", Deductee name: " & Trim(vRowData(4 + NewSectionColno)) & " , PAN No : " & Trim(vRowData(2 + NewSectionColno)) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = "7" Then
                                                vFlag = False
                                                Exit For
                                            Else
                                                vFlag = True
                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Surcharge , Formula is not allowed", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        End If
                                    End If
                                Case (12 + NewSectionColno)  '-----------------Education cess
                                    CheckAmount26Q(i, j, vRowData)
                                    If InStr(vRowData(j), ".") > 0 Then
                                        If Len(vRowData(j)) - 2 > InStr(vRowData(j), ".") Then
                                            sheet.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Education Cess", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")

                                        End If
                                    End If
                                    drRows("EducationCess") = DBNullTodecimal(vRowData(j))
                                    If TotalDeducteeCount < 100000 Then
                                        If Strings.Left(vTmpVal(j), 1) = "=" And vFlag = False Then
                                            If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & i + 1 & ",Column no : " & j + 1 & ", Deductee name: " & Trim(vRowData(4 + NewSectionColno)) & " , PAN No : " & Trim(vRowData(2 + NewSectionColno)) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = "7" Then
                                                vFlag = False
                                                Exit For
                                            Else
                                                vFlag = True
                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Education Cess , Formula is not allowed", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        End If
                                    End If
                                Case (13 + NewSectionColno)  '-------------Total Amount of tax deducted
                                    'Total = TDS + Surcharge + Education cess
                                    sheet.Cells(i, j).SetValue(Val(vRowData(10 + NewSectionColno)) + Val(vRowData(11 + NewSectionColno)) + Val(vRowData(12 + NewSectionColno)))
                                    ' The cell was just overwritten with TDS + surcharge + cess,
                                    ' but dTmp comes from vRowData, which was read before that
                                    ' write. Every check in this case therefore uses the total the
                                    ' user typed, not the new sum.
                                    Dim dTmp As Double = 0
                                    Double.TryParse(vRowData(j), dTmp)
                                    ' dlTotalAmountofPayment accumulates this column, the typed
                                    ' total tax deducted, across all rows.
                                    dlTotalAmountofPayment += dTmp

                                    Dim dlRate As Double = 0
                                    Double.TryParse(vRowData(8 + NewSectionColno), dlRate)
                                    CheckAmount26Q(i, j, vRowData)
                                    checkDedAmtValidation(i, j)
                                    ' A zero total is reported when the rate is above zero and the
                                    ' expected tax CalTDS is also above zero.
                                    If dTmp = 0 Then
                                        Dim dlTmp1 As Double = 0
                                        Double.TryParse(vRowData(8 + NewSectionColno), dlTmp1)

                                        If (dlTmp1 > 0 And CalTDS > 0) Then
                                            sheet.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Total Amount of tax deducted", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        End If
                                    End If

                                    If (InStr(vRowData(j), ".") > 0) Then
                                        If (Len(vRowData(j).ToString()) - 2 > InStr(vRowData(j), ".")) Then
                                            TotalError += 1
                                            sheet.Cells(i, j).FillColor = Color.Red

                                            AddErrorInList(strSheetname, i + 1, vRowData(j).ToString(), "Invalid Total Amount of tax deducted, allowed only 2 decimal", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        End If
                                    End If
                                    drRows("TotalTaxDeducted") = DBNullTodecimal(vRowData(j))

                                    If TotalDeducteeCount < 100000 Then
                                        If Strings.Left(vTmpVal(j), 1) = "=" And vFlag = False Then
                                            If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & i + 1 & ",Column no : " & j + 1 & ", Deductee name: " & Trim(vRowData(4 + NewSectionColno)) & " , PAN No : " & Trim(vRowData(2 + NewSectionColno)) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = "7" Then
                                                vFlag = False
                                                Exit For
                                            Else
                                                vFlag = True
                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Total Amount , Formula is not allowed", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        End If
                                    End If
                                    ' Only the first matching branch applies. Zero expected and
                                    ' zero given clears the red fill. A total with no rate, or a
                                    ' rate with no total, is reported. Otherwise the total may be
                                    ' at most about 2 below the raw computed tax: with CalTDS
                                    ' 2,499, a total of 2,497 gives 2,498 < 2,499 and fails, while
                                    ' 2,498 passes.
                                    If Val(CalTDS) = 0 And Math.Round(dTmp) = 0 Then
                                        sheet.Cells(i, j).FillColor = Color.White
                                    ElseIf Val(dlRate) = 0 And Math.Round(dTmp) > 0 Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Total Amount of tax deducted", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    ElseIf Val(dlRate) > 0 And dTmp = 0 Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Total Amount of tax deducted", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    ElseIf Math.Round(dTmp, 0) + 1 < CalTDS Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        sheet.Cells(i, 10 + NewSectionColno).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, vRowData(10 + NewSectionColno), "Invalid TDS", sheet.Cells(i, 10 + NewSectionColno).GetReferenceA1().ToString(), "0")
                                        AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Total Amount of tax deducted", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If
                                Case (14 + NewSectionColno)  '-------------------- Date on which tax deducted
                                    ' This case reads the live sheet cells rather than vRowData.
                                    ' Val reads only the leading digits, so blank text yields 0. A
                                    ' TDS above zero with no deduction date is reported and also
                                    ' counted in TotalError.
                                    If Val(sheet.Cells(i, 10 + NewSectionColno).DisplayText.ToString()) > 0 And Val(sheet.Cells(i, j).DisplayText.ToString()) = 0 Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        TotalError += 1
                                        AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Date on which tax deducted", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    Else
                                        ' In the other branch, a blank date or a zero rate clears
                                        ' the date cell. CheckQuarterDate then runs only on a date
                                        ' that is still present.
                                        If Val(sheet.Cells(i, j).DisplayText.ToString()) = 0 Then
                                            sheet.Cells(i, j).SetValue("")
                                        ElseIf Val(sheet.Cells(i, 8 + NewSectionColno).DisplayText.ToString()) = 0 Then
                                            sheet.Cells(i, j).SetValue("")
                                        End If

                                        If sheet.Cells(i, j).DisplayText.ToString() <> "" Then
                                            CheckQuarterDate(i, j)
                                        End If

                                    End If
                                    If TotalDeducteeCount < 100000 Then
                                        ' The formula test reads the live Formula here, so it runs
                                        ' even when the backup arrays were skipped. The outer
                                        ' guard still limits it to sheets under 100,000 rows.
                                        If Strings.Left(sheet.Cells(i, j).Formula.ToString(), 1) = "=" And vFlag = False Then
                                            If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & i + 1 & ",Column no : " & j + 1 & ", Deductee name: " & Trim(sheet.Cells(i, 4 + NewSectionColno).DisplayText) & " , PAN No : " & Trim(sheet.Cells(i, 2 + NewSectionColno).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = "7" Then
                                                vFlag = False
                                                Exit For
                                            Else
                                                vFlag = True
                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Date , Formula is not allowed", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        End If
                                    End If
                                    If sheet.Cells(i, 14 + NewSectionColno).DisplayText.ToString() <> "" Then
                                    End If
                                Case (15 + NewSectionColno)  '------------- Total tax deposited 
                                    ' CheckAmount26Q and checkDepositAmtValidation run first,
                                    ' followed by the two-decimal limit used for the other amount
                                    ' columns.
                                    CheckAmount26Q(i, j, vRowData)
                                    checkDepositAmtValidation(i, j)
                                    If InStr(vRowData(j).Trim(), ".") > 0 Then
                                        If Len(vRowData(j).Trim()) - 2 > InStr(vRowData(j).Trim(), ".") Then

                                            sheet.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Total tax deposited", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")

                                        End If
                                    End If

                                    If TotalDeducteeCount < 100000 Then
                                        If Strings.Left(vTmpVal(j), 1) = "=" And vFlag = False Then
                                            If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & i + 1 & ",Column no : " & j + 1 & ", Deductee name: " & Trim(vRowData(4 + NewSectionColno)) & " , PAN No : " & Trim(vRowData(2 + NewSectionColno)) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = "7" Then
                                                vFlag = False
                                                Exit For
                                            Else
                                                vFlag = True
                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Total tax , Formula is not allowed", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        End If
                                    End If

                                    Dim dTmp1 As Double = 0
                                    Double.TryParse(vRowData(j).Trim(), dTmp1)
                                    ' The deposit goes through the same chain as the total
                                    ' deducted, with the rate taken from tmpRate. The same
                                    ' tolerance applies: with CalTDS 2,499, a deposit of 2,497 is
                                    ' reported and 2,498 passes.
                                    If (Val(CalTDS) = 0) And Math.Round(dTmp1) = 0 Then
                                        sheet.Cells(i, j).FillColor = Color.White
                                    ElseIf Val(tmpRate) = 0 And Math.Round(dTmp1) > 0 Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Total tax deposited", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    ElseIf Val(tmpRate) > 0 And dTmp1 = 0 Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Total tax deposited", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    ElseIf Math.Round(dTmp1) + 1 < CalTDS Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Total tax deposited", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If
                                    drRows("TotalTaxDeposited") = DBNullTodecimal(vRowData(15 + NewSectionColno))

                                Case (16 + NewSectionColno) 'Bsr Code
                                    ' checkBankCode checks the code in this cell by row and
                                    ' column.
                                    checkBankCode(i, j)
                                Case (17 + NewSectionColno)
                                Case (18 + NewSectionColno)  '-------------------Challan Serial
                                    ' SetZeroForNillChallan may rewrite the cell, but the checks
                                    ' below test vRowData, which was read before that call.
                                    ' IsChallanNoAvailable then checks the serial.
                                    SetZeroForNillChallan(i, j)
                                    If IsChallanNoAvailable(i, j) = False Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Challan Serial No. (as per Challan detail)", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If
                                    ' Parses the total tax deducted into the same variable as
                                    ' dltemp. A positive total with a blank serial is reported.
                                    dlTemp = 0
                                    Double.TryParse(vRowData(13 + NewSectionColno), dlTemp)
                                    If (dlTemp > 0 And DBNullToStr(vRowData(j)) = "") Then
                                        sheet.Cells(i, j).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Challan Serial No. (as per Challan detail)", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If

                                    Dim ndlTmp1 As Double = 0
                                    Double.TryParse(vRowData(j), ndlTmp1)
                                    ' A serial that is zero or unreadable is reported when tax is
                                    ' expected (CalTDS above zero) and the rate is above zero.
                                    If ndlTmp1 = 0 And CalTDS > 0 Then
                                        Dim intTmp12 As Double = 0
                                        Double.TryParse(vRowData(8 + NewSectionColno), intTmp12)
                                        If intTmp12 > 0 Then
                                            sheet.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Challan Serial No. (as per Challan detail)", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        End If
                                    End If

                                    Dim ndlTmp12 As Double = 0
                                    Double.TryParse(vRowData(18 + NewSectionColno), ndlTmp12)
                                    Dim ntmpAmount As Double = 0
                                    Double.TryParse(vRowData(8 + NewSectionColno), ntmpAmount)
                                    ' A zero serial with a zero rate sets the shared
                                    ' ReturnNilChallan flag. It is only ever set to True here,
                                    ' never cleared.
                                    If ndlTmp12 = 0 And ntmpAmount = 0 Then
                                        ReturnNilChallan = True
                                    End If
                                    ' The parsed serial, not the typed text, is stored in DT, so
                                    ' unreadable text is stored as "0".
                                    drRows("ChallanNo") = UtilityFunction.DBNullToStr(ndlTmp1)
                                Case (19 + NewSectionColno)   '------------------Lower / Higher Deduction Reason

                                    ' strCol is a copy of the row's PAN from strTds, used by the
                                    ' section rules further down.
                                    Dim strCol As String = strTds
                                    Dim strTmp As String = ""
                                    ' CurrentVal is the reason code for this row, upper-cased and
                                    ' trimmed. It is read before any automatic "C" is written
                                    ' below, so those tests still see the original value.
                                    CurrentVal = UCase(vRowData(19 + NewSectionColno)).Trim()

                                    ' In the new layout, the allowed reasons depend on the code
                                    ' shown in column 2, held in strTmp. Only this branch fills
                                    ' strTmp; the older-year branches leave it empty.
                                    If CDbl(AccYear) >= 2026 Then
                                        strTmp = sheet.Cells(i, 2).DisplayText
                                        ' For a placeholder PAN with a rate above 19, a blank
                                        ' reason is filled with "C". Any other non-blank reason is
                                        ' reported. Because CurrentVal is still blank after the
                                        ' fill, such a row then continues to the final Else of the
                                        ' chain below.
                                        If strTds = "PANNOTAVBL" Or strTds = "PANINVALID" Or strTds = "PANAPPLIED" Then
                                            If DBNullTodouble(vRowData(8 + NewSectionColno)) > 19 Then
                                                If CurrentVal = "" Then
                                                    sheet.Cells(i, j).SetValue("C")
                                                End If
                                            End If
                                            If CurrentVal <> "" Then
                                                If CurrentVal <> "C" Then
                                                    sheet.Cells(i, j).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                End If
                                            End If
                                        End If
                                        ' Each reason letter accepts only the codes in its own
                                        ' list, and a column-2 code outside the list is reported.
                                        ' The lists are matched exactly as strings, so leading
                                        ' zeros or spaces in the cell cause a mismatch.
                                        If CurrentVal = "A" Or CurrentVal = "C" Or CurrentVal = "E" Then
                                            If Not {"1004", "1005", "1006", "1008", "1009", "1011",
                                                    "1012", "1013", "1014", "1015", "1016", "1017",
                                                    "1018", "1019", "1020", "1021", "1022", "1023",
                                                    "1024", "1026", "1027", "1028", "1029", "1030",
                                                    "1031", "1033", "1034", "1035", "1037", "1038",
                                                    "1058", "1059", "1060", "1061", "1062", "1063",
                                                    "1064", "1065", "1066", "1067"}.Contains(strTmp) Then

                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        ElseIf CurrentVal = "B" Then
                                            If Not {"1004", "1005", "1008", "1009", "1013", "1019",
                                                    "1020", "1021", "1022", "1029", "1030"}.Contains(strTmp) Then

                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")

                                            End If
                                        ElseIf CurrentVal = "D" Or CurrentVal = "Q" Then
                                            If Not {"1020", "1021", "1022"}.Contains(strTmp) Then

                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")

                                            End If
                                        ElseIf CurrentVal = "N" Then
                                            If Not {"1064", "1065"}.Contains(strTmp) Then

                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")

                                            End If
                                        ElseIf CurrentVal = "O" Then
                                            If Not strTmp = "1015" Then

                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")

                                            End If
                                        ElseIf CurrentVal = "P" Then
                                            If Not strTmp = "1029" Then

                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")

                                            End If
                                        ElseIf CurrentVal = "S" Then
                                            If Not strTmp = "1031" Then

                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")

                                            End If
                                        ElseIf CurrentVal = "T" Then
                                            If Not {"1023", "1024"}.Contains(strTmp) Then

                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")

                                            End If
                                        ElseIf CurrentVal = "Y" Then
                                            If Not {"1004", "1005", "1006", "1012", "1013",
                                                    "1019", "1020", "1021", "1022", "1023", "1024",
                                                    "1026", "1027", "1029", "1030", "1031", "1033",
                                                    "1034", "1035", "1037", "1038", "1058", "1059",
                                                    "1062", "1063", "1066", "1067"}.Contains(strTmp) Then

                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        ElseIf CurrentVal = "Z" Then
                                            If Not {"1005", "1006", "1008", "1017",
                                                    "1019", "1023", "1024", "1026", "1027",
                                                    "1028", "1029", "1045", "1046"}.Contains(strTmp) Then

                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")

                                            End If
                                        Else
                                            ' A reason that no branch above covers, including
                                            ' blank, falls here. It is reported only when the
                                            ' reason is blank and CheckNewTDSRate26QBefore14May20
                                            ' rejects the section and rate pair.
                                            If Not CheckNewTDSRate26QBefore14May20(vRowData(0), vRowData(8 + NewSectionColno)) Then
                                                If CurrentVal = "" Then
                                                    sheet.Cells(i, j).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                End If
                                            End If
                                        End If
                                    ElseIf CDbl(AccYear) > 2009 Then

                                        ' This older-year branch covers AccYear above 2009 but
                                        ' below the new-layout threshold. For 194D in years after
                                        ' 2016, reason A needs a certificate number in column 20 +
                                        ' NewSectionColno.
                                        If str = "194D" And CDbl(AccYear) > 2016 Then
                                            If CurrentVal <> "" Then
                                                If Not (CurrentVal = "B" Or CurrentVal = "Y" Or CurrentVal = "Z") Then
                                                    If CurrentVal = "A" Then
                                                        If vRowData(20 + NewSectionColno) = "" Then
                                                            sheet.Cells(i, j).FillColor = Color.Red
                                                            AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                        ' Applies to a 194N row with zero rate, zero challan
                                        ' serial and no deduction date. Reason N is reported when
                                        ' used before the code's cut-off date, and must be N from
                                        ' that date on. CDate on the payment date throws when that
                                        ' date cannot be parsed.
                                        If (DBNullTodouble(vRowData(8 + NewSectionColno)) = 0 And DBNullTodouble(vRowData(18 + NewSectionColno)) = 0 And Trim(vRowData(14 + NewSectionColno)) = "") And str = "194N" Then
                                            If CurrentVal = "N" And CDate(UtilityFunction.DBNullToStr(vRowData(6 + NewSectionColno))) < CDate("01/09/2019") Then
                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            ElseIf (CurrentVal = "" Or CurrentVal <> "N") And CDate(UtilityFunction.DBNullToStr(vRowData(6 + NewSectionColno))) >= CDate("01/09/2019") Then
                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        End If
                                        ' The 194NF rule works the same way with reason M and its
                                        ' own cut-off date.
                                        If (DBNullTodouble(vRowData(8 + NewSectionColno)) = 0 And DBNullTodouble(vRowData(18 + NewSectionColno)) = 0 And Trim(vRowData(14 + NewSectionColno)) = "") And str = "194NF" Then
                                            If CurrentVal = "M" And CDate(UtilityFunction.DBNullToStr(vRowData(6 + NewSectionColno))) < CDate("01/07/2020") Then
                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            ElseIf (CurrentVal = "" Or CurrentVal <> "M") And CDate(UtilityFunction.DBNullToStr(vRowData(6 + NewSectionColno))) >= CDate("01/07/2020") Then
                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        End If


                                        ' Same placeholder-PAN handling as the new-layout branch:
                                        ' a blank reason with a rate above 19 is set to "C", and
                                        ' any other non-blank reason is reported.
                                        If strTds = "PANNOTAVBL" Or strTds = "PANINVALID" Or strTds = "PANAPPLIED" Then
                                            If DBNullTodouble(vRowData(8 + NewSectionColno)) > 19 Then
                                                If CurrentVal = "" Then
                                                    sheet.Cells(i, j).Value = "C"
                                                End If
                                            End If
                                            If CurrentVal <> "" Then
                                                If CurrentVal <> "C" Then
                                                    sheet.Cells(i, j).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                End If
                                            End If
                                        Else
                                            ' For a valid PAN, 194C with a zero rate must give a
                                            ' reason other than C or blank. Any non-blank reason
                                            ' must also be one of the letters listed next.
                                            If (DBNullTodouble(vRowData(8 + NewSectionColno)) = 0 And str = "194C") Then
                                                If CurrentVal = "C" Or CurrentVal = "" Then
                                                    sheet.Cells(i, j).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                End If
                                            End If
                                            If CurrentVal <> "" Then
                                                If Not (CurrentVal = "A" Or CurrentVal = "B" Or CurrentVal = "Y" Or CurrentVal = "T" Or CurrentVal = "S" Or CurrentVal = "Z" Or CurrentVal = "R" Or CurrentVal = "N" Or CurrentVal = "O" Or CurrentVal = "E" Or CurrentVal = "M" Or CurrentVal = "D" Or CurrentVal = "U" Or CurrentVal = "P" Or CurrentVal = "Q") Then

                                                    sheet.Cells(i, j).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")

                                                End If
                                            End If

                                            If CDbl(AccYear) >= 2026 Then
                                                If str = "194JA" Or str = "194JB" Then
                                                    If CurrentVal = "S" Then
                                                        sheet.Cells(i, j).FillColor = Color.Red
                                                        AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                    ElseIf CurrentVal = "Z" Then
                                                        If strTmp <> "1005" And strTmp <> "1006" And strTmp <> "1008" And strTmp <> "1017" And strTmp <> "1019" And strTmp <> "1023" And strTmp <> "1024" And strTmp <> "1026" And strTmp <> "1027" And strTmp <> "1028" And strTmp <> "1029" And strTmp <> "1045" And strTmp <> "1046" Then
                                                            sheet.Cells(i, j).FillColor = Color.Red
                                                            AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                        End If
                                                    End If
                                                End If

                                                If CurrentVal = "Z" Then
                                                    If strTmp <> "1005" And strTmp <> "1006" And strTmp <> "1008" And strTmp <> "1017" And strTmp <> "1019" And strTmp <> "1023" And strTmp <> "1024" And strTmp <> "1026" And strTmp <> "1027" And strTmp <> "1028" And strTmp <> "1029" And strTmp <> "1045" And strTmp <> "1046" Then
                                                        sheet.Cells(i, j).FillColor = Color.Red
                                                        AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                    End If
                                                ElseIf CurrentVal = "A" Then
                                                    sheet.Cells(i, j).FillColor = Color.White
                                                End If
                                            End If

                                            ' For AccYear 2020 and later, 194NF with a positive
                                            ' rate must leave the reason blank. The ElseIf chain
                                            ' that follows then applies only the first matching
                                            ' section and rate case.
                                            If CDbl(AccYear) >= 2020 Then
                                                If str = "194NF" And Val(tmpRate) > 0 Then
                                                    If CurrentVal <> "" Then
                                                        sheet.Cells(i, j).FillColor = Color.Red
                                                        AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                    End If

                                                End If


                                                Dim strLHDreason As String = UCase(vRowData(20 + NewSectionColno))

                                                ' strLHDreason here is the certificate column (20 +
                                                ' NewSectionColno), not the reason column. For
                                                ' 194JA, rate 0 with no certificate limits the
                                                ' reason to A, B, E, S, Y, U, P or Z. For example,
                                                ' 194JA at rate 1 misses that first branch and
                                                ' reaches the below-1.5 branch, where the reason is
                                                ' required.
                                                If str = "194JA" And Val(tmpRate) = 0 And strLHDreason = "" Then
                                                    If Not (CurrentVal = "A" Or
                                                        CurrentVal = "B" Or CurrentVal = "E" Or CurrentVal = "S" Or
                                                           CurrentVal = "Y" Or CurrentVal = "U" Or CurrentVal = "P" Or CurrentVal = "Z") Then

                                                        sheet.Cells(i, j).FillColor = Color.Red
                                                        AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")

                                                    End If
                                                ElseIf (str = "194LBA-A" Or str = "194LBA-B") And Val(tmpRate) < 7.5 Then
                                                    If Not (CurrentVal = "O" Or CurrentVal = "A" Or
                                                           CurrentVal = "E" Or CurrentVal = "U" Or CurrentVal = "Z") Then
                                                        sheet.Cells(i, j).FillColor = Color.Red
                                                        AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                    End If
                                                ElseIf str = "194JA" And Val(tmpRate) < 1.5 Then
                                                    If CurrentVal = "" Then
                                                        sheet.Cells(i, j).FillColor = Color.Red
                                                        AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                    End If
                                                ElseIf str = "194JB" And Val(tmpRate) = 0 Then
                                                    If Not (CurrentVal = "A" Or
                                                        CurrentVal = "B" Or CurrentVal = "E" Or CurrentVal = "S" Or
                                                           CurrentVal = "Y" Or CurrentVal = "U" Or CurrentVal = "Z") Then

                                                        sheet.Cells(i, j).FillColor = Color.Red
                                                        AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")

                                                    End If
                                                ElseIf str = "194JB" And Val(tmpRate) < 7.5 Then
                                                    If CurrentVal = "" Then
                                                        sheet.Cells(i, j).FillColor = Color.Red
                                                        AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                    End If
                                                ElseIf str = "194JB" And Val(tmpRate) >= 7.5 And CDate(UtilityFunction.DBNullToStr(vRowData(6 + NewSectionColno))) >= CDate("14/05/2020") And CDate(UtilityFunction.DBNullToStr(vRowData(6 + NewSectionColno))) <= CDate("31/03/2021") Then
                                                    If CurrentVal <> "" Then
                                                        If CurrentVal <> "U" And CurrentVal <> "A" And CurrentVal <> "B" And CurrentVal <> "S" Then

                                                            sheet.Cells(i, j).FillColor = Color.Red
                                                            AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")

                                                        End If
                                                    End If
                                                End If
                                            ElseIf CDbl(AccYear) > 2011 Then
                                                If str = "194J" Then
                                                    If CurrentVal = "S" Or CurrentVal = "Z" Or CurrentVal = "" Then
                                                    End If
                                                End If
                                            ElseIf str = "194J" Then
                                                ' Reached for AccYear 2010 to 2011: section 194J may
                                                ' not use reason S.
                                                If CurrentVal = "S" Then
                                                    sheet.Cells(i, j).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                End If
                                            End If


                                            If CDbl(AccYear) >= 2018 Then
                                                ' For 194A from 2018 on, a zero rate needs one of
                                                ' the reasons R, A, B, D, U, P, Q or Y; an accepted
                                                ' reason clears the fill to white. A rate above 0
                                                ' and up to 10 may not use reason R.
                                                If str = "194A" Then
                                                    If strCol = "PANNOTAVBL" Or strCol = "PANINVALID" Or strCol = "PANAPPLIED" Then
                                                        If (DBNullTodouble(vRowData(8 + NewSectionColno)) < 20) Then
                                                            sheet.Cells(i, j).FillColor = Color.Red
                                                            AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                        End If
                                                    ElseIf (DBNullTodouble(vRowData(8 + NewSectionColno)) = 0) And CurrentVal = "" Then
                                                        sheet.Cells(i, j).FillColor = Color.Red
                                                        AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                    ElseIf DBNullTodouble(vRowData(8 + NewSectionColno)) = 0 Then
                                                        If (CurrentVal = "R") Or (CurrentVal = "A") Or (CurrentVal = "B") Or (CurrentVal = "D") Or (CurrentVal = "U") Or (CurrentVal = "P") Or (CurrentVal = "Q") Or (CurrentVal = "Y") Then
                                                            sheet.Cells(i, j).FillColor = Color.White
                                                        Else
                                                            sheet.Cells(i, j).FillColor = Color.Red
                                                            AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                        End If
                                                    ElseIf (DBNullTodouble(vRowData(8 + NewSectionColno)) > 0 And DBNullTodouble(vRowData(8 + NewSectionColno)) <= 10) And CurrentVal = "R" Then
                                                        sheet.Cells(i, j).FillColor = Color.Red
                                                        AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                    End If
                                                End If
                                            ElseIf CDbl(AccYear) < 2018 Then
                                                ' Before 2018, 194A with a zero rate may not use
                                                ' reasons R, D or E, and a rate above 0 and up to 10
                                                ' may not use R.
                                                If str = "194A" Then
                                                    If DBNullTodouble(vRowData(8 + NewSectionColno)) = 0 Then
                                                        If CurrentVal = "R" Or CurrentVal = "D" Or CurrentVal = "E" Then
                                                            sheet.Cells(i, j).FillColor = Color.Red
                                                            AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                        End If
                                                    ElseIf (DBNullTodouble(vRowData(8 + NewSectionColno)) > 0 And DBNullTodouble(vRowData(8 + NewSectionColno)) <= 10) And CurrentVal = "R" Then
                                                        sheet.Cells(i, j).FillColor = Color.Red
                                                        AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                    End If
                                                End If
                                            End If
                                            If CDbl(AccYear) >= 2017 Then
                                                ' From 2017, a J-series section with a blank reason
                                                ' and a rate of exactly 2 (only for years before
                                                ' 2020) or between 2 and 10 must pass the rate table
                                                ' for its payment date. Dates inside the window use
                                                ' CheckNewTDSRate26Q; others use
                                                ' CheckNewTDSRate26QBefore14May20.
                                                If str = "194J" Or str = "194JA" Or str = "194JB" Then
                                                    If strCol = "PANNOTAVBL" Or strCol = "PANINVALID" Or strCol = "PANAPPLIED" Then
                                                        If (DBNullTodouble(vRowData(8 + NewSectionColno)) < 20) Then
                                                            sheet.Cells(i, j).FillColor = Color.Red
                                                            AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                        End If
                                                    Else
                                                        If (DBNullTodouble(vRowData(8 + NewSectionColno)) = 2 And CurrentVal = "" And CDbl(AccYear) < 2020) Then
                                                            If (CDate(UtilityFunction.DBNullToStr(vRowData(6 + NewSectionColno))) >= CDate("14/05/2020") And CDate(UtilityFunction.DBNullToStr(vRowData(6 + NewSectionColno))) < CDate("01/04/2021")) Then
                                                                If Not CheckNewTDSRate26Q(vRowData(0), vRowData(8 + NewSectionColno)) And CurrentVal = "" Then
                                                                    sheet.Cells(i, j).FillColor = Color.Red
                                                                    AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                                End If
                                                            Else
                                                                If Not CheckNewTDSRate26QBefore14May20(vRowData(0), vRowData(8 + NewSectionColno)) And CurrentVal = "" Then
                                                                    sheet.Cells(i, j).FillColor = Color.Red
                                                                    AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                                End If
                                                            End If
                                                        ElseIf (DBNullTodouble(vRowData(8 + NewSectionColno)) > 2 And DBNullTodouble(vRowData(8 + NewSectionColno)) < 10) And CurrentVal = "" Then
                                                            If (CDate(UtilityFunction.DBNullToStr(vRowData(6 + NewSectionColno))) >= CDate("14/05/2020") And CDate(UtilityFunction.DBNullToStr(vRowData(6 + NewSectionColno))) < CDate("01/04/2021")) Then
                                                                If Not CheckNewTDSRate26Q(vRowData(0), vRowData(8 + NewSectionColno)) And CurrentVal = "" Then
                                                                    sheet.Cells(i, j).FillColor = Color.Red
                                                                    AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                                End If
                                                            Else
                                                                If Not CheckNewTDSRate26QBefore14May20(vRowData(0), vRowData(8 + NewSectionColno)) And CurrentVal = "" Then
                                                                    sheet.Cells(i, j).FillColor = Color.Red
                                                                    AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If

                                            ' Section 194F may not use reason Y in any year
                                            ' handled by this branch.
                                            If CurrentVal = "Y" And str = "194F" Then
                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If

                                            If CDbl(AccYear) > 2012 Then
                                                If str <> "" Then
                                                    If str <> "194J" Then
                                                        If (CurrentVal = "Z" Or CurrentVal = "") Then
                                                        End If
                                                    End If
                                                End If
                                            ElseIf str <> "" Then
                                                ' For AccYear 2010 to 2012, reason Z on any section
                                                ' paints the cell and adds to TotalError. No list
                                                ' entry is added.
                                                If (CurrentVal = "Z") Then
                                                    sheet.Cells(i, j).FillColor = Color.Red
                                                    TotalError += 1
                                                End If
                                            End If

                                        End If
                                        If CDbl(AccYear) > 2012 Then
                                            ' From AccYear 2013, reason A is accepted only for the
                                            ' sections in this list. Any other section is reported
                                            ' and counted in TotalError.
                                            If CurrentVal = "A" Then
                                                If Not (str = "193" Or str = "194NF" Or str = "194N-F" Or str = "194" Or str = "194O" Or str = "194A" Or str = "194C" Or str = "194D" Or str = "194G" Or str = "194H" Or str = "194IA" Or str = "194IB" Or str = "194JA" Or str = "194JB" Or str = "194J" Or str = "194LA" Or str = "194N" Or str = "194K" Or str = "194LBA-A" Or str = "194LBA-B" Or str = "194LBA" Or str = "194Q" Or str = "194R" Or str = "194S") Then
                                                    TotalError = TotalError + 1
                                                    sheet.Cells(i, j).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                End If
                                            End If
                                        End If

                                        ' With a deduction date and a section other than 194JA,
                                        ' 194JB or 194NF, a blank reason needs the rate to match
                                        ' the table for that date. The latest period paints the
                                        ' payment-date column, the other periods paint the rate
                                        ' column, but every entry is listed at the reason cell's
                                        ' address.
                                        If (vRowData(14 + NewSectionColno) <> "") And (str <> "194JA") And (str <> "194JB") And (str <> "194NF") Then
                                            If CDate(UtilityFunction.DBNullToStr(vRowData(14 + NewSectionColno))) >= CDate("01/10/2024") Then
                                                If Not CheckNewTDSRate26QAfter01October24(vRowData(0).Trim(), vRowData(8 + NewSectionColno).Trim()) And CurrentVal = "" Then
                                                    sheet.Cells(i, 6 + NewSectionColno).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                End If
                                            ElseIf CDate(UtilityFunction.DBNullToStr(vRowData(14 + NewSectionColno))) >= CDate("14/05/2020") And CDate(UtilityFunction.DBNullToStr(vRowData(14 + NewSectionColno))) < CDate("01/04/2021") Then
                                                If Not CheckNewTDSRate26Q(vRowData(0), vRowData(8 + NewSectionColno)) And CurrentVal = "" Then
                                                    sheet.Cells(i, 8 + NewSectionColno).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                End If
                                            Else
                                                If Not CheckNewTDSRate26QBefore14May20(vRowData(0), vRowData(8 + NewSectionColno)) And CurrentVal = "" Then
                                                    sheet.Cells(i, 8 + NewSectionColno).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                End If
                                            End If

                                        End If


                                    Else
                                        ' AccYear 2009 and earlier accepts only reasons A, B, C,
                                        ' T, E, O, D or P. Section 194J may not use S, and no
                                        ' section may use Z.
                                        If CurrentVal <> "" Then
                                            If Not (CurrentVal = "A" Or CurrentVal = "B" Or CurrentVal = "C" Or CurrentVal = "T" Or CurrentVal = "E" Or CurrentVal = "O" Or CurrentVal = "D" Or CurrentVal = "P") Then
                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        End If

                                        If str = "194J" Then
                                            If CurrentVal = "S" Then
                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        End If

                                        If str <> "" Then
                                            If CurrentVal = "Z" Then
                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        End If
                                    End If

                                ' Every extra column is first reset to white, so a cell that was
                                ' red from an earlier run and now passes loses its colour. The
                                ' rate and raw reason are read for the certificate rules.
                                Case (20 + NewSectionColno) To (29 + NewSectionColno)
                                    sheet.Cells(i, j).FillColor = Color.White

                                    Dim lhdRate194JAJB As String = vRowData(8 + NewSectionColno)
                                    ' The reason here is the raw text, not upper-cased, so only
                                    ' capital letters match the E, S, Y and Z exemptions below.
                                    Dim lhdCer194JAJA As String = vRowData(19 + NewSectionColno)
                                    If j = 20 + NewSectionColno Then        '--Certificate No. of declaration
                                        CurrentVal = ""
                                        CurrentVal = UCase(vRowData(j))
                                        If CDbl(AccYear) >= 2020 Then
                                            ' From 2020, 194JA below rate 1.5 and 194JB below 7.5
                                            ' need a certificate unless the reason is one of the
                                            ' exempt letters.
                                            If str = "194JA" And Val(lhdRate194JAJB) < 1.5 And lhdCer194JAJA <> "E" And lhdCer194JAJA <> "S" And lhdCer194JAJA <> "Z" Then
                                                If CurrentVal = "" Then
                                                    sheet.Cells(i, j).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Certificate Number", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                End If
                                            ElseIf str = "194JB" And Val(lhdRate194JAJB) < 7.5 And lhdCer194JAJA <> "E" And lhdCer194JAJA <> "S" And lhdCer194JAJA <> "Y" And lhdCer194JAJA <> "Z" Then
                                                If CurrentVal = "" Then
                                                    sheet.Cells(i, j).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Certificate Number", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                End If
                                            End If
                                        End If
                                        'Less Value
                                        If str <> "194JA" And str <> "194JB" And str <> "194" Then
                                            ' For other sections, reason A (read live from the
                                            ' sheet and upper-cased) requires a certificate.
                                            ' Reason B on a non-194J row with a deduction date on
                                            ' or after the code's cut-off requires the G or H
                                            ' certificate format.
                                            If (UCase(sheet.Cells(i, 19 + NewSectionColno).DisplayText) = "A") Then
                                                If (vRowData(j) = "") Then
                                                    sheet.Cells(i, j).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Certificate Number", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                End If
                                                'Higher Value
                                            ElseIf UCase(vRowData(19 + NewSectionColno)) = "B" And vRowData(0).Trim().ToUpper() <> "194J" And vRowData(14 + NewSectionColno) <> "" Then
                                                If CDate(vRowData(14 + NewSectionColno)) >= CDate("01/10/2015") Then
                                                    ' A valid value is exactly 10 characters long and
                                                    ' starts with G or H. A bad value shows a blocking
                                                    ' MsgBox for that row, adds to TotalError and is
                                                    ' listed.
                                                    If Not (((Strings.Left(UCase(vRowData(j)), 1) = "G") Or (Strings.Left(UCase(DBNullToStr(vRowData(j))), 1) = "H")) And Len(DBNullToStr(vRowData(j))) = 10) Then
                                                        TotalError = TotalError + 1
                                                        sheet.Cells(i, j).FillColor = Color.Red
                                                        MsgBox("Certificate No. of Form 15G/15H (Strings.Format -Alphabet G or H & 9 digits. e.g. for " & vbNewLine _
                                & "15G : G000000001 & for 15H : H000000001)" & vbNewLine _
                                & "(Leave blank till allotted by Income Tax Dept)")
                                                        AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Certificate Number", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                    End If
                                                End If
                                            End If
                                        End If
                                    ElseIf j = 21 + NewSectionColno Then    '-------------------Amount of cash withdrawal in excess of 1 crore
                                        ' This amount column may be filled only on 194N rows,
                                        ' where it must equal the payment amount. The text
                                        ' comparison and the numeric comparison each add their own
                                        ' entry, so one mismatch can be listed twice.
                                        If vRowData(j) <> "" And Not vRowData(0) = "194N" Then
                                            sheet.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Amount", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        End If
                                        If vRowData(j) <> "" And vRowData(0) = "194N" And DBNullToStr(vRowData(j)) <> DBNullToStr(vRowData(5 + NewSectionColno)) Then
                                            sheet.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, vRowData(j), "Amount of cash withdrawal in excess of Rs. 1 crore should be same to amount of payment/ credit", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        End If
                                        If (vRowData(j) <> "") And vRowData(0) = "194N" Then
                                            If DBNullTodouble(vRowData(j)) <> DBNullTodouble(vRowData(5 + NewSectionColno)) Then
                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, vRowData(j), "Amount of cash withdrawal in excess of 1 crore should be same to amount of payment/ credit", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        End If
                                    ElseIf j = 22 + NewSectionColno Then    '----------------Amount of cash withdrawal between 20 lakh and 1 crore
                                        ' Any section other than exactly 194N is reported when
                                        ' this column is filled, 194NF included. For 194NF the
                                        ' rule is that exactly one of columns 22 and 23 (plus
                                        ' NewSectionColno) is filled; both filled is reported, and
                                        ' a blank here is reported when neither is filled.
                                        CurrentVal = UCase(vRowData(19 + NewSectionColno))
                                        If vRowData(j) <> "" And Not vRowData(0) = "194N" Then
                                            sheet.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Amount", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        End If
                                        If vRowData(22 + NewSectionColno) <> "" And vRowData(23 + NewSectionColno) <> "" And vRowData(0) = "194NF" Then
                                            sheet.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Amount , Please fill amount either in column (W) or (X) for respective section", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        ElseIf Not ((vRowData(22 + NewSectionColno) = "" And vRowData(23 + NewSectionColno) <> "" And vRowData(0) = "194NF") Or (vRowData(22 + NewSectionColno) <> "" And vRowData(23 + NewSectionColno) = "" And vRowData(0) = "194NF")) Then
                                            If vRowData(j) = "" And vRowData(0) = "194NF" Then
                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Amount can't be blank, Please fill amount either in column (W) or (X) for respective section", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        End If
                                        ' A 194NF amount in this column needs a rate of at least
                                        ' 1.5 unless the reason is M.
                                        If vRowData(22 + NewSectionColno) <> "" And ((DBNullTodouble(vRowData(8 + NewSectionColno)) < 1.5)) And vRowData(0) = "194NF" And CurrentVal <> "M" Then
                                            sheet.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Rate", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        End If
                                        ' For 194N, when only this column is filled, it must equal
                                        ' the payment amount.
                                        If vRowData(22 + NewSectionColno) <> "" And vRowData(23 + NewSectionColno) = "" And vRowData(0) = "194N" Then
                                            If DBNullTodouble(vRowData(j)) <> DBNullTodouble(vRowData(5 + NewSectionColno)) Then
                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, vRowData(j), "Amount of cash withdrawal between 20 lakh upto 1 crore should be same to amount of payment/ credit", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        End If
                                    ElseIf j = 23 + NewSectionColno Then
                                        ' Mirrors the previous column: the 194N-only fill rule and
                                        ' the report when both 194NF columns are filled.
                                        CurrentVal = UCase(vRowData(19 + NewSectionColno))
                                        If vRowData(j) <> "" And Not vRowData(0) = "194N" Then
                                            sheet.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Amount", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        End If
                                        If vRowData(22 + NewSectionColno) <> "" And vRowData(23 + NewSectionColno) <> "" And vRowData(0) = "194NF" Then
                                            sheet.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Amount , Please fill amount either in column (W) or (X) for respective section", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        ElseIf Not ((vRowData(22 + NewSectionColno) = "" And vRowData(23 + NewSectionColno) <> "" And vRowData(0) = "194NF") Or _
                                        (vRowData(22 + NewSectionColno) <> "" And vRowData(23 + NewSectionColno) = "" And vRowData(0) = "194NF")) Then
                                            If vRowData(j) = "" And vRowData(0) = "194N" Then
                                            End If
                                        End If
                                        Dim dTemp1 As Double = 0
                                        Double.TryParse(vRowData(8 + NewSectionColno), dTemp1)
                                        ' A 194NF amount in this column needs a rate of at least
                                        ' 3.75 unless the reason is M. When it is the only one of
                                        ' the two columns filled, it must also equal the payment
                                        ' amount.
                                        If vRowData(23 + NewSectionColno) <> "" And (dTemp1 < 3.75) And vRowData(0) = "194NF" And CurrentVal <> "M" Then
                                            sheet.Cells(i, j).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, vRowData(j), "Invalid Rate", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        End If
                                        If vRowData(j) <> "" And vRowData(22 + NewSectionColno) = "" And vRowData(0) = "194NF" Then
                                            If DBNullTodouble(vRowData(j)) <> DBNullTodouble(vRowData(5 + NewSectionColno)) Then
                                                sheet.Cells(i, j).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, vRowData(j), "Amount of cash withdrawa in excess of  1 crore should be same to amount of payment/ credit", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        End If
                                    End If
                            End Select
                        Next
                        ' The row is counted and its DT row added even when a formula prompt
                        ' stopped the column loop early. In that case DT fields for columns after
                        ' the stop keep their defaults.
                        iDeducteeInfo += 1
                        DT.Rows.Add(drRows)
                        r += 1
                        ' After every 150,000 rows the counter resets, and the process working set
                        ' is trimmed to release memory during very large sheets.
                        If r = dlpaymnetslab Then
                            r = 0
                            Try
                                If System.Environment.OSVersion.Platform = PlatformID.Win32NT Then
                                    ' On Windows NT platforms, passing −1 for both sizes to
                                    ' SetProcessWorkingSetSize asks Windows to remove as many
                                    ' pages as possible from the working set. A failure is only
                                    ' logged and the loop goes on.
                                    SetProcessWorkingSetSize(System.Diagnostics.Process.GetCurrentProcess().Handle, _
                                                                -1, -1)
                                    CreateLog("Step -2 End ", "After SetProcessWorkingSetSize", "Import2627")
                                End If

                            Catch ex As Exception
                                CreateLog(ex.Message, "SetProcessWorkingSetSize ", "Import2627")
                            End Try
                        End If
                    End If
                Next
                If intTotalRow > 0 Then
                    ' Turns DT's notifications, indexes and constraints back on after the bulk
                    ' load, and marks every added row as unchanged.
                    DT.EndLoadData()
                    DT.AcceptChanges()
                End If

                ' The row at index intTotalRow + 1 (counted rows plus 101) has its total-deducted
                ' and total-deposited cells cleared when they read as zero.
                If Val(Trim(sheet.Cells(intTotalRow + 1, 13 + NewSectionColno).DisplayText.ToString())) = 0 Then
                    sheet.Cells(intTotalRow + 1, 13 + NewSectionColno).SetValue("")
                End If
                If Val(Trim(sheet.Cells(intTotalRow + 1, 15 + NewSectionColno).DisplayText.ToString())) = 0 Then
                    sheet.Cells(intTotalRow + 1, 15 + NewSectionColno).SetValue("")
                End If

                ' When dlTotalNoDeductee is still 0 after the loop, a fully filled row at index 2
                ' sets it to 1.
                If dlTotalNoDeductee = 0 Then
                    If Trim(sheet.Cells(2, 0).DisplayText.ToString()) <> "" And Trim(sheet.Cells(2, 4 + NewSectionColno).DisplayText.ToString()) <> "" And Trim(sheet.Cells(2, 2 + NewSectionColno).DisplayText.ToString()) <> "" Then
                        dlTotalNoDeductee = 1
                    End If
                End If
                CreateLog("ValidateDeductee Checking.. End", "Excel 26Q", "ValidateDeductee")

                ' Ends the update opened before the challan scan, so the workbook recalculates and
                ' redraws once with all the colours and values written above.
                workbook.EndUpdate()

                ' Collecting, waiting for finalizers, then collecting again also frees objects
                ' that were released only when their finalizers ran.
                GC.Collect()
                GC.WaitForPendingFinalizers()
                GC.Collect()
            End If
        Catch ex As Exception
            GC.Collect()
            GC.WaitForPendingFinalizers()

            ' The exception is logged and the waiting message closed before anything is shown, so
            ' the message box below is not hidden behind the waiting screen.
            CreateLog(ex, Me.Name, "ValidateDeductee26Q")
            FinishWaiting()
            If bUpdateBegun Then workbook.EndUpdate()
            ' After more than 150,000 processed rows, the run saves instead of reporting. It
            ' writes a TRUE marker and the challan and deductee counts into row 0, columns 52 to
            ' 54, calls the save handler, and ends the process with exit code 0.
            If iDeducteeInfo > 150000 Then
                sheet.Cells(0, 52).SetValue("TRUE")
                sheet.Cells(0, 53).SetValue(dlTotalNoChallan)
                sheet.Cells(0, 54).SetValue(dlTotalNoDeductee)
                btn_Save_Click(Nothing, Nothing)
                Environment.Exit(0)
            End If
            ' i and j still point to the row and column being processed, shown as one-based
            ' positions together with the name and PAN read live from that row.
            MsgBox("Error in Deductee Details - Row No:" & i + 1 & ",Column no : " & j + 1 & ", Deductee name: " & Trim(sheet.Cells(i, 4 + NewSectionColno).DisplayText) & " , PAN No : " & Trim(sheet.Cells(i, 2 + NewSectionColno).DisplayText) & "  , Error Type : " & ex.Message)
        End Try


    End Sub

End Class
