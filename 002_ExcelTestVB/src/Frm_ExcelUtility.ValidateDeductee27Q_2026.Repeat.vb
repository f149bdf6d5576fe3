Imports DevExpress.Spreadsheet
Imports DevExpress.Spreadsheet.Formulas
Imports System.Math
Imports System.Convert
Imports System.Data.SqlClient
Imports RegistrationCommn
Imports System.Security.Cryptography
Imports System.IO
Imports DevExpress.Office.Utils
Imports unvell.ReoGrid
Partial Public Class Frm_ExcelUtility
    Inherits Form


    ''' <summary>
    ''' Validates every row of the "Deductee Details" sheet for the 27Q return. It first counts rows
    ''' down to the first blank one and enforces a deductee-count limit. It then recomputes the tax
    ''' totals and walks columns 0 to 44 of each row, colouring bad cells red and logging each
    ''' problem through AddErrorInList. Per-row tax values go into DT and running totals into
    ''' form-level fields. Several column checks read values that an earlier column of the same row
    ''' set (strRemark, strTDSCal, CurrentVal), so the ascending column order matters.
    ''' </summary>
    Private Sub ValidateDeductee27Q_2026()
        '---------------------------Verification of Deductee Details-------------------------------

        tmpExptDeducteeSrNo = 0
        ' Holds the joined address columns 27 to 32 of the current row. It is built only in the
        ' column 24 branch and read later by columns 33, 36, 37 and 38 of the same row, so those
        ' checks depend on column 24 having filled it first.
        Dim strRemark As String = ""
        ' Holds the nature-of-remittance text from column 24. Each column branch that uses it
        ' reloads it from column 24 before comparing.
        Dim strTmpTods As String = ""
        ' Holds the last-day-of-March text built in the column 9 branch. It stays empty when
        ' column 16 (date tax deducted) is blank, and that empty value switches off the
        ' default-filling step for column 9.
        Dim strNildeclare As String = ""
        Dim dlFromDate As Double = 0
        Dim iRow As Integer = 0
        Dim iCol As Integer = 0
        ' Holds the PAN column (4) text. It is set in the column 21 and column 24 branches and
        ' read by columns 33, 36, 37 and 38 to detect the three PAN placeholder values.
        Dim strTDSCal As String = ""

        ' Cleared at the top of every column iteration, so each cell that holds a formula raises
        ' its own prompt and error entry.
        Dim IsFormulaMessage As Boolean
        ' Records that BeginUpdate has been called without a matching EndUpdate. The Finally block
        ' relies on it to close the batch after Exit Sub, the early "Delete This Row" branch or an
        ' exception, but not a second time after the normal EndUpdate.
        Dim IsUpdateStarted As Boolean = False
        Try

            ' Resets the form-level totals for this run: the error count, the sum of column 7
            ' amounts (dlDeducteeTotal), the sum of column 15 totals (dlTotalAmountofPayment) and
            ' the processed-row counter shown in the progress text.
            TotalError = 0
            dlDeducteeTotal = 0
            dlTotalAmountofPayment = 0
            iDeducteeInfo = 0


            ' Worksheets are looked up by name, so a workbook without a sheet of this exact name
            ' throws here and ends in the Catch block.
            sheet = workbook.Worksheets("Deductee Details")

            ' Batches the many fill-colour and value changes made below into one update. It is
            ' closed at the normal EndUpdate near the end or, on any early exit, in Finally.
            workbook.BeginUpdate()
            IsUpdateStarted = True

            sheetChallan = workbook.Worksheets("Challan Details")
            Dim dataRangeChallan As DevExpress.Spreadsheet.Range = sheetChallan.GetDataRange()
            ' Adds a margin of 100 rows past the used range as the upper bound. In practice the
            ' loop below stops earlier, at the first blank cell in column A.
            Dim iRowNoofChallan As Integer = dataRangeChallan.BottomRowIndex + 100
            ChallanNoList = New Dictionary(Of String, Integer)
            ' Reads challan serials from zero-based row 3 (sheet row 4) down to the first blank
            ' column A. The key is the row index, converted to text by implicit conversion, and
            ' the value is the Val of the serial text. A fresh dictionary is built on each run and
            ' row indexes are unique, so Add cannot collide. For example, serials in rows 3, 4 and
            ' 5 give the keys "3", "4" and "5".
            For i As Integer = 3 To iRowNoofChallan
                If sheetChallan.Cells(i, 0).DisplayText = "" Then
                    Exit For
                Else
                    ChallanNoList.Add(i, Val(sheetChallan.Cells(i, 0).DisplayText))
                End If
            Next

            Dim rangeDeductee As DevExpress.Spreadsheet.Range = sheet.GetDataRange()
            Dim iRowNoofDeductee As Integer = 0
            Dim rowCount As Integer = rangeDeductee.BottomRowIndex
            ' Counts deductee rows from zero-based row 2 until a row is blank in both column A
            ' (section) and column G (name). For example, if rows 2, 3 and 4 are filled and row 5
            ' is blank in both columns, the count is 3 and row 5 receives the end marker.
            For iRow = 2 To rowCount

                If Trim(sheet.Cells(iRow, 0).DisplayText.ToString) = "" And Trim(sheet.Cells(iRow, 6).DisplayText.ToString) = "" Then
                    ' Writes a cyan "End of Data" marker into column B of the first blank row. The
                    ' cleanup after the row loop later blanks zero totals on this same row.
                    sheet.Cells(iRow, 1).SetValue("End of Data")
                    sheet.Cells(iRow, 1).FillColor = Color.Cyan
                    Exit For
                End If
                iRowNoofDeductee += 1
            Next

            ' dlTotalNoDeductee keeps the plain count of filled rows. iRowNoofDeductee is adjusted
            ' further below to serve as the loop bound.
            dlTotalNoDeductee = iRowNoofDeductee

            TotalDeducteeCount = dlTotalNoDeductee
            ' The subscription check runs only for more than 50,000 rows, but the run is blocked
            ' only above 100,000. For example, 75,000 rows without premium status still continue,
            ' while 120,000 rows show the message and leave the Sub; Finally still calls
            ' EndUpdate.
            If TotalDeducteeCount > 50000 Then
                Dim IsPremiums As Boolean = False
                ' Reads the first line of a settings file beside the executable and converts it to
                ' Boolean by implicit conversion. Text that does not convert throws, and the Catch
                ' block reports it.
                If File.Exists(Application.StartupPath & "\Settings\FilePrem.enc") Then
                    Dim objReader As StreamReader
                    objReader = New System.IO.StreamReader(Application.StartupPath & "\Settings\FilePrem.enc")
                    IsPremiums = objReader.ReadLine
                    objReader.Close()
                End If

                If IsPremiums = False Then
                    ' Asks the registration module only when the local file did not already grant
                    ' premium status. It passes the assessee label, the last character of nQuarter
                    ' (for example "Q3" gives "3"), the form name and the row count, and the
                    ' returned Boolean becomes the premium flag.
                    IsPremiums = mdlregistrationcheck.PostDeducteeDetails(lblAssessName.Text, Strings.Right(nQuarter, 1), FormName, TotalDeducteeCount)
                End If

                ' Stores the outcome in a form-level field so that other code in the form can read
                ' it after validation.
                IsPremiumClient = IsPremiums
                If IsPremiums = False Then
                    If TotalDeducteeCount > 100000 Then
                        MessageBox.Show("Total Deductee is more then 1,00,000 Premium subscription is required. Please Contact to your Vendor.", "Web-e-TDS")
                        Exit Sub
                    End If
                End If

            End If

            ' Turns the count into the last zero-based row index to validate. With a count of 3
            ' this gives 4, so the loop covers rows 2, 3 and 4. After this step the value is
            ' always at least 1, so the table setup below always runs.
            iRowNoofDeductee = iRowNoofDeductee + 1

            ' Reset to False on every run; nothing in this method sets it back to True.
            IsDeducteeExcess1Lakh = False
            ' Layout guard: if column B of zero-based row 3 is blank while row 4 has a value, the
            ' row is labelled "Delete This Row" and cells B to F are filled red. In that case no
            ' row is validated and no final message is shown.
            If Trim(sheet.Cells(3, 1).DisplayText.ToString) = "" And Trim(sheet.Cells(4, 1).DisplayText.ToString) <> "" Then
                sheet.Cells(3, 1).Value = "Delete This Row"
                For i As Integer = 1 To 5
                    sheet.Cells(3, i).FillColor = Color.Red
                Next

            Else

                ' The start and end log entries bracket only the real validation path, not the
                ' "Delete This Row" branch.
                CreateLog("ValidateDeductee Checking.. start", "Excel 27Q", "ValidateDeductee")


                If iRowNoofDeductee > 0 Then

                    ' DT receives one row per processed deductee, holding TDS, surcharge, cess,
                    ' total deducted, total deposited and challan number. The NoOfDeductee,
                    ' InterestAmount and OtherAmount columns are never assigned in this method, so
                    ' they stay DBNull.
                    DT = New Data.DataTable
                    DT.Columns.Add("NoOfDeductee", GetType(Integer))
                    DT.Columns.Add("ChallanNo", GetType(String))
                    DT.Columns.Add("TDS", GetType(Decimal))
                    DT.Columns.Add("Surcharge", GetType(Decimal))
                    DT.Columns.Add("EducationCess", GetType(Decimal))
                    DT.Columns.Add("InterestAmount", GetType(Decimal))
                    DT.Columns.Add("OtherAmount", GetType(Decimal))
                    DT.Columns.Add("TotalTaxDeducted", GetType(Decimal))
                    DT.Columns.Add("TotalTaxDeposited", GetType(Decimal))

                    ' Uses helper column AX with a relative formula, so each row sums its own M, N
                    ' and O (TDS, surcharge, cess). The results are pasted as values into P (total
                    ' deducted) and R (total deposited), and then AX is cleared. With
                    ' iRowNoofDeductee 4 the range is AX4:AX6, which is zero-based rows 3 to 5.
                    sheet.Range.Item("AX4:AX" & iRowNoofDeductee + 2).Formula = "=SUM(M4,N4,O4)"
                    sheet.Range("P4:P" & iRowNoofDeductee + 2).CopyFrom(sheet.Range("AX4:AX" & iRowNoofDeductee + 2), PasteSpecial.Values)
                    sheet.Range("R4:R" & iRowNoofDeductee + 2).CopyFrom(sheet.Range("AX4:AX" & iRowNoofDeductee + 2), PasteSpecial.Values)
                    sheet.Range.Item("AX4:AX" & iRowNoofDeductee + 2).Clear()


                End If

                IsFormulaMessage = False

                ' Validates each counted row. Every iteration that is not ended by the blank check
                ' below adds exactly one row to DT at NextDeductee.
                For iRow = 2 To iRowNoofDeductee

                    ' The data row is created before the blank check. If that check ends the loop,
                    ' this row is simply dropped and never added to DT.
                    Dim dr As Data.DataRow = DT.NewRow
                    Dim dlincome As Double = 0.0
                    Dim dltdsrate As Double = 0.0
                    '================Added on 26-04-2024
                    If Trim(sheet.Cells(iRow, 0).DisplayText.ToString) = "" And Trim(sheet.Cells(iRow, 6).DisplayText.ToString) = "" And Trim(sheet.Cells(iRow, 4).DisplayText.ToString) = "" Then
                        Exit For
                    End If

                    ' The total shown is iRowNoofDeductee − 1, which is the counted row total. The
                    ' current figure is iDeducteeInfo, which counts rows already finished.
                    StartWaiting("Verifing Deductee - Total Row Is:" & iRowNoofDeductee - 1 & " Current Row Is:" & iDeducteeInfo)

                    ' Walks columns 0 to 44. Columns 2, 19, 30 and 44 have no Case and fall into
                    ' Case Else, so they are not checked.
                    For iCol = 0 To 44
                        IsFormulaMessage = False

                        Select Case iCol

                            Case 0

                                ' The fill is reset to white first, so a cell corrected since the
                                ' last run loses its old red. The value is written back in upper
                                ' case only after CheckSectionDeductee27Q has seen the original
                                ' text. Later columns that read column 0 then see the normalised
                                ' section.
                                sheet.Cells(iRow, iCol).FillColor = Color.White
                                If DBNullToStr(sheet.Cells(iRow, iCol).DisplayText) = "" Then
                                    sheet.Cells(iRow, iCol).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Section.", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")

                                Else
                                    CheckSectionDeductee27Q(iRow, iCol)
                                End If
                                sheet.Cells(iRow, iCol).SetValue(Trim(sheet.Cells(iRow, iCol).DisplayText.ToString).ToUpper)


                            Case 1
                                '================Added on 26-04-2026
                                If AccYear >= 2026 Then
                                    ' Applies only from the AccYear threshold on. The error text
                                    ' takes its label from the header in row 0 of this column.
                                    If GetNewSection2025_Form27Q(iRow, sheet.Cells(iRow, 0).DisplayText) = False Then
                                        sheet.Cells(iRow, iCol).FillColor = Color.Red
                                        AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid " & sheet.Cells(0, iCol).DisplayText.ToString, sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                    End If
                                End If

                            Case 3
                                ' From the AccYear threshold, the deductee code depends on the
                                ' upper-cased text of column 6. For the three PAN placeholder
                                ' values, "10" is filled in only when the cell is blank, so an
                                ' existing entry is kept. Otherwise the code returned by
                                ' CheckPartyStatus is written unless it is "Invalid" or empty.
                                ' Earlier years use CheckDeducteeCode instead.
                                If AccYear >= 2023 Then
                                    Dim strSt As String = UCase(DBNullToStr(sheet.Cells(iRow, 6).DisplayText))
                                    Dim strDCode As String
                                    If strSt = "PANNOTAVBL" Or strSt = "PANAPPLIED" Or strSt = "PANINVALID" Then
                                        strDCode = "10"
                                        If DBNullToStr(sheet.Cells(iRow, iCol).DisplayText).Trim = "" Then
                                            sheet.Cells(iRow, iCol).Value = strDCode
                                        End If
                                    Else
                                        strDCode = CheckPartyStatus(iRow, iCol, strSt)
                                        If strDCode <> "Invalid" And strDCode <> "" Then
                                            sheet.Cells(iRow, iCol).Value = strDCode
                                        End If
                                    End If
                                Else
                                    CheckDeducteeCode(iRow, iCol)
                                End If

                            Case 4

                                ' The length test and IsValidPAN each log separately, so a PAN
                                ' longer than 10 characters that also fails the format check
                                ' produces two entries. The PAN is then written back trimmed and
                                ' in upper case.
                                sheet.Cells(iRow, iCol).FillColor = Color.White
                                If Len(UCase(sheet.Cells(iRow, iCol).DisplayText)) > 10 Then
                                    sheet.Cells(iRow, iCol).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid PAN - PAN is more than 10 digit", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                End If


                                If IsValidPAN(UCase(DBNullToStr(sheet.Cells(iRow, iCol).DisplayText))) = False Then
                                    sheet.Cells(iRow, iCol).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid PAN", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                End If
                                sheet.Cells(iRow, iCol).SetValue(Trim(sheet.Cells(iRow, iCol).DisplayText.ToString).ToUpper)

                            Case 5

                                ' Only a reference longer than 10 characters is rejected; a blank
                                ' reference is accepted.
                                If DBNullToStr(sheet.Cells(iRow, iCol).DisplayText).Length > 10 Then
                                    sheet.Cells(iRow, iCol).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid PAN Ref", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                End If

                            Case 6

                                ' A name is required. The formula prompt below follows the same
                                ' pattern used by many later columns.
                                If DBNullToStr(sheet.Cells(iRow, iCol).DisplayText) = "" Then
                                    sheet.Cells(iRow, iCol).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Deductee Name", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                End If
                                ' A Formula string beginning with "=" means the cell holds a
                                ' formula rather than a typed value. When the prompt returns
                                ' anything other than No, the cell is marked red and logged. The
                                ' No branch jumps to NextDeductee, which skips the remaining
                                ' columns but still adds the partly filled data row.
                                If Strings.Left(DirectCast(sheet.Cells(iRow, iCol), DevExpress.Spreadsheet.Range).Formula.ToString, 1) = "=" And IsFormulaMessage = False Then
                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & iRow + 1 & ",Column no : " & iCol + 1 & ", Deductee name: " & Trim(sheet.Cells(iRow, 6).DisplayText) & " , PAN No : " & Trim(sheet.Cells(iRow, 4).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                                        IsFormulaMessage = False
                                        GoTo NextDeductee
                                    Else
                                        IsFormulaMessage = True
                                        sheet.Cells(iRow, iCol).FillColor = Color.Red
                                        AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Deductee Name, Formula is not allowed", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                    End If
                                End If
                            Case 7

                                ' A blank amount is logged here and logged again by the zero-value
                                ' test below, so it yields two entries. Negative amounts are left
                                ' out of dlDeducteeTotal. Because Val of "-500" is not zero, such
                                ' an amount is not flagged in this Case.
                                If DBNullToStr(sheet.Cells(iRow, iCol).DisplayText) = "" Then
                                    sheet.Cells(iRow, iCol).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Amount of payment/ credit", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                End If

                                If DBNullTodouble(sheet.Cells(iRow, iCol).DisplayText) >= 0 Then
                                    dlDeducteeTotal = dlDeducteeTotal + DBNullTodouble(sheet.Cells(iRow, iCol).DisplayText)
                                End If

                                If Val(DBNullToStr(sheet.Cells(iRow, iCol).DisplayText)) = 0 Then
                                    sheet.Cells(iRow, iCol).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Amount of payment/ credit", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                End If

                                If Strings.Left(DirectCast(sheet.Cells(iRow, iCol), DevExpress.Spreadsheet.Range).Formula.ToString, 1) = "=" And IsFormulaMessage = False Then
                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & iRow + 1 & ",Column no : " & iCol + 1 & ", Deductee name: " & Trim(sheet.Cells(iRow, 6).DisplayText) & " , PAN No : " & Trim(sheet.Cells(iRow, 4).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                                        IsFormulaMessage = False
                                        GoTo NextDeductee
                                    Else
                                        IsFormulaMessage = True
                                        sheet.Cells(iRow, iCol).FillColor = Color.Red
                                        AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Amount of payment/ credit , Formula is not allowed", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                    End If
                                End If
                            Case 8

                                ' Blank and unparsable dates get the same message. Later columns
                                ' call CDate on column 8 without this guard, so a bad date there
                                ' throws and the Catch block ends the whole run.
                                sheet.Cells(iRow, iCol).FillColor = Color.White

                                If DBNullToStr(sheet.Cells(iRow, iCol).DisplayText) = "" Then
                                    sheet.Cells(iRow, iCol).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Date on which amount paid / credited", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                ElseIf Not IsValidDate(DBNullToStr(sheet.Cells(iRow, iCol).DisplayText)) Then
                                    sheet.Cells(iRow, iCol).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Date on which amount paid / credited", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                End If
                                If Strings.Left(DirectCast(sheet.Cells(iRow, iCol), DevExpress.Spreadsheet.Range).Formula.ToString, 1) = "=" And IsFormulaMessage = False Then
                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & iRow + 1 & ",Column no : " & iCol + 1 & ", Deductee name: " & Trim(sheet.Cells(iRow, 6).DisplayText) & " , PAN No : " & Trim(sheet.Cells(iRow, 4).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                                        IsFormulaMessage = False
                                        GoTo NextDeductee
                                    Else
                                        IsFormulaMessage = True
                                        sheet.Cells(iRow, iCol).FillColor = Color.Red
                                        AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Date on which amount paid / credited, Formula is not allowed", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                    End If
                                End If
                            Case 9

                                strNildeclare = ""
                                If DBNullToStr(sheet.Cells(iRow, 16).DisplayText) <> "" Then
                                    ' When column 16 holds a date, this builds the
                                    ' last-day-of-March text for the year after AccYear. If column
                                    ' 9 is blank, "Y" is written only for years before the
                                    ' threshold and a deduction date equal to that day; every
                                    ' other case writes "N". CDate throws if column 16 is not a
                                    ' date.
                                    dlFromDate = Val(AccYear) + 1
                                    strNildeclare = "31/03/" & dlFromDate

                                End If
                                If Strings.Left(DirectCast(sheet.Cells(iRow, iCol), DevExpress.Spreadsheet.Range).Formula.ToString, 1) = "=" And IsFormulaMessage = False Then
                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & iRow + 1 & ",Column no : " & iCol + 1 & ", Deductee name: " & Trim(sheet.Cells(iRow, 6).DisplayText) & " , PAN No : " & Trim(sheet.Cells(iRow, 4).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                                        IsFormulaMessage = False
                                        GoTo NextDeductee
                                    Else
                                        IsFormulaMessage = True
                                    End If
                                End If
                                If DBNullToStr(sheet.Cells(iRow, iCol).DisplayText) = "" And strNildeclare <> "" Then
                                    If CDate(DBNullToStr(sheet.Cells(iRow, 16).DisplayText)) = CDate(strNildeclare) Then
                                        If AccYear < 2010 Then
                                            sheet.Cells(iRow, iCol).Value = "Y"
                                        Else
                                            sheet.Cells(iRow, iCol).Value = "N"
                                        End If

                                    Else
                                        sheet.Cells(iRow, iCol).Value = "N"
                                    End If

                                End If

                            Case 10

                                sheet.Cells(iRow, iCol).FillColor = Color.White

                                Dim strCategoryCode As String = UCase(sheet.Cells(iRow, 21).DisplayText)
                                Dim strSection As String = DBNullToStr(sheet.Cells(iRow, 0).DisplayText)
                                Dim strRateVal As String = DBNullToStr(sheet.Cells(iRow, iCol).DisplayText)
                                Dim strLowerOpt1 As String = DBNullToStr(sheet.Cells(iRow, 24).DisplayText)
                                Dim strLowerOpt2 As String = DBNullToStr(sheet.Cells(iRow, 36).DisplayText)
                                Dim strLowerOpt3 As String = DBNullToStr(sheet.Cells(iRow, 37).DisplayText)
                                Dim strLowerOpt4 As String = ""


                                ' Joins the address columns 27 to 32, trimming between steps so
                                ' that blank parts leave no double spaces. For example, "A", ""
                                ' and "B" become "A B". If every part is blank, the trimmed result
                                ' is empty.
                                strLowerOpt4 = Trim(DBNullToStr(sheet.Cells(iRow, 27).DisplayText)) & " " & DBNullToStr(sheet.Cells(iRow, 28).DisplayText).ToUpper
                                strLowerOpt4 = Trim(strLowerOpt4) & " " & UCase(DBNullToStr(sheet.Cells(iRow, 29).DisplayText))
                                strLowerOpt4 = Trim(strLowerOpt4) & " " & UCase(DBNullToStr(sheet.Cells(iRow, 30).DisplayText))
                                strLowerOpt4 = Trim(strLowerOpt4) & " " & UCase(DBNullToStr(sheet.Cells(iRow, 31).DisplayText))
                                strLowerOpt4 = Trim(strLowerOpt4) & " " & UCase(DBNullToStr(sheet.Cells(iRow, 32).DisplayText))


                                ' CheckRateAmount runs first, before the PAN, zero-rate and
                                ' higher-rate rules below.
                                CheckRateAmount(iRow, iCol)


                                If AccYear > 2009 Then

                                    ' For the three PAN placeholder values, a rate below 20 is an
                                    ' error unless all four supporting fields (nature in column
                                    ' 24, columns 36 and 37, and the joined address) are filled.
                                    ' For example, PANNOTAVBL at rate 10 with a blank email is
                                    ' flagged, and the same row with every field filled is
                                    ' accepted.
                                    If UCase(DBNullToStr(sheet.Cells(iRow, 4).DisplayText)) = "PANNOTAVBL" Or UCase(DBNullToStr(sheet.Cells(iRow, 4).DisplayText)) = "PANINVALID" Or UCase(DBNullToStr(sheet.Cells(iRow, 4).DisplayText)) = "PANAPPLIED" Then

                                        If strLowerOpt1 <> "" And strLowerOpt2 <> "" And strLowerOpt3 <> "" And Trim(strLowerOpt4) <> "" Then

                                        Else
                                            If DBNullTodouble(sheet.Cells(iRow, iCol).DisplayText) < 20 Then
                                                sheet.Cells(iRow, iCol).FillColor = Color.Red
                                                AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Rate", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                            End If
                                        End If

                                    End If

                                End If
                                ' A zero or blank rate is an error only when column 17 (total
                                ' deposited) is positive.
                                If Val(DBNullToStr(sheet.Cells(iRow, iCol).DisplayText)) = 0 Then
                                    If Val(sheet.Cells(iRow, 17).DisplayText.ToString) > 0 Then
                                        sheet.Cells(iRow, iCol).FillColor = Color.Red
                                        AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Rate", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                    End If
                                End If

                                If AccYear >= 2021 Then
                                    ' Skips the listed sections. For the others, the rate from
                                    ' GetHigherTDSRate27Q is raised to at least 5 and enforced
                                    ' only for category "J" on payments from the cutoff date
                                    ' onward. For example, a helper result of 2 becomes 5, so a
                                    ' rate of 4 is flagged and 5 passes.
                                    If strSection <> "192A" And strSection <> "194N" And strSection <> "194LBC" And strSection <> "194B" And strSection <> "194BB" And strSection <> "194NF" Then
                                        Dim dlrate As Double = GetHigherTDSRate27Q(sheet.Cells(iRow, 0).DisplayText.Trim, Val(sheet.Cells(iRow, iCol).DisplayText.Trim))

                                        If dlrate < 5 Then
                                            dlrate = 5
                                        End If
                                        ' And evaluates both operands, so CDate on column 8 runs
                                        ' whatever the category is. An unparsable date throws here
                                        ' into the Catch block.
                                        If CDate(DBNullToStr(sheet.Cells(iRow, 8).DisplayText)) >= CDate("01/07/2021") And strCategoryCode.ToUpper() = "J" Then
                                            If Val(sheet.Cells(iRow, iCol).DisplayText.Trim) < dlrate Then
                                                sheet.Cells(iRow, iCol).FillColor = Color.Red
                                                AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Higher deduction rate", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                            End If
                                        End If


                                    End If
                                End If


                                If Strings.Left(DirectCast(sheet.Cells(iRow, iCol), DevExpress.Spreadsheet.Range).Formula.ToString, 1) = "=" And IsFormulaMessage = False Then
                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & iRow + 1 & ",Column no : " & iCol + 1 & ", Deductee name: " & Trim(sheet.Cells(iRow, 6).DisplayText) & " , PAN No : " & Trim(sheet.Cells(iRow, 4).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                                        IsFormulaMessage = False
                                        GoTo NextDeductee
                                    Else
                                        IsFormulaMessage = True
                                        sheet.Cells(iRow, iCol).FillColor = Color.Red
                                        AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Rate, Formula is not allowed", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                    End If
                                End If
                            Case 11
                                ' Accepts only "Y" or "N" after trimming, and the comparison is
                                ' case-sensitive. CurrentVal is a form-level field that the column
                                ' 21 and column 40 branches also overwrite.
                                CurrentVal = ""
                                CurrentVal = DBNullToStr(sheet.Cells(iRow, iCol).DisplayText)
                                If Trim(CurrentVal) = "Y" Or Trim(CurrentVal) = "N" Then
                                Else
                                    sheet.Cells(iRow, iCol).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Grossing up Indicator", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                End If

                            Case 12

                                ' The TDS value is stored into the data row before the decimal
                                ' test, so a flagged value still reaches DT. This branch also adds
                                ' to TotalError directly.
                                CheckAmount(iRow, iCol)
                                dr("TDS") = DBNullTodecimal(sheet.Cells(iRow, iCol).DisplayText)

                                If InStr(sheet.Cells(iRow, iCol).DisplayText.ToString, ".") > 0 Then
                                    ' Compares the length of the raw Value text with the position
                                    ' of the dot in DisplayText. For example, "123.456" has length
                                    ' 7 and the dot at 4, and 7 − 2 = 5 > 4, so it is flagged.
                                    ' "123.45" gives 4, which is not greater than 4, so it passes.
                                    If Len(DirectCast(sheet.Cells(iRow, iCol).Value.ToString, String)) - 2 > InStr(sheet.Cells(iRow, iCol).DisplayText.ToString, ".") Then
                                        sheet.Cells(iRow, iCol).FillColor = Color.Red
                                        TotalError += 1
                                        AddErrorInList("Deductee Detail", iRow + 1, DirectCast(sheet.Cells(iRow, iCol), DevExpress.Spreadsheet.Range).Value.ToString, "Invalid TDS,allowed only 2 decimal", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                    End If

                                End If
                                If Strings.Left(DirectCast(sheet.Cells(iRow, iCol), DevExpress.Spreadsheet.Range).Formula.ToString, 1) = "=" And IsFormulaMessage = False Then
                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & iRow + 1 & ",Column no : " & iCol + 1 & ", Deductee name: " & Trim(sheet.Cells(iRow, 6).DisplayText) & " , PAN No : " & Trim(sheet.Cells(iRow, 4).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                                        IsFormulaMessage = False
                                        GoTo NextDeductee
                                    Else
                                        IsFormulaMessage = True
                                        sheet.Cells(iRow, iCol).FillColor = Color.Red
                                        AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid TDS, Formula is not allowed ", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                    End If
                                End If

                            Case 13


                                CheckAmount(iRow, iCol)
                                If InStr(sheet.Cells(iRow, iCol).DisplayText.ToString, ".") > 0 Then
                                    ' Uses the same more-than-two-decimals test as TDS, but takes
                                    ' both the length and the dot position from DisplayText.
                                    If Len(sheet.Cells(iRow, iCol).DisplayText.ToString) - 2 > InStr(sheet.Cells(iRow, iCol).DisplayText.ToString, ".") Then
                                        sheet.Cells(iRow, iCol).FillColor = Color.Red

                                        AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Surcharge", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")

                                    End If
                                End If

                                dr("Surcharge") = DBNullTodecimal(sheet.Cells(iRow, iCol).DisplayText)

                                If Strings.Left(DirectCast(sheet.Cells(iRow, iCol), DevExpress.Spreadsheet.Range).Formula.ToString, 1) = "=" And IsFormulaMessage = False Then
                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & iRow + 1 & ",Column no : " & iCol + 1 & ", Deductee name: " & Trim(sheet.Cells(iRow, 6).DisplayText) & " , PAN No : " & Trim(sheet.Cells(iRow, 4).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                                        IsFormulaMessage = False
                                        GoTo NextDeductee
                                    Else
                                        IsFormulaMessage = True
                                        sheet.Cells(iRow, iCol).FillColor = Color.Red
                                        AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Surcharge, Formula is not allowed", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                    End If
                                End If

                            Case 14

                                CheckAmount(iRow, iCol)

                                If InStr(sheet.Cells(iRow, iCol).DisplayText.ToString, ".") > 0 Then
                                    If Len(sheet.Cells(iRow, iCol).DisplayText.ToString) - 2 > InStr(sheet.Cells(iRow, iCol).DisplayText.ToString, ".") Then
                                        sheet.Cells(iRow, iCol).FillColor = Color.Red
                                        AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Education Cess", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")

                                    End If
                                End If
                                ' The cess is stored into DT after the decimal test, with the same
                                ' two-decimal rule as surcharge.
                                dr("EducationCess") = DBNullTodecimal(sheet.Cells(iRow, iCol).DisplayText)

                                If Strings.Left(DirectCast(sheet.Cells(iRow, iCol), DevExpress.Spreadsheet.Range).Formula.ToString, 1) = "=" And IsFormulaMessage = False Then
                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & iRow + 1 & ",Column no : " & iCol + 1 & ", Deductee name: " & Trim(sheet.Cells(iRow, 6).DisplayText) & " , PAN No : " & Trim(sheet.Cells(iRow, 4).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                                        IsFormulaMessage = False
                                        GoTo NextDeductee
                                    Else
                                        IsFormulaMessage = True
                                        sheet.Cells(iRow, iCol).FillColor = Color.Red
                                        AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Education Cess, Formula is not allowed", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                    End If
                                End If

                            Case 15

                                sheet.Cells(iRow, iCol).FillColor = Color.White
                                ' Overwrites any typed total with column 12 + 13 + 14, for example
                                ' 1000 + 0 + 40 = 1040. That result feeds dlTotalAmountofPayment
                                ' and the checks below.
                                sheet.Cells(iRow, iCol).SetValue(DBNullTodecimal(sheet.Cells(iRow, 12).DisplayText) + DBNullTodecimal(sheet.Cells(iRow, 13).DisplayText) + DBNullTodecimal(sheet.Cells(iRow, 14).DisplayText))
                                dlTotalAmountofPayment += Val(sheet.Cells(iRow, iCol).DisplayText.ToString)

                                CheckAmount(iRow, iCol)

                                ''----------------- Added on Dec 16 --------------------------
                                checkDedAmtValidation(iRow, iCol)
                                ''-------------------------------------------------------------
                                If Val(DBNullToStr(sheet.Cells(iRow, iCol).DisplayText)) = 0 Then
                                    ' A zero total is an error only when the rate in column 10 is
                                    ' positive.
                                    If Val(sheet.Cells(iRow, 10).DisplayText.ToString) > 0 Then
                                        sheet.Cells(iRow, iCol).FillColor = Color.Red
                                        AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Total Amount of tax deducted", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                    End If
                                End If


                                If InStr(sheet.Cells(iRow, iCol).DisplayText.ToString, ".") > 0 Then
                                    If Len(DirectCast(sheet.Cells(iRow, iCol).Value.ToString, String)) - 2 > InStr(sheet.Cells(iRow, iCol).DisplayText.ToString, ".") Then
                                        TotalError += 1
                                        sheet.Cells(iRow, iCol).FillColor = Color.Red
                                        AddErrorInList("Deductee Detail", iRow + 1, DirectCast(sheet.Cells(iRow, iCol), DevExpress.Spreadsheet.Range).Value.ToString, "Invalid Total Amount of tax deducted,allowed only 2 decimal", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")

                                    End If
                                End If
                                dr("TotalTaxDeducted") = DBNullTodecimal(sheet.Cells(iRow, iCol).DisplayText)
                                If Strings.Left(DirectCast(sheet.Cells(iRow, iCol), DevExpress.Spreadsheet.Range).Formula.ToString, 1) = "=" And IsFormulaMessage = False Then
                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & iRow + 1 & ",Column no : " & iCol + 1 & ", Deductee name: " & Trim(sheet.Cells(iRow, 6).DisplayText) & " , PAN No : " & Trim(sheet.Cells(iRow, 4).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                                        IsFormulaMessage = False
                                        GoTo NextDeductee
                                    Else
                                        IsFormulaMessage = True
                                        sheet.Cells(iRow, iCol).FillColor = Color.Red
                                        AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Total Amount of tax deducted, Formula is not allowed ", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                    End If
                                End If

                                Dim dlRate As Double = Val(sheet.Cells(iRow, 10).DisplayText)
                                Dim dlAmount As Double = Val(sheet.Cells(iRow, 7).DisplayText)
                                Dim dlMaxTDS As Double = 0

                                ' The lowest accepted tax is amount × rate / 100, rounded, minus
                                ' 1. Math.Round uses banker's rounding by default. For example,
                                ' 100000 at 10 gives 9999, and 125 at 2 gives 2.5, which rounds to
                                ' 2 and then becomes 1.
                                dlMaxTDS = Round(dlAmount * dlRate / 100, 0) - 1

                                ' Only the first matching case logs: a zero rate with positive
                                ' tax, a positive rate with zero tax, or tax below the minimum.
                                ' For example, at minimum 9999 a total of 9998 is flagged.
                                If Val(dlRate) = 0 And Val(sheet.Cells(iRow, iCol).DisplayText) > 0 Then

                                    sheet.Cells(iRow, iCol).FillColor = Color.Red

                                    AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Total Amount of tax deducted", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")

                                ElseIf Val(dlRate) > 0 And Val(sheet.Cells(iRow, iCol).DisplayText) = 0 Then

                                    sheet.Cells(iRow, iCol).FillColor = Color.Red

                                    AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Total Amount of tax deducted", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")

                                ElseIf Val(sheet.Cells(iRow, iCol).DisplayText) < dlMaxTDS Then

                                    sheet.Cells(iRow, iCol).FillColor = Color.Red

                                    AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Total Amount of tax deducted", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")

                                End If


                            Case 16

                                ' dlRate holds column 12 (TDS) and dlAmount holds column 10
                                ' (rate). The date is cleared when either is zero.
                                Dim dlRate As Double = Val(sheet.Cells(iRow, 12).DisplayText.ToString)
                                Dim dlAmount As Double = Val(sheet.Cells(iRow, 10).DisplayText.ToString)
                                If dlAmount = 0 Or dlRate = 0 Then
                                    sheet.Cells(iRow, iCol).SetValue("")
                                End If

                                ' Val reads only the leading digits, so a date text in
                                ' day/month/year form gives a nonzero day number, while a blank
                                ' gives 0. A missing date is therefore an error only when TDS is
                                ' positive. All other cases with a nonzero date go on to
                                ' CheckQuarterDate.
                                If Val(sheet.Cells(iRow, 12).DisplayText.ToString) > 0 And Val(sheet.Cells(iRow, iCol).DisplayText.ToString) = 0 Then
                                    sheet.Cells(iRow, iCol).FillColor = Color.Red
                                    TotalError = TotalError + 1
                                    AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Date on which tax deducted", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                ElseIf Val(sheet.Cells(iRow, iCol).DisplayText.ToString) = 0 Then

                                    sheet.Cells(iRow, iCol).SetValue("")
                                ElseIf Val(sheet.Cells(iRow, 10).DisplayText.ToString) = 0 Then
                                    sheet.Cells(iRow, iCol).SetValue("")
                                Else

                                    CheckQuarterDate(iRow, iCol)

                                End If
                                If Strings.Left(DirectCast(sheet.Cells(iRow, iCol), DevExpress.Spreadsheet.Range).Formula.ToString, 1) = "=" And IsFormulaMessage = False Then
                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & iRow + 1 & ",Column no : " & iCol + 1 & ", Deductee name: " & Trim(sheet.Cells(iRow, 6).DisplayText) & " , PAN No : " & Trim(sheet.Cells(iRow, 4).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                                        IsFormulaMessage = False
                                        GoTo NextDeductee
                                    Else
                                        IsFormulaMessage = True
                                        sheet.Cells(iRow, iCol).FillColor = Color.Red
                                        AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Date on which tax deducted, Formula is not allowed", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                    End If
                                End If

                            Case 17
                                sheet.Cells(iRow, iCol).FillColor = Color.White
                                ' Built from the same three columns as column 15, so total
                                ' deposited always equals total deducted for the row.
                                ' checkDepositAmtValidation then runs on that value.
                                sheet.Cells(iRow, iCol).SetValue(DBNullTodecimal(sheet.Cells(iRow, 12).DisplayText) + DBNullTodecimal(sheet.Cells(iRow, 13).DisplayText) + DBNullTodecimal(sheet.Cells(iRow, 14).DisplayText))
                                CheckAmount(iRow, iCol)

                                ''----------------- Added on Dec 16 --------------------------

                                checkDepositAmtValidation(iRow, iCol)

                                ''-------------------------------------------------------------
                                If InStr(sheet.Cells(iRow, iCol).DisplayText.ToString, ".") > 0 Then
                                    If Len(sheet.Cells(iRow, iCol).DisplayText.ToString) - 2 > InStr(sheet.Cells(iRow, iCol).DisplayText.ToString, ".") Then
                                        sheet.Cells(iRow, iCol).FillColor = Color.Red

                                        AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Total tax deposited", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                    End If
                                End If
                                dr("TotalTaxDeposited") = DBNullTodecimal(sheet.Cells(iRow, iCol).DisplayText)

                                If Strings.Left(DirectCast(sheet.Cells(iRow, iCol), DevExpress.Spreadsheet.Range).Formula.ToString, 1) = "=" And IsFormulaMessage = False Then
                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & iRow + 1 & ",Column no : " & iCol + 1 & ", Deductee name: " & Trim(sheet.Cells(iRow, 6).DisplayText) & " , PAN No : " & Trim(sheet.Cells(iRow, 4).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                                        IsFormulaMessage = False
                                        GoTo NextDeductee
                                    Else
                                        IsFormulaMessage = True
                                        sheet.Cells(iRow, iCol).FillColor = Color.Red
                                        AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Total tax deposited. Formula is not allowed ", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                    End If
                                End If

                                Dim dlRate As Double = Val(sheet.Cells(iRow, 10).DisplayText)
                                Dim dlAmount As Double = Val(sheet.Cells(iRow, 7).DisplayText)
                                Dim dlMaxTDS As Double = 0

                                ' Applies the same rounded minimum and the same three-way test as
                                ' column 15, and logs the same "deducted" message.
                                dlMaxTDS = Round(dlAmount * dlRate / 100, 0) - 1

                                If Val(dlRate) = 0 And Val(sheet.Cells(iRow, iCol).DisplayText) > 0 Then

                                    sheet.Cells(iRow, iCol).FillColor = Color.Red

                                    AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Total Amount of tax deducted", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")

                                ElseIf Val(dlRate) > 0 And Val(sheet.Cells(iRow, iCol).DisplayText) = 0 Then

                                    sheet.Cells(iRow, iCol).FillColor = Color.Red

                                    AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Total Amount of tax deducted", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")

                                ElseIf Val(sheet.Cells(iRow, iCol).DisplayText) < dlMaxTDS Then

                                    sheet.Cells(iRow, iCol).FillColor = Color.Red

                                    AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Total Amount of tax deducted", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")

                                End If
                            Case 18
                                sheet.Cells(iRow, iCol).FillColor = Color.White
                                ' Validated by checkBankCode after the fill reset.
                                checkBankCode(iRow, iCol)
                            Case 20
                                sheet.Cells(iRow, iCol).FillColor = Color.White
                                ' SetZeroForNillChallan runs before the lookup in
                                ' IsChallanNoAvailable. Two more tests follow: blank with a
                                ' positive column 15 total, and zero with a positive rate. One
                                ' cell can therefore collect up to three entries.
                                SetZeroForNillChallan(iRow, iCol)
                                If IsChallanNoAvailable(iRow, iCol) Then
                                Else
                                    sheet.Cells(iRow, iCol).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Challan Serial No. (as per Challan detail)", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                End If
                                If Val(sheet.Cells(iRow, 15).DisplayText) > 0 And DBNullToStr(sheet.Cells(iRow, iCol).DisplayText) = "" Then
                                    sheet.Cells(iRow, iCol).FillColor = Color.Red
                                    AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Challan Serial No. (as per Challan detail)", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                End If
                                If Val(DBNullToStr(sheet.Cells(iRow, iCol).DisplayText)) = 0 Then
                                    If Val(sheet.Cells(iRow, 10).DisplayText.ToString) > 0 Then

                                        sheet.Cells(iRow, iCol).FillColor = Color.Red
                                        AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Challan Serial No. (as per Challan detail)", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")

                                    End If
                                End If
                                ' Stores the numeric Val of the serial in a String column. For
                                ' example, "07" is stored as "7", and a blank is stored as "0".
                                dr("ChallanNo") = Val(DBNullToStr(sheet.Cells(iRow, iCol).DisplayText))
                            Case 21
                                '---------------
                                sheet.Cells(iRow, iCol).FillColor = Color.White

                                ' CurrentVal holds the upper-cased reason code of this row.
                                ' strTDSCal is refreshed from the PAN column, and the column 24
                                ' and later branches of the same row rely on that value.
                                Dim dlRateOnProvision As Double = Val(sheet.Cells(iRow, 12).DisplayText.ToString)
                                Dim strSectionCode As String = DBNullToStr(sheet.Cells(iRow, 0).DisplayText).Trim.ToUpper
                                strTDSCal = DBNullToStr(sheet.Cells(iRow, 4).DisplayText)
                                CurrentVal = UCase(DBNullToStr(sheet.Cells(iRow, 21).DisplayText))

                                If iRow >= 5 Then
                                    sheet.Cells(iRow, iCol).FillColor = Color.White
                                End If
                                ' The section 194N rule applies only when column 12 is zero,
                                ' column 22 is zero and column 18 is blank. Before the cutoff date
                                ' "N" is rejected; from the cutoff on, any code other than "N" is
                                ' rejected. CDate on column 8 throws on a bad date.
                                If DBNullTodouble(sheet.Cells(iRow, 12).DisplayText) = 0 And Val(DBNullTodouble(sheet.Cells(iRow, 22).DisplayText)) = 0 And Trim(sheet.Cells(iRow, 18).DisplayText.ToString) = "" Then '-> Comment This Line 12 or 22 Not Zero then Bank code should be empty
                                    If strSectionCode = "194N" Then
                                        If CurrentVal = "N" And CDate(DBNullToStr(sheet.Cells(iRow, 8).DisplayText)) < CDate("01/09/2019") Then
                                            sheet.Cells(iRow, iCol).FillColor = Color.Red
                                            AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                        ElseIf (CurrentVal = "" Or CurrentVal <> "N") And CDate(DBNullToStr(sheet.Cells(iRow, 8).DisplayText)) >= CDate("01/09/2019") Then
                                            sheet.Cells(iRow, iCol).FillColor = Color.Red
                                            AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                        End If
                                    End If
                                End If

                                ' For the 194LBA subtypes, a column 12 value below 3.75, 7.5 or
                                ' 22.5 respectively requires reason O, A or G. For 196D(1A), a
                                ' value below 10 requires H or A. This is an ElseIf chain, so only
                                ' the first matching section is tested.
                                If AccYear >= 2020 Then
                                    If strSectionCode = "194LBA-A" And Val(dlRateOnProvision) < 3.75 Then
                                        If Not (CurrentVal = "O" Or CurrentVal = "A" Or CurrentVal = "G") Then
                                            sheet.Cells(iRow, iCol).FillColor = Color.Red
                                            AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                        End If
                                    ElseIf strSectionCode = "194LBA-B" And Val(dlRateOnProvision) < 7.5 Then
                                        If Not (CurrentVal = "O" Or CurrentVal = "A" Or CurrentVal = "G") Then
                                            sheet.Cells(iRow, iCol).FillColor = Color.Red
                                            AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                        End If
                                    ElseIf strSectionCode = "194LBA-C" And Val(dlRateOnProvision) < 22.5 Then
                                        If Not (CurrentVal = "O" Or CurrentVal = "A" Or CurrentVal = "G") Then
                                            sheet.Cells(iRow, iCol).FillColor = Color.Red
                                            AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                        End If
                                    ElseIf strSectionCode = "196D(1A)" And Val(dlRateOnProvision) < 10 AndAlso (CurrentVal <> "H" And CurrentVal <> "A") Then
                                        sheet.Cells(iRow, iCol).FillColor = Color.Red
                                        AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")

                                    End If
                                End If

                                If AccYear >= 2021 Then
                                    Dim dlHigherRate As Double = Val(sheet.Cells(iRow, 10).DisplayText.Trim)

                                    ' For 196D payments from the cutoff date, when column 23 is
                                    ' blank: a zero rate requires B or I, and a rate above 0 and
                                    ' below 20 requires A. For example, rate 15 with a blank
                                    ' reason is flagged, while rate 20 triggers nothing.
                                    If strSectionCode = "196D" Then

                                        If CDate(DBNullToStr(sheet.Cells(iRow, 8).DisplayText)) >= CDate("01/04/2021") And CurrentVal.ToUpper <> "B" And CurrentVal.ToUpper <> "I" And dlHigherRate = 0 And sheet.Cells(iRow, 23).DisplayText.Trim = "" Then
                                            sheet.Cells(iRow, iCol).FillColor = Color.Red
                                            AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                        ElseIf CDate(DBNullToStr(sheet.Cells(iRow, 8).DisplayText)) >= CDate("01/04/2021") And CurrentVal.ToUpper <> "A" And dlHigherRate > 0 And dlHigherRate < 20 And sheet.Cells(iRow, 23).DisplayText.Trim = "" Then
                                            sheet.Cells(iRow, iCol).FillColor = Color.Red
                                            AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                        End If

                                    End If
                                End If

                                ' Mirrors the 194N rule for 194NF, using code "M". It is gated on
                                ' column 10 zero, column 20 zero and column 16 blank.
                                If DBNullTodouble(sheet.Cells(iRow, 10).DisplayText) = 0 And Val(DBNullTodouble(sheet.Cells(iRow, 20).DisplayText)) = 0 And Trim(sheet.Cells(iRow, 16).DisplayText.ToString) = "" Then  '-> Comment This Line 10 or 20 Not Zero then Bank code should be empty
                                    If strSectionCode = "194NF" Then

                                        If CurrentVal = "M" And CDate(DBNullToStr(sheet.Cells(iRow, 8).DisplayText)) < CDate("01/07/2020") Then
                                            sheet.Cells(iRow, iCol).FillColor = Color.Red
                                            AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                        ElseIf (CurrentVal = "" Or CurrentVal <> "M") And CDate(DBNullToStr(sheet.Cells(iRow, 8).DisplayText)) >= CDate("01/07/2020") Then
                                            sheet.Cells(iRow, iCol).FillColor = Color.Red
                                            AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                        End If
                                    End If
                                End If

                                ' For PAN placeholders, a blank reason is filled with "C" (in
                                ' older years only when the rate is above 19), and any other
                                ' non-blank code except "C" is an error. Rows with a real PAN may
                                ' use A, B, D or G in older years, and the longer list in newer
                                ' years. CurrentVal keeps the value read before "C" was written.
                                If AccYear < 2017 Then
                                    If strTDSCal = "PANNOTAVBL" Or strTDSCal = "PANINVALID" Or strTDSCal = "PANAPPLIED" Then
                                        If DBNullTodouble(sheet.Cells(iRow, 10).DisplayText) > 19 AndAlso CurrentVal = "" Then
                                            sheet.Cells(iRow, iCol).SetValue("C")
                                        End If
                                        '*** Copy Reason for deductee if Pan Available************
                                        If CurrentVal <> "" AndAlso CurrentVal <> "C" Then
                                            sheet.Cells(iRow, iCol).FillColor = Color.Red
                                            AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                        End If




                                    ElseIf CurrentVal <> "" AndAlso Not (CurrentVal = "A" Or CurrentVal = "B" Or CurrentVal = "D" Or CurrentVal = "G") Then
                                        sheet.Cells(iRow, iCol).FillColor = Color.Red
                                        AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                    End If
                                ElseIf AccYear > 2016 Then
                                    If strTDSCal = "PANNOTAVBL" Or strTDSCal = "PANINVALID" Or strTDSCal = "PANAPPLIED" Then
                                        If CurrentVal = "" Then
                                            sheet.Cells(iRow, iCol).SetValue("C")
                                        End If
                                        '*** Copy Reason for deductee if Pan Available************
                                        If CurrentVal <> "" AndAlso CurrentVal <> "C" Then
                                            sheet.Cells(iRow, iCol).FillColor = Color.Red
                                            AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                        End If

                                    ElseIf CurrentVal <> "" AndAlso Not (CurrentVal = "A" Or CurrentVal = "B" Or CurrentVal = "D" Or CurrentVal = "G" Or CurrentVal = "M" Or CurrentVal = "N" Or CurrentVal = "O" _
                                Or CurrentVal = "I" Or CurrentVal = "H" Or CurrentVal = "J") Then
                                        sheet.Cells(iRow, iCol).FillColor = Color.Red
                                        AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                    End If
                                End If

                                ' Chooses the rate table by the deduction date in column 16:
                                ' CheckNewTDSRate26Q inside the date window and
                                ' CheckNewTDSRate26QBefore14May20 outside it. A failed rate needs
                                ' a reason. The inside branch tests only CurrentVal, which is
                                ' still blank after an automatic "C"; the other branch also reads
                                ' cell 21 itself. CDate throws on a bad date.
                                If sheet.Cells(iRow, 16).DisplayText.ToString <> "" AndAlso strSectionCode <> "194NF" Then
                                    If CDate(DBNullToStr(sheet.Cells(iRow, 16).DisplayText)) >= New Date(2020, 5, 14) And CDate(DBNullToStr(sheet.Cells(iRow, 16).DisplayText)) < New Date(2021, 4, 1) Then
                                        If CheckNewTDSRate26Q(sheet.Cells(iRow, 0).DisplayText.ToString, sheet.Cells(iRow, 10).DisplayText.ToString) = False Then

                                            If CurrentVal = "" Then
                                                sheet.Cells(iRow, 21).FillColor = Color.Red 'CHANGED FROM 23 TO 21 ON 04-09-2019
                                                AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                            End If

                                        End If
                                    Else

                                        If CheckNewTDSRate26QBefore14May20(sheet.Cells(iRow, 0).DisplayText.ToString, sheet.Cells(iRow, 10).DisplayText.ToString) = False Then
                                            If CurrentVal = "" AndAlso sheet.Cells(iRow, 21).DisplayText.ToString.Trim = "" Then
                                                sheet.Cells(iRow, 21).FillColor = Color.Red
                                                AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Reason for Lower / Higher Deduction", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                            End If

                                        End If
                                    End If
                                End If
                            ' Shared entry for the remaining columns: the fill is reset and
                            ' formulas are refused before the per-column rules below. Because
                            ' column 30 is missing from the list, it gets neither check.
                            Case 22, 23, 24, 25, 26, 27, 28, 29, 31, 32, 33, 34, 35, 36, 37, 38, 39, 40, 41, 42, 43

                                sheet.Cells(iRow, iCol).FillColor = Color.White
                                Dim strformula As String = DirectCast(sheet.Cells(iRow, iCol), DevExpress.Spreadsheet.Range).Formula.ToString
                                Dim sectionType As String = DBNullToStr(sheet.Cells(iRow, 0).DisplayText).Trim.ToUpper

                                If Strings.Left(strformula, 1) = "=" And IsFormulaMessage = False Then
                                    If MessageBox.Show("Formula is not allowed in Deductee Details - Row No:" & iRow + 1 & ",Column no : " & iCol + 1 & ", Deductee name: " & Trim(sheet.Cells(iRow, 6).DisplayText) & " , PAN No : " & Trim(sheet.Cells(iRow, 4).DisplayText) & " . Please Retype your excel value ", "Web-e-TDS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = DialogResult.No Then
                                        IsFormulaMessage = False
                                        GoTo NextDeductee
                                    Else
                                        IsFormulaMessage = True
                                        sheet.Cells(iRow, iCol).FillColor = Color.Red
                                        AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Formula value , Formula is not allowed", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                    End If
                                End If


                                '--------------- For Certificate No  ---------------'
                                If iCol = 22 Then

                                    ' With reason "A" a certificate number is required. With
                                    ' reason "B" and a deduction date on or after the cutoff, it
                                    ' must be 10 characters starting with G or H. For example,
                                    ' "G000000001" passes and "G12345" fails, and each failing row
                                    ' also opens a modal message box.
                                    If UCase(DBNullToStr(sheet.Cells(iRow, 21).DisplayText)) = "A" Then
                                        If DBNullToStr(sheet.Cells(iRow, iCol).DisplayText) = "" Then
                                            sheet.Cells(iRow, iCol).FillColor = Color.Red
                                            AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Certificate Number", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                        End If
                                    ElseIf UCase(DBNullToStr(sheet.Cells(iRow, 21).DisplayText)) = "B" Then
                                        If DBNullToStr(sheet.Cells(iRow, 16).DisplayText) <> "" Then
                                            If CDate(DBNullToStr(sheet.Cells(iRow, 16).DisplayText)) >= CDate("01/10/2015") Then
                                                If Not ((Strings.Left(UCase(DBNullToStr(sheet.Cells(iRow, iCol).DisplayText)), 1) = "G" Or Strings.Left(UCase(DBNullToStr(sheet.Cells(iRow, iCol).DisplayText)), 1) = "H") And Len(DBNullToStr(sheet.Cells(iRow, iCol).DisplayText)) = 10) Then
                                                    TotalError = TotalError + 1
                                                    sheet.Cells(iRow, iCol).FillColor = Color.Red
                                                    MsgBox("Certificate No. of Form 15G/15H (Strings.Format -Alphabet G or H & 9 digits. e.g. for " & vbCrLf &
                                                                                            "15G : G000000001 & for 15H : H000000001)" & vbCrLf &
                                                                                            "(Leave blank till allotted by Income Tax Dept)")
                                                    AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Certificate Number", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                                End If
                                            End If
                                        End If
                                    End If

                                ElseIf iCol = 23 Then

                                    ' Any value other than exactly "A" or "B" (after trimming) is
                                    ' cleared silently, without an error entry.
                                    If DBNullToStr(sheet.Cells(iRow, iCol).DisplayText).Trim <> "A" And DBNullToStr(sheet.Cells(iRow, iCol).DisplayText).Trim <> "B" Then
                                        sheet.Cells(iRow, iCol).SetValue("")
                                    End If

                                    ' check Validation nature of remittance Category wise for 27Q
                                ElseIf iCol = 24 Then
                                    ' Resets the per-row remittance state. strRemark must be
                                    ' cleared here because later columns read it, and a stale
                                    ' address from the previous row would otherwise be reused.
                                    strRemark = ""
                                    strTmpTods = ""
                                    Dim strSt As String = UCase(DBNullToStr(sheet.Cells(iRow, 21).DisplayText))


                                    If iRow = 5 Then
                                        strTmpTods = ""
                                    End If
                                    If AccYear > 2012 Then

                                        strTmpTods = DBNullToStr(sheet.Cells(iRow, iCol).DisplayText)
                                        strTDSCal = DBNullToStr(sheet.Cells(iRow, 4).DisplayText)
                                        ' Skipped for 194LC. For 196D, the text must be exactly
                                        ' "INTEREST PAYMENT" or "DIVIDEND" in capitals, because
                                        ' the cell text is not upper-cased before the comparison.
                                        ' Every other section only needs a non-blank nature.
                                        If DBNullToStr(sheet.Cells(iRow, 0).DisplayText) <> "194LC" Then ' changed from 194N to 194LC Dt: 02-09-2019

                                            If DBNullToStr(sheet.Cells(iRow, 0).DisplayText) = "196D" Then
                                                If Trim(strTmpTods) <> UCase("INTEREST PAYMENT") And Trim(strTmpTods) <> "DIVIDEND" Then
                                                    sheet.Cells(iRow, iCol).FillColor = Color.Red
                                                    AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Nature of remittance", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                                End If
                                            Else
                                                If strTmpTods = "" Then
                                                    sheet.Cells(iRow, iCol).FillColor = Color.Red
                                                    AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Nature of remittance", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                                End If
                                            End If

                                        End If
                                        ' This nature is rejected for years before the threshold.
                                        If Trim(strTmpTods) = UCase("SHORT TERM CAPITAL GAINS U/S 111A") Then
                                            If AccYear < 2019 Then
                                                sheet.Cells(iRow, iCol).FillColor = Color.Red
                                                AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Nature of remittance", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                            End If
                                        End If
                                        If DBNullToStr(sheet.Cells(iRow, 0).DisplayText) <> "194LC" Then
                                            ' For PAN placeholders with a nature given and a rate
                                            ' below 20, a nature outside the listed set is an
                                            ' error. A listed nature instead requires the joined
                                            ' address and columns 36, 37 and 38; only here is
                                            ' strRemark built.
                                            If strTmpTods <> "" AndAlso (strTDSCal = "PANNOTAVBL" Or strTDSCal = "PANINVALID" Or strTDSCal = "PANAPPLIED") Then
                                                'Case on 21% for PAN not available
                                                If Not (Trim(strTmpTods) = UCase("FEES FOR TECHNICAL SERVICES/ FEES FOR INCLUDED SERVICES") Or Trim(strTmpTods) = UCase("LONG TERM CAPITAL GAINS") Or Trim(strTmpTods) = UCase("SHORT TERM CAPITAL GAINS") Or Trim(strTmpTods) = UCase("INTEREST PAYMENT") Or Trim(strTmpTods) = "ROYALTY" Or Trim(strTmpTods) = UCase("OTHER INCOME / OTHER (NOT IN THE NATURE OF INCOME)") Or Trim(strTmpTods) = "DIVIDEND" Or Trim(strTmpTods) = UCase("Long-Term Capital Gains arising from Transfer of units referred to in section 115AB") Or Trim(strTmpTods) = UCase("Long-Term Capital Gains arising from Transfer of such bond or Global Depository Receipts referred to in section 115AC")) Then
                                                    If AccYear >= 2016 And Val(DBNullToStr(sheet.Cells(iRow, 10).DisplayText)) < 20 Then
                                                        sheet.Cells(iRow, iCol).FillColor = Color.Red
                                                        AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Nature of remittance", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                                    End If
                                                Else
                                                    If AccYear >= 2013 And Val(DBNullToStr(sheet.Cells(iRow, 10).DisplayText)) < 20 Then
                                                        strRemark = UCase(DBNullToStr(sheet.Cells(iRow, 27).DisplayText))
                                                        strRemark = Trim(strRemark) & " " & DBNullToStr(sheet.Cells(iRow, 28).DisplayText).ToUpper
                                                        strRemark = Trim(strRemark) & " " & UCase(DBNullToStr(sheet.Cells(iRow, 29).DisplayText))
                                                        strRemark = Trim(strRemark) & " " & UCase(DBNullToStr(sheet.Cells(iRow, 30).DisplayText))
                                                        strRemark = Trim(strRemark) & " " & UCase(DBNullToStr(sheet.Cells(iRow, 31).DisplayText))
                                                        strRemark = Trim(strRemark) & " " & UCase(DBNullToStr(sheet.Cells(iRow, 32).DisplayText))

                                                        ' For "OTHER INCOME" the outcome is reversed: a
                                                        ' missing address or contact field leaves the cell
                                                        ' white, and a fully filled set is flagged.
                                                        If Trim(strTmpTods) = UCase("OTHER INCOME / OTHER (NOT IN THE NATURE OF INCOME)") Then
                                                            If Trim(strRemark) = ("") Or DBNullToStr(sheet.Cells(iRow, 36).DisplayText) = "" Or DBNullToStr(sheet.Cells(iRow, 37).DisplayText) = "" Or DBNullToStr(sheet.Cells(iRow, 38).DisplayText) = "" Then
                                                                sheet.Cells(iRow, iCol).FillColor = Color.White

                                                            Else
                                                                sheet.Cells(iRow, iCol).FillColor = Color.Red
                                                                AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Nature of remittance", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                                            End If

                                                        Else
                                                            If Trim(strRemark) = ("") Or DBNullToStr(sheet.Cells(iRow, 36).DisplayText) = "" Or DBNullToStr(sheet.Cells(iRow, 37).DisplayText) = "" Or DBNullToStr(sheet.Cells(iRow, 38).DisplayText) = "" Then
                                                                sheet.Cells(iRow, iCol).FillColor = Color.Red
                                                                AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Nature of remittance", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                                            End If
                                                        End If

                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                ElseIf iCol = 26 Then
                                    ' A blank country is logged, but the fill is left white from
                                    ' the shared reset.
                                    If (DBNullToStr(sheet.Cells(iRow, iCol).DisplayText) = "") Then
                                        AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Country", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                    End If
                                ElseIf iCol = 33 Then
                                    ' Runs under the same year, rate, section and PAN conditions
                                    ' as column 24, except for the "OTHER INCOME" nature. A blank
                                    ' strRemark turns all seven address cells (27 to 33) red with
                                    ' one error entry; otherwise they are cleared to white.
                                    If AccYear >= 2016 And Val(DBNullToStr(sheet.Cells(iRow, 10).DisplayText)) < 20 Then
                                        If DBNullToStr(sheet.Cells(iRow, 0).DisplayText) <> "194LC" Then 'on 02-09-2019  194N TO 194LC

                                            strTmpTods = DBNullToStr(sheet.Cells(iRow, 24).DisplayText)

                                            If strTDSCal = "PANNOTAVBL" Or strTDSCal = "PANINVALID" Or strTDSCal = "PANAPPLIED" Then
                                                If Not UCase(strTmpTods) = UCase("OTHER INCOME / OTHER (NOT IN THE NATURE OF INCOME)") Then
                                                    If strRemark = "" Then
                                                        sheet.Cells(iRow, 27).FillColor = Color.Red
                                                        sheet.Cells(iRow, 28).FillColor = Color.Red
                                                        sheet.Cells(iRow, 29).FillColor = Color.Red
                                                        sheet.Cells(iRow, 30).FillColor = Color.Red
                                                        sheet.Cells(iRow, 31).FillColor = Color.Red
                                                        sheet.Cells(iRow, 32).FillColor = Color.Red
                                                        sheet.Cells(iRow, 33).FillColor = Color.Red
                                                        AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Deductee Addresss", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                                    Else
                                                        sheet.Cells(iRow, 27).FillColor = Color.White
                                                        sheet.Cells(iRow, 28).FillColor = Color.White
                                                        sheet.Cells(iRow, 29).FillColor = Color.White
                                                        sheet.Cells(iRow, 30).FillColor = Color.White
                                                        sheet.Cells(iRow, 31).FillColor = Color.White
                                                        sheet.Cells(iRow, 32).FillColor = Color.White
                                                        sheet.Cells(iRow, 33).FillColor = Color.White
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                ElseIf iCol = 36 Then
                                    ' Requires an email when the rate is below 20 for PAN
                                    ' placeholders. It applies to "OTHER INCOME" and to every
                                    ' other nature except "DIVIDEND", and it also fails when
                                    ' strRemark is empty, meaning the column 24 step built no
                                    ' address.
                                    Dim strEmailVal As String = DBNullToStr(sheet.Cells(iRow, iCol).DisplayText)
                                    Dim strCategoryCode As String = UCase(DBNullToStr(sheet.Cells(iRow, 21).DisplayText))
                                    If AccYear >= 2016 And Val(DBNullToStr(sheet.Cells(iRow, 10).DisplayText)) < 20 Then
                                        If DBNullToStr(sheet.Cells(iRow, 0).DisplayText) <> "194LC" Then 'changed on 02-09-2019 194N To 194LC
                                            strTmpTods = DBNullToStr(sheet.Cells(iRow, 24).DisplayText)
                                            If strTDSCal = "PANNOTAVBL" Or strTDSCal = "PANINVALID" Or strTDSCal = "PANAPPLIED" Then
                                                If UCase(strTmpTods) = UCase("OTHER INCOME / OTHER (NOT IN THE NATURE OF INCOME)") Then
                                                    If strEmailVal = "" Or strRemark = "" Then
                                                        sheet.Cells(iRow, iCol).FillColor = Color.Red
                                                        AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Email id", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                                    Else
                                                        sheet.Cells(iRow, iCol).FillColor = Color.White
                                                    End If
                                                Else
                                                    If Trim(strTmpTods) <> "DIVIDEND" Then
                                                        If strEmailVal = "" Or strRemark = "" Then
                                                            sheet.Cells(iRow, iCol).FillColor = Color.Red
                                                            AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Email id", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                                        Else
                                                            sheet.Cells(iRow, iCol).FillColor = Color.White
                                                        End If
                                                    End If
                                                End If

                                            End If
                                        End If
                                    End If

                                ElseIf iCol = 37 Then
                                    ' Applies the same rule as the email check to the contact
                                    ' number in column 37.
                                    Dim strValue As String = DBNullToStr(sheet.Cells(iRow, iCol).DisplayText)
                                    Dim strCategoryCode As String = UCase(DBNullToStr(sheet.Cells(iRow, 21).DisplayText))
                                    If AccYear >= 2016 And Val(DBNullToStr(sheet.Cells(iRow, 10).DisplayText)) < 20 Then

                                        If DBNullToStr(sheet.Cells(iRow, 0).DisplayText) <> "194LC" Then 'changed from 194N to 194LC on 02-09-2019
                                            strTmpTods = DBNullToStr(sheet.Cells(iRow, 24).DisplayText)
                                            If strTDSCal = "PANNOTAVBL" Or strTDSCal = "PANINVALID" Or strTDSCal = "PANAPPLIED" Then
                                                If UCase(strTmpTods) = UCase("OTHER INCOME / OTHER (NOT IN THE NATURE OF INCOME)") Then

                                                    If strValue = "" Or strRemark = "" Then
                                                        sheet.Cells(iRow, iCol).FillColor = Color.Red
                                                        AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid ContactNo", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                                    Else
                                                        sheet.Cells(iRow, iCol).FillColor = Color.White
                                                    End If

                                                Else
                                                    If Trim(strTmpTods) <> "DIVIDEND" Then
                                                        If strValue = "" Or strRemark = "" Then
                                                            sheet.Cells(iRow, iCol).FillColor = Color.Red
                                                            AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid ContactNo", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                                        Else
                                                            sheet.Cells(iRow, iCol).FillColor = Color.White
                                                        End If
                                                    End If
                                                End If

                                            End If
                                        End If
                                    End If
                                ElseIf iCol = 38 Then
                                    ' Applies the same rule to the TIN in column 38, with the
                                    ' year, rate and section tests combined into one If.
                                    Dim strValue As String = DBNullToStr(sheet.Cells(iRow, iCol).DisplayText)
                                    If AccYear >= 2016 And Val(DBNullToStr(sheet.Cells(iRow, 10).DisplayText)) < 20 And DBNullToStr(sheet.Cells(iRow, 0).DisplayText) <> "194LC" Then
                                        strTmpTods = DBNullToStr(sheet.Cells(iRow, 24).DisplayText)
                                        If strTDSCal = "PANNOTAVBL" Or strTDSCal = "PANINVALID" Or strTDSCal = "PANAPPLIED" Then
                                            If UCase(strTmpTods) = UCase("OTHER INCOME / OTHER (NOT IN THE NATURE OF INCOME)") Then
                                                If strValue = "" Or strRemark = "" Then
                                                    sheet.Cells(iRow, iCol).FillColor = Color.Red
                                                    AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid TIN_UID", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                                Else
                                                    sheet.Cells(iRow, iCol).FillColor = Color.White
                                                End If

                                            Else
                                                If Trim(strTmpTods) <> "DIVIDEND" Then
                                                    If strValue = "" Or strRemark = "" Then
                                                        sheet.Cells(iRow, iCol).FillColor = Color.Red
                                                        AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid TIN_UID", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                                    Else
                                                        sheet.Cells(iRow, iCol).FillColor = Color.White
                                                    End If
                                                End If
                                            End If

                                        End If
                                    End If

                                ElseIf iCol = 39 Then

                                    ' Only section 194N may fill this column, and there it must
                                    ' equal the payment amount in column 7.
                                    If DBNullToStr(sheet.Cells(iRow, iCol).DisplayText) <> "" And DBNullToStr(sheet.Cells(iRow, 0).DisplayText) <> "194N" Then
                                        sheet.Cells(iRow, iCol).FillColor = Color.Red
                                        AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Amount", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                    End If

                                    If DBNullToStr(sheet.Cells(iRow, iCol).DisplayText) <> "" And DBNullToStr(sheet.Cells(iRow, 0).DisplayText) = "194N" Then
                                        If DBNullTodouble(sheet.Cells(iRow, iCol).DisplayText) <> DBNullTodouble(sheet.Cells(iRow, 7).DisplayText) Then
                                            sheet.Cells(iRow, iCol).FillColor = Color.Red
                                            AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Amount of cash withdrawal in excess of 1 crore should be same to amount of payment/ credit", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                        End If

                                    End If

                                ElseIf iCol = 40 Then
                                    ' Reloads CurrentVal from column 21, because other columns
                                    ' share this form-level field. For 194NF exactly one of
                                    ' columns 40 and 41 must be filled: both filled or both blank
                                    ' is an error. Any other section with a value here is an
                                    ' error.
                                    CurrentVal = UCase(DBNullToStr(sheet.Cells(iRow, 21).DisplayText))
                                    If DBNullToStr(sheet.Cells(iRow, iCol).DisplayText) <> "" And DBNullToStr(sheet.Cells(iRow, 0).DisplayText) <> "194NF" Then
                                        sheet.Cells(iRow, iCol).FillColor = Color.Red
                                        AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Amount", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                    End If

                                    If DBNullToStr(sheet.Cells(iRow, 40).DisplayText) <> "" And DBNullToStr(sheet.Cells(iRow, 41).DisplayText) <> "" And DBNullToStr(sheet.Cells(iRow, 0).DisplayText) = "194NF" Then
                                        sheet.Cells(iRow, iCol).FillColor = Color.Red
                                        AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Amount , Please fill amount either in column (AM) or (AN) for respective section", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")

                                    ElseIf DBNullToStr(sheet.Cells(iRow, 40).DisplayText) = "" And DBNullToStr(sheet.Cells(iRow, 41).DisplayText) <> "" And DBNullToStr(sheet.Cells(iRow, 0).DisplayText) = "194NF" Then
                                        sheet.Cells(iRow, iCol).FillColor = Color.White
                                    ElseIf DBNullToStr(sheet.Cells(iRow, 40).DisplayText) <> "" And DBNullToStr(sheet.Cells(iRow, 41).DisplayText) = "" And DBNullToStr(sheet.Cells(iRow, 0).DisplayText) = "194NF" Then
                                        sheet.Cells(iRow, iCol).FillColor = Color.White
                                    ElseIf DBNullToStr(sheet.Cells(iRow, iCol).DisplayText) = "" And DBNullToStr(sheet.Cells(iRow, 0).DisplayText) = "194NF" Then
                                        sheet.Cells(iRow, iCol).FillColor = Color.Red
                                        AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Amount can't be blank, Please fill amount either in column (AM) or (AN) for respective section", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                    End If

                                    ' When only column 40 is used for 194NF, it must equal the
                                    ' payment amount in column 7.
                                    If DBNullToStr(sheet.Cells(iRow, 40).DisplayText) <> "" And DBNullToStr(sheet.Cells(iRow, 41).DisplayText) = "" And DBNullToStr(sheet.Cells(iRow, 0).DisplayText) = "194NF" Then
                                        If DBNullTodouble(sheet.Cells(iRow, iCol).DisplayText) <> DBNullTodouble(sheet.Cells(iRow, 7).DisplayText) Then
                                            sheet.Cells(iRow, iCol).FillColor = Color.Red
                                            AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Amount of cash withdrawal between 20 lakh upto 1 crore should be same to amount of payment/ credit", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                        End If

                                    End If

                                    ' For 194NF with column 40 filled, a rate below 1.5 needs
                                    ' reason "M".
                                    If DBNullToStr(sheet.Cells(iRow, 40).DisplayText) <> "" And Val(DBNullTodouble(sheet.Cells(iRow, 10).DisplayText)) < 1.5 And DBNullToStr(sheet.Cells(iRow, 0).DisplayText) = "194NF" And CurrentVal <> "M" Then
                                        sheet.Cells(iRow, iCol).FillColor = Color.Red
                                        AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Rate", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                    End If

                                ElseIf iCol = 41 Then
                                    ' AndAlso makes IsValidDate run before CDate, so a bad payment
                                    ' date is skipped here instead of throwing. From the threshold
                                    ' year on, this column is required.
                                    If IsValidDate(DBNullToStr(sheet.Cells(iRow, 8).DisplayText)) AndAlso Year(CDate(DBNullToStr(sheet.Cells(iRow, 8).DisplayText))) >= 2023 Then
                                        If sheet.Cells(iRow, iCol).DisplayText = "" Then

                                            sheet.Cells(iRow, iCol).FillColor = Color.Red
                                            AddErrorInList("Deductee Detail", iRow + 1, sheet.Cells(iRow, iCol).DisplayText.ToString, "Invalid Whether deductee opting out of taxation regime u/s 115BAC (1A)", sheet.Cells(iRow, iCol).GetReferenceA1.ToString, "0")
                                        End If
                                    End If
                                End If

                            Case Else
                        End Select
                    Next

' Reached after the last column or through the formula-prompt GoTo. In both cases the counter
' advances and the data row is added, with any fields not reached left as DBNull.
NextDeductee:
                    iDeducteeInfo = iDeducteeInfo + 1
                    DT.Rows.Add(dr)
                Next

                ' Commits the added rows as unchanged. The condition always holds here, because
                ' iRowNoofDeductee is at least 1.
                If iRowNoofDeductee > 0 Then
                    DT.AcceptChanges()
                End If
                ' Row iRowNoofDeductee + 1 is the "End of Data" marker row. For a count of 3 it is
                ' row 5, which falls inside the AX helper range, so zero sums pasted into P and R
                ' there are blanked.
                If Val(Trim(sheet.Cells(iRowNoofDeductee + 1, 15).DisplayText.ToString)) = 0 Then
                    sheet.Cells(iRowNoofDeductee + 1, 15).SetValue("")
                End If
                If Val(Trim(sheet.Cells(iRowNoofDeductee + 1, 17).DisplayText.ToString)) = 0 Then
                    sheet.Cells(iRowNoofDeductee + 1, 17).SetValue("")
                End If

                ' Closes the update batch, and the flag is cleared so that Finally does not call
                ' EndUpdate again.
                workbook.EndUpdate()
                IsUpdateStarted = False

                ' Treats row 2 as one deductee when the count is zero but that row has a section,
                ' name and PAN.
                If dlTotalNoDeductee = 0 And Trim(sheet.Cells(2, 0).DisplayText.ToString) <> "" And Trim(sheet.Cells(2, 6).DisplayText.ToString) <> "" And Trim(sheet.Cells(2, 4).DisplayText.ToString) <> "" Then
                    dlTotalNoDeductee = 1
                End If

                ' Closes the progress display before any message box is shown.
                FinishWaiting()

                CreateLog("ValidateDeductee Checking.. End", "Excel 26Q", "ValidateDeductee")

                ' An empty sheet counts as an error in addition to the message.
                If dlTotalNoDeductee < 1 Then
                    TotalError += 1
                    MsgBox(" Their should be atleast one Deductee ", MsgBoxStyle.Information, " No Data Available ")
                End If
            End If

        Catch ex As Exception
            ' Any exception (a missing sheet, an unparsable date in a CDate call, a flag-file
            ' conversion) ends the whole validation at the failing cell. Rows after it are
            ' unchecked and totals stay partial. The first box shows zero-based indexes and the
            ' second shows them plus one.
            MsgBox("R:" & (iRow) & ",C" & (iCol))
            FinishWaiting()
            MsgBox("Error in Deductee Details - Row No:" & iRow + 1 & ",Column no : " & iCol + 1 & ", Deductee name: " & Trim(sheet.Cells(iRow, 6).DisplayText) & " , PAN No : " & Trim(sheet.Cells(iRow, 4).DisplayText) & "  , Error Type : " & ex.Message)
        Finally
            ' Ends the batch only if it was opened and not already closed, which covers Exit Sub,
            ' the early layout branch and exceptions.
            If IsUpdateStarted Then
                workbook.EndUpdate()
            End If
        End Try


    End Sub


End Class
