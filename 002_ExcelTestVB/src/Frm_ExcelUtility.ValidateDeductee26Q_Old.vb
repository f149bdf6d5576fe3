Imports System.IO
Imports DevExpress.Spreadsheet

Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checks every deductee row of a quarterly return workbook. Each bad cell is painted red and
    ''' sent to AddErrorInList with the sheet name, the 1-based row, the cell text, a message and
    ''' the cell's A1 reference. The method first uses AccYear to choose the deductee sheet and a
    ''' column offset, indexes the challan sheet, and applies a deductee-count limit that can end
    ''' the run. It then counts rows up to the first blank one and walks each data row column by
    ''' column in ascending order. Values normalised in early columns (section, PAN) steer later
    ''' checks in the same row, while running totals build up in shared module fields and amounts
    ''' are copied into DT.
    ''' </summary>
    Private Sub ValidateDeductee26Q_Old()
        tmpExptDeducteeSrNo = 0
        Dim ValueOfPANRefCol As String = ""
        Dim ValueOfPANCol As String = ""
        Dim ValueOfSectionCol As String = ""
        Dim MaxFinancialYearDt As String = ""
        ' Receives AccYear + 1 when the quarter-deducted column builds its comparison date.
        Dim AccountYear_New As Double = 0.0
        Dim i As Integer = 0
        Dim n As Integer = 0
        Dim j As Integer = 0
        ' Upper bound for the challan scan, taken from the challan sheet's own data range.
        Dim ChallanRow As Integer
        ' Counts rows since the last progress message; as a Double it starts at 0 without an
        ' explicit assignment.
        Dim CurrentRowNo As Double
        Dim IsBatchOpen As Boolean = False

        Try
            ' Shared totals are zeroed before any reading, so a second run on the same workbook
            ' does not add to the first. dlDeducteeTotal collects payment amounts;
            ' dlTotalAmountofPayment collects each row's total tax deducted.
            MDLMain.TotalError = 0
            MDLMain.dlDeducteeTotal = 0.0
            dlTotalAmountofPayment = 0.0
            iDeducteeInfo = 0.0
            ' AccYear is text, so Val turns it into a number, and non-numeric text gives 0 and
            ' selects the older layout. On the newer sheet NewSectionColno = 2 moves every column
            ' written below as k + NewSectionColno two places right, while columns 0 and 1 never
            ' move. Example: the PAN column is index 2 on the older sheet and 4 on the newer one.
            If Val(AccYear) >= 2026 Then
                sheet = workbook.Worksheets("New Deductee Details")
                NewSectionColno = 2
                strSheetname = "New Deductee Details"
            Else
                sheet = workbook.Worksheets("Deductee Details")
                NewSectionColno = 0
                strSheetname = "Deductee Details"
            End If
            ' The challan scan may run up to 100 rows past the challan sheet's last data row, but
            ' it stops at the first blank serial cell.
            sheetChallan = workbook.Worksheets("Challan Details")
            ChallanRow = sheetChallan.GetDataRange.BottomRowIndex + 100

            ' ChallanNoList maps the challan row index, which Visual Basic turns into a String
            ' key, to the numeric value of column A from row index 3 on. Val keeps only leading
            ' digits, so 12A gives 12 and text with no leading digit gives 0. Row indices are
            ' unique, so Add never meets a duplicate key.
            ChallanNoList = New Dictionary(Of String, Integer)
            Dim TotRow As Integer = ChallanRow
            For j = 3 To TotRow
                ' An empty serial ends the list, so a gap in column A hides every challan below
                ' it.
                If sheetChallan.Cells.Item(j, 0).DisplayText = "" Then
                    Exit For
                End If
                ChallanNoList.Add(j, Val(sheetChallan.Cells.Item(j, 0).DisplayText))
            Next

            ' BottomRowIndex is zero-based and counts the header rows, so a sheet whose data ends
            ' on row index 11 gives 11 here.
            TotalDeducteeCount = sheet.GetDataRange.BottomRowIndex
            ' Only counts above 50000 consult the premium flag. A locally stored flag is tried
            ' first, and PostDeducteeDetails is asked only if that does not say premium. A
            ' non-premium client with 50000 to 100000 rows still continues. Only above 100000 does
            ' the method stop, and it does so before any cell is changed.
            If TotalDeducteeCount > 50000 Then
                Dim IsPremiumClient As Boolean = False
                CreateLog("Before premium Checking.. start", "Excel 26Q", "ValidateDeductee")
                If System.IO.File.Exists(Application.StartupPath & "\Settings\FilePrem.enc") Then
                    ' Visual Basic converts the file's first line to Boolean, so that line must
                    ' read as True, False or a number. Any other text throws, and the Catch below
                    ' reports it.
                    IsPremiumClient = New StreamReader(Application.StartupPath & "\Settings\FilePrem.enc").ReadLine
                End If
                CreateLog("After premium Checking.. start", "Excel 26Q", "ValidateDeductee")
                If IsPremiumClient = False Then
                    ' Strings.Right passes only the last character of nQuarter, so a value ending
                    ' in 3 sends 3.
                    IsPremiumClient = PostDeducteeDetails(lblAssessName.Text, Strings.Right(MDLMain.nQuarter, 1), FormName, MDLMain.TotalDeducteeCount)
                End If
                ' Stored on MDLMain, which is shared state, so the outcome outlives this call.
                MDLMain.IsPremiumClient = IsPremiumClient
                If IsPremiumClient = False Then
                    If TotalDeducteeCount > 100000 Then
                        MessageBox.Show("Total Deductee is more then 1,00,000 Premium subscription is required. Please Contact to your Vendor.", "Web-e-TDS")
                        ' This exit comes before BeginUpdate, so no batch update is left open.
                        Exit Sub
                    End If
                End If
            End If
            'Deductee Count Check 
            j = 0
            ' Counts rows from index 0 until the first row whose section (column 0), deductee name
            ' (4 + offset) and PAN (2 + offset) are all blank. That row gets a cyan End of Data
            ' marker in column 1. j ends equal to that row's index, with header rows included.
            ' Example: headers in rows 0 and 1, data in rows 2 to 11 and a blank row 12 give j =
            ' 12. A single filled cell among the three keeps a row inside the data.
            For i = 0 To sheet.Rows.LastUsedIndex
                If Trim(sheet.Cells.Item(i, 0).DisplayText.ToString) = "" And Trim(sheet.Cells.Item(i, 4 + NewSectionColno).DisplayText.ToString) = "" And Trim(sheet.Cells.Item(i, 2 + NewSectionColno).DisplayText.ToString) = "" Then
                    sheet.Cells.Item(i, 1).SetValue("End of Data")
                    sheet.Cells.Item(i, 1).FillColor = Color.Cyan
                    Exit For
                End If
                j = j + 1
            Next
            ' Provisional value; the main loop rewrites dlTotalNoDeductee for every row it visits.
            dlTotalNoDeductee = j

            IsDeducteeExcess1Lakh = False
            ' Catches a sheet where row index 3 (Excel row 4) has an empty column D while the row
            ' below it is filled. The cell is stamped Delete This Row, columns B to F of that row
            ' turn red, and the method returns without checking any deductee. The loop reuses j,
            ' which does no harm only because the method exits right after.
            If Trim(sheet.Cells.Item(3, 3).DisplayText.ToString) = "" And Trim(sheet.Cells.Item(4, 3).DisplayText.ToString) <> "" Then

                sheet.Cells.Item(3, 3).Value = "Delete This Row"
                For j = 1 To 5
                    sheet.Cells.Item(3, j).FillColor = Color.Red
                Next
                Exit Sub
            End If

            CreateLog("ValidateDeductee Checking.. start", "Excel 26Q", "ValidateDeductee")
            ValueOfPANRefCol = sheet.Cells(3, 15 + NewSectionColno).DisplayText
            ' DT is rebuilt on every run with one column per value collected below. It is created
            ' only when the count loop found at least one row, and NoOfDeductee is never filled in
            ' this method.
            If j > 0 Then
                DT = New DataTable
                DT.Columns.Add("NoOfDeductee", GetType(Int32))
                DT.Columns.Add("ChallanNo", GetType(String))
                DT.Columns.Add("TDS", GetType(Decimal))
                DT.Columns.Add("Surcharge", GetType(Decimal))
                DT.Columns.Add("EducationCess", GetType(Decimal))
                DT.Columns.Add("InterestAmount", GetType(Decimal))
                DT.Columns.Add("OtherAmount", GetType(Decimal))
                DT.Columns.Add("TotalTaxDeducted", GetType(Decimal))
                DT.Columns.Add("TotalTaxDeposited", GetType(Decimal))
            End If
            ' Suspends recalculation and redraw while many cells are recoloured; EndUpdate near
            ' the end of the Try block, or in the Catch, closes it.
            workbook.BeginUpdate()
            IsBatchOpen = True

            ' Pads the main loop's ceiling by 100 rows past the first blank row. The loop still
            ' stops at the first all-blank row, so the padding only limits how far it may go.
            ' Example: j = 12 becomes 112.
            j = j + 100

            ' One-shot flag for the whole run. After the first formula cell is reported, every
            ' later formula test in any row is skipped, so later formula cells are neither painted
            ' nor listed.
            Dim IsFormulaAlert As Boolean = False

            ' Row index 2 (Excel row 3) is the first data row. Every error passes i + 1 so the
            ' list shows the Excel row number.
            For i = 2 To j

                ' Uses the same end-of-data test as the counting loop, so both loops agree on
                ' where data ends. The marker is written again on the row where this loop stops.
                If Trim(sheet.Cells.Item(i, 0).DisplayText.ToString) = "" And Trim(sheet.Cells.Item(i, 4 + NewSectionColno).DisplayText.ToString) = "" And Trim(sheet.Cells.Item(i, 2 + NewSectionColno).DisplayText.ToString) = "" Then
                    sheet.Cells.Item(i, 1).SetValue("End of Data")
                    sheet.Cells.Item(i, 1).FillColor = Color.Cyan
                    Exit For
                End If
                ' One DT row per deductee. It is filled by the amount and challan columns and
                ' appended after the column loop, even when a formula prompt ends that loop early.
                Dim dr = DT.NewRow


                ' Zero-based position of the row among the data rows: row index 2 gives 0 and
                ' index 5 gives 3. The loop exits before this line on the blank row, so the value
                ' left behind belongs to the last data row.
                dlTotalNoDeductee = i - 2
                ValueOfPANRefCol = sheet.Cells(3, 15 + NewSectionColno).DisplayText
                ' Refreshes progress every 1001 rows: CurrentRowNo climbs from 0 to 1000, the
                ' message appears and the counter resets. DoEvents lets the form repaint and
                ' handle input during a long run. The total shown, j - 103, is taken from the
                ' padded bound set above.
                If CurrentRowNo = 1000 Then
                    StartWaiting("Verifing Deductee -Total Row Is:" + CStr(j - 103) + " Current Row Is:" + CStr(iDeducteeInfo))
                    CurrentRowNo = 0
                    Application.DoEvents()
                Else
                    CurrentRowNo += 1
                End If

                ' Visits columns 0 through 25 + offset in order for each row. Many branches below
                ' read cells to their right, and those cells still hold their typed values because
                ' their own branches run later in the same pass.
                For n = 0 To 25 + NewSectionColno
                    ' Rate (column 8 + offset) and payment amount (column 5 + offset) feed
                    ' valueof. It is recomputed for every column but always from the same two
                    ' cells.
                    Dim Value_Rate As Double = Val(sheet.Cells(i, 8 + NewSectionColno).DisplayText)
                    Dim Amount_TaxDeducted As Double = Val(sheet.Cells(i, 5 + NewSectionColno).DisplayText)
                    Dim valueof As Double = 0
                    Dim ExactTaxAmount As Double = Amount_TaxDeducted * Value_Rate / 100

                    ' valueof is the expected tax rounded to a whole number and, when above 2,
                    ' lowered by 1 as a tolerance. Math.Round uses banker's rounding. Payment
                    ' 10000 at rate 10 gives 1000, then 999. Payment 25 at rate 10 gives 2.5,
                    ' which rounds to 2 and stays 2. The total and deposited columns compare their
                    ' rounded value plus 1 against it.
                    valueof = Math.Round(Amount_TaxDeducted * Value_Rate / 100, 0)
                    If valueof > 2 Then
                        valueof = valueof - 1
                    End If

                    Select Case n
                        Case 0
                            ' A blank section is listed; otherwise CheckSectionDeductee does the
                            ' detailed test on this cell.
                            If sheet.Cells.Item(i, n).DisplayText = "" Then
                                sheet.Cells.Item(i, n).FillColor = Color.Red
                                ' Every entry in this method has the same shape: sheet name, Excel
                                ' row, cell text, message, A1 reference and 0.
                                AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Section.", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                            Else
                                CheckSectionDeductee(i, n)
                            End If
                            ValueOfSectionCol = ""
                            ' The section is trimmed, uppercased and written back.
                            ' ValueOfSectionCol carries it to the rate, reason-code and
                            ' certificate checks later in this row, so those checks depend on
                            ' column 0 being processed first.
                            ValueOfSectionCol = Trim(sheet.Cells.Item(i, n).DisplayText.ToString).ToUpper
                            sheet.Cells.Item(i, n).SetValue(ValueOfSectionCol)
                        Case 1
                            ' For the newer layout the section must also pass
                            ' GetNewSection2025_Form26Q, and the error text borrows the header in
                            ' row 0 of this column. The deductee code then sits at column 1 +
                            ' offset, so CheckDeducteeCode gets column 3 on the newer sheet and
                            ' column 1 on the older one.
                            If AccYear >= 2026 Then
                                If GetNewSection2025_Form26Q(i, sheet.Cells.Item(i, 0).DisplayText) = False Then
                                    sheet.Cells.Item(i, n).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid " & sheet.Cells.Item(0, n).DisplayText.ToString, sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                End If
                                CheckDeducteeCode(i, n + NewSectionColno)
                            Else
                                CheckDeducteeCode(i, n)
                            End If
                        Case 2 + NewSectionColno
                            ' The length test and the IsValidPAN test are separate, so one bad
                            ' cell can add two entries, one from each.
                            If Len(UCase(sheet.Cells.Item(i, n).DisplayText)) > 10 Then
                                sheet.Cells.Item(i, n).FillColor = Color.Red
                                AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid PAN - PAN is more than 10 digit", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                            End If
                            If IsValidPAN(UCase(sheet.Cells.Item(i, n).DisplayText)) = False Then
                                sheet.Cells.Item(i, n).FillColor = Color.Red
                                AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid PAN", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                            End If
                            ValueOfPANCol = ""
                            ' The trimmed uppercase PAN is written back and kept in ValueOfPANCol.
                            ' Its placeholder values PANNOTAVBL, PANINVALID and PANAPPLIED switch
                            ' the rate and reason-code rules further on.
                            ValueOfPANCol = UCase(Trim(sheet.Cells.Item(i, n).DisplayText.ToString))
                            sheet.Cells.Item(i, n).SetValue(ValueOfPANCol)
                        Case 3 + NewSectionColno 'Pan Ref Col
                            ' Only the length is tested here; CheckPanRef handles the rest of this
                            ' cell.
                            If UtilityFunction.DBNullToStr(sheet.Cells.Item(i, n).DisplayText).Length > 10 Then
                                sheet.Cells.Item(i, n).FillColor = Color.Red
                                AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid PAN Ref", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                            End If
                            CheckPanRef(i, n)
                        Case 4 + NewSectionColno
                            ' A blank name is listed; the formula test below runs whether or not
                            ' the name is blank.
                            If sheet.Cells.Item(i, n).DisplayText = "" Then
                                sheet.Cells.Item(i, n).FillColor = Color.Red
                                AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Deductee Name", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                            End If


                            ' A cell whose formula text starts with = holds a formula. The first
                            ' one found in the run shows a message naming the row, column,
                            ' deductee and PAN. If the result compares equal to 7, the column loop
                            ' for this row ends early. Otherwise the cell is painted and listed,
                            ' and IsFormulaAlert stops all later formula prompts. The same pattern
                            ' repeats in the amount, date, rate, tax and deposit columns.
                            If Strings.Left(sheet.Cells.Item(i, n).Formula.ToString(), 1) = "=" And (Not IsFormulaAlert) Then
                                Dim res = MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" + CStr(i + 1) + ",Column no : " + CStr(n + 1) + ", Deductee name: " + Trim(sheet.Cells.Item(i, 4 + NewSectionColno).DisplayText) + " , PAN No : " + Trim(sheet.Cells.Item(i, 2 + NewSectionColno).DisplayText) + " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                                If res = DialogResult.No Then
                                    IsFormulaAlert = False
                                    Exit For
                                Else
                                    IsFormulaAlert = True
                                    sheet.Cells.Item(i, n).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Deductee Name , Formula is not allowed", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                End If

                            End If

                        Case 5 + NewSectionColno
                            ' A blank amount is listed twice: once here as blank and once below,
                            ' because Val of empty text is 0.
                            If sheet.Cells.Item(i, n).DisplayText = "" Then
                                sheet.Cells.Item(i, n).FillColor = Color.Red
                                AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Amount of payment/ credit", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                            End If
                            ' Values of zero or more, as parsed by DBNullTodouble, go into
                            ' MDLMain.dlDeducteeTotal. A negative amount is left out of the total,
                            ' and this branch does not list it.
                            If DBNullTodouble(sheet.Cells.Item(i, n).DisplayText) >= 0 Then MDLMain.dlDeducteeTotal = MDLMain.dlDeducteeTotal + DBNullTodouble(sheet.Cells.Item(i, n).DisplayText)
                            'Amount of payment/ credit should not be zero
                            If Val(sheet.Cells.Item(i, n).DisplayText) = 0 Then

                                sheet.Cells.Item(i, n).FillColor = Color.Red
                                AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Amount of payment/ credit", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                            End If

                            If Strings.Left(sheet.Cells.Item(i, n).Formula.ToString(), 1) = "=" And (Not IsFormulaAlert) Then
                                Dim res = MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" + CStr(i + 1) + ",Column no : " + CStr(n + 1) + ", Deductee name: " + Trim(sheet.Cells.Item(i, 4 + NewSectionColno).DisplayText) + " , PAN No : " + Trim(sheet.Cells.Item(i, 2 + NewSectionColno).DisplayText) + " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                                If res = DialogResult.No Then
                                    IsFormulaAlert = False
                                    Exit For
                                Else
                                    IsFormulaAlert = True
                                    sheet.Cells.Item(i, n).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Deductee Name , Formula is not allowed", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                End If
                            End If

                        Case 6 + NewSectionColno 'Date of Deduction
                            ' Blank dates and dates rejected by IsValidDate get the same message,
                            ' so the list does not say which case applied.
                            If sheet.Cells.Item(i, n).DisplayText = "" Then
                                sheet.Cells.Item(i, n).FillColor = Color.Red
                                AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Date on which amount paid / credited", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                            ElseIf IsValidDate(UtilityFunction.DBNullToStr(sheet.Cells.Item(i, n).DisplayText)) = False Then
                                sheet.Cells.Item(i, n).FillColor = Color.Red
                                AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Date on which amount paid / credited", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")

                            End If

                            If Strings.Left(sheet.Cells.Item(i, n).Formula.ToString(), 1) = "=" And (Not IsFormulaAlert) Then
                                Dim res = MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" + CStr(i + 1) + ",Column no : " + CStr(n + 1) + ", Deductee name: " + Trim(sheet.Cells.Item(i, 4 + NewSectionColno).DisplayText) + " , PAN No : " + Trim(sheet.Cells.Item(i, 2 + NewSectionColno).DisplayText) + " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                                If res = DialogResult.No Then
                                    IsFormulaAlert = False
                                    Exit For
                                Else
                                    IsFormulaAlert = True
                                    sheet.Cells.Item(i, n).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Date , Formula is not allowed", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                End If

                            End If
                        Case 7 + NewSectionColno 'Quarter Deducted

                            ' The comparison string is built only when the date in column 14 +
                            ' offset is present, and it is the 31st of March of AccYear + 1:
                            ' AccYear 2024 targets year 2025. That column is read here before its
                            ' own branch may clear it later in the row.
                            If sheet.Cells.Item(i, 14 + NewSectionColno).DisplayText <> "" Then
                                AccountYear_New = Val(AccYear) + 1
                                MaxFinancialYearDt = "31/03/" & AccountYear_New
                            End If
                            ' Only fills a blank cell whose row has that date, and an existing
                            ' value is never checked. A matching date writes Y only when AccYear
                            ' is below 2010; every other filled case writes N.
                            If sheet.Cells.Item(i, n).DisplayText = "" AndAlso sheet.Cells.Item(i, 14 + NewSectionColno).DisplayText <> "" Then
                                If (CDate(DBNullToStr(sheet.Cells.Item(i, 14 + NewSectionColno).DisplayText)) = MaxFinancialYearDt) Then
                                    If AccYear < 2010 Then
                                        sheet.Cells.Item(i, n).Value = "Y"
                                    Else
                                        sheet.Cells.Item(i, n).Value = "N"
                                    End If
                                Else
                                    sheet.Cells.Item(i, n).Value = "N"
                                End If
                            End If

                        ' CheckRateAmount runs first. StrHigherLower then holds the reason code
                        ' from column 19 + offset, read ahead of that column's own branch.
                        Case 8 + NewSectionColno 'Rate at which tax deducted
                            '=== Rate Amount validation 
                            CheckRateAmount(i, n)


                            Dim StrHigherLower As String = UCase(sheet.Cells.Item(i, 19 + NewSectionColno).DisplayText)
                            Dim LowerRate As String = sheet.Cells.Item(i, 8 + NewSectionColno).DisplayText
                            If AccYear > 2009 Then
                                ' For placeholder PANs the minimum rate depends on the section.
                                ' 194O fails when the deduction date is before its cut-off and
                                ' otherwise needs at least 1, 194Q needs at least 5, and every
                                ' other section needs at least 20. Example: PANNOTAVBL under 194C
                                ' at rate 10 is listed as an invalid rate.
                                If ValueOfPANCol = "PANNOTAVBL" Or ValueOfPANCol = "PANINVALID" Or ValueOfPANCol = "PANAPPLIED" Then
                                    If ValueOfSectionCol = "194O" Then
                                        ' The date literals in this method are day-first text, and
                                        ' Visual Basic converts them to Date under the current
                                        ' culture when they are compared. These comparisons
                                        ' therefore expect a day/month/year system setting. A
                                        ' deduction date that CDate cannot read throws, and the
                                        ' Catch ends the run.
                                        If CDate(Trim(sheet.Cells.Item(i, 6 + NewSectionColno).Displaytext.ToString)) < "01/04/2021" Then
                                            sheet.Cells.Item(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Rate", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                        ElseIf DBNullTodouble(sheet.Cells.Item(i, n).DisplayText) < 1 Then
                                            sheet.Cells.Item(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Rate", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                        End If
                                    ElseIf ValueOfSectionCol = "194Q" Then
                                        If DBNullTodouble(sheet.Cells.Item(i, n).DisplayText) < 5 Then
                                            sheet.Cells.Item(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Rate", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                        End If
                                    Else
                                        If DBNullTodouble(sheet.Cells.Item(i, n).DisplayText) < 20 Then
                                            sheet.Cells.Item(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Rate", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                        End If
                                    End If

                                ElseIf AccYear >= 2021 Then
                                    ' With a real PAN from AccYear 2021 on, sections outside this
                                    ' list get a minimum from GetHigherTDSRate26Q, raised to 5
                                    ' when the helper returns less.
                                    If ValueOfSectionCol <> "192A" And ValueOfSectionCol <> "194B" And ValueOfSectionCol <> "194BB" And ValueOfSectionCol <> "194N" And ValueOfSectionCol <> "194LBC" And ValueOfSectionCol <> "194B" And ValueOfSectionCol <> "194BB" And ValueOfSectionCol <> "194NF" Then
                                        Dim HigherTDSRate As Double = GetHigherTDSRate26Q(sheet.Cells.Item(i, 0).DisplayText.Trim(), Val(sheet.Cells.Item(i, n).DisplayText.Trim()), CDate(Trim(sheet.Cells.Item(i, 6 + NewSectionColno).DisplayText.ToString)))
                                        If HigherTDSRate < 5 Then
                                            HigherTDSRate = 5
                                        End If

                                        ' The higher-rate test applies only when the deduction
                                        ' date is on or after its cut-off and the reason code is
                                        ' U. Example: a helper result of 2 becomes 5, so rate 3
                                        ' with code U is listed.
                                        If CDate(DBNullToStr(sheet.Cells.Item(i, 6 + NewSectionColno).DisplayText)) >= "01/07/2021" And StrHigherLower.ToUpper = "U" And Val(sheet.Cells.Item(i, n).DisplayText.Trim()) < HigherTDSRate Then
                                            sheet.Cells.Item(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Higher deduction rate", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                        End If
                                    End If
                                End If
                            End If
                            ' A zero rate with a positive total tax is listed. Column 13 + offset
                            ' still holds its typed value at this point, because its own branch
                            ' recomputes it later in the row.
                            If Val(sheet.Cells.Item(i, n).DisplayText) = 0 AndAlso Val(sheet.Cells.Item(i, 13 + NewSectionColno).DisplayText.ToString) > 0 Then
                                sheet.Cells.Item(i, n).FillColor = Color.Red
                                AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Rate", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                            End If

                            If Strings.Left(sheet.Cells.Item(i, n).Formula.ToString(), 1) = "=" And (Not IsFormulaAlert) Then
                                Dim res = MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" + CStr(i + 1) + ",Column no : " + CStr(n + 1) + ", Deductee name: " + Trim(sheet.Cells.Item(i, 4 + NewSectionColno).DisplayText) + " , PAN No : " + Trim(sheet.Cells.Item(i, 2 + NewSectionColno).DisplayText) + " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                                If res = DialogResult.No Then
                                    IsFormulaAlert = False
                                    Exit For
                                Else
                                    IsFormulaAlert = True
                                    sheet.Cells.Item(i, n).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Rate , Formula is not allowed", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                End If

                            End If

                        Case 10 + NewSectionColno
                            ' CheckAmount checks the cell, and the parsed TDS goes to DT whether
                            ' or not it passes.
                            CheckAmount(i, n)
                            dr.Item("TDS") = UtilityFunction.DBNullTodecimal(sheet.Cells.Item(i, n).DisplayText)
                            ' Two-decimal test: it finds the position of the dot and fails when
                            ' more than two characters follow it. In 12.345 the dot is third of
                            ' six characters, and 6 - 2 = 4 > 3, so it is listed; 12.34 gives 3
                            ' and passes. TotalError is raised here as well as the list entry.
                            If InStr(sheet.Cells.Item(i, n).DisplayText.ToString, ".") > 0 Then
                                If Len(sheet.Cells.Item(i, n).Value.ToString) - 2 > InStr(sheet.Cells.Item(i, n).DisplayText.ToString, ".") Then
                                    sheet.Cells.Item(i, n).FillColor = Color.Red
                                    TotalError = TotalError + 1
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, 10 + NewSectionColno).Value.ToString, "Invalid TDS, allowed in only 2 decimal", sheet.Cells.Item(i, 10 + NewSectionColno).GetReferenceA1.ToString, "0")
                                End If
                            End If
                            If Strings.Left(sheet.Cells.Item(i, n).Formula.ToString(), 1) = "=" And (Not IsFormulaAlert) Then
                                Dim res = MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" + CStr(i + 1) + ",Column no : " + CStr(n + 1) + ", Deductee name: " + Trim(sheet.Cells.Item(i, 4 + NewSectionColno).DisplayText) + " , PAN No : " + Trim(sheet.Cells.Item(i, 2 + NewSectionColno).DisplayText) + " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                                If res = DialogResult.No Then
                                    IsFormulaAlert = False
                                    Exit For
                                Else
                                    IsFormulaAlert = True
                                    sheet.Cells.Item(i, n).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid TDS , Formula is not allowed", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")

                                End If

                            End If
                        Case 11 + NewSectionColno
                            CheckAmount(i, n)
                            ' Same two-decimal test as TDS, but only listed, without the extra
                            ' TotalError increment. The value goes to DT after the test.
                            If InStr(sheet.Cells.Item(i, n).DisplayText.ToString, ".") > 0 Then
                                If Len(sheet.Cells.Item(i, n).DisplayText.ToString) - 2 > InStr(sheet.Cells.Item(i, n).DisplayText.ToString, ".") Then
                                    sheet.Cells.Item(i, n).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Surcharge", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                End If
                            End If
                            dr.Item("Surcharge") = UtilityFunction.DBNullTodecimal(sheet.Cells.Item(i, n).DisplayText)

                            If Strings.Left(sheet.Cells.Item(i, n).Formula.ToString(), 1) = "=" And (Not IsFormulaAlert) Then
                                Dim res = MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" + CStr(i + 1) + ",Column no : " + CStr(n + 1) + ", Deductee name: " + Trim(sheet.Cells.Item(i, 4 + NewSectionColno).DisplayText) + " , PAN No : " + Trim(sheet.Cells.Item(i, 2 + NewSectionColno).DisplayText) + " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                                If res = DialogResult.No Then
                                    IsFormulaAlert = False
                                    Exit For
                                Else
                                    IsFormulaAlert = True
                                    sheet.Cells.Item(i, n).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Surcharge , Formula is not allowed", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                End If

                            End If
                        Case 12 + NewSectionColno
                            CheckAmount(i, n)
                            ' Same two-decimal test again; cess goes to DT after it.
                            If InStr(sheet.Cells.Item(i, n).DisplayText.ToString, ".") > 0 Then
                                If Len(sheet.Cells.Item(i, n).DisplayText.ToString) - 2 > InStr(sheet.Cells.Item(i, n).DisplayText.ToString, ".") Then
                                    sheet.Cells.Item(i, n).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Education Cess", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                End If
                            End If
                            dr.Item("EducationCess") = UtilityFunction.DBNullTodecimal(sheet.Cells.Item(i, n).DisplayText)

                            If Strings.Left(sheet.Cells.Item(i, n).Formula.ToString(), 1) = "=" And (Not IsFormulaAlert) Then
                                Dim res = MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" + CStr(i + 1) + ",Column no : " + CStr(n + 1) + ", Deductee name: " + Trim(sheet.Cells.Item(i, 4 + NewSectionColno).DisplayText) + " , PAN No : " + Trim(sheet.Cells.Item(i, 2 + NewSectionColno).DisplayText) + " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                                If res = DialogResult.No Then
                                    IsFormulaAlert = False
                                    Exit For
                                Else
                                    IsFormulaAlert = True
                                    sheet.Cells.Item(i, n).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Education Cess , Formula is not allowed", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                End If

                            End If
                        Case 13 + NewSectionColno
                            ' The typed total is always overwritten with TDS + surcharge + cess
                            ' parsed as decimals: 1000 + 0 + 40 gives 1040. The new value is added
                            ' to dlTotalAmountofPayment, which therefore sums tax, not payments.
                            ' dRate holds the rate.
                            sheet.Cells.Item(i, n).SetValue(DBNullTodecimal(sheet.Cells.Item(i, 10 + NewSectionColno).DisplayText) + DBNullTodecimal(sheet.Cells.Item(i, 11 + NewSectionColno).DisplayText) + DBNullTodecimal(sheet.Cells.Item(i, 12 + NewSectionColno).DisplayText))
                            dlTotalAmountofPayment = dlTotalAmountofPayment + Val(sheet.Cells.Item(i, n).DisplayText.ToString)
                            Dim dRate As Double = Val(sheet.Cells.Item(i, 8 + NewSectionColno).DisplayText)
                            CheckAmount(i, n)
                            'Check to Amount if Rate is <> 0
                            checkDedAmtValidation(i, n)
                            ' Lists a total of 0 when the rate is positive and valueof is above 0,
                            ' for example when TDS is blank for a 10000 payment at rate 10.
                            If Val(sheet.Cells.Item(i, n).DisplayText) = 0 AndAlso (Val(sheet.Cells.Item(i, 8 + NewSectionColno).DisplayText.ToString) > 0 And valueof > 0) Then
                                sheet.Cells.Item(i, n).FillColor = Color.Red
                                AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Total Amount of tax deducted", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                            End If
                            ' Two-decimal test on the recomputed total, also counted in
                            ' TotalError.
                            If InStr(sheet.Cells.Item(i, n).DisplayText.ToString, ".") > 0 Then
                                If Len(sheet.Cells.Item(i, n).Value.ToString) - 2 > InStr(sheet.Cells.Item(i, n).DisplayText.ToString, ".") Then
                                    TotalError = TotalError + 1
                                    sheet.Cells.Item(i, n).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).Value.ToString, "Invalid Total Amount of tax deducted, allowed only 2 decimal", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                End If
                            End If
                            dr.Item("TotalTaxDeducted") = UtilityFunction.DBNullTodecimal(sheet.Cells.Item(i, n).DisplayText)

                            If Strings.Left(sheet.Cells.Item(i, n).Formula.ToString(), 1) = "=" And (Not IsFormulaAlert) Then
                                Dim res = MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" + CStr(i + 1) + ",Column no : " + CStr(n + 1) + ", Deductee name: " + Trim(sheet.Cells.Item(i, 4 + NewSectionColno).DisplayText) + " , PAN No : " + Trim(sheet.Cells.Item(i, 2 + NewSectionColno).DisplayText) + " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                                If res = DialogResult.No Then
                                    IsFormulaAlert = False
                                    Exit For
                                Else
                                    IsFormulaAlert = True
                                    sheet.Cells.Item(i, n).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Total Amount , Formula is not allowed", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                End If

                            End If


                            ' Final comparison with valueof. When both round to 0, the cell is
                            ' reset to white, which clears red left from earlier runs. Otherwise a
                            ' zero rate with a positive total, or a positive rate with a zero
                            ' total, is listed.
                            If valueof = 0 And Math.Round(Val(sheet.Cells.Item(i, n).DisplayText)) = 0 Then
                                sheet.Cells.Item(i, n).FillColor = Color.White
                            Else
                                If dRate = 0 And Math.Round(Val(sheet.Cells.Item(i, n).DisplayText)) > 0 Then
                                    sheet.Cells.Item(i, n).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Total Amount of tax deducted", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                ElseIf dRate > 0 And Val(sheet.Cells.Item(i, n).DisplayText) = 0 Then
                                    sheet.Cells.Item(i, n).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Total Amount of tax deducted", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                Else
                                    ' Otherwise the rounded total plus 1 must reach valueof. With
                                    ' payment 10000 at rate 10, valueof is 999. A total of 997
                                    ' gives 998, so both the TDS cell and this cell are painted
                                    ' and listed; 998 gives 999 and passes.
                                    If Math.Round(Val(sheet.Cells.Item(i, n).DisplayText), 0) + 1 < valueof Then
                                        sheet.Cells.Item(i, n).FillColor = Color.Red
                                        sheet.Cells.Item(i, 10 + NewSectionColno).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, 10 + NewSectionColno).DisplayText.ToString, "Invalid TDS", sheet.Cells.Item(i, 10 + NewSectionColno).GetReferenceA1.ToString, "0")
                                        AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Total Amount of tax deducted", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")

                                    End If
                                End If
                            End If

                        Case 14 + NewSectionColno
                            'Checking Tax Deposited Date
                            If Val(sheet.Cells.Item(i, 10 + NewSectionColno).DisplayText.ToString) > 0 And Val(sheet.Cells.Item(i, n).DisplayText.ToString) = 0 Then
                                sheet.Cells.Item(i, n).FillColor = Color.Red
                                TotalError = TotalError + 1
                                AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Date on which tax deducted", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                            Else
                                ' A 0 clears the cell, and a zero rate clears it even when a date
                                ' is present. A cleared date also turns off the rate-table checks
                                ' in the reason-code branch, which reads this column later in the
                                ' row. Only a surviving date goes to CheckQuarterDate.
                                If Val(sheet.Cells.Item(i, n).DisplayText.ToString) = 0 Then
                                    sheet.Cells.Item(i, n).SetValue("")
                                Else
                                    If Val(sheet.Cells.Item(i, 8 + NewSectionColno).DisplayText.ToString) = 0 Then
                                        sheet.Cells.Item(i, n).SetValue("")
                                    End If
                                End If
                                If sheet.Cells.Item(i, n).DisplayText.ToString <> "" Then
                                    CheckQuarterDate(i, n)
                                End If
                            End If
                            If Strings.Left(sheet.Cells.Item(i, n).Formula.ToString(), 1) = "=" And (Not IsFormulaAlert) Then
                                Dim res = MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" + CStr(i + 1) + ",Column no : " + CStr(n + 1) + ", Deductee name: " + Trim(sheet.Cells.Item(i, 4 + NewSectionColno).DisplayText) + " , PAN No : " + Trim(sheet.Cells.Item(i, 2 + NewSectionColno).DisplayText) + " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                                If res = DialogResult.No Then
                                    IsFormulaAlert = False
                                    Exit For
                                Else
                                    IsFormulaAlert = True
                                    sheet.Cells.Item(i, n).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Date , Formula is not allowed", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                End If

                            End If
                            If sheet.Cells.Item(i, 14 + NewSectionColno).DisplayText.ToString <> "" Then
                            End If
                        Case 15 + NewSectionColno
                            'Check tax Deposited amount should be not greater then allowed amount
                            CheckAmount(i, n)
                            checkDepositAmtValidation(i, n)
                            If InStr(sheet.Cells.Item(i, n).DisplayText.ToString, ".") > 0 Then
                                If Len(sheet.Cells.Item(i, n).DisplayText.ToString) - 2 > InStr(sheet.Cells.Item(i, n).DisplayText.ToString, ".") Then
                                    sheet.Cells.Item(i, n).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Total tax deposited", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                End If
                            End If

                            If Strings.Left(sheet.Cells.Item(i, n).Formula.ToString(), 1) = "=" And (Not IsFormulaAlert) Then
                                Dim res = MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" + CStr(i + 1) + ",Column no : " + CStr(n + 1) + ", Deductee name: " + Trim(sheet.Cells.Item(i, 4 + NewSectionColno).DisplayText) + " , PAN No : " + Trim(sheet.Cells.Item(i, 2 + NewSectionColno).DisplayText) + " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                                If res = DialogResult.No Then
                                    IsFormulaAlert = False
                                    Exit For
                                Else
                                    IsFormulaAlert = True
                                    sheet.Cells.Item(i, n).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Total tax , Formula is not allowed", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                End If

                            End If

                            ' Same tolerance rule as the total tax, but it uses Value_Rate
                            ' directly. With payment 10000 at rate 10 (valueof 999), a deposit of
                            ' 996 gives 997 < 999 and is listed; 998 passes.
                            If valueof = 0 And Math.Round(Val(sheet.Cells.Item(i, n).DisplayText)) = 0 Then
                                sheet.Cells.Item(i, n).FillColor = Color.White
                            Else
                                If Value_Rate = 0 And Math.Round(Val(sheet.Cells.Item(i, n).DisplayText)) > 0 Then
                                    sheet.Cells.Item(i, n).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Total tax deposited", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                ElseIf Value_Rate > 0 And Val(sheet.Cells.Item(i, n).DisplayText) = 0 Then
                                    sheet.Cells.Item(i, n).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Total tax deposited", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                Else
                                    If Math.Round(Val(sheet.Cells.Item(i, n).DisplayText)) + 1 < valueof Then
                                        sheet.Cells.Item(i, n).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Total tax deposited", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                    End If
                                End If
                            End If
                            ' The deposited amount goes to DT after all tests, whatever their
                            ' result.
                            dr.Item("TotalTaxDeposited") = UtilityFunction.DBNullTodecimal(sheet.Cells.Item(i, 15 + NewSectionColno).DisplayText)
                        Case 16 + NewSectionColno '' Bank Code 
                            'Check Challan Bank Code
                            checkBankCode(i, n)
                        ' Column 17 + offset has no check.
                        Case 17 + NewSectionColno
                        Case 18 + NewSectionColno
                            ' SetZeroForNillChallan runs before the lookups. A row can then be
                            ' listed up to three times: IsChallanNoAvailable fails, the serial is
                            ' blank while total tax is positive, or the serial is 0 while both
                            ' valueof and the rate are positive.
                            SetZeroForNillChallan(i, n)
                            If IsChallanNoAvailable(i, n) = False Then
                                sheet.Cells.Item(i, n).FillColor = Color.Red
                                AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Challan Serial No. (as per Challan detail)", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                            End If
                            If (Val(sheet.Cells.Item(i, 13 + NewSectionColno).DisplayText) > 0 And DBNullToStr(sheet.Cells.Item(i, n).DisplayText) = "") Then
                                sheet.Cells.Item(i, n).FillColor = Color.Red
                                AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Challan Serial No. (as per Challan detail)", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                            End If
                            If Val(sheet.Cells.Item(i, n).DisplayText) = 0 And valueof > 0 Then
                                If Val(sheet.Cells.Item(i, 8 + NewSectionColno).DisplayText.ToString) > 0 Then
                                    sheet.Cells.Item(i, n).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Challan Serial No. (as per Challan detail)", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                End If
                            End If

                            ' Only ever set to True here, so one row with serial 0 and rate 0
                            ' leaves ReturnNilChallan True for the rest of the run.
                            If Val(sheet.Cells.Item(i, 18 + NewSectionColno).DisplayText) = 0 And Val(sheet.Cells.Item(i, 8 + NewSectionColno).DisplayText) = 0 Then
                                ReturnNilChallan = True
                            End If

                            ' Val drops leading zeros and any trailing text before the serial is
                            ' stored as a string: 0007 becomes 7.
                            dr.Item("ChallanNo") = UtilityFunction.DBNullToStr(Val(sheet.Cells.Item(i, n).DisplayText))
                        Case 19 + NewSectionColno
                            'Higher Lower Deduction Codes
                            Dim Pan_Ref As String = ValueOfPANCol
                            ' CurrentVal holds the trimmed uppercase reason code. It is a shared
                            ' field that the certificate and amount branches later in this row
                            ' also overwrite. Pan_Ref is just the PAN already normalised in column
                            ' 2 + offset. The rules below split on AccYear above 2009 and then on
                            ' whether the PAN is a placeholder.
                            CurrentVal = UCase(sheet.Cells.Item(i, 19 + NewSectionColno).DisplayText).ToString.Trim
                            If AccYear > 2009 Then
                                ' From AccYear 2017, 194D accepts B and Y without condition. A is
                                ' listed only when the certificate in column 20 + offset is blank.
                                ' Other letters pass this test and are left to the later letter
                                ' list.
                                If ValueOfSectionCol = "194D" And AccYear > 2016 Then
                                    If CurrentVal <> "" Then
                                        If Not (CurrentVal = "B" Or CurrentVal = "Y") Then
                                            If CurrentVal = "A" And sheet.Cells.Item(i, 20 + NewSectionColno).DisplayText = "" Then
                                                sheet.Cells.Item(i, n).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                            End If
                                        End If
                                    End If
                                End If
                                ' If Lower Tax Deducted then Required for 194N section
                                If DBNullTodouble(sheet.Cells.Item(i, 8 + NewSectionColno).DisplayText) = 0 And DBNullTodouble(sheet.Cells.Item(i, 18 + NewSectionColno).DisplayText) = 0 And Trim(sheet.Cells.Item(i, 14 + NewSectionColno).DisplayText.ToString) = "" And ValueOfSectionCol = "194N" Then
                                    If CurrentVal = "N" And CDate(DBNullToStr(sheet.Cells.Item(i, 6 + NewSectionColno).DisplayText)) < "01/09/2019" Then
                                        sheet.Cells.Item(i, n).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                    ElseIf (CurrentVal = "" Or CurrentVal <> "N") And CDate(DBNullToStr(sheet.Cells.Item(i, 6 + NewSectionColno).DisplayText)) >= "01/09/2019" Then
                                        sheet.Cells.Item(i, n).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                    End If
                                End If
                                ' If Lower Tax Deducted then Required for 194NF section
                                If DBNullTodouble(sheet.Cells.Item(i, 8 + NewSectionColno).DisplayText) = 0 And DBNullTodouble(sheet.Cells.Item(i, 18 + NewSectionColno).DisplayText) = 0 And Trim(sheet.Cells.Item(i, 14 + NewSectionColno).DisplayText.ToString) = "" And ValueOfSectionCol = "194NF" Then
                                    If CurrentVal = "M" And CDate(DBNullToStr(sheet.Cells.Item(i, 6 + NewSectionColno).DisplayText)) < "01/07/2020" Then
                                        sheet.Cells.Item(i, n).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                    ElseIf (CurrentVal = "" Or CurrentVal <> "M") And CDate(DBNullToStr(sheet.Cells.Item(i, 6 + NewSectionColno).DisplayText)) >= "01/07/2020" Then
                                        sheet.Cells.Item(i, n).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                    End If
                                End If


                                If ValueOfPANCol = "PANNOTAVBL" Or ValueOfPANCol = "PANINVALID" Or ValueOfPANCol = "PANAPPLIED" Then
                                    'Value of Higher /Lower Deduction as "C", where No PAN/ Invalid PAN / PAN NOT Allotted
                                    ' ->If value of Rate in Tax Deduction > 19%, then only Higher / Lower Deduction / No Deduction Code can be "C"
                                    If DBNullTodouble(sheet.Cells.Item(i, 8 + NewSectionColno).DisplayText) > 19 Then
                                        If CurrentVal = "" Then
                                            sheet.Cells.Item(i, n).Value = "C"
                                        End If
                                    End If
                                    If CurrentVal <> "" Then
                                        If CurrentVal <> "C" Then
                                            sheet.Cells.Item(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                        End If
                                    End If
                                Else

                                    ' With a real PAN, 194C at a zero rate needs a reason code
                                    ' other than C, and a blank code is listed too.
                                    If DBNullTodouble(sheet.Cells.Item(i, 8 + NewSectionColno).DisplayText) = 0 And ValueOfSectionCol = "194C" Then
                                        If CurrentVal = "C" Or CurrentVal = "" Then
                                            sheet.Cells.Item(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")

                                        End If
                                    End If

                                    If CurrentVal <> "" Then
                                        ' Any filled code outside these fifteen letters is listed.
                                        ' Blank codes are left to the section rules below.
                                        If Not (CurrentVal = "A" Or CurrentVal = "B" Or CurrentVal = "Y" Or CurrentVal = "T" Or CurrentVal = "S" Or CurrentVal = "Z" Or CurrentVal = "R" Or CurrentVal = "N" Or CurrentVal = "O" Or CurrentVal = "E" Or CurrentVal = "M" Or CurrentVal = "D" Or CurrentVal = "U" Or CurrentVal = "P" Or CurrentVal = "Q") Then
                                            sheet.Cells.Item(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                        End If
                                    End If

                                    ' From AccYear 2020, 194NF with a positive rate must have no
                                    ' code at all.
                                    If AccYear >= 2020 Then
                                        If ValueOfSectionCol = "194NF" And Value_Rate > 0 Then
                                            If CurrentVal <> "" Then
                                                sheet.Cells.Item(i, n).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                            End If
                                        End If
                                        Dim StrHigherRate As String = UCase(sheet.Cells.Item(i, 20 + NewSectionColno).DisplayText)
                                        ' The ElseIf chain applies only the first section and rate
                                        ' band that matches. A 194JA row at rate 0 with its
                                        ' certificate filled skips the first branch and reaches
                                        ' the below-1.5 branch, which only needs some code.
                                        If ValueOfSectionCol = "194JA" And Value_Rate = 0 And StrHigherRate = "" Then
                                            If Not (CurrentVal = "A" Or CurrentVal = "B" Or CurrentVal = "E" Or CurrentVal = "S" Or CurrentVal = "Y" Or CurrentVal = "U" Or CurrentVal = "P") Then
                                                sheet.Cells.Item(i, n).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                            End If
                                        ElseIf (ValueOfSectionCol = "194LBA-A" Or ValueOfSectionCol = "194LBA-B") And Value_Rate < 7.5 Then
                                            If Not (CurrentVal = "O" Or CurrentVal = "A" Or CurrentVal = "E" Or CurrentVal = "U") Then
                                                sheet.Cells.Item(i, n).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                            End If
                                        ElseIf ValueOfSectionCol = "194JA" And Value_Rate < 1.5 Then
                                            If (CurrentVal = "") Then
                                                sheet.Cells.Item(i, n).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                            End If
                                        ElseIf ValueOfSectionCol = "194JB" And Value_Rate = 0 Then
                                            If Not (CurrentVal = "A" Or CurrentVal = "B" Or CurrentVal = "E" Or CurrentVal = "S" Or CurrentVal = "Y" Or CurrentVal = "U") Then
                                                sheet.Cells.Item(i, n).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                            End If
                                        ElseIf ValueOfSectionCol = "194JB" And Value_Rate < 7.5 Then
                                            If (CurrentVal = "") Then
                                                sheet.Cells.Item(i, n).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                            End If
                                        ElseIf ValueOfSectionCol = "194JB" And Value_Rate >= 7.5 And CDate(DBNullToStr(sheet.Cells.Item(i, 6 + NewSectionColno).DisplayText)) >= "14/05/2020" And CDate(DBNullToStr(sheet.Cells.Item(i, 6 + NewSectionColno).DisplayText)) <= "31/03/2021" Then
                                            If CurrentVal <> "" AndAlso (CurrentVal <> "U" And CurrentVal <> "A" And CurrentVal <> "B" And CurrentVal <> "S") Then
                                                sheet.Cells.Item(i, n).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                            End If
                                        End If

                                    ElseIf AccYear > 2011 Then

                                        If ValueOfSectionCol = "194J" AndAlso (CurrentVal = "S" Or CurrentVal = "Z" Or CurrentVal = "") Then
                                        End If
                                    Else
                                        ' Up to AccYear 2011, code S is rejected for 194J.
                                        If ValueOfSectionCol = "194J" AndAlso CurrentVal = "S" Then
                                            sheet.Cells.Item(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                        End If
                                    End If
                                    ' From AccYear 2018, 194A at rate 0 lists a blank code. R, A,
                                    ' B, D, U, P, Q or Y turn the cell white, and any other code
                                    ' is listed. With a positive rate, code R is listed when
                                    ' the rate is 10 or less.
                                    If AccYear >= 2018 Then
                                        If ValueOfSectionCol = "194A" Then
                                            If Pan_Ref = "PANNOTAVBL" Or Pan_Ref = "PANINVALID" Or Pan_Ref = "PANAPPLIED" Then
                                                If DBNullTodouble(sheet.Cells.Item(i, 8 + NewSectionColno).DisplayText) < 20 Then
                                                    sheet.Cells.Item(i, n).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                                End If
                                            Else
                                                If DBNullTodouble(sheet.Cells.Item(i, 8 + NewSectionColno).Displaytext) = 0 And CurrentVal = "" Then
                                                    sheet.Cells.Item(i, n).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                                ElseIf DBNullTodouble(sheet.Cells.Item(i, 8 + NewSectionColno).Displaytext) = 0 Then
                                                    If CurrentVal = "R" Or CurrentVal = "A" Or CurrentVal = "B" Or CurrentVal = "D" Or CurrentVal = "U" Or CurrentVal = "P" Or CurrentVal = "Q" Or CurrentVal = "Y" Then
                                                        sheet.Cells.Item(i, n).FillColor = Color.White
                                                    Else
                                                        sheet.Cells.Item(i, n).FillColor = Color.Red
                                                        AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                                    End If
                                                ElseIf (DBNullTodouble(sheet.Cells.Item(i, 8 + NewSectionColno).Displaytext) > 0 And DBNullTodouble(sheet.Cells.Item(i, 8 + NewSectionColno).DisplayText) <= 10) And CurrentVal = "R" Then
                                                    sheet.Cells.Item(i, n).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                                End If
                                            End If
                                        End If
                                    ElseIf AccYear < 2018 Then
                                        ' Before AccYear 2018, 194A at rate 0 rejects R, D and E.
                                        ' A positive rate with R follows the same rate test as
                                        ' above.
                                        If ValueOfSectionCol = "194A" Then
                                            If DBNullTodouble(sheet.Cells.Item(i, 8 + NewSectionColno).DisplayText) = 0 Then
                                                If (CurrentVal = "R" Or CurrentVal = "D" Or CurrentVal = "E") Then
                                                    sheet.Cells.Item(i, n).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                                End If
                                            ElseIf (DBNullTodouble(sheet.Cells.Item(i, 8 + NewSectionColno).Displaytext) > 0 And DBNullTodouble(sheet.Cells.Item(i, 8 + NewSectionColno).DisplayText) <= 10) And CurrentVal = "R" Then
                                                sheet.Cells.Item(i, n).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                            End If
                                        End If
                                    End If

                                    ' For 194J, 194JA and 194JB with a real PAN and a blank code,
                                    ' a rate of exactly 2 (only before AccYear 2020) or strictly
                                    ' between 2 and 10 is checked against the rate tables. Other
                                    ' rates, or any filled code, skip the table check.
                                    If AccYear >= 2017 Then
                                        If (ValueOfSectionCol = "194J" Or ValueOfSectionCol = "194JA" Or ValueOfSectionCol = "194JB") Then
                                            If Pan_Ref = "PANNOTAVBL" Or Pan_Ref = "PANINVALID" Or Pan_Ref = "PANAPPLIED" Then
                                                If DBNullTodouble(sheet.Cells.Item(i, 8 + NewSectionColno).DisplayText) < 20 Then
                                                    sheet.Cells.Item(i, n).FillColor = Color.Red
                                                    AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                                End If
                                            Else
                                                If DBNullTodouble(sheet.Cells.Item(i, 8 + NewSectionColno).DisplayText) = 2 And CurrentVal = "" And AccYear < 2020 Then
                                                    ' A deduction date inside the window uses
                                                    ' CheckNewTDSRate26Q; any other date uses
                                                    ' CheckNewTDSRate26QBefore14May20. Both get the
                                                    ' section from column 0 and the rate text.
                                                    If (CDate(DBNullToStr(sheet.Cells.Item(i, 6 + NewSectionColno).DisplayText)) >= "14/05/2020" And CDate(DBNullToStr(sheet.Cells.Item(i, 6 + NewSectionColno).DisplayText)) < "01/04/2021") Then
                                                        If CheckNewTDSRate26Q(sheet.Cells.Item(i, 0).DisplayText.ToString, sheet.Cells.Item(i, 8 + NewSectionColno).DisplayText.ToString) = False And CurrentVal = "" Then
                                                            sheet.Cells.Item(i, n).FillColor = Color.Red
                                                            AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                                        End If
                                                    Else
                                                        If CheckNewTDSRate26QBefore14May20(sheet.Cells.Item(i, 0).DisplayText.ToString, sheet.Cells.Item(i, 8 + NewSectionColno).DisplayText.ToString) = False And CurrentVal = "" Then
                                                            sheet.Cells.Item(i, n).FillColor = Color.Red
                                                            AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                                        End If
                                                    End If
                                                ElseIf (DBNullTodouble(sheet.Cells.Item(i, 8 + NewSectionColno).Displaytext) > 2 And DBNullTodouble(sheet.Cells.Item(i, 8 + NewSectionColno).DisplayText) < 10) And CurrentVal = "" Then
                                                    If (CDate(DBNullToStr(sheet.Cells.Item(i, 6 + NewSectionColno).DisplayText)) >= "14/05/2020" And CDate(DBNullToStr(sheet.Cells.Item(i, 6 + NewSectionColno).DisplayText)) < "01/04/2021") Then
                                                        If CheckNewTDSRate26Q(sheet.Cells.Item(i, 0).DisplayText.ToString, sheet.Cells.Item(i, 8 + NewSectionColno).DisplayText.ToString) = False And CurrentVal = "" Then
                                                            sheet.Cells.Item(i, n).FillColor = Color.Red
                                                            AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                                        End If
                                                    Else
                                                        If CheckNewTDSRate26QBefore14May20(sheet.Cells.Item(i, 0).DisplayText.ToString, sheet.Cells.Item(i, 8 + NewSectionColno).DisplayText.ToString) = False And CurrentVal = "" Then
                                                            sheet.Cells.Item(i, n).FillColor = Color.Red
                                                            AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                    ' Code Y is never accepted for 194F with a real PAN.
                                    If CurrentVal = "Y" And ValueOfSectionCol = "194F" Then
                                        sheet.Cells.Item(i, n).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                    End If

                                    If AccYear > 2012 Then
                                        If ValueOfSectionCol <> "" AndAlso ValueOfSectionCol <> "194J" Then
                                            If CurrentVal = "Z" Or CurrentVal = "" Then
                                                ' Moved To Validation Next Screen
                                            End If
                                        End If
                                    Else
                                        ' Up to AccYear 2012, code Z with any section paints the
                                        ' cell and raises MDLMain.TotalError without adding a list
                                        ' entry.
                                        If ValueOfSectionCol <> "" AndAlso CurrentVal = "Z" Then
                                            sheet.Cells.Item(i, n).FillColor = Color.Red
                                            MDLMain.TotalError = MDLMain.TotalError + 1
                                        End If
                                    End If

                                End If

                                If AccYear > 2012 Then
                                    ' From AccYear 2013, code A is allowed only for the sections
                                    ' named here. Any other section, including a blank one, is
                                    ' listed and counted in TotalError, for placeholder and real
                                    ' PANs alike.
                                    If CurrentVal = "A" And ValueOfSectionCol <> "193" And ValueOfSectionCol <> "194NF" And ValueOfSectionCol <> "194N-F" And ValueOfSectionCol <> "194" And ValueOfSectionCol <> "194O" And ValueOfSectionCol <> "194A" And ValueOfSectionCol <> "194C" And ValueOfSectionCol <> "194D" And ValueOfSectionCol <> "194G" And ValueOfSectionCol <> "194H" And ValueOfSectionCol <> "194IA" And ValueOfSectionCol <> "194IB" And ValueOfSectionCol <> "194JA" And ValueOfSectionCol <> "194JB" And ValueOfSectionCol <> "194J" And ValueOfSectionCol <> "194LA" And ValueOfSectionCol <> "194N" And ValueOfSectionCol <> "194K" And ValueOfSectionCol <> "194LBA-A" And ValueOfSectionCol <> "194LBA-B" And ValueOfSectionCol <> "194LBA" And ValueOfSectionCol <> "194Q" Then
                                        TotalError = TotalError + 1
                                        sheet.Cells.Item(i, n).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                    End If
                                End If
                                'CheckNewTDSRate26QAfter01October24
                                If sheet.Cells.Item(i, 14 + NewSectionColno).DisplayText.ToString <> "" Then
                                    If ValueOfSectionCol <> "194JA" And ValueOfSectionCol <> "194JB" And ValueOfSectionCol <> "194NF" Then
                                        ' From the latest cut-off,
                                        ' CheckNewTDSRate26QAfter01October24 decides and the
                                        ' deduction-date cell is painted. In the earlier window
                                        ' CheckNewTDSRate26Q decides, otherwise
                                        ' CheckNewTDSRate26QBefore14May20, and the rate cell is
                                        ' painted. In every case the list entry points at the
                                        ' reason-code cell.
                                        If (CDate(DBNullToStr(sheet.Cells.Item(i, 14 + NewSectionColno).DisplayText)) >= "01/10/2024") Then
                                            If CheckNewTDSRate26QAfter01October24(sheet.Cells.Item(i, 0).DisplayText.ToString.Trim(), sheet.Cells.Item(i, 8 + NewSectionColno).DisplayText.ToString.Trim()) = False And CurrentVal = "" Then
                                                sheet.Cells.Item(i, 6 + NewSectionColno).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                            End If
                                        ElseIf (CDate(DBNullToStr(sheet.Cells.Item(i, 14 + NewSectionColno).DisplayText)) >= "14/05/2020" And CDate(DBNullToStr(sheet.Cells.Item(i, 14 + NewSectionColno).DisplayText)) < "01/04/2021") Then
                                            If CheckNewTDSRate26Q(sheet.Cells.Item(i, 0).DisplayText.ToString, sheet.Cells.Item(i, 8 + NewSectionColno).DisplayText.ToString) = False And CurrentVal = "" Then
                                                sheet.Cells.Item(i, 8 + NewSectionColno).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                            End If
                                        Else
                                            If CheckNewTDSRate26QBefore14May20(sheet.Cells.Item(i, 0).DisplayText.ToString, sheet.Cells.Item(i, 8 + NewSectionColno).DisplayText.ToString) = False And CurrentVal = "" Then
                                                sheet.Cells.Item(i, 8 + NewSectionColno).FillColor = Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                            End If
                                        End If
                                    End If
                                End If
                            Else
                                ' Up to AccYear 2009, a filled code must be A, B, C, T, E, O, D or
                                ' P, and 194J also rejects S. Z fails the letter list and again
                                ' the Z test below, so a Z with a section is listed twice.
                                If CurrentVal <> "" Then

                                    If CurrentVal <> "A" And CurrentVal <> "B" And CurrentVal <> "C" And CurrentVal <> "T" And CurrentVal <> "E" And CurrentVal <> "O" And CurrentVal <> "D" And CurrentVal <> "P" Then
                                        sheet.Cells.Item(i, n).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                    End If
                                End If
                                If ValueOfSectionCol = "194J" AndAlso CurrentVal = "S" Then
                                    sheet.Cells.Item(i, n).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                End If
                                If ValueOfSectionCol <> "" Then
                                    If CurrentVal = "Z" Then
                                        sheet.Cells.Item(i, n).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                    End If
                                End If
                            End If

                        Case 20 + NewSectionColno, 21 + NewSectionColno, 22 + NewSectionColno, 23 + NewSectionColno, 24 + NewSectionColno, 25 + NewSectionColno, 26 + NewSectionColno, 27 + NewSectionColno, 28 + NewSectionColno, 29 + NewSectionColno
                            ' Columns 20 to 29 plus offset share this branch, and each cell is
                            ' first reset to white so colour from an earlier run does not linger.
                            ' tmpCurrencyRate holds the rate, and tmpCurrencySection holds the
                            ' reason code as typed.
                            sheet.Cells.Item(i, n).FillColor = Color.White
                            Dim tmpCurrencyRate As String = sheet.Cells.Item(i, 8 + NewSectionColno).DisplayText
                            Dim tmpCurrencySection As String = sheet.Cells.Item(i, 19 + NewSectionColno).DisplayText

                            If n = 20 + NewSectionColno Then
                                CurrentVal = ""
                                CurrentVal = UCase(sheet.Cells.Item(i, n).DisplayText)

                                ' From AccYear 2020, a blank certificate is listed for 194JA below
                                ' rate 1.5 unless the reason code is E or S, and for 194JB below
                                ' 7.5 unless it is E, S or Y.
                                If AccYear >= 2020 Then
                                    '             JA & JB
                                    If ValueOfSectionCol = "194JA" And Val(tmpCurrencyRate) < 1.5 And tmpCurrencySection <> "E" And tmpCurrencySection <> "S" Then
                                        If (CurrentVal = "") Then
                                            sheet.Cells.Item(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Certificate Number", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                        End If
                                    ElseIf ValueOfSectionCol = "194JB" And Val(tmpCurrencyRate) < 7.5 And tmpCurrencySection <> "E" And tmpCurrencySection <> "S" And tmpCurrencySection <> "Y" Then
                                        If (CurrentVal = "") Then
                                            sheet.Cells.Item(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Certificate Number", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                        End If
                                    End If
                                End If
                                ' For sections other than 194JA, 194JB and 194, code A needs a
                                ' certificate. Code B needs a 10-character certificate starting
                                ' with G or H, but only outside 194J and only when a deposit date
                                ' is present and on or after the cut-off.
                                If ValueOfSectionCol <> "194JA" And ValueOfSectionCol <> "194JB" And ValueOfSectionCol <> "194" Then
                                    If UCase(sheet.Cells.Item(i, 19 + NewSectionColno).DisplayText) = "A" Then
                                        If sheet.Cells.Item(i, n).DisplayText = "" Then
                                            sheet.Cells.Item(i, n).FillColor = Color.Red
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Certificate Number", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                        End If
                                    ElseIf UCase(sheet.Cells.Item(i, 19 + NewSectionColno).DisplayText) = "B" And Not sheet.Cells.Item(i, 0).DisplayText.Trim.ToUpper = "194J" AndAlso sheet.Cells.Item(i, 14 + NewSectionColno).DisplayText <> "" AndAlso CDate(sheet.Cells.Item(i, 14 + NewSectionColno).DisplayText) >= "01/10/2015" Then
                                        ' Example: G000000001 passes, while G12345 fails on length
                                        ' and X000000001 on its first letter.
                                        If Not ((Strings.Left(UCase(sheet.Cells.Item(i, n).DisplayText), 1) = "G" Or Strings.Left(UCase(DBNullToStr(sheet.Cells.Item(i, n).DisplayText)), 1) = "H") And Len(DBNullToStr(sheet.Cells.Item(i, n).DisplayText)) = 10) Then
                                            TotalError = TotalError + 1
                                            sheet.Cells.Item(i, n).FillColor = Color.Red
                                            ' The modal MsgBox appears for each failing row in
                                            ' addition to the list entry, so many bad rows mean
                                            ' many prompts during the run.
                                            MsgBox("Certificate No. of Form 15G/15H (Strings.Format -Alphabet G or H & 9 digits. e.g. for " & vbCrLf & "15G : G000000001 & for 15H : H000000001)" & vbCrLf & "(Leave blank till allotted by Income Tax Dept)")
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Certificate Number", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                        End If
                                    End If
                                End If

                            ElseIf n = 21 + NewSectionColno Then

                                ' Only 194N may fill this column, with the section compared as
                                ' typed in column 0. For 194N the value must match the payment
                                ' amount both as text and as a number, and each mismatch adds its
                                ' own entry, so 1000 against 999 is listed twice.
                                If sheet.Cells.Item(i, n).DisplayText <> "" And sheet.Cells.Item(i, 0).DisplayText <> "194N" Then
                                    sheet.Cells.Item(i, n).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Amount", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                End If
                                If sheet.Cells.Item(i, n).DisplayText <> "" And sheet.Cells.Item(i, 0).DisplayText = "194N" And DBNullToStr(sheet.Cells.Item(i, n).DisplayText) <> DBNullToStr(sheet.Cells.Item(i, 5 + NewSectionColno).DisplayText) Then
                                    sheet.Cells.Item(i, n).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Amount of cash withdrawal in excess of Rs. 1 crore should be same to amount of payment/ credit", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                End If
                                If sheet.Cells.Item(i, n).DisplayText <> "" And sheet.Cells.Item(i, 0).DisplayText = "194N" Then
                                    If DBNullTodouble(sheet.Cells.Item(i, n).DisplayText) <> DBNullTodouble(sheet.Cells.Item(i, 5 + NewSectionColno).DisplayText) Then
                                        sheet.Cells.Item(i, n).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Amount of cash withdrawal in excess of 1 crore should be same to amount of payment/ credit", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                    End If
                                End If
                            ElseIf n = 22 + NewSectionColno Then
                                ' CurrentVal is reloaded from the reason-code column because the
                                ' certificate branch overwrote it. Only 194NF may fill column 22
                                ' or 23 + offset, and then exactly one of them.
                                CurrentVal = UCase(sheet.Cells.Item(i, 19 + NewSectionColno).DisplayText)
                                If sheet.Cells.Item(i, n).DisplayText <> "" And sheet.Cells.Item(i, 0).DisplayText <> "194NF" Then
                                    sheet.Cells.Item(i, n).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Amount", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                End If

                                ' Both columns filled, or both blank, is listed here and again in
                                ' the next column, so either mistake adds two entries. Exactly one
                                ' filled passes the empty branches.
                                If (sheet.Cells.Item(i, 22 + NewSectionColno).DisplayText <> "" And sheet.Cells.Item(i, 23 + NewSectionColno).DisplayText <> "") And sheet.Cells.Item(i, 0).DisplayText = "194NF" Then
                                    sheet.Cells.Item(i, n).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Amount , Please fill amount either in column (W) or (X) for respective section", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                ElseIf sheet.Cells.Item(i, 22 + NewSectionColno).DisplayText = "" And sheet.Cells.Item(i, 23 + NewSectionColno).DisplayText <> "" And sheet.Cells.Item(i, 0).DisplayText = "194NF" Then
                                ElseIf sheet.Cells.Item(i, 22 + NewSectionColno).DisplayText <> "" And sheet.Cells.Item(i, 23 + NewSectionColno).DisplayText = "" And sheet.Cells.Item(i, 0).DisplayText = "194NF" Then
                                ElseIf sheet.Cells.Item(i, n).DisplayText = "" And sheet.Cells.Item(i, 0).DisplayText = "194NF" Then
                                    sheet.Cells.Item(i, n).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Amount can't be blank, Please fill amount either in column (W) or (X) for respective section", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                End If
                                ' When this column is filled, the rate must be at least 1.5 unless
                                ' the code is M.
                                If (sheet.Cells.Item(i, 22 + NewSectionColno).DisplayText <> "" And DBNullTodouble(sheet.Cells.Item(i, 8 + NewSectionColno).DisplayText) < 1.5) And sheet.Cells.Item(i, 0).DisplayText = "194NF" And CurrentVal <> "M" Then
                                    sheet.Cells.Item(i, n).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Rate", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                End If
                                ' When this column alone is filled, it must equal the payment
                                ' amount numerically.
                                If sheet.Cells.Item(i, 22 + NewSectionColno).DisplayText <> "" And sheet.Cells.Item(i, 23 + NewSectionColno).DisplayText = "" And sheet.Cells.Item(i, 0).DisplayText = "194NF" Then
                                    If DBNullTodouble(sheet.Cells.Item(i, n).DisplayText) <> DBNullTodouble(sheet.Cells.Item(i, 5 + NewSectionColno).DisplayText) Then
                                        sheet.Cells.Item(i, n).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Amount of cash withdrawal between 20 lakh upto 1 crore should be same to amount of payment/ credit", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                    End If
                                End If

                            ElseIf n = 23 + NewSectionColno Then
                                ' Mirrors the previous column with a minimum rate of 3.75 unless
                                ' the code is M. When column 22 + offset is blank, the value must
                                ' equal the payment amount.
                                CurrentVal = UCase(sheet.Cells.Item(i, 19 + NewSectionColno).DisplayText)
                                If sheet.Cells.Item(i, n).DisplayText <> "" And sheet.Cells.Item(i, 0).DisplayText <> "194NF" Then
                                    sheet.Cells.Item(i, n).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Amount", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                End If
                                If (sheet.Cells.Item(i, 22 + NewSectionColno).DisplayText <> "" And sheet.Cells.Item(i, 23 + NewSectionColno).DisplayText <> "") And sheet.Cells.Item(i, 0).DisplayText = "194NF" Then
                                    sheet.Cells.Item(i, n).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Amount , Please fill amount either in column (W) or (X) for respective section", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                ElseIf sheet.Cells.Item(i, 22 + NewSectionColno).DisplayText = "" And sheet.Cells.Item(i, 23 + NewSectionColno).DisplayText <> "" And sheet.Cells.Item(i, 0).DisplayText = "194NF" Then
                                ElseIf sheet.Cells.Item(i, 22 + NewSectionColno).DisplayText <> "" And sheet.Cells.Item(i, 23 + NewSectionColno).DisplayText = "" And sheet.Cells.Item(i, 0).DisplayText = "194NF" Then
                                ElseIf sheet.Cells.Item(i, n).DisplayText = "" And sheet.Cells.Item(i, 0).DisplayText = "194NF" Then
                                    sheet.Cells.Item(i, n).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Amount can't be blank, Please fill amount either in column (W) or (X) for respective section", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                End If
                                If (sheet.Cells.Item(i, 23 + NewSectionColno).DisplayText <> "" And Val(sheet.Cells.Item(i, 8 + NewSectionColno).DisplayText) < 3.75) And sheet.Cells.Item(i, 0).DisplayText = "194NF" And CurrentVal <> "M" Then
                                    sheet.Cells.Item(i, n).FillColor = Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Invalid Rate", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                End If

                                If (sheet.Cells.Item(i, n).DisplayText <> "" And sheet.Cells.Item(i, 22 + NewSectionColno).DisplayText = "" And sheet.Cells.Item(i, 0).DisplayText = "194NF") Then
                                    If DBNullTodouble(sheet.Cells.Item(i, n).DisplayText) <> DBNullTodouble(sheet.Cells.Item(i, 5 + NewSectionColno).DisplayText) Then
                                        sheet.Cells.Item(i, n).FillColor = Color.Red
                                        AddErrorInList(strSheetname, i + 1, sheet.Cells.Item(i, n).DisplayText.ToString, "Amount of cash withdrawa in excess of  1 crore should be same to amount of payment/ credit", sheet.Cells.Item(i, n).GetReferenceA1.ToString, "0")
                                    End If
                                End If
                            End If
                    End Select

                Next
                ' iDeducteeInfo feeds the progress message. DT.Rows.Add runs for every visited
                ' row, including one whose column loop ended early at a formula prompt.
                iDeducteeInfo = iDeducteeInfo + 1
                DT.Rows.Add(dr)
            Next
            If j > 0 Then
                ' Marks all added rows as unchanged, so DT holds no pending inserts after this
                ' method.
                DT.AcceptChanges()
            End If

            ' Row j + 1 lies 101 rows below the first blank row from the count loop: a first blank
            ' at 12 gives row 113. A zero or blank total-tax or deposited value there is emptied.
            If Val(Trim(sheet.Cells.Item(j + 1, 13 + NewSectionColno).DisplayText.ToString)) = 0 Then
                sheet.Cells.Item(j + 1, 13 + NewSectionColno).SetValue("")
            End If
            If Val(Trim(sheet.Cells.Item(j + 1, 15 + NewSectionColno).DisplayText.ToString)) = 0 Then
                sheet.Cells.Item(j + 1, 15 + NewSectionColno).SetValue("")
            End If
            ' A sheet with one deductee leaves dlTotalNoDeductee at 0 from the loop. It is raised
            ' to 1 when row index 2 has section, name and PAN.
            If dlTotalNoDeductee = 0 AndAlso (Trim(sheet.Cells.Item(2, 0).DisplayText.ToString) <> "" And Trim(sheet.Cells.Item(2, 4 + NewSectionColno).DisplayText.ToString) <> "" And Trim(sheet.Cells.Item(2, 2 + NewSectionColno).DisplayText.ToString) <> "") Then
                dlTotalNoDeductee = 1
            End If
            CreateLog("ValidateDeductee Checking.. End", "Excel 26Q", "ValidateDeductee")
            ' Closes the batch opened by BeginUpdate so the sheet redraws with all colours at
            ' once. The forced collections then release the many temporary cell and string objects
            ' created during the pass.
            workbook.EndUpdate()
            IsBatchOpen = False
            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.Collect()
        Catch ex As Exception
            ' Any exception, such as a date text CDate cannot convert, ends the whole run. The
            ' message gives the 1-based row and column where i and n stood, so it points at the
            ' cell being checked when the failure happened.
            CreateLog(ex, Name, "ValidateDeductee26Q")
            If IsBatchOpen Then
                IsBatchOpen = False
                workbook.EndUpdate()
            End If
            FinishWaiting()
            MsgBox("Error in Deductee Details - Row No:" + CStr(i + 1) + ",Column no : " + CStr(n + 1) + ", Deductee name: " + Trim(sheet.Cells.Item(i, 4 + NewSectionColno).DisplayText) + " , PAN No : " + Trim(sheet.Cells.Item(i, 2 + NewSectionColno).DisplayText) + "  , Error Type : " + ex.Message)
        End Try
    End Sub


End Class
