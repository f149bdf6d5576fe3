' Validates each row of the deductee sheet in the loaded workbook, up to the first blank row. Each
' bad cell is painted red and recorded through AddErrorInList, and each row's tax amounts are
' copied into the form-level DataTable DT. Control runs in a fixed order: pick the sheet and
' column offset from AccYear, index the challan sheet into ChallanNoList, gate very large files on
' a premium flag, find the end of data, then walk each row's columns left to right under one
' Select Case. That order matters because later columns read values that earlier columns normalise
' or rewrite in the same row, such as the uppercased section and PAN and the recalculated total.
' All cell edits sit between workbook.BeginUpdate and EndUpdate, and the Catch block closes that
' bracket if an exception escapes.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Partial Public Class Frm_ExcelUtility
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns no value. Its results are cell colours and rewritten cell values, entries added
    ''' through AddErrorInList, one DT row per deductee, and the form-level totals reset below. It
    ''' leaves early in three cases: a non-premium file with more than 100000 rows, row index 3
    ''' blank under a filled row index 4, or any exception, which also ends the scan at the failing
    ''' cell.
    ''' </summary>
    Private Sub ValidateDeductee26Q_Old()



        ' Form-level serial counter reset at the start of each run; nothing else in this method
        ' touches it.
        tmpExptDeducteeSrNo = 0
        ' Holds the current row's trimmed, uppercased PAN once the PAN column has been processed.
        ' The rate and reason columns further right compare it with PANNOTAVBL, PANINVALID and
        ' PANAPPLIED, so it must be set earlier in the same row.
        Dim PanNo1 As String = ""
        ' Uppercased section code of the current row. It is written in column 0 and read by the
        ' rate, reason and certificate checks that follow in the same row.
        Dim SelectedSection As String = ""

        Dim nYears As Double = 0
        ' Built in the column 7 plus offset case as "31/03/" followed by AccYear + 1; for example,
        ' AccYear 2023 gives "31/03/2024". It is compared with the tax-deducted date to fill a
        ' blank flag cell.
        Dim dateFinancialYearEnd As String = ""
        ' i is the row index and j the column index. Both are declared outside the Try block so
        ' the Catch message can name the cell that failed.
        Dim i As Integer
        Dim j As Integer = 0
        ' q is reused three times: first as the challan row index, then as the count of rows
        ' before the end marker, then as that count plus 100 to bound the main loop.
        Dim q As Integer = 0
        ' Rows processed since the last progress update. It climbs to 1000 before the status text
        ' is refreshed, so a refresh comes once every 1001 rows.
        Dim v As Double
        ' True only between BeginUpdate and EndUpdate. This lets the Catch block call EndUpdate
        ' exactly once when an exception escapes mid-scan, and never when the failure happens
        ' before the bracket opened.
        Dim updateBegun As Boolean = False
        Try

            ' These form-level totals are zeroed on every call, so a repeated validation does not
            ' add to the previous run's sums. dlDeducteeTotal sums payment amounts,
            ' dlTotalAmountofPayment sums the recalculated tax-deducted totals, and iDeducteeInfo
            ' counts processed rows for the progress text.
            TotalError = 0
            dlDeducteeTotal = 0
            dlTotalAmountofPayment = 0
            iDeducteeInfo = 0
            ' If AccYear holds text Val cannot read, it gives 0 and the older layout is chosen.
            ' From 2026 the newer sheet is used, and NewSectionColno = 2 shifts every column from
            ' the PAN onward two places right. Every column index below is written as base +
            ' NewSectionColno, so one code path serves both layouts.
            If Val(AccYear) >= 2026 Then
                sheet = workbook.Worksheets("New Deductee Details")
                NewSectionColno = 2

                ' strSheetname is passed as the sheet label in every AddErrorInList entry this
                ' method adds.
                strSheetname = "New Deductee Details"
            Else
                sheet = workbook.Worksheets("Deductee Details")
                ' With an offset of 0, every case label below reduces to the plain column numbers
                ' 0 to 25.
                NewSectionColno = 0
                strSheetname = "Deductee Details"
            End If
            ' ChallanNoList is rebuilt from the challan sheet on each call, before any deductee
            ' row is read.
            sheetChallan = workbook.Worksheets("Challan Details")
            Dim lastrow As Integer
            ' BottomRowIndex + 100 is only an upper bound. The loop below normally stops earlier,
            ' at the first blank cell in column 0.
            lastrow = sheetChallan.GetDataRange.BottomRowIndex + 100
            ChallanNoList = New Dictionary(Of String, Integer)
            For q = 3 To lastrow
                ' The first blank cell in column 0 ends the challan list, so challan rows after a
                ' gap are not indexed.
                If sheetChallan.Cells(q, 0).DisplayText = "" Then Exit For
                ' Each challan row is stored with its row index, as a string, as the key and the
                ' numeric value of column 0 as the value; row 3 holding "1" adds ("3", 1). Keys
                ' are distinct row numbers, so Add never meets a duplicate key. Text that Val
                ' cannot read is stored as 0.
                ChallanNoList.Add(CType(q, String), CInt(Val(sheetChallan.Cells(q, 0).DisplayText)))
            Next

            ' BottomRowIndex is zero-based and includes header rows. This figure is therefore the
            ' data range's last row index, not an exact count of deductees.
            TotalDeducteeCount = sheet.GetDataRange.BottomRowIndex
            ' Files up to 50000 rows skip the premium logic entirely. Above that, a premium flag
            ' is looked for. Without it, files up to 100000 rows still proceed and larger ones
            ' stop.
            If TotalDeducteeCount > 50000 Then
                Dim strPremium As Boolean = False
                CreateLog("Before premium Checking.. start", "Excel 26Q", "ValidateDeductee")
                If File.Exists(Application.StartupPath + "\Settings\FilePrem.enc") Then
                    ' The settings file's first line is converted with CBool, so it must read as a
                    ' Boolean such as True or False. Any other text throws and lands in the Catch
                    ' block, which ends validation before any sheet edits.
                    strPremium = CBool(New System.IO.StreamReader(Application.StartupPath + "\Settings\FilePrem.enc").ReadLine())
                End If
                CreateLog("After premium Checking.. start", "Excel 26Q", "ValidateDeductee")
                If strPremium = False Then
                    ' When the local flag is absent or False, PostDeducteeDetails is consulted
                    ' instead. It receives the assessee label, the last character of nQuarter,
                    ' FormName and the row count, and its Boolean result becomes the premium flag.
                    strPremium = PostDeducteeDetails(lblAssessName.Text, Right(nQuarter, 1), FormName, TotalDeducteeCount)
                End If

                ' IsPremiumClient keeps the outcome on the form so other code can read it after
                ' this method.
                IsPremiumClient = strPremium

                If strPremium = False Then
                    ' Only files above 100000 rows are refused. This return happens before
                    ' BeginUpdate, so there is no update bracket to close and the sheet is left
                    ' untouched.
                    If TotalDeducteeCount > 100000 Then

                        MessageBox.Show("Total Deductee is more then 1,00,000 Premium subscription is required. Please Contact to your Vendor.", "Web-e-TDS")
                        Return
                    End If
                End If
            End If
            ' First pass. It finds the end of data so the main loop has a bound, scanning only
            ' rows up to the last index the sheet reports as used.
            Dim rno As Integer = sheet.Rows.LastUsedIndex
            q = 0
            For i = 0 To rno
                ' A row ends the data only when the section, name and PAN columns are all blank
                ' after trimming. A row missing just one or two of these is still treated as data
                ' and validated.
                If Trim(sheet.Cells(i, 0).DisplayText.ToString()) = "" And Trim(sheet.Cells(i, 4 + NewSectionColno).DisplayText.ToString()) = "" And Trim(sheet.Cells(i, 2 + NewSectionColno).DisplayText.ToString()) = "" Then

                    ' The marker goes in column 1, which is not one of the three tested columns. A
                    ' later run therefore still sees this row as blank and stops at the same
                    ' place.
                    sheet.Cells(i, 1).SetValue("End of Data")
                    sheet.Cells(i, 1).FillColor = System.Drawing.Color.Cyan
                    Exit For
                End If
                ' q counts every row before the end marker, header rows included. With data in row
                ' indexes 2 to 6 and row 7 blank, q ends as 7.
                q = q + 1
            Next
            ' Provisional value only; the main loop below overwrites it row by row.
            dlTotalNoDeductee = q
            ' Form-level flag reset on each run; it is not set again anywhere in this method.
            IsDeducteeExcess1Lakh = False
            ' If row index 3 is blank in column 3 while row index 4 is filled there, row 3 is
            ' treated as a stray empty row. It is labelled, painted red across columns 1 to 5, and
            ' validation stops so the user can delete it. This uses the fixed column index 3
            ' regardless of NewSectionColno, and it exits before BeginUpdate, so no bracket is
            ' left open.
            If Trim(sheet.Cells(3, 3).DisplayText.ToString()) = "" And Trim(sheet.Cells(4, 3).DisplayText.ToString()) <> "" Then
                sheet.Cells(3, 3).Value = "Delete This Row"
                For m = 1 To 5
                    sheet.Cells(3, m).FillColor = System.Drawing.Color.Red
                Next
                Exit Sub
            End If
            CreateLog("ValidateDeductee Checking.. start", "Excel 26Q", "ValidateDeductee")
            Dim ChallanNo As String = sheet.Cells(3, 15 + NewSectionColno).DisplayText
            ' DT is recreated on each call when the first pass counted at least one row. This
            ' method fills its TDS, Surcharge, EducationCess, TotalTaxDeducted, TotalTaxDeposited
            ' and ChallanNo columns; the other columns are not set here.
            If q > 0 Then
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
            ' Opens the update bracket for the bulk of colour and value changes. Every exit after
            ' this point must reach workbook.EndUpdate, either at the end of the Try block or
            ' through updateBegun in the Catch block.
            workbook.BeginUpdate()
            updateBegun = True
            ' Widens the loop bound by 100 rows past the first-pass count. The blank-row test
            ' inside the loop, not this bound, normally ends it; with q = 7 the loop may run over
            ' row indexes 2 to 107.
            q = q + 100
            ' Once the first formula cell is reported, this stays True for the rest of the call.
            ' Later formula cells on any row are then neither prompted nor flagged.
            Dim IsFormulaForced As Boolean = False
            rno = q

            ' The main pass starts at row index 2, the first data row. It repeats the end-of-data
            ' test, so it stops on the same blank row the first pass found.
            For i = 2 To rno
                If Trim(sheet.Cells(i, 0).DisplayText.ToString()) = "" And Trim(sheet.Cells(i, 4 + NewSectionColno).DisplayText.ToString()) = "" And Trim(sheet.Cells(i, 2 + NewSectionColno).DisplayText.ToString()) = "" Then
                    sheet.Cells(i, 1).SetValue("End of Data")
                    sheet.Cells(i, 1).FillColor = System.Drawing.Color.Cyan
                    Exit For
                End If

                ' One DataRow per deductee. The amount cases below fill it, and it is added to DT
                ' after the column loop, including when that loop was left early.
                Dim row1 As DataRow = DT.NewRow
                ' After the loop this holds the last data row's index minus 2. Deductees in row
                ' indexes 2 to 6 leave 4. A lone deductee in row 2 leaves 0, which the check after
                ' the loop raises to 1.
                dlTotalNoDeductee = i - 2
                ChallanNo = sheet.Cells(3, 15 + NewSectionColno).DisplayText
                ' Progress text and DoEvents run once every 1001 rows. q - 103 is the first-pass
                ' count minus 3, because q already includes the extra 100; a first-pass count of
                ' 1007 shows 1004. DoEvents lets the window repaint, and it also lets other UI
                ' events run while the sheet is mid-update.
                If v = 1000 Then
                    StartWaiting("Verifing Deductee -Total Row Is:" + (q - 103).ToString() + " Current Row Is:" + iDeducteeInfo.ToString())
                    v = 0
                    Application.DoEvents()
                Else
                    v = v + 1
                End If
                ' Columns are visited strictly left to right, from 0 to 25 + NewSectionColno, and
                ' several cases rely on that order. The section and PAN are normalised before the
                ' rate and reason checks read them. The tax-deducted date is read in column 7
                ' before column 14 may blank it. Column 13 is recalculated before the challan
                ' check reads it.
                For j = 0 To 25 + NewSectionColno
                    ' These per-row inputs are re-read on every column pass. The rate (8 + offset)
                    ' and payment (5 + offset) cells are never written by this method, so every
                    ' pass sees the same values.
                    Dim TDSAmount1 As Double = Val(sheet.Cells(i, 8 + NewSectionColno).DisplayText)
                    Dim AmountofPayment As Double = Val(sheet.Cells(i, 5 + NewSectionColno).DisplayText)
                    Dim TotDeductedAmt As Double = 0
                    Dim TotDeductedAmt1 As Double = (AmountofPayment * TDSAmount1) / 100
                    ' Expected tax is the payment times the rate percent, rounded to whole units
                    ' with Math.Round's default round-half-to-even. Amounts above 2 are then
                    ' reduced by 1 to give a tolerance. Payment 10000 at rate 10 gives 1000,
                    ' lowered to 999. Payment 250 at rate 1 gives 2.5, which rounds to 2 and is
                    ' left at 2.
                    TotDeductedAmt = Math.Round(AmountofPayment * TDSAmount1 / 100, 0)

                    If TotDeductedAmt > 2 Then
                        TotDeductedAmt = TotDeductedAmt - 1
                    End If

                    ' Each case handles one column, and case labels add NewSectionColno so they
                    ' match both layouts. A column index with no matching case is skipped for that
                    ' row.
                    Select Case j

                        Case 0
                            ' A blank section is an error; a filled one is handed to
                            ' CheckSectionDeductee for its own checks.
                            If sheet.Cells(i, j).DisplayText = "" Then
                                sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                ' Each error entry carries the sheet label, the 1-based row (i +
                                ' 1), the cell text, a message and the cell's A1 reference.
                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Section.", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                            Else
                                CheckSectionDeductee(i, j)
                            End If
                            SelectedSection = ""
                            ' The trimmed, uppercased section is written back into the cell and
                            ' kept in SelectedSection; " 194c " becomes "194C". Later cases
                            ' compare both this variable and column 0's raw text with uppercase
                            ' codes, so this normalisation must run first.
                            SelectedSection = Trim(sheet.Cells(i, j).DisplayText.ToString()).ToUpper()
                            sheet.Cells(i, j).SetValue(SelectedSection)

                        Case 1

                            ' Here AccYear is compared without Val, unlike the layout choice
                            ' above. In the newer layout, column 1 is checked by
                            ' GetNewSection2025_Form26Q against the row's section, and the
                            ' deductee code sits at column 3 (1 + offset). In the older layout the
                            ' deductee code is column 1 itself.
                            If AccYear >= 2026 Then
                                If Not GetNewSection2025_Form26Q(i, sheet.Cells(i, 0).DisplayText) Then
                                    sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                    ' The message is built from the header text in row 0 of this
                                    ' column, so renaming the header changes the error wording.
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid " + sheet.Cells(0, j).DisplayText.ToString(), sheet.Cells(i, j).GetReferenceA1().ToString(), "0")

                                End If

                                CheckDeducteeCode(i, j + NewSectionColno)
                            Else
                                CheckDeducteeCode(i, j)
                            End If
                        ' In the newer layout, column indexes 2 and 3 match no case; column 3 is
                        ' reached only through the call in case 1.
                        Case 2 + NewSectionColno
                            ' Length is measured before trimming, so trailing spaces push a
                            ' 10-character PAN over the limit. This check and IsValidPAN are
                            ' independent, so one overlong value can add two errors.
                            If Len(UCase(sheet.Cells(i, j).DisplayText)) > 10 Then
                                sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid PAN - PAN is more than 10 digit", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                            End If

                            If Not IsValidPAN(UCase(sheet.Cells(i, j).DisplayText)) Then
                                sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid PAN", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                            End If
                            PanNo1 = ""
                            ' The normalised PAN is written back and kept in PanNo1 for the rate
                            ' and reason cases. There, the placeholder values PANNOTAVBL,
                            ' PANINVALID and PANAPPLIED drive the minimum-rate and reason rules.
                            PanNo1 = UCase(Trim(sheet.Cells(i, j).DisplayText.ToString()))
                            sheet.Cells(i, j).SetValue(PanNo1)
                        Case 3 + NewSectionColno
                            ' A PAN Ref longer than 10 characters is flagged here; CheckPanRef
                            ' then applies its own checks to the same cell.
                            If UtilityFunction.DBNullToStr(sheet.Cells(i, j).DisplayText).Length() > 10 Then
                                sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid PAN Ref", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                            End If
                            CheckPanRef(i, j)
                        Case 4 + NewSectionColno
                            ' An empty name is flagged; a name entered as a formula is rejected by
                            ' the block below.
                            If sheet.Cells(i, j).DisplayText = "" Then
                                sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Deductee Name", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                            End If
                            ' A cell holds a formula when its Formula text starts with "=". The
                            ' first such cell in the call is reported in a dialog naming the
                            ' 1-based row and column, the deductee name and the PAN, and the cell
                            ' is then painted and logged. The same block repeats for the other
                            ' value columns below.
                            If Left(sheet.Cells(i, j).Formula.ToString, 1) = "=" And IsFormulaForced = False Then
                                If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" + (i + 1).ToString() + ",Column no : " + (j + 1).ToString() + ", Deductee name: " + Trim(sheet.Cells(i, 4 + NewSectionColno).DisplayText) + " , PAN No : " + Trim(sheet.Cells(i, 2 + NewSectionColno).DisplayText) + " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = MsgBoxResult.No Then
                                    IsFormulaForced = False
                                    Exit For
                                Else
                                    IsFormulaForced = True
                                    sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Deductee Name , Formula is not allowed", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                End If
                            End If
                        Case 5 + NewSectionColno
                            ' A blank amount is flagged here and again by the zero test below, so
                            ' it adds two entries.
                            If sheet.Cells(i, j).DisplayText = "" Then
                                sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Amount of payment/ credit", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                            End If

                            ' Only non-negative amounts enter dlDeducteeTotal. A negative amount
                            ' is left out of the sum, and this case does not flag it.
                            If UtilityFunction.DBNullTodouble(sheet.Cells(i, j).DisplayText) >= 0 Then
                                dlDeducteeTotal = dlDeducteeTotal + UtilityFunction.DBNullTodouble(sheet.Cells(i, j).DisplayText)
                            End If

                            ' Val reads only leading numeric characters, so blank or text-first
                            ' values count as 0 and are flagged.
                            If Val(sheet.Cells(i, j).DisplayText) = 0 Then
                                sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Amount of payment/ credit", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                            End If
                            If Left(sheet.Cells(i, j).Formula.ToString, 1) = "=" And IsFormulaForced = False Then
                                If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" + (i + 1).ToString() + ",Column no : " + (j + 1).ToString() + ", Deductee name: " + Trim(sheet.Cells(i, 4 + NewSectionColno).DisplayText) + " , PAN No : " + Trim(sheet.Cells(i, 2 + NewSectionColno).DisplayText) + " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = MsgBoxResult.No Then
                                    IsFormulaForced = False
                                    Exit For
                                Else
                                    IsFormulaForced = True
                                    sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Deductee Name , Formula is not allowed", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                End If
                            End If

                        Case 6 + NewSectionColno
                            ' A blank payment date is flagged, and a filled one must pass
                            ' IsValidDate. The rate and reason checks later call CDate on this
                            ' cell, and text CDate cannot parse throws there, ending validation in
                            ' the Catch block.
                            If sheet.Cells(i, j).DisplayText = "" Then
                                sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Date on which amount paid / credited", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                            Else

                                If Not IsValidDate(UtilityFunction.DBNullToStr(sheet.Cells(i, j).DisplayText)) Then

                                    sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Date on which amount paid / credited", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                End If
                            End If
                            If Left(sheet.Cells(i, j).Formula.ToString, 1) = "=" And IsFormulaForced = False Then
                                If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" + (i + 1).ToString() + ",Column no : " + (j + 1).ToString() + ", Deductee name: " + Trim(sheet.Cells(i, 4 + NewSectionColno).DisplayText) + " , PAN No : " + Trim(sheet.Cells(i, 2 + NewSectionColno).DisplayText) + " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = MsgBoxResult.No Then
                                    IsFormulaForced = False
                                    Exit For
                                Else
                                    IsFormulaForced = True
                                    sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Date , Formula is not allowed", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                End If

                            End If
                        Case 7 + NewSectionColno
                            ' The financial-year end is built from AccYear + 1 with day 31 and
                            ' month 3. CDate reads such strings using the current culture's date
                            ' order, so the day-first literals in this method assume that order.
                            If sheet.Cells(i, 14 + NewSectionColno).DisplayText <> "" Then
                                nYears = Val(AccYear) + 1
                                dateFinancialYearEnd = "31/03/" & nYears

                            End If
                            ' A blank flag cell is filled only when the tax-deducted date (14 +
                            ' offset) is present. It gets "Y" when that date equals the year end
                            ' and AccYear is before 2010; otherwise it gets "N". From AccYear 2010
                            ' the filled value is therefore always "N". Column 14 is read here
                            ' before its own case may blank it later in the row.
                            If sheet.Cells(i, j).DisplayText = "" Then
                                If sheet.Cells(i, 14 + NewSectionColno).DisplayText <> "" Then
                                    If CDate(UtilityFunction.DBNullToStr(sheet.Cells(i, 14 + NewSectionColno).DisplayText)) = CDate(dateFinancialYearEnd) Then
                                        If AccYear < 2010 Then
                                            sheet.Cells(i, j).Value = "Y"
                                        Else
                                            sheet.Cells(i, j).Value = "N"
                                        End If
                                    Else
                                        sheet.Cells(i, j).Value = "N"
                                    End If
                                End If
                            End If
                        Case 8 + NewSectionColno

                            ' CheckRateAmount handles the rate cell first. The rules below add
                            ' minimum rates that depend on the PAN, section, payment date and the
                            ' reason code in column 19 + offset.
                            CheckRateAmount(i, j)
                            Dim SelectedActionClaim As String = UCase(sheet.Cells(i, 19 + NewSectionColno).DisplayText)
                            Dim DeducteeRate As String = sheet.Cells(i, 8 + NewSectionColno).DisplayText
                            If AccYear > 2009 Then
                                ' From AccYear 2010, placeholder PANs require a minimum rate.
                                ' Under 194O, any payment dated before 01/04/2021 is flagged and
                                ' later ones need at least 1. Under 194Q the rate must be at least
                                ' 5, and every other section needs at least 20. PANNOTAVBL under
                                ' 194C at rate 10 is flagged; at 20 it passes.
                                If PanNo1 = "PANNOTAVBL" Or PanNo1 = "PANINVALID" Or PanNo1 = "PANAPPLIED" Then
                                    If SelectedSection = "194O" Then
                                        If CDate(Trim(sheet.Cells(i, 6 + NewSectionColno).DisplayText.ToString())) < CDate("01/04/2021") Then
                                            sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Rate", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        ElseIf UtilityFunction.DBNullTodouble(sheet.Cells(i, j).DisplayText()) < 1 Then
                                            sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Rate", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        End If
                                    ElseIf SelectedSection = "194Q" Then
                                        If UtilityFunction.DBNullTodouble(sheet.Cells(i, j).DisplayText()) < 5 Then
                                            sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Rate", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        End If
                                    ElseIf UtilityFunction.DBNullTodouble(sheet.Cells(i, j).DisplayText()) < 20 Then
                                        sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                        AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Rate", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If
                                ElseIf AccYear >= 2021 AndAlso
                                       SelectedSection <> "192A" And SelectedSection <> "194B" And SelectedSection <> "194BB" And
                                        SelectedSection <> "194N" And SelectedSection <> "194LBC" And SelectedSection <> "194B" And SelectedSection <> "194BB" And SelectedSection <> "194NF" Then
                                    ' For a real PAN from AccYear 2021, outside the listed
                                    ' sections, GetHigherTDSRate26Q gives the expected higher
                                    ' rate, which is raised to at least 5. A row is flagged only
                                    ' if paid on or after 01/07/2021, with reason "U" and a rate
                                    ' below that figure. A returned 2 becomes 5, so rate 4 with
                                    ' reason U is flagged and rate 5 is not. AndAlso binds looser
                                    ' than And, so the year test guards the whole section list.
                                    Dim highertdsrate As Double = GetHigherTDSRate26Q(sheet.Cells(i, 0).DisplayText.Trim, Val(sheet.Cells(i, j).DisplayText.Trim), Trim(sheet.Cells(i, 6 + NewSectionColno).DisplayText.ToString()))

                                    If highertdsrate < 5 Then highertdsrate = 5
                                    If CDate(UtilityFunction.DBNullToStr(sheet.Cells(i, 6 + NewSectionColno).DisplayText)) >= CDate("01/07/2021") And
                                     SelectedActionClaim.ToUpper() = "U" And Val(sheet.Cells(i, j).DisplayText.Trim) < highertdsrate Then
                                        sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                        AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Higher deduction rate", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If
                                End If
                            End If

                            ' A zero rate is an error when the total tax deducted (13 + offset) is
                            ' positive. That cell still holds the user's typed total at this
                            ' point; it is recalculated later in the row.
                            If Val(sheet.Cells(i, j).DisplayText) = 0 Then
                                If Val(sheet.Cells(i, 13 + NewSectionColno).DisplayText.ToString()) > 0 Then
                                    sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Rate", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                End If
                            End If

                            If Left(sheet.Cells(i, j).Formula.ToString, 1) = "=" And IsFormulaForced = False Then
                                If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" + (i + 1).ToString() + ",Column no : " + (j + 1).ToString() + ", Deductee name: " + Trim(sheet.Cells(i, 4 + NewSectionColno).DisplayText) + " , PAN No : " + Trim(sheet.Cells(i, 2 + NewSectionColno).DisplayText) + " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = MsgBoxResult.No Then
                                    IsFormulaForced = False
                                    Exit For
                                Else
                                    IsFormulaForced = True
                                    sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Rate , Formula is not allowed", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                End If
                            End If


                        Case 10 + NewSectionColno

                            CheckAmount(i, j)
                            row1.Item("TDS") = UtilityFunction.DBNullTodecimal(sheet.Cells(i, j).DisplayText)
                            ' More than two decimals is an error. The test compares the length of
                            ' the cell's Value text with the 1-based position of "." in its
                            ' display text. "12.345" has its dot at 3 and length 6; 6 - 2 = 4 is
                            ' greater than 3, so it is flagged. "12.34" gives 3, which passes.
                            If InStr(sheet.Cells(i, j).DisplayText.ToString(), ".") > 0 Then
                                If Len(sheet.Cells(i, j).Value.ToString()) - 2 > InStr(sheet.Cells(i, j).DisplayText.ToString(), ".") Then
                                    sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                    ' TotalError is raised here and in a few other checks, not on
                                    ' every reported error; most errors are recorded only through
                                    ' AddErrorInList.
                                    TotalError = TotalError + 1
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells(i, 10 + NewSectionColno).Value.ToString(), "Invalid TDS, allowed in only 2 decimal", sheet.Cells(i, 10 + NewSectionColno).GetReferenceA1().ToString(), "0")
                                End If
                            End If

                            If Left(sheet.Cells(i, j).Formula.ToString, 1) = "=" And IsFormulaForced = False Then
                                If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" + (i + 1).ToString() + ",Column no : " + (j + 1).ToString() + ", Deductee name: " + Trim(sheet.Cells(i, 4 + NewSectionColno).DisplayText) + " , PAN No : " + Trim(sheet.Cells(i, 2 + NewSectionColno).DisplayText) + " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = MsgBoxResult.No Then
                                    IsFormulaForced = False
                                    Exit For
                                Else
                                    IsFormulaForced = True
                                    sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid TDS , Formula is not allowed", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                End If
                            End If

                        Case 11 + NewSectionColno
                            CheckAmount(i, j)
                            ' Same two-decimal rule as the TDS column, measured on the display
                            ' text alone; "5.125" is flagged.
                            If InStr(sheet.Cells(i, j).DisplayText.ToString(), ".") > 0 Then
                                If Len(sheet.Cells(i, j).DisplayText.ToString()) - 2 > InStr(sheet.Cells(i, j).DisplayText.ToString(), ".") Then
                                    sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Surcharge", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                End If
                            End If
                            ' Stored after the checks, so a flagged surcharge still reaches DT as
                            ' its numeric value. Education cess in the next case follows the same
                            ' pattern.
                            row1.Item("Surcharge") = UtilityFunction.DBNullTodecimal(sheet.Cells(i, j).DisplayText)
                            If Left(sheet.Cells(i, j).Formula.ToString, 1) = "=" And IsFormulaForced = False Then
                                If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" + (i + 1).ToString() + ",Column no : " + (j + 1).ToString() + ", Deductee name: " + Trim(sheet.Cells(i, 4 + NewSectionColno).DisplayText) + " , PAN No : " + Trim(sheet.Cells(i, 2 + NewSectionColno).DisplayText) + " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = MsgBoxResult.No Then
                                    IsFormulaForced = False
                                    Exit For
                                Else
                                    IsFormulaForced = True
                                    sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Surcharge , Formula is not allowed", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                End If
                            End If
                        Case 12 + NewSectionColno
                            CheckAmount(i, j)
                            If InStr(sheet.Cells(i, j).DisplayText.ToString(), ".") > 0 Then
                                If Len(sheet.Cells(i, j).DisplayText.ToString()) - 2 > InStr(sheet.Cells(i, j).DisplayText.ToString(), ".") Then
                                    sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Education Cess", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                End If
                            End If
                            row1.Item("EducationCess") = UtilityFunction.DBNullTodecimal(sheet.Cells(i, j).DisplayText)
                            If Left(sheet.Cells(i, j).Formula.ToString, 1) = "=" And IsFormulaForced = False Then
                                If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" + (i + 1).ToString() + ",Column no : " + (j + 1).ToString() + ", Deductee name: " + Trim(sheet.Cells(i, 4 + NewSectionColno).DisplayText) + " , PAN No : " + Trim(sheet.Cells(i, 2 + NewSectionColno).DisplayText) + " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = MsgBoxResult.No Then
                                    IsFormulaForced = False
                                    Exit For
                                Else
                                    IsFormulaForced = True
                                    sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Education Cess , Formula is not allowed", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                End If
                            End If
                        Case 13 + NewSectionColno
                            ' The total tax deducted is recalculated as TDS + surcharge + cess
                            ' (10, 11 and 12 + offset) and overwrites whatever the user typed; 900
                            ' + 0 + 36 writes 936. The checks below and the challan case read this
                            ' recalculated value.
                            sheet.Cells(i, j).SetValue(UtilityFunction.DBNullTodecimal(sheet.Cells(i, 10 + NewSectionColno).DisplayText) + UtilityFunction.DBNullTodecimal(sheet.Cells(i, 11 + NewSectionColno).DisplayText) + UtilityFunction.DBNullTodecimal(sheet.Cells(i, 12 + NewSectionColno).DisplayText))

                            ' dlTotalAmountofPayment sums these recalculated totals across rows.
                            ' The payment amounts are summed separately in dlDeducteeTotal.
                            dlTotalAmountofPayment = dlTotalAmountofPayment + Val(sheet.Cells(i, j).DisplayText.ToString())
                            ' Despite its name, TDS here holds the row's rate (8 + offset), not
                            ' the TDS amount column.
                            Dim TDS As Double = Val(sheet.Cells(i, 8 + NewSectionColno).DisplayText)
                            CheckAmount(i, j)
                            checkDedAmtValidation(i, j)
                            ' A zero total with a positive rate and positive expected tax is
                            ' flagged here. The chain below may flag the same cell again.
                            If Val(sheet.Cells(i, j).DisplayText) = 0 And Val(sheet.Cells(i, 8 + NewSectionColno).DisplayText.ToString()) > 0 And TotDeductedAmt > 0 Then
                                sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Total Amount of tax deducted", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                            End If

                            If InStr(sheet.Cells(i, j).DisplayText.ToString(), ".") > 0 Then
                                If Len(sheet.Cells(i, j).Value.ToString()) - 2 > InStr(sheet.Cells(i, j).DisplayText.ToString(), ".") Then
                                    TotalError = TotalError + 1
                                    sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).Value.ToString(), "Invalid Total Amount of tax deducted, allowed only 2 decimal", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                End If
                            End If
                            row1.Item("TotalTaxDeducted") = UtilityFunction.DBNullTodecimal(sheet.Cells(i, j).DisplayText)
                            If Left(sheet.Cells(i, j).Formula.ToString, 1) = "=" And IsFormulaForced = False Then
                                If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" + (i + 1).ToString() + ",Column no : " + (j + 1).ToString() + ", Deductee name: " + Trim(sheet.Cells(i, 4 + NewSectionColno).DisplayText) + " , PAN No : " + Trim(sheet.Cells(i, 2 + NewSectionColno).DisplayText) + " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = MsgBoxResult.No Then
                                    IsFormulaForced = False
                                    Exit For
                                Else
                                    IsFormulaForced = True
                                    sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Total Amount , Formula is not allowed", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                End If
                            End If
                            ' The first matching branch wins. Zero expected tax with a zero total
                            ' is cleared to white. A positive total at zero rate, or a zero total
                            ' at a positive rate, is flagged. Otherwise the total may fall short
                            ' of expected tax only by less than about 2: with expected 999, a
                            ' total of 997.6 rounds to 998, and 998 + 1 is not below 999, so it
                            ' passes. A total of 997 gives 998 < 999 and flags both the TDS and
                            ' total cells.
                            If Val(TotDeductedAmt) = 0 And Math.Round(Val(sheet.Cells(i, j).DisplayText)) = 0 Then
                                sheet.Cells(i, j).FillColor = System.Drawing.Color.White
                            ElseIf Val(TDS) = 0 And Math.Round(Val(sheet.Cells(i, j).DisplayText)) > 0 Then
                                sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Total Amount of tax deducted", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                            ElseIf Val(TDS) > 0 And Val(sheet.Cells(i, j).DisplayText) = 0 Then
                                sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Total Amount of tax deducted", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                            ElseIf Math.Round(Val(sheet.Cells(i, j).DisplayText), 0) + 1 < TotDeductedAmt Then
                                sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                sheet.Cells(i, 10 + NewSectionColno).FillColor = System.Drawing.Color.Red
                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, 10 + NewSectionColno).DisplayText.ToString(), "Invalid TDS", sheet.Cells(i, 10 + NewSectionColno).GetReferenceA1().ToString(), "0")
                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Total Amount of tax deducted", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                            End If
                        Case 14 + NewSectionColno

                            ' Positive TDS with no usable date is flagged. Val reads only leading
                            ' digits, so "15/06/2023" reads as 15 and a blank or text-first value
                            ' reads as 0.
                            If Val(sheet.Cells(i, 10 + NewSectionColno).DisplayText.ToString()) > 0 And Val(sheet.Cells(i, j).DisplayText.ToString) = 0 Then
                                sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                TotalError = TotalError + 1
                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Date on which tax deducted", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                            Else
                                ' Otherwise, a date that reads as 0, or any date on a zero-rate
                                ' row, is cleared, and only a remaining date goes to
                                ' CheckQuarterDate. This clearing matters for the reason-code
                                ' case, whose nil-deduction and rate-table rules test whether this
                                ' cell is blank.
                                If Val(sheet.Cells(i, j).DisplayText.ToString) = 0 Then
                                    sheet.Cells(i, j).SetValue("")
                                ElseIf Val(sheet.Cells(i, 8 + NewSectionColno).DisplayText.ToString) = 0 Then
                                    sheet.Cells(i, j).SetValue("")
                                End If
                                If (sheet.Cells(i, j).DisplayText.ToString() <> "") Then
                                    CheckQuarterDate(i, j)
                                End If

                            End If
                            If Left(sheet.Cells(i, j).Formula.ToString, 1) = "=" And IsFormulaForced = False Then
                                If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" + (i + 1).ToString() + ",Column no : " + (j + 1).ToString() + ", Deductee name: " + Trim(sheet.Cells(i, 4 + NewSectionColno).DisplayText) + " , PAN No : " + Trim(sheet.Cells(i, 2 + NewSectionColno).DisplayText) + " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = MsgBoxResult.No Then
                                    IsFormulaForced = False
                                    Exit For
                                Else
                                    IsFormulaForced = True
                                    sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Date , Formula is not allowed", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                End If
                            End If

                            If sheet.Cells(i, 14 + NewSectionColno).DisplayText.ToString() <> "" Then
                            End If

                        Case 15 + NewSectionColno
                            ' CheckAmount and checkDepositAmtValidation run first, followed by the
                            ' same two-decimal and formula checks as the other amount columns.
                            CheckAmount(i, j)
                            checkDepositAmtValidation(i, j)
                            If InStr(sheet.Cells(i, j).DisplayText.ToString(), ".") > 0 Then
                                If Len(sheet.Cells(i, j).DisplayText.ToString()) - 2 > InStr(sheet.Cells(i, j).DisplayText.ToString(), ".") Then
                                    sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Total tax deposited", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                End If
                            End If
                            If Left(sheet.Cells(i, j).Formula.ToString, 1) = "=" And IsFormulaForced = False Then
                                If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" + (i + 1).ToString() + ",Column no : " + (j + 1).ToString() + ", Deductee name: " + Trim(sheet.Cells(i, 4 + NewSectionColno).DisplayText) + " , PAN No : " + Trim(sheet.Cells(i, 2 + NewSectionColno).DisplayText) + " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = MsgBoxResult.No Then
                                    IsFormulaForced = False
                                    Exit For
                                Else
                                    IsFormulaForced = True
                                    sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Total tax , Formula is not allowed", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                End If
                            End If
                            ' Uses the same comparison as the total-deducted column, applied to
                            ' the deposit, with the rate and expected tax taken at the start of
                            ' the row. Against an expected 999, a deposit of 997 is flagged and
                            ' 998 passes.
                            If Val(TotDeductedAmt) = 0 And Math.Round(Val(sheet.Cells(i, j).DisplayText)) = 0 Then
                                sheet.Cells(i, j).FillColor = System.Drawing.Color.White
                            ElseIf Val(TDSAmount1) = 0 And Math.Round(Val(sheet.Cells(i, j).DisplayText)) > 0 Then
                                sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Total tax deposited", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                            ElseIf Val(TDSAmount1) > 0 And Val(sheet.Cells(i, j).DisplayText) = 0 Then
                                sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Total tax deposited", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                            ElseIf Math.Round(Val(sheet.Cells(i, j).DisplayText)) + 1 < TotDeductedAmt Then
                                sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Total tax deposited", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                            End If

                            ' Reads column 15 + offset explicitly; j equals that index in this
                            ' case.
                            row1.Item("TotalTaxDeposited") = UtilityFunction.DBNullTodecimal(sheet.Cells(i, 15 + NewSectionColno).DisplayText)
                        Case 16 + NewSectionColno

                            ' Bank code validation is done entirely by checkBankCode.
                            checkBankCode(i, j)
                        Case 17 + NewSectionColno
                        Case 18 + NewSectionColno
                            ' SetZeroForNillChallan runs before IsChallanNoAvailable, so the
                            ' availability test sees whatever value the nil-challan handling
                            ' leaves in the cell.
                            SetZeroForNillChallan(i, j)
                            If Not IsChallanNoAvailable(i, j) Then
                                sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Challan Serial No. (as per Challan detail)", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                            End If

                            ' A positive total tax deducted requires a challan serial. Column 13 +
                            ' offset was recalculated earlier in this row, so this test uses TDS +
                            ' surcharge + cess, not the typed total.
                            If Val(sheet.Cells(i, 13 + NewSectionColno).DisplayText) > 0 And UtilityFunction.DBNullToStr(sheet.Cells(i, j).DisplayText) = "" Then
                                sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Challan Serial No. (as per Challan detail)", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                            End If
                            ' A zero serial is also flagged when both the expected tax and the
                            ' rate are positive. This can duplicate the entry above for the same
                            ' cell.
                            If Val(sheet.Cells(i, j).DisplayText) = 0 And TotDeductedAmt > 0 Then
                                If Val(sheet.Cells(i, 8 + NewSectionColno).DisplayText.ToString()) > 0 Then
                                    sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                    AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Challan Serial No. (as per Challan detail)", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                End If
                            End If
                            ' A row with a zero challan serial and a zero rate sets the form-level
                            ' ReturnNilChallan. This method sets it but never clears it, so it
                            ' stays True once any such row is seen.
                            If Val(sheet.Cells(i, 18 + NewSectionColno).DisplayText) = 0 And Val(sheet.Cells(i, 8 + NewSectionColno).DisplayText) = 0 Then
                                ReturnNilChallan = True
                            End If
                            ' DT's ChallanNo gets Val of the cell, so "03" is stored from the
                            ' number 3 and any text after the leading digits is dropped.
                            row1.Item("ChallanNo") = UtilityFunction.DBNullToStr(Val(sheet.Cells(i, j).DisplayText))
                        Case 19 + NewSectionColno
                            Dim ActOpen As String = PanNo1
                            ' ActOpen copies PanNo1 for the checks below. CurrentVal is a
                            ' form-level field, reloaded here as the trimmed, uppercased reason
                            ' code. The certificate and amount cases further right reload it from
                            ' their own cells.
                            CurrentVal = UCase(sheet.Cells(i, 19 + NewSectionColno).DisplayText).ToString.Trim
                            ' From AccYear 2010 the rules depend on section, PAN, rate and dates.
                            ' Before that, only a fixed code list and two section rules apply, in
                            ' the Else branch at the end of this case.
                            If AccYear > 2009 Then
                                ' For 194D after 2016, reason "A" needs a certificate number in
                                ' the next column, while "B" and "Y" are accepted without one.
                                If SelectedSection = "194D" And AccYear > 2016 Then
                                    If CurrentVal <> "" Then
                                        If CurrentVal <> "B" And CurrentVal <> "Y" Then
                                            If CurrentVal = "A" And sheet.Cells(i, 20 + NewSectionColno).DisplayText = "" Then
                                                sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        End If
                                    End If
                                End If
                                ' Nil rows have zero rate, zero challan serial and no tax-deducted
                                ' date. Under 194N they must use reason "N" exactly when paid on
                                ' or after 01/09/2019. "N" before that date is flagged, and from
                                ' that date any other code, blank included, is flagged. A 194N row
                                ' at rate 0 paid 15/10/2019 with a blank reason is flagged.
                                If UtilityFunction.DBNullTodouble(sheet.Cells(i, 8 + NewSectionColno).DisplayText()) = 0 And Val(UtilityFunction.DBNullTodouble(sheet.Cells(i, 18 + NewSectionColno).DisplayText())) = 0 And Trim(sheet.Cells(i, 14 + NewSectionColno).DisplayText.ToString()) = "" Then
                                    If SelectedSection = "194N" Then
                                        If CurrentVal = "N" And CDate(UtilityFunction.DBNullToStr(sheet.Cells(i, 6 + NewSectionColno).DisplayText)) < CDate("01/09/2019") Then
                                            sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        Else
                                            If (CurrentVal = "" Or CurrentVal <> "N") And CDate(UtilityFunction.DBNullToStr(sheet.Cells(i, 6 + NewSectionColno).DisplayText)) >= CDate("01/09/2019") Then
                                                sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        End If
                                    End If
                                End If
                                ' The same nil-row rule applies to 194NF, with reason "M" and the
                                ' cut-off date 01/07/2020.
                                If UtilityFunction.DBNullTodouble(sheet.Cells(i, 8 + NewSectionColno).DisplayText()) = 0 And Val(UtilityFunction.DBNullTodouble(sheet.Cells(i, 18 + NewSectionColno).DisplayText())) = 0 And Trim(sheet.Cells(i, 14 + NewSectionColno).DisplayText.ToString()) = "" Then
                                    If SelectedSection = "194NF" Then
                                        If CurrentVal = "M" And CDate(UtilityFunction.DBNullToStr(sheet.Cells(i, 6 + NewSectionColno).DisplayText)) < CDate("01/07/2020") Then
                                            sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        Else
                                            If (CurrentVal = "" Or CurrentVal <> "M") And CDate(UtilityFunction.DBNullToStr(sheet.Cells(i, 6 + NewSectionColno).DisplayText)) >= CDate("01/07/2020") Then
                                                sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        End If
                                    End If
                                End If
                                ' For placeholder PANs, a rate above 19 with no reason gets "C"
                                ' filled in. CurrentVal still holds the original blank, so the
                                ' filled value is not re-checked. Any non-blank code other than
                                ' "C" is flagged. PANNOTAVBL at rate 20 with a blank reason
                                ' becomes "C"; at rate 5 it stays blank and this branch adds no
                                ' error.
                                If PanNo1 = "PANNOTAVBL" Or PanNo1 = "PANINVALID" Or PanNo1 = "PANAPPLIED" Then
                                    If UtilityFunction.DBNullTodouble(sheet.Cells(i, 8 + NewSectionColno).DisplayText) > 19 Then
                                        If CurrentVal = "" Then
                                            sheet.Cells(i, j).Value = "C"
                                        End If
                                    End If
                                    If CurrentVal <> "" Then
                                        If CurrentVal <> "C" Then
                                            sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        End If
                                    End If
                                Else
                                    ' For a real PAN, 194C at zero rate needs a reason other than
                                    ' "C" or blank.
                                    If UtilityFunction.DBNullTodouble(sheet.Cells(i, 8 + NewSectionColno).DisplayText) = 0 And SelectedSection = "194C" Then
                                        If CurrentVal = "C" Or CurrentVal = "" Then
                                            sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        End If
                                    End If
                                    ' Any non-blank reason outside this list of single-letter
                                    ' codes is flagged, whatever the section.
                                    If CurrentVal <> "" Then
                                        If CurrentVal <> "A" And
                                            CurrentVal <> "B" And
                                            CurrentVal <> "Y" And
                                            CurrentVal <> "T" And
                                            CurrentVal <> "S" And
                                            CurrentVal <> "Z" And
                                            CurrentVal <> "R" And
                                            CurrentVal <> "N" And
                                            CurrentVal <> "O" And
                                            CurrentVal <> "E" And
                                            CurrentVal <> "M" And
                                            CurrentVal <> "D" And
                                            CurrentVal <> "U" And
                                            CurrentVal <> "P" And
                                            CurrentVal <> "Q" Then
                                            sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        End If
                                    End If

                                    ' From AccYear 2020, 194NF with a positive rate must have no
                                    ' reason at all. The chain that follows is first-match-wins
                                    ' and ordered from rate 0 upwards. A 194JA row at rate 0 with
                                    ' a certificate filled skips the first branch and lands in the
                                    ' under-1.5 branch, which only requires some reason.
                                    If AccYear >= 2020 Then
                                        If SelectedSection = "194NF" And Val(TDSAmount1) > 0 Then
                                            If CurrentVal <> "" Then
                                                sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        End If

                                        Dim ActionClaim As String = UCase(sheet.Cells(i, 20 + NewSectionColno).DisplayText)
                                        ' 194JA at rate 0 with no certificate needs one of A, B,
                                        ' E, S, Y, U or P.
                                        If SelectedSection = "194JA" And Val(TDSAmount1) = 0 And ActionClaim = "" Then
                                            If Not ((CurrentVal = "A" Or CurrentVal = "B" Or
                                                                CurrentVal = "E" Or
                                                                CurrentVal = "S" Or
                                                                CurrentVal = "Y" Or
                                                                CurrentVal = "U" Or
                                                                CurrentVal = "P")) Then
                                                sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        ElseIf (SelectedSection = "194LBA-A" Or SelectedSection = "194LBA-B") And Val(TDSAmount1) < 7.5 Then
                                            If Not (CurrentVal = "O" Or
                                                                CurrentVal = "A" Or
                                                                CurrentVal = "E" Or
                                                                CurrentVal = "U") Then
                                                sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        ElseIf SelectedSection = "194JA" And Val(TDSAmount1) < 1.5 Then
                                            If CurrentVal = "" Then
                                                sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        ElseIf SelectedSection = "194JB" And Val(TDSAmount1) = 0 Then
                                            If Not (CurrentVal = "A" Or
                                                                CurrentVal = "B" Or
                                                                CurrentVal = "E" Or
                                                                CurrentVal = "S" Or
                                                                CurrentVal = "Y" Or
                                                                CurrentVal = "U") Then
                                                sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        ElseIf SelectedSection = "194JB" And Val(TDSAmount1) < 7.5 Then
                                            If CurrentVal = "" Then
                                                sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If

                                        ElseIf SelectedSection = "194JB" And Val(TDSAmount1) >= 7.5 And
                                        CDate(UtilityFunction.DBNullToStr(sheet.Cells(i, 6 + NewSectionColno).DisplayText)) >= CDate("14/05/2020") And
                                           CDate(UtilityFunction.DBNullToStr(sheet.Cells(i, 6 + NewSectionColno).DisplayText)) <= CDate("31/03/2021") Then
                                            ' 194JB at 7.5 or more, paid from 14/05/2020 to
                                            ' 31/03/2021 inclusive, accepts only a blank reason or
                                            ' U, A, B or S.
                                            If CurrentVal <> "" And CurrentVal <> "U" And CurrentVal <> "A" And CurrentVal <> "B" And CurrentVal <> "S" Then
                                                sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If

                                        End If

                                    ElseIf AccYear > 2011 Then
                                        If SelectedSection = "194J" Then
                                            If CurrentVal = "S" Or CurrentVal = "Z" Or CurrentVal = "" Then
                                            End If
                                        End If
                                    Else
                                        ' For AccYear 2011 and earlier, 194J with reason "S" is
                                        ' flagged.
                                        If SelectedSection = "194J" Then
                                            If CurrentVal = "S" Then
                                                sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        End If
                                    End If
                                    ' For 194A from AccYear 2018 with a real PAN, a zero rate
                                    ' needs a reason, and it must be R, A, B, D, U, P, Q or Y; an
                                    ' accepted code repaints the cell white. A rate above 0 up to
                                    ' 10 may not use "R". The blank-reason test comes before the
                                    ' code-list test, so a blank is flagged once rather than
                                    ' twice.
                                    If AccYear >= 2018 Then
                                        If SelectedSection = "194A" Then
                                            If ActOpen = "PANNOTAVBL" Or ActOpen = "PANINVALID" Or ActOpen = "PANAPPLIED" Then
                                                If UtilityFunction.DBNullTodouble(sheet.Cells(i, 8 + NewSectionColno).DisplayText) < 20 Then
                                                    sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                                    AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                End If
                                            ElseIf UtilityFunction.DBNullTodouble(sheet.Cells(i, 8 + NewSectionColno).DisplayText) = 0 And CurrentVal = "" Then
                                                sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            ElseIf UtilityFunction.DBNullTodouble(sheet.Cells(i, 8 + NewSectionColno).DisplayText) = 0 Then
                                                If CurrentVal = "R" Or CurrentVal = "A" Or CurrentVal = "B" Or CurrentVal = "D" Or
                                                            CurrentVal = "U" Or
                                                            CurrentVal = "P" Or
                                                            CurrentVal = "Q" Or
                                                            CurrentVal = "Y" Then
                                                    sheet.Cells(i, j).FillColor = System.Drawing.Color.White
                                                Else
                                                    sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                                    AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                End If
                                            ElseIf UtilityFunction.DBNullTodouble(sheet.Cells(i, 8 + NewSectionColno).DisplayText) > 0 And UtilityFunction.DBNullTodouble(sheet.Cells(i, 8 + NewSectionColno).DisplayText) <= 10 Then
                                                If CurrentVal = "R" Then
                                                    sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                                    AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                End If
                                            End If
                                        End If
                                    Else
                                        ' Before AccYear 2018, 194A at zero rate may not use R, D
                                        ' or E, and above 0 up to 10 may not use R.
                                        If AccYear < 2018 Then
                                            If SelectedSection = "194A" Then
                                                If UtilityFunction.DBNullTodouble(sheet.Cells(i, 8 + NewSectionColno).DisplayText) = 0 Then
                                                    If CurrentVal = "R" Or CurrentVal = "D" Or CurrentVal = "E" Then
                                                        sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                                        AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                    End If
                                                ElseIf UtilityFunction.DBNullTodouble(sheet.Cells(i, 8 + NewSectionColno).DisplayText) > 0 And UtilityFunction.DBNullTodouble(sheet.Cells(i, 8 + NewSectionColno).DisplayText) <= 10 Then
                                                    If CurrentVal = "R" Then
                                                        sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                                        AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If


                                    ' For 194J, 194JA and 194JB from AccYear 2017 with a blank
                                    ' reason, the rate must be accepted by the rate table for the
                                    ' payment date. This applies to a rate of exactly 2 only when
                                    ' AccYear is before 2020, and to any rate strictly between 2
                                    ' and 10. Payments from 14/05/2020 up to 31/03/2021 use
                                    ' CheckNewTDSRate26Q; all others use
                                    ' CheckNewTDSRate26QBefore14May20. 194J at rate 5, paid
                                    ' 01/06/2019, goes to the second.
                                    If AccYear >= 2017 Then
                                        If SelectedSection = "194J" OrElse SelectedSection = "194JA" OrElse SelectedSection = "194JB" Then
                                            'Lower / Nil TDS Amendment
                                            If ActOpen = "PANNOTAVBL" Or ActOpen = "PANINVALID" Or ActOpen = "PANAPPLIED" Then
                                                If UtilityFunction.DBNullTodouble(sheet.Cells(i, 8 + NewSectionColno).DisplayText) < 20 Then
                                                    sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                                    AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                End If
                                            ElseIf UtilityFunction.DBNullTodouble(sheet.Cells(i, 8 + NewSectionColno).DisplayText) = 2 And CurrentVal = "" Then
                                                If AccYear < 2020 Then
                                                    If CDate(UtilityFunction.DBNullToStr(sheet.Cells(i, 6 + NewSectionColno).DisplayText)) >= CDate("14/05/2020") And CDate(UtilityFunction.DBNullToStr(sheet.Cells(i, 6 + NewSectionColno).DisplayText)) < CDate("01/04/2021") Then
                                                        If Not CheckNewTDSRate26Q(sheet.Cells(i, 0).DisplayText.ToString, sheet.Cells(i, 8 + NewSectionColno).DisplayText.ToString) AndAlso CurrentVal = "" Then
                                                            sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                                            AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                        End If
                                                    Else
                                                        If Not CheckNewTDSRate26QBefore14May20(sheet.Cells(i, 0).DisplayText.ToString, sheet.Cells(i, 8 + NewSectionColno).DisplayText.ToString) AndAlso CurrentVal = "" Then
                                                            sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                                            AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                        End If
                                                    End If

                                                End If
                                                'Higher Amendment
                                            ElseIf UtilityFunction.DBNullTodouble(sheet.Cells(i, 8 + NewSectionColno).DisplayText) > 2 And UtilityFunction.DBNullTodouble(sheet.Cells(i, 8 + NewSectionColno).DisplayText) < 10 And CurrentVal = "" Then
                                                If CDate(UtilityFunction.DBNullToStr(sheet.Cells(i, 6 + NewSectionColno).DisplayText)) >= CDate("14/05/2020") And CDate(UtilityFunction.DBNullToStr(sheet.Cells(i, 6 + NewSectionColno).DisplayText)) < CDate("01/04/2021") Then
                                                    If Not CheckNewTDSRate26Q(sheet.Cells(i, 0).DisplayText.ToString, sheet.Cells(i, 8 + NewSectionColno).DisplayText.ToString) AndAlso CurrentVal = "" Then
                                                        sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                                        AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                    End If
                                                Else
                                                    If Not CheckNewTDSRate26QBefore14May20(sheet.Cells(i, 0).DisplayText.ToString, sheet.Cells(i, 8 + NewSectionColno).DisplayText.ToString) AndAlso CurrentVal = "" Then
                                                        sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                                        AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If

                                    ' For a real PAN, 194F does not accept reason "Y".
                                    If CurrentVal = "Y" And SelectedSection = "194F" Then
                                        sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                        AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If

                                    If AccYear > 2012 Then
                                        If SelectedSection <> "" And SelectedSection <> "194J" Then

                                            If CurrentVal = "Z" Or CurrentVal = "" Then
                                            End If
                                        End If
                                    ElseIf SelectedSection <> "" And CurrentVal = "Z" Then
                                        ' For AccYear 2012 and earlier, reason "Z" with any
                                        ' section paints the cell and adds to TotalError; no list
                                        ' entry is added for it.
                                        sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                        TotalError = TotalError + 1

                                    End If
                                End If
                                ' From AccYear 2013, reason "A" is allowed only for the listed
                                ' sections. Any other section with "A" is flagged and counted in
                                ' TotalError: 194C with A passes, 194B with A is flagged.
                                If AccYear > 2012 Then
                                    If CurrentVal = "A" Then
                                        If SelectedSection <> "193" And SelectedSection <> "194NF" And SelectedSection <> "194N-F" And SelectedSection <> "194" And SelectedSection <> "194O" And SelectedSection <> "194A" And SelectedSection <> "194C" And SelectedSection <> "194D" _
                                               And SelectedSection <> "194G" And SelectedSection <> "194H" And SelectedSection <> "194IA" And SelectedSection <> "194IB" _
                                           And SelectedSection <> "194JA" And SelectedSection <> "194JB" And SelectedSection <> "194J" And SelectedSection <> "194LA" And SelectedSection <> "194N" And SelectedSection <> "194K" _
                                           And SelectedSection <> "194LBA-A" And SelectedSection <> "194LBA-B" And SelectedSection <> "194LBA" And SelectedSection <> "194Q" Then
                                            TotalError = TotalError + 1

                                            sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        End If
                                    End If
                                End If

                                'takes all section system wide for lower and higher deduction except those which are listed below
                                If sheet.Cells(i, 14 + NewSectionColno).DisplayText.ToString() <> "" Then
                                    ' When a tax-deducted date exists, a blank reason is allowed
                                    ' only if the rate table for that date accepts the section and
                                    ' rate. Dates from 01/10/2024 use
                                    ' CheckNewTDSRate26QAfter01October24, dates from 14/05/2020 up
                                    ' to 31/03/2021 use CheckNewTDSRate26Q, and all other dates
                                    ' use CheckNewTDSRate26QBefore14May20. 194JA, 194JB and 194NF
                                    ' skip this. Zero-rate rows had the date cleared earlier in
                                    ' the row, so they skip it too.
                                    If SelectedSection <> "194JA" And SelectedSection <> "194JB" And SelectedSection <> "194NF" Then
                                        If CDate(UtilityFunction.DBNullToStr(sheet.Cells(i, 14 + NewSectionColno).DisplayText)) >= CDate("01/10/2024") Then
                                            If Not CheckNewTDSRate26QAfter01October24(sheet.Cells(i, 0).DisplayText.ToString.Trim, sheet.Cells(i, 8 + NewSectionColno).DisplayText.ToString.Trim) AndAlso CurrentVal = "" Then
                                                ' The list entry names the reason cell, but the red
                                                ' paint goes on the payment-date cell here and on
                                                ' the rate cell in the other two branches.
                                                sheet.Cells(i, 6 + NewSectionColno).FillColor = System.Drawing.Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        ElseIf (CDate(UtilityFunction.DBNullToStr(sheet.Cells(i, 14 + NewSectionColno).DisplayText)) >= CDate("14/05/2020") And CDate(UtilityFunction.DBNullToStr(sheet.Cells(i, 14 + NewSectionColno).DisplayText)) < CDate("01/04/2021")) Then
                                            If Not CheckNewTDSRate26Q(sheet.Cells(i, 0).DisplayText.ToString, sheet.Cells(i, 8 + NewSectionColno).DisplayText.ToString) AndAlso CurrentVal = "" Then
                                                sheet.Cells(i, 8 + NewSectionColno).FillColor = System.Drawing.Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        Else
                                            If Not CheckNewTDSRate26QBefore14May20(sheet.Cells(i, 0).DisplayText.ToString, sheet.Cells(i, 8 + NewSectionColno).DisplayText.ToString) AndAlso CurrentVal = "" Then
                                                sheet.Cells(i, 8 + NewSectionColno).FillColor = System.Drawing.Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        End If
                                    End If
                                End If
                            Else
                                ' Before AccYear 2010, only A, B, C, T, E, O, D and P are
                                ' accepted, 194J may not use S, and no section may use Z.
                                If CurrentVal <> "" Then
                                    If CurrentVal <> "A" And
                                    CurrentVal <> "B" And
                                    CurrentVal <> "C" And
                                    CurrentVal <> "T" And
                                    CurrentVal <> "E" And
                                    CurrentVal <> "O" And
                                    CurrentVal <> "D" And
                                    CurrentVal <> "P" Then
                                        sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                        AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If
                                End If
                                If SelectedSection = "194J" Then
                                    If CurrentVal = "S" Then
                                        sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                        AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If
                                End If
                                If SelectedSection <> "" Then
                                    If CurrentVal = "Z" Then
                                        sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                        AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Reason for Lower / Higher Deduction", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If

                                End If
                            End If

                        Case 20 + NewSectionColno, 21 + NewSectionColno, 22 + NewSectionColno, 23 + NewSectionColno, 24 + NewSectionColno, 25 + NewSectionColno, 26 + NewSectionColno, 27 + NewSectionColno, 28 + NewSectionColno, 29 + NewSectionColno
                            ' Columns from 20 + offset onward start from a white fill, so a cell
                            ' corrected since the last run loses its red before it is checked
                            ' again.
                            sheet.Cells(i, j).FillColor = System.Drawing.Color.White
                            Dim DeducteeRate As String = sheet.Cells(i, 8 + NewSectionColno).DisplayText
                            ' DeducteeRate and CollectionSec hold the row's rate and raw reason
                            ' text. CollectionSec is not uppercased, so a lowercase "e" does not
                            ' match "E" in the tests below.
                            Dim CollectionSec As String = sheet.Cells(i, 19 + NewSectionColno).DisplayText

                            Select Case j
                                Case 20 + NewSectionColno
                                    CurrentVal = ""
                                    ' CurrentVal now holds this cell's uppercased certificate
                                    ' number, replacing the reason code loaded by the previous
                                    ' case.
                                    CurrentVal = UCase(sheet.Cells(i, j).DisplayText)
                                    If i = 98 Then
                                        dateFinancialYearEnd = ""
                                    End If
                                    ' From AccYear 2020, 194JA below 1.5 needs a certificate
                                    ' unless the reason is E or S, and 194JB below 7.5 needs one
                                    ' unless the reason is E, S or Y.
                                    If AccYear >= 2020 Then
                                        If SelectedSection = "194JA" And Val(DeducteeRate) < 1.5 And CollectionSec <> "E" And CollectionSec <> "S" Then
                                            If CurrentVal = "" Then
                                                sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Certificate Number", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        ElseIf SelectedSection = "194JB" And Val(DeducteeRate) < 7.5 And CollectionSec <> "E" And CollectionSec <> "S" And CollectionSec <> "Y" Then
                                            If CurrentVal = "" Then
                                                sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Certificate Number", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        End If

                                    End If
                                    ' For sections other than 194JA, 194JB and 194, reason A
                                    ' always needs a certificate. Reason B, outside 194J and with
                                    ' a tax-deducted date on or after 01/10/2015, needs exactly 10
                                    ' characters starting with G or H in either case. "G000000001"
                                    ' passes and "G00001" fails. AndAlso stops before CDate when
                                    ' the date cell is blank, so a blank date cannot throw here.
                                    If SelectedSection <> "194JA" And SelectedSection <> "194JB" And SelectedSection <> "194" Then
                                        If UCase(sheet.Cells(i, 19 + NewSectionColno).DisplayText) = "A" Then
                                            If sheet.Cells(i, j).DisplayText = "" Then
                                                sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                                AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Certificate Number", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                            End If
                                        ElseIf UCase(sheet.Cells(i, 19 + NewSectionColno).DisplayText) = "B" And
                                        sheet.Cells(i, 0).DisplayText.Trim().ToUpper() <> "194J" AndAlso
                                        sheet.Cells(i, 14 + NewSectionColno).DisplayText <> "" AndAlso CDate(sheet.Cells(i, 14 + NewSectionColno).DisplayText) >= CDate("01/10/2015") AndAlso
                                            Not ((Left(UCase(sheet.Cells(i, j).DisplayText), 1) = "G" Or Left(UCase(UtilityFunction.DBNullToStr(sheet.Cells(i, j).DisplayText)), 1) = "H") And Len(UtilityFunction.DBNullToStr(sheet.Cells(i, j).DisplayText)) = 10) Then
                                            TotalError = TotalError + 1
                                            sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                            ' The format reminder is a modal box shown once per
                                            ' failing row, so many bad rows produce many dialogs
                                            ' in one run.
                                            MsgBox("Certificate No. of Form 15G/15H (Format -Alphabet G or H & 9 digits. e.g. for " & vbCrLf & "15G : G000000001 & for 15H : H000000001)" & vbCrLf & "(Leave blank till allotted by Income Tax Dept)")
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Certificate Number", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")

                                        End If
                                    End If
                                Case 21 + NewSectionColno
                                    ' Column 21 + offset may be filled only for 194N, and then it
                                    ' must equal the payment amount both as displayed text and as
                                    ' a number. Values that are numerically equal but displayed
                                    ' differently still add an entry. Column 0 already holds the
                                    ' normalised section from case 0, so these raw comparisons
                                    ' behave like SelectedSection ones.
                                    If sheet.Cells(i, j).DisplayText <> "" And sheet.Cells(i, 0).DisplayText <> "194N" Then
                                        sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                        AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Amount", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If
                                    If sheet.Cells(i, j).DisplayText <> "" And sheet.Cells(i, 0).DisplayText = "194N" Then
                                        If UtilityFunction.DBNullToStr(sheet.Cells(i, j).DisplayText) <> UtilityFunction.DBNullToStr(sheet.Cells(i, 5 + NewSectionColno).DisplayText) Then
                                            sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Amount of cash withdrawal in excess of Rs. 1 crore should be same to amount of payment/ credit", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        End If
                                    End If
                                    If sheet.Cells(i, j).DisplayText <> "" And sheet.Cells(i, 0).DisplayText = "194N" Then
                                        If UtilityFunction.DBNullTodouble(sheet.Cells(i, j).DisplayText) <> UtilityFunction.DBNullTodouble(sheet.Cells(i, 5 + NewSectionColno).DisplayText) Then
                                            sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Amount of cash withdrawal in excess of 1 crore should be same to amount of payment/ credit", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        End If
                                    End If
                                Case 22 + NewSectionColno
                                    ' CurrentVal is reloaded with the reason code so the rate rule
                                    ' below can exempt reason "M".
                                    CurrentVal = UCase(sheet.Cells(i, 19 + NewSectionColno).DisplayText)
                                    ' Columns 22 and 23 (plus offset) are two amount bands used
                                    ' only by 194NF, and any value in them under another section
                                    ' is flagged. For 194NF exactly one band must be filled. Both
                                    ' filled or both blank is flagged, and the both-blank case is
                                    ' reported once from each column.
                                    If sheet.Cells(i, j).DisplayText <> "" And sheet.Cells(i, 0).DisplayText <> "194NF" Then
                                        sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                        AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Amount", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")

                                    End If

                                    'Amount check
                                    If (sheet.Cells(i, 22 + NewSectionColno).DisplayText <> "" And sheet.Cells(i, 23 + NewSectionColno).DisplayText <> "") And sheet.Cells(i, 0).DisplayText = "194NF" Then
                                        sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                        AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Amount , Please fill amount either in column (W) or (X) for respective section", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    ElseIf Not (sheet.Cells(i, 22 + NewSectionColno).DisplayText = "" And sheet.Cells(i, 23 + NewSectionColno).DisplayText <> "" And sheet.Cells(i, 0).DisplayText = "194NF") AndAlso
                                        Not (sheet.Cells(i, 22 + NewSectionColno).DisplayText <> "" And sheet.Cells(i, 23 + NewSectionColno).DisplayText = "" And sheet.Cells(i, 0).DisplayText = "194NF") AndAlso
                                        (sheet.Cells(i, j).DisplayText = "" And sheet.Cells(i, 0).DisplayText = "194NF") Then
                                        sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                        AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Amount can't be blank, Please fill amount either in column (W) or (X) for respective section", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If

                                    ' A value in the first band requires a rate of at least 1.5
                                    ' unless the reason is "M". When this band alone is filled, it
                                    ' must equal the payment amount.
                                    If sheet.Cells(i, 22 + NewSectionColno).DisplayText <> "" And Val(UtilityFunction.DBNullTodouble(sheet.Cells(i, 8 + NewSectionColno).DisplayText)) < 1.5 And sheet.Cells(i, 0).DisplayText = "194NF" And CurrentVal <> "M" Then
                                        sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                        AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Rate", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If

                                    If sheet.Cells(i, 22 + NewSectionColno).DisplayText <> "" And sheet.Cells(i, 23 + NewSectionColno).DisplayText = "" And sheet.Cells(i, 0).DisplayText = "194NF" Then
                                        If UtilityFunction.DBNullTodouble(sheet.Cells(i, j).DisplayText) <> UtilityFunction.DBNullTodouble(sheet.Cells(i, 5 + NewSectionColno).DisplayText) Then
                                            sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Amount of cash withdrawal between 20 lakh upto 1 crore should be same to amount of payment/ credit", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        End If

                                    End If

                                Case 23 + NewSectionColno
                                    CurrentVal = UCase(sheet.Cells(i, 19 + NewSectionColno).DisplayText)
                                    If sheet.Cells(i, j).DisplayText <> "" And sheet.Cells(i, 0).DisplayText <> "194NF" Then
                                        sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                        AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Amount", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If

                                    'Amount check
                                    If (sheet.Cells(i, 22 + NewSectionColno).DisplayText <> "" And sheet.Cells(i, 23 + NewSectionColno).DisplayText <> "") And sheet.Cells(i, 0).DisplayText = "194NF" Then
                                        sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                        AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Amount , Please fill amount either in column (W) or (X) for respective section", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    ElseIf Not (sheet.Cells(i, 22 + NewSectionColno).DisplayText = "" And sheet.Cells(i, 23 + NewSectionColno).DisplayText <> "" And sheet.Cells(i, 0).DisplayText = "194NF") AndAlso
                                        Not (sheet.Cells(i, 22 + NewSectionColno).DisplayText <> "" And sheet.Cells(i, 23 + NewSectionColno).DisplayText = "" And sheet.Cells(i, 0).DisplayText = "194NF") AndAlso
                                        (sheet.Cells(i, j).DisplayText = "" And sheet.Cells(i, 0).DisplayText = "194NF") Then
                                        sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                        AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Amount can't be blank, Please fill amount either in column (W) or (X) for respective section", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If


                                    ' The second band requires a rate of at least 3.75 unless the
                                    ' reason is "M", and when it alone is filled it must equal the
                                    ' payment amount. A rate of 2 with a blank reason is flagged
                                    ' here, though it would pass the first band's 1.5 limit.
                                    If sheet.Cells(i, 23 + NewSectionColno).DisplayText <> "" And Val(sheet.Cells(i, 8 + NewSectionColno).DisplayText) < 3.75 And sheet.Cells(i, 0).DisplayText = "194NF" And CurrentVal <> "M" Then
                                        sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                        AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Invalid Rate", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                    End If
                                    If sheet.Cells(i, j).DisplayText <> "" And sheet.Cells(i, 22 + NewSectionColno).DisplayText = "" And sheet.Cells(i, 0).DisplayText = "194NF" Then
                                        If UtilityFunction.DBNullTodouble(sheet.Cells(i, j).DisplayText) <> UtilityFunction.DBNullTodouble(sheet.Cells(i, 5 + NewSectionColno).DisplayText) Then
                                            sheet.Cells(i, j).FillColor = System.Drawing.Color.Red
                                            AddErrorInList(strSheetname, i + 1, sheet.Cells(i, j).DisplayText.ToString(), "Amount of cash withdrawa in excess of  1 crore should be same to amount of payment/ credit", sheet.Cells(i, j).GetReferenceA1().ToString(), "0")
                                        End If
                                    End If
                            End Select
                    End Select
                Next
                ' The row is counted and its DataRow added even if the column loop ended early or
                ' the row had errors.
                iDeducteeInfo = iDeducteeInfo + 1
                DT.Rows.Add(row1)

            Next
            ' AcceptChanges marks the rows just added as unchanged, so DT's row states no longer
            ' show them as added.
            If q > 0 Then
                DT.AcceptChanges()
            End If
            ' Row q + 1 lies just past the loop bound, the first-pass count plus 100. A zero or
            ' blank value in its total-deducted or total-deposited cell is replaced with an empty
            ' value.
            If Val(Trim(sheet.Cells(q + 1, 13 + NewSectionColno).DisplayText.ToString())) = 0 Then
                sheet.Cells(q + 1, 13 + NewSectionColno).SetValue("")
            End If
            If Val(Trim(sheet.Cells(q + 1, 15 + NewSectionColno).DisplayText.ToString())) = 0 Then
                sheet.Cells(q + 1, 15 + NewSectionColno).SetValue("")
            End If
            ' A single deductee in row index 2 leaves the loop's count at 0. It is raised to 1
            ' only when that row has a section, a name and a PAN.
            If dlTotalNoDeductee = 0 Then
                If Trim(sheet.Cells(2, 0).DisplayText.ToString()) <> "" And Trim(sheet.Cells(2, 4 + NewSectionColno).DisplayText.ToString()) <> "" And Trim(sheet.Cells(2, 2 + NewSectionColno).DisplayText.ToString()) <> "" Then
                    dlTotalNoDeductee = 1
                End If
            End If

            CreateLog("ValidateDeductee Checking.. End", "Excel 26Q", "ValidateDeductee")
            ' Closes the update bracket. updateBegun is cleared so the Catch block cannot close it
            ' a second time.
            workbook.EndUpdate()
            updateBegun = False


            ' The two collections around WaitForPendingFinalizers let objects released by
            ' finalizers be reclaimed in the second pass, trimming memory after a large scan.
            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.Collect()
            Return
        Catch ex As Exception
            ' Any exception, including CDate or CBool failing on bad text, ends the whole
            ' validation at the current cell. The wait status is closed, the update bracket is
            ' closed if open, and the message gives the 1-based row and column with the row's name
            ' and PAN.
            CreateLog(ex, Me.Name, "ValidateDeductee26Q")
            FinishWaiting()
            If updateBegun Then
                updateBegun = False
                workbook.EndUpdate()
            End If
            MsgBox("Error in Deductee Details - Row No:" + (i + 1).ToString + ",Column no : " + (j + 1).ToString + ", Deductee name: " + Trim(sheet.Cells(i, 4 + NewSectionColno).DisplayText) + " , PAN No : " + Trim(sheet.Cells(i, 2 + NewSectionColno).DisplayText) + "  , Error Type : " + ex.Message)
        End Try


    End Sub

End Class
